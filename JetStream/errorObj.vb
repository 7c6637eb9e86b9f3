''' <summary>
''' Holds one error's message, numeric type, object and item IDs, and send flag.
''' </summary>
Public Class errorObj

    Public errorMessage As String
    Public errorType As Integer
    Public errorObjID As Integer
    Public errorItemID As Integer
    Public errorSend As Boolean

End Class
