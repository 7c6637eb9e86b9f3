''' <summary>
''' Holds the details of one command record as plain properties: command and project types, target
''' ID, chunk, retry count, time, scene load settings, button and raw command text. Every property
''' only reads or writes its own private field, with no validation or side effects, so callers own
''' all range checks. A new instance starts with zero tries and time and with an acknowledgement
''' awaited. All other fields keep their defaults of zero or Nothing.
''' </summary>
Public Class Receive

    Private intProjType As Int32 'version of the server
    Private intCmdType As Int32
    Private intObjID As Integer
    Private intChunk As Integer
    ''' <summary>
    ''' Retry counter starting at 0; no upper limit is enforced here.
    ''' </summary>
    Private intTries As Int32
    Private intTime As Int32
    Private intSceneLoad As Integer
    Private intLoadLevel As Integer
    Private intLoadRate As Integer
    Private intLoadDelay As Integer
    Private intButtonRemove As Integer
    ''' <summary>
    ''' Stays Nothing until Command is set, since the constructor leaves it unset.
    ''' </summary>
    Private strCommand As String

    ''' <summary>
    ''' Read and written only through GetAck; True means an acknowledgement is still outstanding.
    ''' </summary>
    Private waitForAck As Boolean
    'Waiting for an acknowledgement

    Public Property ProjType() As Int32
        Get
            Return intProjType
        End Get
        Set(ByVal value As Int32)
            intProjType = value
        End Set
    End Property

    Public Property CmdType() As Int32
        Get
            Return intCmdType
        End Get
        Set(ByVal value As Int32)
            intCmdType = value
        End Set
    End Property

    Public Property ID() As Integer ' to be confusing, "Id" is the event id and "ID" the devices ID
        Get
            Return intObjID
        End Get
        Set(ByVal value As Integer)
            intObjID = value
        End Set
    End Property

    Public Property Chunk() As Integer
        Get
            Return intChunk
        End Get
        Set(ByVal value As Integer)
            intChunk = value
        End Set
    End Property

    Public Property Tries() As Int32
        Get
            Return intTries
        End Get
        Set(ByVal value As Int32)
            intTries = value
        End Set
    End Property

    Public Property Time() As Int32
        Get
            Return intTime
        End Get
        Set(ByVal value As Int32)
            intTime = value
        End Set
    End Property

    Public Property SceneLoadID() As Integer
        Get
            Return intSceneLoad
        End Get
        Set(ByVal value As Integer)
            intSceneLoad = value
        End Set
    End Property

    Public Property Level() As Integer
        Get
            Return intLoadLevel
        End Get
        Set(ByVal value As Integer)
            intLoadLevel = value
        End Set
    End Property

    Public Property Rate() As Integer
        Get
            Return intLoadRate
        End Get
        Set(ByVal value As Integer)
            intLoadRate = value
        End Set
    End Property

    Public Property Delay() As Integer
        Get
            Return intLoadDelay
        End Get
        Set(ByVal value As Integer)
            intLoadDelay = value
        End Set
    End Property

    Public Property Button() As Integer
        Get
            Return intButtonRemove
        End Get
        Set(ByVal value As Integer)
            intButtonRemove = value
        End Set
    End Property

    Public Property Command() As String
        Get
            Return strCommand
        End Get
        Set(ByVal value As String)
            strCommand = value
        End Set
    End Property

    ''' <summary>
    ''' Despite its name, this is a plain accessor for waitForAck; setting it sends nothing.
    ''' </summary>
    Public Property GetAck() As Boolean
        Get
            Return waitForAck
        End Get
        Set(ByVal value As Boolean)
            waitForAck = value
        End Set
    End Property

    Public Sub New()
        ' Tries and Time are zeroed explicitly; the remaining integer fields rely on their default
        ' of 0.
        intTries = 0
        intTime = 0
        ' New records begin awaiting an acknowledgement until a caller clears it through GetAck.
        waitForAck = True
    End Sub

End Class
