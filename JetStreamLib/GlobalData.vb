Imports System.Threading


Module GlobalData

    Public Const maxChannel As Integer = 15
    Public DebugMode As Boolean = True

    Public oThread2 As New ThreadStart(AddressOf openMsgBox)
    Public displayMsgThread As New System.Threading.Thread(oThread2)
    ''' <summary>
    ''' Set this before displayMsgThread starts, because openMsgBox reads it only then.
    ''' </summary>
    Public msgboxtext As String

    ''' <summary>
    ''' Each character becomes two hex digits of its Asc code. For example, "AB" gives "4142" and a
    ''' line feed gives "0A". Empty input returns an empty string.
    ''' </summary>
    Public Function StrToHex(ByVal str As String) As String
        Dim strs, char1, hexStr As String
        Dim i As Integer
        strs = String.Empty
        For i = 1 To str.Length
            char1 = Mid(str, i, 1)
            hexStr = Hex(Asc(char1))
            If Len(hexStr) = 1 Then
                strs = strs & "0" & hexStr
            Else
                strs = strs & hexStr
            End If
        Next i
        Return strs
    End Function

    ''' <summary>
    ''' Under Mono, whose X11 driver serves every thread from one connection, the box is shown on the
    ''' main window's thread while this thread waits for it to close.
    ''' </summary>
    Private Sub openMsgBox()
        If Com_Lib.Comm.OnMono AndAlso System.Windows.Forms.Application.OpenForms.Count > 0 Then
            System.Windows.Forms.Application.OpenForms(0).Invoke(New System.Windows.Forms.MethodInvoker(AddressOf ShowMsgBox))
        Else
            ShowMsgBox()
        End If
        displayMsgThread.Abort()
    End Sub

    Private Sub ShowMsgBox()
        MsgBox(msgboxtext, MsgBoxStyle.Critical, "JetStream")
    End Sub
End Module
