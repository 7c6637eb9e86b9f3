''' <summary>
''' Record of an outgoing command: its device, remote and button IDs, Command and CommandFrmt text,
''' retry count and acknowledgement state.
''' </summary>
Public Class Send
    'FUNCTION
    Private intCluster As Integer
    ''' <summary>
    ''' Backs Tries. The class only stores the count, so any retry counting or limit has to be done
    ''' by the caller.
    ''' </summary>
    Private intTries As Integer
    ''' <summary>
    ''' Backs Time. It starts at 0 and no unit or clock is applied here.
    ''' </summary>
    Private intTime As Integer
    Private intSceneLoad As Integer
    ''' <summary>
    ''' Backs Type, an Integer with no range check.
    ''' </summary>
    Private inttype As Integer
    Private intRemoteID As Integer
    Private intButtonID As Integer
    Private intDevID As Integer
    ''' <summary>
    ''' strCommand and strCommandFrmt are set separately, so changing one never updates the other.
    ''' </summary>
    Private strCommand As String
    Private strDeviceID As String
    Private strCommandFrmt As String
    ''' <summary>
    ''' Backs GetAck. Despite the Get prefix, the property can be read and written, and a new record
    ''' reports True until a caller sets it False.
    ''' </summary>
    Private waitForAck As Boolean
    Private resendremotes As Boolean

#Region "PROPERTIES"

    ''' <summary>
    ''' DeviceID is kept as a string, separate from the integer devicelistID.
    ''' </summary>
    Public Property DeviceID() As String
        Get
            ' Like every property here, this passes the value straight through with no validation,
            ' so Nothing or an empty string is stored and returned as given.
            Return strDeviceID
        End Get
        Set(ByVal value As String)
            strDeviceID = value
        End Set
    End Property

    Public Property RemoteID() As Integer
        Get
            Return intRemoteID
        End Get
        Set(ByVal value As Integer)
            intRemoteID = value
        End Set
    End Property

    Public Property ButtonID() As Integer
        Get
            Return intButtonID
        End Get
        Set(ByVal value As Integer)
            intButtonID = value
        End Set
    End Property

    Public Property Type() As Integer
        Get
            Return inttype
        End Get
        Set(ByVal value As Integer)
            inttype = value
        End Set
    End Property

    Public Property Cluster() As Integer
        Get
            Return intCluster
        End Get
        Set(ByVal value As Integer)
            intCluster = value
        End Set
    End Property

    Public Property Tries() As Integer
        Get
            Return intTries
        End Get
        Set(ByVal value As Integer)
            intTries = value
        End Set
    End Property

    Public Property Time() As Integer
        Get
            Return intTime
        End Get
        Set(ByVal value As Integer)
            intTime = value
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

    Public Property CommandFrmt() As String
        Get
            Return strCommandFrmt
        End Get
        Set(ByVal value As String)
            strCommandFrmt = value
        End Set
    End Property

    Public Property GetAck() As Boolean
        Get
            Return waitForAck
        End Get
        Set(ByVal value As Boolean)
            waitForAck = value
        End Set
    End Property

    Public Property ResendRemoteDevices() As Boolean
        Get
            Return resendremotes
        End Get
        Set(ByVal value As Boolean)
            resendremotes = value
        End Set
    End Property

    ''' <summary>
    ''' Backs intDevID. Nothing in the class keeps this number in step with the string DeviceID.
    ''' </summary>
    Public Property devicelistID() As Integer
        Get
            Return intDevID
        End Get
        Set(ByVal value As Integer)
            intDevID = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' New starts Tries and Time at 0 and GetAck True; ResendRemoteDevices keeps the Boolean
    ''' default False.
    ''' </summary>
    Public Sub New()
        ' These two lines restate the Integer default of 0.
        intTries = 0
        intTime = 0
        ' This is the only line in New that changes a field from its default value.
        waitForAck = True
    End Sub


End Class
