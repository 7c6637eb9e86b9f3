' Holds the configuration of one device: its ids, room and floor, dimming, soft on and off, LED,
' backlight and daylight-saving settings, plus lists of its buttons, events and remote devices.
' CreateButtons and CreateEvents each fill their list with defaults once, guarded by the
' buttonscreated and eventscreated flags. GetEventID maps an event ID to its position in
' eventlist. SetLocation replaces location with a Location holding zero coordinates, and the plain
' properties store values with no range checks.
Imports Com_Lib.Comm_Functions
Imports JalreLix.Communications
<Serializable()> Public Class Device
    Private intDeviceID, intDeviceType, intMinLvl, inttimeout, intFloorID, intRoomID As Integer
    Private intPresetLvl, intDimRate, intSoftRateOn, intSoftRateOff, intLEDDayOff As Integer
    Private intLEDDayOn, intLEDNightOff, intLEDNightOn, intBackLightOn, intBackLightOff As Integer
    Private intscenecount, intbaudrate As Integer
    Private intBeginMonth, intBeginSunday, intEndMonth, intEndSunday As Integer

    Private strDeviceName, strfirmware, strss, strmakoID, strEmberID, streui16, strRoomHash, strFloorHash As String
    Private useMinLevel As Boolean = False
    Private boolSoftOff, boolSoftOn, boolDimmer, boolKeypadEmulation, boolActive, boolCaptured, boolDoubleTap As Boolean
    Private sendtpbool As Boolean = False
    Private sendtpCR As Boolean = False

    Private cchannel, pchannel As String
    'Basic Properties
    Public buttonscreated, eventscreated As Boolean

    ''' <summary>
    ''' location is Nothing until SetLocation runs or a caller assigns it.
    ''' </summary>
    Public location As Location
    ''' <summary>
    ''' Nothing in this class adds to remoteDeviceList; it starts empty.
    ''' </summary>
    Public remoteDeviceList As New List(Of String)
    ''' <summary>
    ''' tpdevice(2) declares three elements, indexes 0 to 2.
    ''' </summary>
    Public tpdevice(2) As String
    ''' <summary>
    ''' Filled by CreateButtons with eight Button objects whose IDs 0 to 7 match their index.
    ''' </summary>
    Public buttonList As New List(Of Button)
    ''' <summary>
    ''' Filled by CreateEvents with fifty events whose IDs 1 to 50 are one more than their index,
    ''' which is what GetEventID searches.
    ''' </summary>
    Public eventlist As New List(Of Events)


    Public Property DeviceID() As Integer
        Get
            Return intDeviceID
        End Get
        Set(ByVal value As Integer)
            intDeviceID = value
        End Set
    End Property

    Public Property MakoID() As String
        Get
            Return strmakoID
        End Get
        Set(ByVal value As String)
            strmakoID = value
        End Set
    End Property

    Public Property EmberID() As String
        Get
            Return strEmberID
        End Get
        Set(ByVal value As String)
            strEmberID = value
        End Set
    End Property

    Public Property RoomID() As Integer
        Get
            Return intRoomID
        End Get
        Set(ByVal value As Integer)
            intRoomID = value
        End Set
    End Property
    Public Property FloorID() As Integer
        Get
            Return intFloorID
        End Get
        Set(ByVal value As Integer)
            intFloorID = value
        End Set
    End Property


    ''' <summary>
    ''' XmlIgnore keeps RoomHash, FloorHash and SignalStrength out of XML serialization only, so
    ''' after an XML load they are Nothing until set. The Serializable attribute still covers their
    ''' backing fields for binary serialization.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Property RoomHash() As String
        Get
            Return strRoomHash
        End Get
        Set(ByVal value As String)
            strRoomHash = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property FloorHash() As String
        Get
            Return strFloorHash
        End Get
        Set(ByVal value As String)
            strFloorHash = value
        End Set
    End Property

    Public Property PresetLevel() As Integer
        Get
            Return intPresetLvl
        End Get
        Set(ByVal value As Integer)
            intPresetLvl = value
        End Set
    End Property

    Public Property DimRate() As Integer
        Get
            Return intDimRate
        End Get
        Set(ByVal value As Integer)
            intDimRate = value
        End Set
    End Property
    Public Property BaudRate() As Integer
        Get
            Return intbaudrate
        End Get
        Set(ByVal value As Integer)
            intbaudrate = value
        End Set
    End Property

    Public Property SoftRateOn() As Integer
        Get
            Return intSoftRateOn
        End Get
        Set(ByVal value As Integer)
            intSoftRateOn = value
        End Set
    End Property

    Public Property SoftRateOff() As Integer
        Get
            Return intSoftRateOff
        End Get
        Set(ByVal value As Integer)
            intSoftRateOff = value
        End Set
    End Property

    Public Property Type() As Integer
        Get
            Return intDeviceType
        End Get
        Set(ByVal value As Integer)
            intDeviceType = value
        End Set
    End Property

    Public Property UseMinLvl() As Boolean
        Get
            Return useMinLevel
        End Get
        Set(ByVal value As Boolean)
            useMinLevel = value
        End Set
    End Property

    Public Property SendThirdParty() As Boolean
        Get
            Return sendtpbool
        End Get
        Set(ByVal value As Boolean)
            sendtpbool = value
        End Set
    End Property

    Public Property TPCarriage() As Boolean
        Get
            Return sendtpCR
        End Get
        Set(ByVal value As Boolean)
            sendtpCR = value
        End Set
    End Property

    ''' <summary>
    ''' The four daylight-saving values are stored as given; no code here checks month or Sunday
    ''' ranges.
    ''' </summary>
    Public Property DLSavingsBeginSunday() As Integer
        Get
            Return intBeginSunday
        End Get
        Set(ByVal value As Integer)
            intBeginSunday = value
        End Set
    End Property

    Public Property DLSavingsEndSunday() As Integer
        Get
            Return intEndSunday
        End Get
        Set(ByVal value As Integer)
            intEndSunday = value
        End Set
    End Property

    Public Property DLSavingsBeginMonth() As Integer
        Get
            Return intBeginMonth
        End Get
        Set(ByVal value As Integer)
            intBeginMonth = value
        End Set
    End Property

    Public Property DLSavingsEndMonth() As Integer
        Get
            Return intEndMonth
        End Get
        Set(ByVal value As Integer)
            intEndMonth = value
        End Set
    End Property

    Public Property Dimmer() As Boolean
        Get
            Return boolDimmer
        End Get
        Set(ByVal value As Boolean)
            boolDimmer = value
        End Set
    End Property

    Public Property SoftOn() As Boolean
        Get
            Return boolSoftOn
        End Get
        Set(ByVal value As Boolean)
            boolSoftOn = value
        End Set
    End Property

    Public Property SoftOff() As Boolean
        Get
            Return boolSoftOff
        End Get
        Set(ByVal value As Boolean)
            boolSoftOff = value
        End Set
    End Property

    Public Property MinLevel() As Integer
        Get
            Return intMinLvl
        End Get
        Set(ByVal value As Integer)
            intMinLvl = value
        End Set
    End Property

    Public Property Timeout() As Integer
        Get
            Return inttimeout
        End Get
        Set(ByVal value As Integer)
            inttimeout = value
        End Set
    End Property

    Public Property LEDDayOff() As Integer
        Get
            Return intLEDDayOff
        End Get
        Set(ByVal value As Integer)
            intLEDDayOff = value
        End Set
    End Property

    Public Property LEDDayOn() As Integer
        Get
            Return intLEDDayOn
        End Get
        Set(ByVal value As Integer)
            intLEDDayOn = value
        End Set
    End Property

    Public Property LEDNightOff() As Integer
        Get
            Return intLEDNightOff
        End Get
        Set(ByVal value As Integer)
            intLEDNightOff = value
        End Set
    End Property

    Public Property LEDNightOn() As Integer
        Get
            Return intLEDNightOn
        End Get
        Set(ByVal value As Integer)
            intLEDNightOn = value
        End Set
    End Property

    Public Property BacklightOn() As Integer
        Get
            Return intBackLightOn
        End Get
        Set(ByVal value As Integer)
            intBackLightOn = value
        End Set
    End Property

    Public Property BacklightOff() As Integer
        Get
            Return intBackLightOff
        End Get
        Set(ByVal value As Integer)
            intBackLightOff = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return strDeviceName
        End Get
        Set(ByVal value As String)
            strDeviceName = value
        End Set
    End Property

    Public Property KeypadEmulation() As Boolean
        Get
            Return boolKeypadEmulation
        End Get
        Set(ByVal value As Boolean)
            boolKeypadEmulation = value
        End Set
    End Property

    Public Property DoubleTap() As Boolean
        Get
            Return boolDoubleTap
        End Get
        Set(ByVal value As Boolean)
            boolDoubleTap = value
        End Set
    End Property

    Public Property Captured() As Boolean
        Get
            Return boolCaptured
        End Get
        Set(ByVal value As Boolean)
            boolCaptured = value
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
    <Xml.Serialization.XmlIgnore()> Public Property SignalStrength() As String
        Get
            Return strss
        End Get
        Set(ByVal value As String)
            strss = value
        End Set
    End Property

    Public Property Firmware() As String
        Get
            Return strfirmware
        End Get
        Set(ByVal value As String)
            strfirmware = value
        End Set
    End Property
    Public Property SceneCount() As Integer
        Get
            Return intscenecount
        End Get
        Set(ByVal value As Integer)
            intscenecount = value
        End Set
    End Property

    ''' <summary>
    ''' Linear search that returns the index of the first event with the given ID, or -1 when the
    ''' list is empty or no event matches. With the defaults from CreateEvents, GetEventID(1) is 0
    ''' and GetEventID(50) is 49, while GetEventID(0) is -1.
    ''' </summary>
    Public ReadOnly Property GetEventID(ByVal id As Integer) As Integer
        Get
            Dim i As Integer
            Dim index As Integer = -1
            For i = 0 To eventlist.Count - 1
                If eventlist.Item(i).ID = id Then
                    index = i
                    Exit For
                End If
            Next
            Return index
        End Get
    End Property

    ''' <summary>
    ''' Leaves buttonList and eventlist empty; CreateButtons and CreateEvents must be called to fill
    ''' them.
    ''' </summary>
    Public Sub New()
    End Sub

    '*******************************************************************
    '  Purpose: create buttonlist for layout and donot set button action
    '  Inputs:  Device id
    '  Outputs: N/A
    '  Specail Controls:  buttonList  
    '  Special functions: N/A
    '*******************************************************************    

    Public Sub CreateButtons(ByVal devid As Integer)
        ' The flag makes repeat calls do nothing, so buttons are never added twice, but clearing
        ' buttonList without resetting buttonscreated leaves the device with no buttons.
        If Not buttonscreated Then
            Dim i As Integer
            Dim btn As Button
            ' Exactly eight buttons, IDs 0 to 7, each tied to the devid passed in rather than to
            ' this device's DeviceID property.
            For i = 0 To 7
                btn = New Button
                btn.ID = i
                btn.DeviceID = devid
                ' Only tap and doubletap are set up; pressandhold keeps the defaults of a new
                ' ButtonFunction, so its BtnAction is 0 (null).
                btn.tap.Load = True
                btn.tap.ActivateDayMode = False
                btn.tap.ActivateNightMode = False
                ' The Integer 0 assigned to the String RemoteID becomes "0", which Button's scene
                ' branches read back as the number 0.
                btn.tap.RemoteID = 0

                btn.doubletap.Load = True
                btn.doubletap.ActivateDayMode = False
                btn.doubletap.ActivateNightMode = False
                btn.doubletap.RemoteID = 0
                ' CreateMasks sets all 128 entries of both scene masks to 1.
                btn.CreateMasks()
                buttonList.Add(btn)
            Next
            buttonscreated = True
        End If
    End Sub

    '*******************************************************************
    '  Purpose: create eventlist
    '  Inputs:  N/A
    '  Outputs: N/A
    '  Specail Controls:  eventlist  
    '  Special functions: N/A
    '*******************************************************************   

    Public Sub CreateEvents()
        ' Same guard as CreateButtons: one run fills the list, and later calls return at once.
        If Not eventscreated Then
            Dim i As Integer
            Dim ev As Events
            ' Fifty events; ID is i + 1, so IDs run 1 to 50 and names run "Event 1" to "Event 50".
            For i = 0 To 49
                ev = New Events
                ev.ID = i + 1
                ev.Active = False
                ev.Name = "Event " & (i + 1).ToString
                ev.SceneID = -1
                ev.AM = True
                ev.UseAstro = False
                ev.Days = "0000000"
                ev.Months = "111111111111"
                ' Hour is "9" without a leading zero while Minutes is "00", so code reading these
                ' strings must not assume a two-digit hour.
                ev.Hour = "9"
                ev.Minutes = "00"
                ev.SceneOn = True
                eventlist.Add(ev)
            Next
            eventscreated = True
        End If
    End Sub

    '*******************************************************************
    '  Purpose: set latitude for longitude for test
    '  Inputs:  N/A
    '  Outputs: N/A
    '  Specail Controls:  N/A  
    '  Special functions: N/A
    '*******************************************************************   


    Public Sub SetLocation()
        ' Each call discards any earlier Location; both coordinates are the six-character text
        ' "000000", not numbers.
        location = New Location
        location.Latitude = "000000"
        location.Longitude = "000000"

    End Sub

End Class
