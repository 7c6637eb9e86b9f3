''' <summary>
''' Records one scene's ASCII output settings: the scene number, whether the scene is active,
''' whether text is sent on activation and on deactivation, and the AsciiOn and AsciiOff strings.
''' Each property reads and writes its own private field with no checks, so the send flags and the
''' strings are independent, and a flag can be True while its string is Nothing. The Serializable
''' attribute lets the whole record be saved with binary serialization.
''' </summary>
<Serializable()> Public Class AsciiScene

    Private intsceneid As Integer
    Private boolActive, boolActivate, boolDeactivate As Boolean
    Private strasciioff, strasciion As String

    Public Property SceneID() As Integer
        Get
            Return intsceneid
        End Get
        Set(ByVal value As Integer)
            intsceneid = value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return boolActive
        End Get
        Set(ByVal value As Boolean)
            boolActive = value
        End Set
    End Property

    Public Property SendActivate() As Boolean
        Get
            Return boolActivate
        End Get
        Set(ByVal value As Boolean)
            boolActivate = value
        End Set
    End Property

    Public Property SendDeactivate() As Boolean
        Get
            Return boolDeactivate
        End Get
        Set(ByVal value As Boolean)
            boolDeactivate = value
        End Set
    End Property

    Public Property AsciiOff() As String
        Get
            Return strasciioff
        End Get
        Set(ByVal value As String)
            strasciioff = value
        End Set
    End Property

    Public Property AsciiOn() As String
        Get
            Return strasciion
        End Get
        Set(ByVal value As String)
            strasciion = value
        End Set
    End Property

End Class
