''' <summary>
''' Describes one channel's scan state: its ChannelID, an Energy reading kept as a string, request
''' flags for energy and active scans, a completion flag and a try counter for each scan, a
''' NodeCount, and the nodearr ArrayList. Every property is a plain read and write of a private
''' field with no range checks, so the code that runs scans must set the request flags, count tries
''' and mark completion itself. NodeCount is stored apart from nodearr, and nothing here keeps it
''' equal to nodearr.Count. nodearr is an untyped ArrayList, so readers must cast its items.
''' </summary>
<Serializable()> Public Class Channel
    Private id, nodes As Integer
    Private intescantries, intascantries As Integer
    Private strEnergy As String
    Private scanEnergyBool, scanActiveBool, activeScanCompBool, energyScanCompBool As Boolean

    Public nodearr As New ArrayList
    Public Property ChannelID() As Integer
        Get
            Return id
        End Get
        Set(ByVal value As Integer)
            id = value
        End Set
    End Property

    Public Property Energy() As String
        Get
            Return strEnergy
        End Get
        Set(ByVal value As String)
            strEnergy = value
        End Set
    End Property

    Public Property ScanForEnergy() As Boolean
        Get
            Return scanEnergyBool
        End Get
        Set(ByVal value As Boolean)
            scanEnergyBool = value
        End Set
    End Property

    Public Property ScanForActive() As Boolean
        Get
            Return scanActiveBool
        End Get
        Set(ByVal value As Boolean)
            scanActiveBool = value
        End Set
    End Property

    Public Property ActiveScanComplete() As Boolean
        Get
            Return activeScanCompBool
        End Get
        Set(ByVal value As Boolean)
            activeScanCompBool = value
        End Set
    End Property
    Public Property energyScanComplete() As Boolean
        Get
            Return energyScanCompBool
        End Get
        Set(ByVal value As Boolean)
            energyScanCompBool = value
        End Set
    End Property

    Public Property energyScanTries() As Integer
        Get
            Return intescantries
        End Get
        Set(ByVal value As Integer)
            intescantries = value
        End Set
    End Property

    Public Property activeScanTries() As Integer
        Get
            Return intascantries
        End Get
        Set(ByVal value As Integer)
            intascantries = value
        End Set
    End Property
    Public Property NodeCount() As Integer
        Get
            Return nodes
        End Get
        Set(ByVal value As Integer)
            nodes = value
        End Set
    End Property
End Class
