''' <summary>
''' Holds the settings of one scheduled event as plain data: numeric IDs and a once-date, a name,
''' time and calendar parts kept as text, and on/off flags. Every property reads and writes its own
''' private field directly, with no validation, conversion or link between properties, so what the
''' values mean is decided by the code that fills and reads them. Because the class is marked
''' Serializable, binary serialization stores the private fields by name, so renaming a field breaks
''' reading data saved earlier.
''' </summary>
<Serializable()> _
Public Class Events


    Private intEventID As Integer
    Private intsceneid As Integer
    ''' <summary>
    ''' Kept as an Integer, not a date; a new instance holds 0 here until OnceDate is set.
    ''' </summary>
    Private intoncedate As Integer
    Private strEventName As String
    ''' <summary>
    ''' Hour, Minutes, Days and Months are stored as text exactly as given; nothing here parses or
    ''' range-checks them, and they stay Nothing until assigned.
    ''' </summary>
    Private strHours As String
    Private strMinutes As String
    Private strDays As String
    Private strMonths As String
    Private boolam As Boolean
    Private boolactive As Boolean
    ''' <summary>
    ''' Three flags in one declaration; UseAstro exposes boolastro, while BeforeAstro and Sunrise
    ''' expose the other two.
    ''' </summary>
    Private boolbeforeastro, boolastro, boolsunrise As Boolean
    Private boolsceneon As Boolean
    Private booluseonce As Boolean
    Private boolactnightmode As Boolean
    Private boolactdaymode As Boolean


    Public Property ID() As Integer
        Get
            Return intEventID
        End Get
        Set(ByVal Value As Integer)
            intEventID = Value
        End Set
    End Property

    Public Property SceneID() As Integer
        Get
            Return intsceneid
        End Get

        Set(ByVal Value As Integer)
            intsceneid = Value
        End Set
    End Property

    Public Property OnceDate() As Integer
        Get
            Return intoncedate
        End Get

        Set(ByVal Value As Integer)
            intoncedate = Value
        End Set
    End Property


    Public Property Name() As String
        Get
            Return strEventName
        End Get

        Set(ByVal Value As String)
            strEventName = Value
        End Set
    End Property

    ''' <summary>
    ''' The property name is singular but its field is strHours; the value passes through unchanged.
    ''' </summary>
    Public Property Hour() As String
        Get
            Return strHours
        End Get

        Set(ByVal Value As String)
            strHours = Value
        End Set
    End Property

    Public Property Minutes() As String
        Get
            Return strMinutes
        End Get

        Set(ByVal Value As String)
            strMinutes = Value
        End Set
    End Property

    Public Property Days() As String
        Get
            Return strDays
        End Get

        Set(ByVal Value As String)
            strDays = Value
        End Set
    End Property

    Public Property Months() As String
        Get
            Return strMonths
        End Get

        Set(ByVal Value As String)
            strMonths = Value
        End Set
    End Property

    Public Property AM() As Boolean
        Get
            Return boolam
        End Get

        Set(ByVal Value As Boolean)
            boolam = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts False on a new instance, like every Boolean here, until it is set.
    ''' </summary>
    Public Property Active() As Boolean
        Get
            Return boolactive
        End Get

        Set(ByVal Value As Boolean)
            boolactive = Value
        End Set
    End Property

    Public Property UseAstro() As Boolean
        Get
            Return boolastro
        End Get

        Set(ByVal Value As Boolean)
            boolastro = Value
        End Set
    End Property

    Public Property BeforeAstro() As Boolean
        Get
            Return boolbeforeastro
        End Get

        Set(ByVal Value As Boolean)
            boolbeforeastro = Value
        End Set
    End Property

    Public Property Sunrise() As Boolean
        Get
            Return boolsunrise
        End Get

        Set(ByVal Value As Boolean)
            boolsunrise = Value
        End Set
    End Property

    Public Property SceneOn() As Boolean
        Get
            Return boolsceneon
        End Get

        Set(ByVal Value As Boolean)
            boolsceneon = Value
        End Set
    End Property

    ''' <summary>
    ''' Once is backed by booluseonce, the name binary serialization records.
    ''' </summary>
    Public Property Once() As Boolean
        Get
            Return booluseonce
        End Get

        Set(ByVal Value As Boolean)
            booluseonce = Value
        End Set
    End Property

    Public Property ActivateDayMode() As Boolean
        Get
            Return boolactdaymode
        End Get

        Set(ByVal Value As Boolean)
            boolactdaymode = Value
        End Set
    End Property

    Public Property ActivateNightMode() As Boolean
        Get
            Return boolactnightmode
        End Get

        Set(ByVal Value As Boolean)
            boolactnightmode = Value
        End Set
    End Property

End Class
