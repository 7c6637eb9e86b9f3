''' <summary>
''' Named values the program passes where the library takes plain numbers: device type codes
''' (0 one button dimmer ... 9 car remote, 42/43 bridges, see DevType), SendDevice, SendButton,
''' SendBroadCast and GetDevice clusters, and the error kinds the parser stores.
''' </summary>
Public Class JetStreamCl

    ''' <summary>SendDevice/SendThirdParty clusters that, sent in this order, send a whole device.</summary>
    Public Enum DeviceTypes
        Ambient = 5 'configuration
        ShortTimer = 7 'name
        LongTimer = 9 'floor name
        Sonream = 11 'room name
    End Enum

    Public Enum DevTypes
        Disable = 0
        DimmerTS = 1
        ContactNC = 2
        ContactTS = 3
        ChimeTS = 6
        WirelessTS = 8
        ThirdPartyTP = 42
        ThirdPartyTS = 43
    End Enum

    ''' <summary>Button indexes: three buttons on a three button device, eight on a table top.</summary>
    Public Enum ButtonID
        ClickFocusFill = 0
        SoftOff = 2
        TouchsenseHoldFill = 0
        touchsense7 = 7
    End Enum

    ''' <summary>SendButton clusters.</summary>
    Public Enum ButtonTypes
        Text = 15 'button program
        ActMask = 43 'scene activation mask
        DeActMask = 46 'scene deactivation mask
    End Enum

End Class

Namespace GulfStreamClass

    ''' <summary>Device type codes: load devices drawn as device panels, keypads as keypad panels.</summary>
    Public Enum DeviceTypes
        device1 = 0
        device2 = 1
        GRAFIK_Eye_QS = 6
        Keypad = 3
        remote = 9
    End Enum

End Namespace

''' <summary>Device type codes as the floor view groups them.</summary>
Public Enum DeviceTypes
    Dimmer = 0
    BiColorLED = 1
    Relay = 4
    TouchScreen = 3
    Keypad_8 = 8
End Enum

''' <summary>Values of GlobalData.DisplayMode: 0 the device views, 1 the scene views.</summary>
Public Enum DisplayModes
    [Single] = 0
End Enum

Public Enum GlobaldataDisplayMode
    showmcs = 0
End Enum

''' <summary>SendBroadCast and GetDevice clusters used by the report-in.</summary>
Public Enum ZigBeeMessageTypes
    SetLED_Load = 6
    Signal = 14
    SetLevel = 27
    RouteError = 29
End Enum

''' <summary>SendDevice cluster of the full device configuration.</summary>
Public Enum Script
    GATE = 5
End Enum

''' <summary>SendDevice cluster that clears a device's remote address table.</summary>
Public Enum Command
    DeleteAllRemoteAddresses = 34
End Enum

''' <summary>errorObj.errorType as the parser stores it.</summary>
Public Enum ErrorType
    FLOOR = 0
    ROOM = 1
    SCENE = 2
    DEVICE = 3
End Enum

Public Enum Week_Of_Month
    First = 1
    Second = 2
    Third = 3
    Fourth = 4
    Last = 5
End Enum

Namespace Global.JetStream_Lib

    ''' <summary>Button actions (Button.action values) that bind a button to a remote device.</summary>
    Public Enum SwitchAction
        REMOTESCENE_ON = 4
        REMOTESCENE_OFF = 5
        REMOTESCENE_RECALL = 6
    End Enum

End Namespace
