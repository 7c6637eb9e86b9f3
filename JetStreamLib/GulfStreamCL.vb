' Keeps a lighting project's devices, rooms, floors, scenes, radio channels and scanned networks
' in lists, and turns operations on them into text commands for a serial-attached radio through
' one Comm object. Most device messages build a payload as a hex string, two characters per byte,
' wrap it in a sendUnicast line with a 0x-prefixed four-digit cluster, and queue it with
' InsertCommand. When RouteHash holds a route for the target, a route line is queued ahead of it.
' Broadcasts, scene activation and a few direct controls go out at once through SendCmd. New does
' nothing, so Init must run before any member that touches syscomm, the settings objects or the
' channels.
Imports System.Threading
Imports System.IO.Ports
Imports JalreLix.Communications.FileTransfer
Imports System.IO
Imports Com_Lib
Imports System.IO.IsolatedStorage
Imports JalreLix.Communications
Imports System.Xml.Serialization

''' <summary>
''' When the project is XML-serialized, the XmlIgnore members stay out of the output: the Comm link,
''' both settings objects, the route table, the PAN list and the Comm-backed properties. After
''' loading they exist only once Init has rebuilt them. The date and time properties filled by
''' DecodeTime are public and not ignored, so they are written to the XML as well.
''' </summary>
<Serializable()> _
Public Class GulfStreamCL

    ''' <summary>
    ''' Filled by DecodeTime from a bridge time reply and read back through Year, MonthStr, Hour and
    ''' the related properties. strHour holds the 12-hour value and strAMPM says which half of the
    ''' day it is in.
    ''' </summary>
    Private strAMPM As String
    Private strYear As String
    Private strMonth As String
    Private strDate As String
    Private strDayofWeek As String
    Private strHour As String
    Private strMinute As String
    Private strSecond As String

    ''' <summary>
    ''' Holds the last value passed to getSceneID, getFloorID or getRoomID, stored as text.
    ''' makoIDSearch compares against it, so it must be set before that predicate is used.
    ''' </summary>
    Private strSearch As String
    Private strFirmware As String
    Private strGateway As String
    Private strMac As String
    ''' <summary>
    ''' Numeric month (1 to 12) and weekday (1 for Sunday up to 7), kept by DecodeTime alongside
    ''' their names.
    ''' </summary>
    Private intmonth As Integer
    Private intdayofweek As Integer
    Private tempstr As String
    Private strSend As String
    ''' <summary>
    ''' Set by InitiateSystemBootload and read by BeginSystemBootload, so the two must run in that
    ''' order.
    ''' </summary>
    Private updatefilename As String
    ''' <summary>
    ''' Timing and hop settings, all defaulted by Init. intBroadcastTimeout is 1500 and TimeToWait
    ''' is 1000, the Time given to each queued unicast. intReportInDelay is 50, sent as a two-byte
    ''' value in broadcast cluster 14. intreportinhops is 10, the final count of several broadcasts.
    ''' </summary>
    Private intBroadcastTimeout As Integer
    Private TimeToWait As Integer
    Private intReportInDelay As Integer
    Private intreportinhops As Integer
    ''' <summary>
    ''' Created by Init and kept out of XML. prjSettObj supplies port, baud and the running device
    ''' number numDevices. netSettObj records the network chosen in JoinNetwork. RouteHash maps a
    ''' MakoID to the address text that SendRoute puts into a route line.
    ''' </summary>
    <XmlIgnore()> Public prjSettObj As Settings
    <XmlIgnore()> Public netSettObj As NetworkSettings
    <XmlIgnore()> Public RouteHash As Hashtable

    Public Const maxDevice As Integer = 199
    ''' <summary>
    ''' Milliseconds. It is the Time of each queued route line and the length of the Thread.Sleep
    ''' between a route line and its unicast in the direct-send methods.
    ''' </summary>
    Public Const routeappendwait As Integer = 100
    Private Const maxEvent As Integer = 52
    ''' <summary>
    ''' Upper bound for automatically numbered scene IDs in AddScene. IDs passed in explicitly are
    ''' not checked against it.
    ''' </summary>
    Public Const maxScene As Integer = 127
    ''' <summary>
    ''' Cap for automatic floor IDs in AddFloor. It is also the final count of several broadcasts.
    ''' </summary>
    Public Const maxFloor As Integer = 10
    ''' <summary>
    ''' Cap for automatic room IDs in AddRoom. It is also the cluster number that
    ''' RemoveThirdPartyDevice sends on.
    ''' </summary>
    Public Const maxRoom As Integer = 50

    ''' <summary>
    ''' Highest index of ChannelArr, so there are 15 channels with IDs 11 to 25. SendBroadCast also
    ''' matches cluster 14 through this constant.
    ''' </summary>
    Public Const maxChannel As Integer = 14
    Public Const maxSceneloads As Integer = 30
    ''' <summary>
    ''' Project model. Device.FloorID and Device.RoomID hold indexes into FloorList and RoomList,
    ''' not their IDs. DeleteRoom and DeleteFloor therefore flag entries inactive instead of
    ''' removing them, which keeps those stored indexes valid.
    ''' </summary>
    Public DeviceList As New List(Of Device)
    Public RoomList As New List(Of Room)
    Public FloorList As New List(Of Floor)
    Public SceneList As New List(Of Scene)
    ''' <summary>
    ''' Networks reported during a scan, added by AddPAN. JoinNetwork takes an index into this list.
    ''' Not serialized.
    ''' </summary>
    <XmlIgnore()> Public PanList As New List(Of PAN)
    ''' <summary>
    ''' Fifteen entries, indexes 0 to maxChannel, each created by Init. Until Init runs, every slot
    ''' is Nothing.
    ''' </summary>
    Private ChannelArr(maxChannel) As Channel
    ''' <summary>
    ''' The single serial link. WithEvents lets the Comm Handlers region forward its events.
    ''' </summary>
    <XmlIgnore()> Private WithEvents syscomm As Comm

    ''' <summary>
    ''' Re-raised from Comm events by the handlers below, so callers subscribe here rather than to
    ''' syscomm. RemoveCommand also raises QueProgress and QueFinished itself.
    ''' </summary>
    Public Event receivedQhandler As Comm.ReceiveQHandler
    Public Event QueHandler As Comm.QueSizeChangedHandler
    Public Event QueFinished As Comm.QueEmptyHandler
    Public Event QueProgress As Comm.ProgressMadeHandler
    Public Event SendError As Comm.SendErrorHandler

    Public Property Year() As String
        Get
            Return Me.strYear
        End Get
        Set(ByVal value As String)
            Me.strYear = value
        End Set
    End Property

    Public Property MonthStr() As String
        Get
            Return Me.strMonth
        End Get
        Set(ByVal value As String)
            Me.strMonth = value
        End Set
    End Property

    Public Property MonthInt() As Integer
        Get
            Return Me.intmonth
        End Get
        Set(ByVal value As Integer)
            Me.intmonth = value
        End Set
    End Property

    Public Property MonthDate() As String
        Get
            Return Me.strDate
        End Get
        Set(ByVal value As String)
            Me.strDate = value
        End Set
    End Property

    Public Property DayOfWeek() As String
        Get
            Return Me.strDayofWeek
        End Get
        Set(ByVal value As String)
            Me.strDayofWeek = value
        End Set
    End Property

    Public Property DayofWeekInt() As Integer
        Get
            Return Me.intdayofweek
        End Get
        Set(ByVal value As Integer)
            Me.intdayofweek = value
        End Set
    End Property

    Public Property Hour() As String
        Get
            Return Me.strHour
        End Get
        Set(ByVal value As String)
            Me.strHour = value
        End Set
    End Property

    Public Property Minute() As String
        Get
            Return Me.strMinute
        End Get
        Set(ByVal value As String)
            Me.strMinute = value
        End Set
    End Property


    Public Property Second() As String
        Get
            Return Me.strSecond
        End Get
        Set(ByVal value As String)
            Me.strSecond = value
        End Set
    End Property

    Public Property AMPM() As String
        Get
            Return Me.strAMPM
        End Get
        Set(ByVal value As String)
            Me.strAMPM = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through to Comm. Like the other properties that dereference syscomm, it throws
    ''' NullReferenceException before Init.
    ''' </summary>
    <XmlIgnore()> Public Property globalstr() As String
        Get
            Return Me.syscomm.globalstr
        End Get
        Set(ByVal value As String)
            Me.syscomm.globalstr = value
        End Set
    End Property


    <XmlIgnore()> Public ReadOnly Property port() As SerialPort
        Get
            Return Me.syscomm.serport
        End Get

    End Property

    <XmlIgnore()> Public Property Firmware() As String
        Get
            Return Me.strFirmware
        End Get
        Set(ByVal value As String)
            Me.strFirmware = value
        End Set
    End Property

    <XmlIgnore()> Public Property JalrelixGateway() As String
        Get
            Return Me.strGateway
        End Get
        Set(ByVal value As String)
            Me.strGateway = value
        End Set
    End Property

    <XmlIgnore()> Public Property MAC() As String
        Get
            Return Me.strMac
        End Get
        Set(ByVal value As String)
            Me.strMac = value
        End Set
    End Property

    ''' <summary>
    ''' Number of commands waiting in Comm's send queue.
    ''' </summary>
    <XmlIgnore()> Public ReadOnly Property SendCount() As Integer
        Get
            Return Me.syscomm.SendQ.Count
        End Get
    End Property

    ''' <summary>
    ''' Length of Comm's ack array, empty slots included. GetCommandWaiting and RemoveCommand scan
    ''' the same array.
    ''' </summary>
    <XmlIgnore()> Public ReadOnly Property AckArrCount() As Integer
        Get
            Return Me.syscomm.AckArray.Length
        End Get
    End Property

    ''' <summary>
    ''' Default property, so an instance indexed with (id, type) performs this lookup. Type 0
    ''' matches id against MakoID and any other type matches against EmberID. Returns the first
    ''' matching list index, or -1 when nothing matches or the list is empty. Nothing entries are
    ''' skipped.
    ''' </summary>
    Default Public ReadOnly Property getDeviceID(ByVal id As String, ByVal type As Integer) As Integer
        Get
            Dim tempid As Integer = -1
            Dim tempcount As Integer
            If type = 0 Then
                For tempcount = 0 To Me.DeviceList.Count - 1 Step 1
                    If Not DeviceList.Item(tempcount) Is Nothing Then
                        If DeviceList.Item(tempcount).MakoID = id Then
                            tempid = tempcount
                            Exit For
                        End If
                    End If
                Next
            Else
                For tempcount = 0 To Me.DeviceList.Count - 1 Step 1
                    If Not DeviceList.Item(tempcount) Is Nothing Then
                        If DeviceList.Item(tempcount).EmberID = id Then
                            tempid = tempcount
                            Exit For
                        End If
                    End If
                Next

            End If
            Return tempid
        End Get

    End Property



    ''' <summary>
    ''' Returns the index of the first scene whose ID equals id, or -1. It also leaves id in
    ''' strSearch.
    ''' </summary>
    Public ReadOnly Property getSceneID(ByVal id As String) As Integer
        Get
            Me.strSearch = id
            Dim tempid As Integer = -1
            Dim tempcount As Integer
            For tempcount = 0 To Me.SceneList.Count - 1 Step 1
                If Me.SceneList.Item(tempcount).ID = id Then
                    tempid = tempcount
                    Exit For
                End If
            Next
            Return tempid
        End Get

    End Property

    ''' <summary>
    ''' Maps a floor ID to its FloorList index, or -1 when absent. The loop has no early exit, so
    ''' with duplicate IDs the last match wins. The number is also stored in strSearch as text.
    ''' </summary>
    Public ReadOnly Property getFloorID(ByVal id As Integer) As Integer
        Get
            Me.strSearch = id

            Dim tempid As Integer = -1
            Dim tempcount As Integer
            For tempcount = 0 To Me.FloorList.Count - 1 Step 1
                If Me.FloorList.Item(tempcount).ID = id Then
                    tempid = tempcount
                End If
            Next
            Return tempid
        End Get

    End Property

    ''' <summary>
    ''' Room counterpart of getFloorID. It has the same last-match-wins scan and also stores the
    ''' number in strSearch.
    ''' </summary>
    Public ReadOnly Property getRoomID(ByVal id As Integer) As Integer
        Get
            Me.strSearch = id

            Dim tempid As Integer = -1
            Dim tempcount As Integer
            For tempcount = 0 To Me.RoomList.Count - 1 Step 1
                If Me.RoomList.Item(tempcount).ID = id Then
                    tempid = tempcount
                End If
            Next
            Return tempid
        End Get

    End Property

    ''' <summary>
    ''' Predicate form of a MakoID match: returns whether the Device's MakoID equals the text
    ''' currently held in strSearch.
    ''' </summary>
    Private Function makoIDSearch(ByVal d As Device) As Boolean
        If d.MakoID = Me.strSearch Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Indexed by ChannelArr position 0 to maxChannel, not by channel number, so index 0 is channel
    ''' 11. Other indexes throw IndexOutOfRangeException, and before Init the getter returns
    ''' Nothing.
    ''' </summary>
    Public Property Channel(ByVal id As Integer) As Channel
        Get
            Return Me.ChannelArr(id)
        End Get
        Set(ByVal value As Channel)
            Me.ChannelArr(id) = value
        End Set
    End Property

    ''' <summary>
    ''' AutoConnect, Connected and resetGlobal read and write Comm state directly. This class keeps
    ''' no copy of them.
    ''' </summary>
    <XmlIgnore()> Public Property AutoConnect() As Boolean
        Get
            Return Me.syscomm.AutoConnect
        End Get
        Set(ByVal value As Boolean)
            Me.syscomm.AutoConnect = value
        End Set
    End Property

    <XmlIgnore()> Public Property Connected() As Boolean
        Get
            Return (Me.syscomm.Connected)
        End Get
        Set(ByVal value As Boolean)
            Me.syscomm.Connected = value
        End Set
    End Property


    <XmlIgnore()> Public Property resetGlobal() As Boolean
        Get
            Return Me.syscomm.ResetStr
        End Get
        Set(ByVal value As Boolean)
            Me.syscomm.ResetStr = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes maxChannel, the highest valid Channel index. The channel count is one more than
    ''' this.
    ''' </summary>
    Public ReadOnly Property MaximumChannel() As Integer
        Get
            Return maxChannel
        End Get
    End Property


    <XmlIgnore()> Public Property BroadcastAckDelay() As Integer
        Get
            Return Me.intBroadcastTimeout
        End Get
        Set(ByVal value As Integer)
            Me.intBroadcastTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Becomes the Time of each Send queued by the unicast builders. Init sets it to 1000.
    ''' </summary>
    <XmlIgnore()> Public Property DeviceAckDelay() As Integer
        Get
            Return Me.TimeToWait
        End Get
        Set(ByVal value As Integer)
            Me.TimeToWait = value
        End Set
    End Property
    ''' <summary>
    ''' Sent as the two-byte body of broadcast cluster 14. Init sets it to 50.
    ''' </summary>
    <XmlIgnore()> Public Property RefreshDelay() As Integer
        Get
            Return Me.intReportInDelay
        End Get
        Set(ByVal value As Integer)
            Me.intReportInDelay = value
        End Set
    End Property

    ''' <summary>
    ''' Final count of the broadcasts for clusters 0, 14 and 29. Init sets it to 10.
    ''' </summary>
    <XmlIgnore()> Public Property ReportInHops() As Integer
        Get
            Return Me.intreportinhops
        End Get
        Set(ByVal value As Integer)
            Me.intreportinhops = value
        End Set
    End Property

    <XmlIgnore()> Public ReadOnly Property GetPortName() As String
        Get
            Return Me.syscomm.CommPort
        End Get
    End Property

    <XmlIgnore()> Public ReadOnly Property GetCommBaud() As String
        Get
            Return Me.syscomm.BaudRate
        End Get
    End Property


    ''' <summary>
    ''' Returns the Comm object through its IXModemConnection interface, or Nothing before Init.
    ''' </summary>
    Public ReadOnly Property IXModemConnection() As IXModemConnection
        Get
            Return syscomm
        End Get
    End Property

    ''' <summary>
    ''' Left empty so XML deserialization can create the object. Nothing that talks to the radio
    ''' exists until Init runs.
    ''' </summary>
    Public Sub New()


    End Sub

    ''' <summary>
    ''' Builds runtime state: timing defaults, a new Comm set to JetStream, fresh settings and route
    ''' table, 15 channels and three named scenes. Each call replaces syscomm and the settings and
    ''' appends three more scenes. On a deserialized project, the seeded scenes are therefore added
    ''' on top of the loaded ones.
    ''' </summary>
    Public Sub Init()
        Me.TimeToWait = 1000
        Me.intBroadcastTimeout = 1500
        Me.intReportInDelay = 50
        Me.intreportinhops = 10

        Me.syscomm = New Comm()
        Me.syscomm.SystemType = SystemTypes.JetStream

        Me.prjSettObj = New Settings()
        Me.netSettObj = New NetworkSettings
        Me.RouteHash = New Hashtable
        ' Channel IDs run from 11 at index 0 to 25 at index 14. EnergyScan and ActiveScan use the
        ' same index-plus-11 rule when they build masks.
        For count As Integer = 0 To Me.maxChannel
            Me.ChannelArr(count) = New Channel
            Me.ChannelArr(count).ChannelID = count + 11
        Next
        Me.initScenes()

    End Sub
    ''' <summary>
    ''' Reopens the port with the saved settings. It closes first so an open port can be
    ''' reconfigured, then sets baud, port name, no handshake, a one-byte receive threshold (skipped
    ''' under Mono) and RTS, opens the port and sends a connection test. Needs Init, because
    ''' prjSettObj and syscomm come from there.
    ''' </summary>
    Public Sub SystemConnect()
        Me.syscomm.ClosePort()
        Me.syscomm.BaudRate = Me.prjSettObj.CommBaud
        Me.syscomm.CommPort = Me.prjSettObj.Port
        Me.syscomm.serport.Handshake = Handshake.None
        If Not Comm.OnMono Then Me.syscomm.serport.ReceivedBytesThreshold = 1
        Me.syscomm.serport.RtsEnable = True
        Me.syscomm.OpenPort()
        Me.syscomm.TestConnection()
    End Sub
    Public Sub ClosePort()
        Me.syscomm.ClosePort()
    End Sub
    ''' <summary>
    ''' Adds three scenes with automatic IDs and then names them, because AddScene with namedevice
    ''' False leaves the name empty. On an empty SceneList maxSceneid is 0, so the IDs come out as
    ''' 1, 2 and 3.
    ''' </summary>
    Public Sub initScenes()
        Dim strid As Integer
        strid = Me.AddScene(False, -1)
        Me.SceneList.Item(strid).Name = "All On"

        strid = Me.AddScene(False, -1)
        Me.SceneList.Item(strid).Name = "Alarm Flash"

        strid = Me.AddScene(False, -1)
        Me.SceneList.Item(strid).Name = "Vacation"
    End Sub

    ''' <summary>
    ''' Starts a bootload for the device at list index deviceid. The beginBootloader 0 line names
    ''' the device by its EmberID in quotes, and then Comm starts the file transfer.
    ''' </summary>
    Public Sub BeginDeviceBootload(ByVal filename As String, ByVal deviceid As Integer)
        Me.syscomm.SendCmd("beginBootloader 0 " & Chr(34) & Me.DeviceList.Item(deviceid).EmberID & Chr(34) & vbCr)

        Me.syscomm.StartDeviceBootload(filename, Nothing, Nothing, Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' First half of a system update. Sends beginBootloader 1 with an empty quoted argument, blocks
    ''' the calling thread 300 ms before a bare carriage return, and keeps the file name.
    ''' BeginSystemBootload later sends the reply 1 and starts the transfer with that name.
    ''' </summary>
    Public Sub InitiateSystemBootload(ByVal filename As String)
        Me.syscomm.SendCmd("beginBootloader 1 " & Chr(34) & Chr(34) & vbCr)
        Thread.Sleep(300)
        syscomm.SendCmd(vbCr)


        updatefilename = filename
    End Sub


    ''' <summary>
    ''' Uses the file name saved by InitiateSystemBootload. Without that earlier call the name is
    ''' Nothing.
    ''' </summary>
    Public Sub BeginSystemBootload()
        Me.syscomm.SendCmd("1 " & vbCr)
        Me.syscomm.StartSystemBootload(Me.updatefilename, Nothing, Nothing, Nothing, Nothing)
    End Sub

    Public Sub StopBootload()
        Me.syscomm.StopTransfer()
    End Sub


#Region "Comm Handlers"
    ''' <summary>
    ''' Each handler forwards one Comm event unchanged, so consumers of this class never need a
    ''' reference to Comm.
    ''' </summary>
    Private Sub receiveqdata(ByVal str As String) Handles syscomm.receivedQhandler
        RaiseEvent receivedQhandler(str)
    End Sub
    Private Sub Qchange(ByVal count As Integer) Handles syscomm.QueChanged
        RaiseEvent QueHandler(count)
    End Sub
    Private Sub QProgressmade(ByVal count As Integer) Handles syscomm.ProgressMade
        RaiseEvent QueProgress(count)
    End Sub
    Private Sub QueDone() Handles syscomm.QueDone
        RaiseEvent QueFinished()
    End Sub
    Private Sub SendErrorhandler(ByVal deviceid As Integer, ByVal cluster As Integer) Handles syscomm.SendError
        RaiseEvent SendError(deviceid, cluster)
    End Sub


#End Region


#Region " Com Send Strings "

    ''' <summary>
    ''' Plain command lines end in a carriage return, the same terminator the payload builders below
    ''' add.
    ''' </summary>
    Public Sub GetVersionNum()
        Me.syscomm.SendCmd("getHardwareInfo" & vbCr)
    End Sub
    Public Sub GetNetworkInfo()
        Me.syscomm.SendCmd("getNetworkState" & vbCr)

    End Sub
    Public Sub KeepAlive()
        Me.syscomm.SendCmd("ping" + vbCr)
    End Sub
    ''' <summary>
    ''' Sends startScan type 0 with the channel mask split into two decimal numbers: bits 16 and up,
    ''' then the low 16 bits. With scanall the split is 2047 and 63488. Otherwise each ChannelArr
    ''' entry flagged ScanForEnergy sets bit index+11. With only channel 11 selected, the mask is
    ''' 2048, so 0 and 2048 go out.
    ''' </summary>
    Public Sub EnergyScan(ByVal scanall As Boolean)
        Dim tempid As Integer
        Dim sendmaskstr As Integer
        Dim maskm As Integer
        Dim masklsb As Integer
        If scanall = True Then
            'decimal mask for all 16 available channels (11 to 26)
            sendmaskstr = 134215680
            maskm = sendmaskstr >> 16
            masklsb = sendmaskstr And 65535
        Else
            sendmaskstr = 0
            For tempid = 0 To maxChannel Step 1
                If Me.ChannelArr(tempid).ScanForEnergy = True Then
                    sendmaskstr = sendmaskstr Or (1 << (tempid + 11))
                End If
            Next
            maskm = sendmaskstr >> 16
            masklsb = sendmaskstr And 65535
        End If

        Me.syscomm.SendCmd("startScan 0 " & maskm.ToString & " " & masklsb.ToString & " 4" & vbCr)

    End Sub

    ''' <summary>
    ''' Same mask building as EnergyScan, but it reads each channel's ScanForActive flag and uses
    ''' scan type 1.
    ''' </summary>
    Public Sub ActiveScan(ByVal scanall As Boolean)
        Dim tempid As Integer
        Dim sendmaskstr As Integer
        Dim maskm As Integer
        Dim masklsb As Integer

        If scanall = True Then
            sendmaskstr = 134215680
            maskm = sendmaskstr >> 16
            masklsb = sendmaskstr And 65535
        Else
            sendmaskstr = 0
            For tempid = 0 To maxChannel Step 1
                If Me.ChannelArr(tempid).ScanForActive = True Then
                    sendmaskstr = sendmaskstr Or (1 << (tempid + 11))
                End If
            Next
            maskm = sendmaskstr >> 16
            masklsb = sendmaskstr And 65535
        End If

        Me.syscomm.SendCmd("startScan 1 " & maskm.ToString & " " & masklsb.ToString & " 4" & vbCr)

    End Sub
    Public Sub StopScan()
        Me.syscomm.SendCmd("stopScan" & vbCr)
    End Sub
    ''' <summary>
    ''' panid is a PanList index, not a PAN ID. The extended PAN ID is right-padded with spaces to
    ''' at least eight characters. It is stored in netSettObj with the raw channel and PAN ID before
    ''' any conversion. The channel then has its first two characters replaced by 0x, the padded
    ''' text goes through StrToHex, and the radio power is sent in decimal.
    ''' </summary>
    Public Sub JoinNetwork(ByVal nodetype As Integer, ByVal panid As Integer, ByVal radioPwr As Integer, ByVal secure As Boolean)
        Dim tempid As String = Me.PanList.Item(panid).ID
        Dim templength As Integer
        Dim temp As String = Me.PanList.Item(panid).Channel
        Dim tempstring As String = Me.PanList.Item(panid).extPanID
        While tempstring.Length < 8
            tempstring = tempstring & " "
        End While
        Me.netSettObj.NetworkChannel = temp
        Me.netSettObj.PANID = tempid
        Me.netSettObj.extPANID = tempstring
        templength = temp.Length
        ' A channel string shorter than two characters makes Substring throw here.
        temp = "0x" & temp.Substring(2, templength - 2)
        tempstring = StrToHex(tempstring)
        Me.syscomm.SendCmd("joinNetwork " & temp & " " & tempid & " " & Chr(34) & tempstring & Chr(34) & " " & radioPwr.ToString & vbCr)

    End Sub

    ''' <summary>
    ''' Passes each argument through exactly as given. Unlike JoinNetwork, nothing is padded or
    ''' hex-converted, so the caller must supply the final text.
    ''' </summary>
    Public Sub CreateNetwork(ByVal panid As String, ByVal extpanid As String, ByVal radioPwr As Integer, ByVal radioChannel As String)
        Me.syscomm.SendCmd("formNetwork " & radioChannel & " " & panid & " " & Chr(34) & extpanid & Chr(34) & " " & radioPwr.ToString & vbCr)
    End Sub

    Public Sub LeaveNetwork()
        Me.syscomm.SendCmd("leave" & vbCr)
    End Sub
    ''' <summary>
    ''' permitJoining 0xFF opens the network to joining. EndDiscovery closes it again with 0x00.
    ''' </summary>
    Public Sub DiscoverSwitches()   'permit join 0xFF

        Me.syscomm.SendCmd("permitJoining 0xFF" & vbCr)

    End Sub

    ''' <summary>
    ''' Both broadcasts are sent before joining is closed. Cluster 0 also raises
    ''' prjSettObj.numDevices to the highest DeviceID when it is lower.
    ''' </summary>
    Public Sub EndDiscovery()
        Me.SendBroadCast(0)
        Me.SendBroadCast(41)
        Me.syscomm.SendCmd("permitJoining 0x00" & vbCr)
    End Sub

    ''' <summary>
    ''' Builds a sendBroadcast line: two flags (both 1 here), the cluster as 0x plus four hex
    ''' digits, the body in braces, its length in bytes, and a final count. Only clusters 0, 14, 29,
    ''' 38, 40 and 41 set these values. Any other cluster leaves all of them at 0 with an empty
    ''' body. The line goes straight to SendCmd.
    ''' </summary>
    Public Sub SendBroadCast(ByVal cluster As Integer)
        Dim bodyhex As String
        Dim counter As Integer
        Dim textvalue As Byte
        Dim tempcount As Integer
        Dim body As String = ""
        Dim zdoresponse As Integer
        Dim tempsend As Send
        Dim routereliability As Integer
        Dim bodylength As Integer
        Dim clusterstr As String

        Select Case cluster

            ' Body is a fixed four-byte prefix, the device number as two bytes, and four zero
            ' bytes, 10 bytes in all. A device number of 300 gives 01 and 2C. numDevices is first
            ' raised to MaxDeviceCount when it is not already higher.
            Case 0
                routereliability = 1
                zdoresponse = 1
                If Me.prjSettObj.numDevices > Me.MaxDeviceCount Then
                    tempcount = Me.prjSettObj.numDevices >> 8
                    textvalue = Me.prjSettObj.numDevices Mod 256
                Else
                    tempcount = Me.MaxDeviceCount >> 8
                    textvalue = Me.MaxDeviceCount Mod 256
                    Me.prjSettObj.numDevices = Me.MaxDeviceCount
                End If
                body = "43424442"
                bodyhex = Hex(tempcount)
                body = body & AddZeroes(bodyhex.ToString, 2)
                bodyhex = Hex(textvalue)
                body = body & AddZeroes(bodyhex.ToString, 2)
                body = body & "00000000"

                bodylength = body.Length / 2
                counter = Me.intreportinhops

            ' Matches cluster 14. The body is intReportInDelay as two bytes, so the default 50
            ' gives 0032 with a length of 2.
            Case maxChannel
                cluster = maxChannel
                routereliability = 1
                zdoresponse = 1
                tempcount = Me.intReportInDelay >> 8
                textvalue = Me.intReportInDelay Mod 256
                bodyhex = Hex(tempcount)
                body = body & AddZeroes(bodyhex.ToString, 2)
                bodyhex = Hex(textvalue)
                body = body & AddZeroes(bodyhex.ToString, 2)

                bodylength = body.Length / 2
                counter = Me.intreportinhops

            ' Cluster 29 sends two zero bytes. Clusters 38, 40 and 41 send no body and use
            ' maxFloor, 10, as the final count instead of the hop count.
            Case 29
                cluster = 29
                routereliability = 1
                zdoresponse = 1
                body = body & "00"
                body = body & "00"
                bodylength = body.Length / 2
                counter = Me.intreportinhops
            Case 38
                routereliability = 1
                zdoresponse = 1
                body = ""
                bodylength = 0
                counter = Me.maxFloor
            Case 40
                routereliability = 1
                zdoresponse = 1
                body = ""
                bodylength = 0
                counter = Me.maxFloor
            Case 41
                routereliability = 1
                zdoresponse = 1
                body = ""
                bodylength = 0
                counter = Me.maxFloor

        End Select


        ' Splits the cluster into a high and a low byte. 41 gives 00 and 29, so 0x0029; 516 gives
        ' 02 and 04, so 0x0204. The same split recurs in every builder below.
        tempcount = cluster >> 8
        textvalue = cluster Mod 256
        clusterstr = AddZeroes(Hex(tempcount), 2) & AddZeroes(Hex(textvalue), 2)
        clusterstr = "0x" & clusterstr

        tempsend = New Send
        tempsend.DeviceID = 0
        tempsend.Time = intBroadcastTimeout
        tempsend.Command = "sendBroadcast " & routereliability.ToString & " " & zdoresponse.ToString & " " & clusterstr & " {" & body & "} " & bodylength.ToString & " " & counter.ToString & vbCr
        tempsend.Type = 1
        tempsend.Cluster = cluster
        syscomm.SendCmd("sendBroadcast " & routereliability.ToString & " " & zdoresponse.ToString & " " & clusterstr & " {" & body & "} " & bodylength.ToString & " " & counter.ToString & vbCr)
    End Sub


    ''' <summary>
    ''' lowram True, the default, sends Announce 0. False sends Announce 1.
    ''' </summary>
    Public Sub Announce(Optional ByVal lowram As Boolean = True)
        If lowram = True Then
            Me.syscomm.SendCmd("Announce 0" & vbCr)
        Else
            Me.syscomm.SendCmd("Announce 1" & vbCr)
        End If

    End Sub

    ''' <summary>
    ''' Sends printroute 1 only. RouteHash is left as it is.
    ''' </summary>
    Public Sub ClearRoutes()
        Me.syscomm.SendCmd("printroute 1" & vbCr)
    End Sub

    ''' <summary>
    ''' Drops the stored route for one MakoID, so later sends to that device go without a route
    ''' line. Unknown IDs are ignored.
    ''' </summary>
    Public Sub ReleaseRoute(ByVal makoid As String)
        If Me.RouteHash.ContainsKey(makoid) Then
            Me.RouteHash.Remove(makoid)
        End If
    End Sub

    ''' <summary>
    ''' Returns the route line, App, the MakoID, the stored address and a carriage return, when
    ''' RouteHash has the MakoID. Otherwise it returns the text NULL. Every caller compares against
    ''' NULL before sending or queuing the route.
    ''' </summary>
    Private Function SendRoute(ByVal makoid As String) As String
        Dim sendstr As String
        If Me.RouteHash.ContainsKey(makoid) Then
            Dim addr As String = Me.RouteHash(makoid)
            sendstr = "App " & makoid & " " & addr & " " & vbCr

            Return sendstr
        End If
        sendstr = "NULL"
        Return sendstr
    End Function

    ''' <summary>
    ''' Replies on the given cluster with a two-byte status (0001 for success, 0000 otherwise)
    ''' followed by the device's DeviceID as two bytes. DeviceID 300 gives body 0001012C with length
    ''' 4. Sent immediately, with no route line. lbits is a Byte, so a negative DeviceID makes the
    ''' conversion throw.
    ''' </summary>
    Public Sub SendDeviceCapAck(ByVal devid As Integer, ByVal cluster As Integer, ByVal success As Boolean)
        Dim makoid As String = Me.DeviceList.Item(devid).MakoID
        Dim lbits As Byte
        Dim mbits As Integer
        Dim hexstring As String
        Dim body As String = ""
        Dim bodylength As Integer
        Dim tempsend As Send

        mbits = Me.DeviceList.Item(devid).DeviceID >> 8
        lbits = Me.DeviceList.Item(devid).DeviceID Mod 256

        body = ""
        If success = True Then
            body = "0001"
        Else
            body = "0000"
        End If
        hexstring = CStr(Hex(mbits))
        body = body & AddZeroes(hexstring.ToString, 2)

        hexstring = CStr(Hex(lbits))
        body = body & AddZeroes(hexstring.ToString, 2)

        bodylength = body.Length / 2
        tempsend = New Send
        tempsend.Time = Me.TimeToWait
        tempsend.Cluster = cluster
        tempsend.DeviceID = makoid

        tempsend.devicelistID = devid
        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits

        Me.syscomm.SendCmd("sendUnicast " & makoid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr)

    End Sub


    ''' <summary>
    ''' Queues a unicast of device data for the device at list index deviceID. Cluster 3 sends an
    ''' empty body, 5 the configuration block, 7 the name, and 9 and 11 the floor and room name. Any
    ''' other cluster also sends an empty body. resendremotes is carried on the queued Send.
    ''' </summary>
    Public Sub SendDevice(ByVal deviceID As Integer, ByVal cluster As Integer, Optional ByVal resendremotes As Boolean = False)
        Dim spaces As Integer
        Dim body As String = ""
        Dim tempid As String = Me.DeviceList.Item(deviceID).MakoID
        Dim bodylength As Integer
        Dim mbits As Integer
        Dim lbits As Integer
        Dim hexstr As String
        Dim tapratemask As Integer
        Dim tempsend As Send

        Select Case cluster
            Case 3

            Case 5

                'need to build up the body here         
                body = AddZeroes(Hex(Me.DeviceList.Item(deviceID).PresetLevel), 2)
                body = body & AddZeroes(Hex(Me.DeviceList.Item(deviceID).MinLevel), 2)
                tapratemask = Me.DeviceList.Item(deviceID).DimRate
                mbits = tapratemask >> 8
                lbits = tapratemask Mod 256
                hexstr = CStr(Hex(mbits))
                body = body & AddZeroes(hexstr.ToString, 2)

                hexstr = CStr(Hex(lbits))
                body = body & AddZeroes(hexstr.ToString, 2)


                tapratemask = Me.DeviceList.Item(deviceID).SoftRateOn
                mbits = tapratemask >> 8
                lbits = tapratemask Mod 256

                hexstr = CStr(Hex(mbits))
                body = body & AddZeroes(hexstr.ToString, 2)

                hexstr = CStr(Hex(lbits))
                body = body & AddZeroes(hexstr.ToString, 2)


                tapratemask = Me.DeviceList.Item(deviceID).SoftRateOff
                mbits = tapratemask >> 8
                lbits = tapratemask Mod 256

                hexstr = CStr(Hex(mbits))
                body = body & AddZeroes(hexstr.ToString, 2)

                hexstr = CStr(Hex(lbits))
                body = body & AddZeroes(hexstr.ToString, 2)

                tapratemask = Me.DeviceList.Item(deviceID).Timeout
                mbits = tapratemask >> 8
                lbits = tapratemask Mod 256
                hexstr = CStr(Hex(mbits))
                body = body & AddZeroes(hexstr.ToString, 2)

                hexstr = CStr(Hex(lbits))
                body = body & AddZeroes(hexstr.ToString, 2)


                ' Low byte of the flags word: 1 Dimmer, 2 SoftOn, 4 SoftOff, 8 DoubleTap, 16
                ' KeypadEmulation, 32 UseMinLvl, 64 SendThirdParty. The high byte is always 00. A
                ' dimmer with soft on and soft off and every other flag clear gives 0007.
                lbits = 0
                If Me.DeviceList.Item(deviceID).Dimmer = True Then
                    lbits = 1
                End If

                If Me.DeviceList.Item(deviceID).SoftOn = True Then
                    lbits = lbits + 2
                End If
                If Me.DeviceList.Item(deviceID).SoftOff = True Then
                    lbits = lbits + 4
                End If

                If Me.DeviceList.Item(deviceID).DoubleTap = True Then
                    lbits = lbits + 8
                End If

                If Me.DeviceList.Item(deviceID).KeypadEmulation = True Then
                    lbits = lbits + 16
                End If
                If Me.DeviceList.Item(deviceID).UseMinLvl = True Then
                    lbits = lbits + 32
                End If

                If Me.DeviceList.Item(deviceID).SendThirdParty = True Then
                    lbits = lbits + 64
                End If


                Dim tempbyte As Byte = CByte(lbits)
                mbits = 0
                lbits = tempbyte
                hexstr = CStr(Hex(mbits))
                body = body & AddZeroes(hexstr.ToString, 2)

                hexstr = CStr(Hex(lbits))
                body = body & AddZeroes(hexstr.ToString, 2)


                ' FloorID and RoomID are list indexes. The byte sent is the ID of that FloorList
                ' or RoomList entry, or 00 when the device has none (-1).
                If Me.DeviceList.Item(deviceID).FloorID < 0 Then
                    body = body & AddZeroes(Hex(0), 2)
                Else
                    body = body & AddZeroes(Hex(Me.FloorList.Item(Me.DeviceList.Item(deviceID).FloorID).ID), 2)
                End If

                If Me.DeviceList.Item(deviceID).RoomID < 0 Then
                    body = body & AddZeroes(Hex(0), 2)
                Else
                    body = body & AddZeroes(Hex(Me.RoomList.Item(Me.DeviceList.Item(deviceID).RoomID).ID), 2)
                End If

                body = body & AddZeroes(Hex(Me.DeviceList.Item(deviceID).LEDDayOn), 2)
                body = body & AddZeroes(Hex(Me.DeviceList.Item(deviceID).LEDDayOff), 2)

                body = body & AddZeroes(Hex(Me.DeviceList.Item(deviceID).LEDNightOn), 2)

                body = body & AddZeroes(Hex(Me.DeviceList.Item(deviceID).LEDNightOff), 2)

                body = body & AddZeroes(Hex(Me.DeviceList.Item(deviceID).BacklightOn), 2)

                body = body & AddZeroes(Hex(Me.DeviceList.Item(deviceID).BacklightOff), 2)

                mbits = Me.DeviceList.Item(deviceID).DeviceID >> 8

                lbits = Me.DeviceList.Item(deviceID).DeviceID Mod 256
                hexstr = CStr(Hex(mbits))
                body = body & AddZeroes(hexstr.ToString, 2)

                hexstr = CStr(Hex(lbits))
                body = body & AddZeroes(hexstr.ToString, 2)

                ' The number field uses the larger of numDevices and MaxDeviceCount, and raises
                ' numDevices to match.
                If Me.prjSettObj.numDevices > Me.MaxDeviceCount Then
                    mbits = Me.prjSettObj.numDevices >> 8
                    lbits = Me.prjSettObj.numDevices Mod 256
                Else
                    mbits = Me.MaxDeviceCount >> 8
                    lbits = Me.MaxDeviceCount Mod 256
                    Me.prjSettObj.numDevices = Me.MaxDeviceCount
                End If
                hexstr = CStr(Hex(mbits))
                body = body & AddZeroes(hexstr.ToString, 2)

                hexstr = CStr(Hex(lbits))
                body = body & AddZeroes(hexstr.ToString, 2)

            Case 7
                ' The name is cut or space-padded to exactly 32 characters before StrToHex.
                If (Me.DeviceList.Item(deviceID).Name.Length > 32) Then
                    body = Me.DeviceList.Item(deviceID).Name.Substring(0, 32)
                Else
                    body = Me.DeviceList.Item(deviceID).Name
                    spaces = 32 - body.Length
                    body = body & Space(spaces)
                End If
                body = StrToHex(body)


            Case 9
                ' With no floor, the body is 32 spaces. Otherwise it is the floor name cut or
                ' padded to 32, like the device name. Cluster 11 does the same with the room.
                If Me.DeviceList.Item(deviceID).FloorID < 0 Then
                    spaces = 32 - body.Length
                    body = body & Space(spaces)
                    body = StrToHex(body)
                Else

                    If (Me.FloorList.Item(Me.DeviceList.Item(deviceID).FloorID).Name.Length > 32) Then
                        body = Me.FloorList.Item(Me.DeviceList.Item(deviceID).FloorID).Name.Substring(0, 32)
                        body = StrToHex(body)
                    Else
                        body = Me.FloorList.Item(Me.DeviceList.Item(deviceID).FloorID).Name
                        spaces = 32 - body.Length
                        body = body & Space(spaces)
                        body = StrToHex(body)
                    End If
                End If

            Case 11
                If Me.DeviceList.Item(deviceID).RoomID < 0 Then
                    spaces = 32 - body.Length
                    body = body & Space(spaces)
                    body = StrToHex(body)
                Else
                    If (Me.RoomList.Item(Me.DeviceList.Item(deviceID).RoomID).Name.Length > 32) Then
                        body = Me.RoomList.Item(Me.DeviceList.Item(deviceID).RoomID).Name.Substring(0, 32)
                        body = StrToHex(body)
                    Else
                        body = Me.RoomList.Item(Me.DeviceList.Item(deviceID).RoomID).Name
                        spaces = 32 - body.Length
                        body = body & Space(spaces)
                        body = StrToHex(body)
                    End If
                End If


        End Select
        ' Queued rather than sent. Time is TimeToWait, and the Send carries the MakoID, list index
        ' and cluster alongside the command text.
        tempsend = New Send
        tempsend.Time = Me.TimeToWait
        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceID
        tempsend.ResendRemoteDevices = resendremotes

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        bodylength = body.Length / 2
        Dim routestr As String
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        ' When a route is stored, a Type 2 Send with Time routeappendwait is inserted first, so
        ' Comm receives the route line ahead of the unicast. Each queued builder below follows the
        ' same pattern.
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub

    ''' <summary>
    ''' Takes the Device object itself rather than a list index. Cluster 516 carries the
    ''' 32-character name, then the RemoteID of the first three buttons at two bytes each, 38 bytes
    ''' in all, so the device must have at least three buttons. Other clusters send an empty body.
    ''' The message is sent immediately, not queued.
    ''' </summary>
    Public Sub SendRemoteControl(ByVal device As Device, ByVal cluster As Integer)
        Dim body As String = ""
        Dim tempid As String = device.MakoID
        Dim spaces As Integer
        Dim bodylength As Integer
        Dim mbits As Integer
        Dim lbits As Integer
        Dim temphex As String

        Select Case cluster
            Case 516 'remote control 

                If (device.Name.Length > 32) Then
                    body = device.Name.Substring(0, 32)
                Else
                    body = device.Name
                    spaces = 32 - body.Length
                    body = body & Space(spaces)
                End If
                body = StrToHex(body)
                mbits = device.buttonList.Item(0).tap.RemoteID >> 8
                lbits = device.buttonList.Item(0).tap.RemoteID Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)


                mbits = device.buttonList.Item(1).tap.RemoteID >> 8
                lbits = device.buttonList.Item(1).tap.RemoteID Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                mbits = device.buttonList.Item(2).tap.RemoteID >> 8
                lbits = device.buttonList.Item(2).tap.RemoteID Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)

        End Select
        mbits = cluster >> 8

        lbits = cluster Mod 256


        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        bodylength = body.Length / 2
        Dim tempsend As Send
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        ' When a route exists, SendRoute is called again to fetch the line, the line is sent, and
        ' the calling thread sleeps routeappendwait (100 ms) before the unicast goes out.
        If routestr <> "NULL" Then
            Me.syscomm.SendCmd(Me.SendRoute(tempid))
            System.Threading.Thread.Sleep(routeappendwait)
        End If
        Me.syscomm.SendCmd("sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr)

    End Sub

    ''' <summary>
    ''' Cluster 524 body: a 01 byte, ContactType, MasterID as two bytes, then the name appended as
    ''' it stands without StrToHex, then InputID times 240 as two bytes. InputID 5 gives 1200, sent
    ''' as 04 and B0. Other clusters send an empty body.
    ''' </summary>
    Public Sub SendSensor(ByVal device As Sensor, ByVal cluster As Integer)

        Dim body As String = ""
        Dim tempid As String = device.MakoID

        Dim bodylength As Integer
        Dim mbits As Integer
        Dim lbits As Integer
        Dim temphex As String

        Select Case cluster
            Case 524
                temphex = CStr(Hex(1))
                body = AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(device.ContactType))
                body = body & AddZeroes(temphex.ToString(), 2)

                mbits = device.MasterID >> 8
                lbits = device.MasterID Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                body = body & device.Name

                ' InputID is scaled by four and then by sixty. The product must fit in two bytes,
                ' which holds for InputID up to 273.
                Dim tempsecs As Object = (device.InputID * 4) * 60
                Dim msb As Integer = tempsecs >> 8

                Dim lsb As Integer = tempsecs Mod 256

                temphex = CStr(Hex(msb))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lsb))
                body = body & AddZeroes(temphex.ToString(), 2)

        End Select
        mbits = cluster >> 8

        lbits = cluster Mod 256


        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        bodylength = body.Length / 2
        Dim tempsend As Send
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Me.syscomm.SendCmd(Me.SendRoute(tempid))
            System.Threading.Thread.Sleep(routeappendwait)
        End If
        Me.syscomm.SendCmd("sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr)

    End Sub

    ''' <summary>
    ''' What deviceid means depends on the cluster: for 22 and 26 it indexes the scene's loads list,
    ''' for 23 it indexes DeviceList. Each case queues its own unicast, with a route line first when
    ''' one is stored. Any other cluster sends nothing.
    ''' </summary>
    Public Sub SendScene(ByVal deviceid As Integer, ByVal sceneid As Integer, ByVal cluster As Integer)

        Dim body As String = ""

        Dim mbits As Integer
        Dim lbits As Integer
        Dim tempid As String = ""
        Dim temphex As String
        Dim bodylength As Integer
        Dim fadevalue As Integer
        Dim tempstr As String
        Select Case cluster
            ' Scene-load record, 28 bytes: the scene name cut or padded to 20 characters, then
            ' scene ID, load level, fade rate and delay at two bytes each. devicelistID is taken
            ' from the load's DeviceID.
            Case 22
                tempid = Me.SceneList.Item(sceneid).loads.Item(deviceid).makoID()
                If Me.SceneList.Item(sceneid).Name.Length > 20 Then
                    body = Me.SceneList.Item(sceneid).Name.Substring(0, 20)
                Else
                    body = Me.SceneList.Item(sceneid).Name
                    Dim spaces As Integer = 20 - body.Length
                    body = body & Space(spaces)
                End If
                body = StrToHex(body)

                mbits = Me.SceneList.Item(sceneid).ID >> 8
                lbits = Me.SceneList.Item(sceneid).ID Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                mbits = Me.SceneList.Item(sceneid).loads.Item(deviceid).Level >> 8
                lbits = Me.SceneList.Item(sceneid).loads.Item(deviceid).Level Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                fadevalue = Me.SceneList.Item(sceneid).loads.Item(deviceid).FadeRate

                mbits = fadevalue >> 8
                lbits = fadevalue Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                fadevalue = Me.SceneList.Item(sceneid).loads.Item(deviceid).Delay

                mbits = fadevalue >> 8
                lbits = fadevalue Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)



                Dim tempsend As New Send
                tempsend.Time = Me.TimeToWait
                tempsend.Cluster = cluster
                tempsend.DeviceID = tempid
                tempsend.devicelistID = Me.SceneList.Item(sceneid).loads.Item(deviceid).DeviceID
                mbits = cluster >> 8

                lbits = cluster Mod 256

                Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
                strclusterbits = "0x" & strclusterbits
                bodylength = body.Length / 2
                tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
                tempstr = Me.SendRoute(tempid)
                If tempstr <> "NULL" Then
                    Dim tempsend2 As Send
                    tempsend2 = New Send
                    tempsend2.Time = Me.routeappendwait
                    tempsend2.Type = 2
                    tempsend2.Command = tempstr
                    Me.syscomm.InsertCommand(tempsend2)
                End If
                Me.syscomm.InsertCommand(tempsend)

            ' The body is only the scene ID as two bytes, so ID 3 gives 0003.
            Case 23
                tempid = Me.DeviceList.Item(deviceid).MakoID()

                mbits = Me.SceneList.Item(sceneid).ID >> 8
                lbits = Me.SceneList.Item(sceneid).ID Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                Dim tempsend As New Send
                tempsend.Time = Me.TimeToWait
                tempsend.Cluster = cluster
                tempsend.DeviceID = tempid
                tempsend.devicelistID = deviceid

                mbits = cluster >> 8

                lbits = cluster Mod 256

                Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
                strclusterbits = "0x" & strclusterbits
                bodylength = body.Length / 2

                tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
                tempstr = Me.SendRoute(tempid)
                If tempstr <> "NULL" Then
                    Dim tempsend2 As Send
                    tempsend2 = New Send
                    tempsend2.Time = Me.routeappendwait
                    tempsend2.Type = 2
                    tempsend2.Command = tempstr
                    Me.syscomm.InsertCommand(tempsend2)
                End If
                Me.syscomm.InsertCommand(tempsend)
            ' Scene ID followed by the 20-character name, 22 bytes in all. The order is the
            ' reverse of cluster 22.
            Case 26
                tempid = Me.SceneList.Item(sceneid).loads.Item(deviceid).makoID()

                mbits = Me.SceneList.Item(sceneid).ID >> 8
                lbits = Me.SceneList.Item(sceneid).ID Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                Dim scenename As String
                If Me.SceneList.Item(sceneid).Name.Length > 20 Then
                    scenename = Me.SceneList.Item(sceneid).Name.Substring(0, 20)
                Else
                    scenename = Me.SceneList.Item(sceneid).Name
                    Dim spaces As Integer = 20 - scenename.Length
                    scenename = scenename & Space(spaces)
                End If
                body = body & StrToHex(scenename)

                bodylength = body.Length / 2

                Dim tempsend As New Send
                tempsend.Time = Me.TimeToWait
                tempsend.Cluster = cluster
                tempsend.DeviceID = tempid
                tempsend.devicelistID = Me.SceneList.Item(sceneid).loads.Item(deviceid).DeviceID

                mbits = cluster >> 8
                lbits = cluster Mod 256

                Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
                strclusterbits = "0x" & strclusterbits

                tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
                tempstr = Me.SendRoute(tempid)
                If tempstr <> "NULL" Then
                    Dim tempsend2 As Send
                    tempsend2 = New Send
                    tempsend2.Time = Me.routeappendwait
                    tempsend2.Type = 2
                    tempsend2.Command = tempstr
                    Me.syscomm.InsertCommand(tempsend2)
                End If
                Me.syscomm.InsertCommand(tempsend)

        End Select

    End Sub

    ''' <summary>
    ''' Queues one button's settings for the device at list index deviceID. buttonNum indexes
    ''' buttonList and is also sent in the body. Cluster 15 carries the action record, 43 the scene
    ''' activation mask and 46 the deactivation mask. Other clusters send an empty body.
    ''' </summary>
    Public Sub SendButton(ByVal deviceID As Integer, ByVal buttonNum As Integer, ByVal cluster As Integer)
        Dim body As String = ""
        Dim tempid As String = Me.DeviceList.Item(deviceID).MakoID
        Dim mbits As Integer
        Dim lbits As Integer
        Dim temphex As String
        Dim strSceneMask As String
        Select Case cluster
            Case 15

                ' One byte each for the button number and the tap, press-and-hold and double-tap
                ' actions. These are followed by whatever text GetTapParams and GetDoubleTapParams
                ' return, appended unchanged.
                body = AddZeroes(Hex(buttonNum), 2)
                body = body & AddZeroes(Hex(Me.DeviceList.Item(deviceID).buttonList.Item(buttonNum).tap.BtnAction), 2)
                body = body & AddZeroes(Hex(Me.DeviceList.Item(deviceID).buttonList.Item(buttonNum).pressandhold.BtnAction), 2)
                body = body & AddZeroes(Hex(Me.DeviceList.Item(deviceID).buttonList.Item(buttonNum).doubletap.BtnAction), 2)
                body = body & Me.DeviceList.Item(deviceID).buttonList.Item(buttonNum).GetTapParams
                body = body & Me.DeviceList.Item(deviceID).buttonList.Item(buttonNum).GetDoubleTapParams

            Case 43
                mbits = buttonNum >> 8

                lbits = buttonNum Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)
                strSceneMask = ""
                Dim i As Integer
                Dim j As Integer
                ' The mask array becomes a digit string, widened by AddZeroes to 128 characters
                ' and cut into sixteen groups of 8. Each pass emits group j+1 before group j, so
                ' the bytes go out in swapped pairs: 1, 0, 3, 2 and so on. ConvertByteToInt turns
                ' each group into one byte. The body is 2 + 16 = 18 bytes.
                For i = 0 To Me.DeviceList.Item(deviceID).buttonList.Item(buttonNum).SceneActMask.Length - 1
                    strSceneMask = strSceneMask & Me.DeviceList.Item(deviceID).buttonList.Item(buttonNum).SceneActMask(i).ToString()
                Next

                strSceneMask = AddZeroes(strSceneMask, 128)
                For i = 0 To 7
                    body = body & AddZeroes(Hex(ConvertByteToInt(strSceneMask.Substring((j + 1) * 8, 8))), 2)
                    body = body & AddZeroes(Hex(ConvertByteToInt(strSceneMask.Substring(j * 8, 8))), 2)
                    j = j + 2
                Next


            Case 46
                mbits = buttonNum >> 8

                lbits = buttonNum Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)
                strSceneMask = ""
                Dim i As Integer

                Dim j As Integer
                ' Same layout as cluster 43, built from the deactivation mask. There is no
                ' widening to 128 here, so the mask must already yield at least 128 digits or
                ' Substring throws.
                For i = 0 To Me.DeviceList.Item(deviceID).buttonList.Item(buttonNum).SceneDeActMask.Length - 1
                    strSceneMask = strSceneMask & Me.DeviceList.Item(deviceID).buttonList.Item(buttonNum).SceneDeActMask(i).ToString()
                Next

                For i = 0 To 7
                    body = body & AddZeroes(Hex(ConvertByteToInt(strSceneMask.Substring((j + 1) * 8, 8))), 2)
                    body = body & AddZeroes(Hex(ConvertByteToInt(strSceneMask.Substring(j * 8, 8))), 2)
                    j = j + 2

                Next


        End Select
        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceID

        mbits = cluster >> 8
        lbits = cluster Mod 256
        Dim bodylength As Integer = body.Length / 2

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub

    ''' <summary>
    ''' Queues cluster 267 with the zip code padded to 6 characters and the state to 2 (both through
    ''' StrToHex), the country as one byte, and a zero byte. The padded zip and state are written
    ''' back to the device's location. Longer values make Space throw on a negative count, so zip
    ''' may be at most 6 characters and state at most 2.
    ''' </summary>
    Public Sub SetLocation(ByVal deviceid As Integer)

        Dim body As String = ""
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(deviceid).MakoID
        Dim cluster As Integer = 267
        Dim spaces As Integer
        Dim mbits As Integer
        Dim lbits As Integer
        spaces = 6 - Me.DeviceList.Item(deviceid).location.Zip.Length

        Me.DeviceList.Item(deviceid).location.Zip = Me.DeviceList.Item(deviceid).location.Zip & Space(spaces)
        body = body & StrToHex(Me.DeviceList.Item(deviceid).location.Zip)

        spaces = 2 - Me.DeviceList.Item(deviceid).location.State.Length
        Me.DeviceList.Item(deviceid).location.State = Me.DeviceList.Item(deviceid).location.State & Space(spaces)

        body = body & StrToHex(Me.DeviceList.Item(deviceid).location.State)

        temphex = Hex(Me.DeviceList.Item(deviceid).location.Country)
        body = body & AddZeroes(temphex, 2)

        body = body & "00"

        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        Dim bodylength As Integer = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim tempstr As String = Me.SendRoute(tempid)
        If tempstr <> "NULL" Then
            Dim tempsend2 As Send
            tempsend2 = New Send
            tempsend2.Time = Me.routeappendwait
            tempsend2.Type = 2
            tempsend2.Command = tempstr
            Me.syscomm.InsertCommand(tempsend2)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub

    ''' <summary>
    ''' Bridge counterpart of SendDevice. Cluster 5 sends location and bridge settings. Clusters 7,
    ''' 9 and 11 send the device, floor and room name exactly as SendDevice does. Other clusters
    ''' send an empty body.
    ''' </summary>
    Public Sub SendThirdParty(ByVal deviceid As Integer, ByVal cluster As Integer)
        Dim body As String = ""
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(deviceid).MakoID
        Dim spaces As Integer
        Dim mbits As Integer
        Dim lbits As Integer


        Select Case cluster
            Case 5
                ' Latitude and longitude text through StrToHex, then a DST flag byte (01 or 00),
                ' the baud-rate code and a flags byte (1 TPCarriage, 2 SendThirdParty). After
                ' these come the time zone, floor and room ID (00 when none), DeviceID and the
                ' device number (two bytes each), and two zero bytes.
                body = body & StrToHex(Me.DeviceList.Item(deviceid).location.Latitude)
                body = body & StrToHex(Me.DeviceList.Item(deviceid).location.Longitude)

                If Me.DeviceList.Item(deviceid).location.UseDLSavings Then
                    body = body & "01"
                Else
                    body = body & "00"
                End If
                body = body & AddZeroes(Hex(Me.DeviceList.Item(deviceid).BaudRate), 2)


                lbits = 0
                If Me.DeviceList.Item(deviceid).TPCarriage = True Then
                    lbits = 1
                End If
                If Me.DeviceList.Item(deviceid).SendThirdParty = True Then
                    lbits = lbits + 2
                End If
                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)


                body = body & AddZeroes(Hex(Me.DeviceList.Item(deviceid).location.TimeZone), 2)

                If Me.DeviceList.Item(deviceid).FloorID < 0 Then
                    body = body & "00"
                Else
                    body = body & AddZeroes(Hex(Me.FloorList.Item(Me.DeviceList.Item(deviceid).FloorID).ID), 2)
                End If

                If Me.DeviceList.Item(deviceid).RoomID < 0 Then
                    body = body & "00"
                Else
                    body = body & AddZeroes(Hex(Me.RoomList.Item(Me.DeviceList.Item(deviceid).RoomID).ID), 2)
                End If

                mbits = Me.DeviceList.Item(deviceid).DeviceID >> 8
                lbits = Me.DeviceList.Item(deviceid).DeviceID Mod 256

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)


                If Me.prjSettObj.numDevices > Me.MaxDeviceCount Then
                    mbits = Me.prjSettObj.numDevices >> 8
                    lbits = Me.prjSettObj.numDevices Mod 256
                Else
                    mbits = Me.MaxDeviceCount >> 8
                    lbits = Me.MaxDeviceCount Mod 256
                    Me.prjSettObj.numDevices = Me.MaxDeviceCount
                End If

                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                body = body & "0000"

            Case 7
                If (Me.DeviceList.Item(deviceid).Name.Length > 32) Then
                    body = Me.DeviceList.Item(deviceid).Name.Substring(0, 32)
                Else
                    body = Me.DeviceList.Item(deviceid).Name
                    spaces = 32 - body.Length
                    body = body & Space(spaces)
                End If
                body = StrToHex(body)
            Case 9

                If Me.DeviceList.Item(deviceid).FloorID < 0 Then
                    spaces = 32 - body.Length
                    body = body & Space(spaces)
                    body = StrToHex(body)
                Else
                    If (Me.FloorList.Item(Me.DeviceList.Item(deviceid).FloorID).Name.Length > 32) Then
                        body = Me.FloorList.Item(Me.DeviceList.Item(deviceid).FloorID).Name.Substring(0, 32)
                        body = StrToHex(body)
                    Else
                        body = Me.FloorList.Item(Me.DeviceList.Item(deviceid).FloorID).Name
                        spaces = 32 - body.Length
                        body = body & Space(spaces)
                        body = StrToHex(body)
                    End If
                End If


            Case 11
                If Me.DeviceList.Item(deviceid).RoomID < 0 Then
                    spaces = 32 - body.Length
                    body = body & Space(spaces)
                    body = StrToHex(body)
                Else
                    If (Me.RoomList.Item(Me.DeviceList.Item(deviceid).RoomID).Name.Length > 32) Then
                        body = Me.RoomList.Item(Me.DeviceList.Item(deviceid).RoomID).Name.Substring(0, 32)
                        body = StrToHex(body)
                    Else
                        body = Me.RoomList.Item(Me.DeviceList.Item(deviceid).RoomID).Name
                        spaces = 32 - body.Length
                        body = body & Space(spaces)
                        body = StrToHex(body)
                    End If
                End If


        End Select
        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait
        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceid
        mbits = cluster >> 8
        lbits = cluster Mod 256
        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        Dim bodylength As Integer = body.Length / 2

        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr

        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub
    ''' <summary>
    ''' Queues a clock set to a bridge. datestr is read by fixed positions as MM?DD?YYYY, the order
    ''' its callers pass (so dd holds the month and mm the day), and timestr as hh?mm?ss, so both
    ''' must keep that layout. Only the last two year digits are sent.
    ''' </summary>
    Public Sub SetTime(ByVal thirdpartydevid As Integer, ByVal timestr As String, ByVal datestr As String, ByVal dayofweek As Integer, ByVal pm As Boolean)
        Dim cluster As Integer = 257
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(thirdpartydevid).MakoID
        Dim temp As String
        Dim body As String = ""
        Dim mm As String
        Dim dd As String
        Dim sec As String
        Dim hr As Integer
        Dim mn As String
        Dim year As String
        Dim bodylength As Integer
        Dim mbits As Integer
        Dim lbits As Integer
        Dim tempstr As String
        Try
            dd = datestr.Substring(0, 2)
            mm = datestr.Substring(3, 2)
            year = datestr.Substring(8, 2)

            ' Shifts the weekday up by one, so 0 goes out as 1, the value DecodeTime reads as
            ' Sunday.
            dayofweek = dayofweek + 1

            ' hr is an Integer, so the two-digit text converts on assignment. Non-numeric text
            ' throws and ends in the Catch below.
            hr = timestr.Substring(0, 2)
            mn = timestr.Substring(3, 2)
            sec = timestr.Substring(6, 2)

            ' Converts 12-hour to 24-hour. With pm, hours 1 to 11 gain 12 and 12 stays 12. Without
            ' pm, 12 becomes 0, because the text 00 converts to 0. So 07:30:00 with pm gives hour
            ' 19.
            If pm = True And hr < 13 Then

                If hr < 12 Then
                    hr = hr + 12
                End If
            ElseIf pm = False And hr = 12 Then
                hr = "00"
            End If

            ' When the bridge's DST rules put the date in daylight saving, one hour is subtracted
            ' through a DateTime so that midnight wraps: hour 0 becomes 23. Only the hour is kept,
            ' so the step back to the previous day is dropped.
            If Me.IsDateInDST(CInt(dd), CInt(mm), thirdpartydevid) Then
                Dim tempdt As DateTime = DateTime.Now()
                Dim newDT As New DateTime(tempdt.Year, CInt(dd), CInt(mm))
                newDT = newDT.AddHours(hr)
                newDT = newDT.AddMinutes(mn)
                newDT = newDT.AddSeconds(sec)
                newDT = newDT.AddHours(-1)
                hr = newDT.Hour
            End If

            ' The body is 8 bytes: 00, seconds, minutes, hour, weekday, day, month, year. Each
            ' field is written as its decimal digits, so each byte reads as BCD (hour 14 goes out
            ' as 0x14), the form DecodeTime takes apart with BCDConv.
            temp = hr
            tempstr = ""
            tempstr = "00"
            tempstr = tempstr & AddZeroes(sec, 2)
            tempstr = tempstr & AddZeroes(mn, 2)
            tempstr = tempstr & AddZeroes(temp, 2)
            tempstr = tempstr & AddZeroes(dayofweek, 2)
            tempstr = tempstr & AddZeroes(mm, 2)
            tempstr = tempstr & AddZeroes(dd, 2)
            tempstr = tempstr & AddZeroes(year, 2)

            Dim tempsend As Send = New Send()
            tempsend.Time = Me.TimeToWait
            tempsend.Cluster = cluster
            tempsend.DeviceID = tempid
            tempsend.devicelistID = thirdpartydevid

            mbits = cluster >> 8
            lbits = cluster Mod 256
            Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
            strclusterbits = "0x" & strclusterbits
            bodylength = tempstr.Length / 2

            tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & tempstr & "} " & bodylength.ToString & " " & vbCr
            Dim tempstr2 As String = Me.SendRoute(tempid)
            If tempstr2 <> "NULL" Then
                Dim tempsend2 As Send
                tempsend2 = New Send
                tempsend2.Time = Me.routeappendwait
                tempsend2.Type = 2
                tempsend2.Command = tempstr2
                Me.syscomm.InsertCommand(tempsend2)
            End If
            Me.syscomm.InsertCommand(tempsend)
        Catch ex As Exception
            If GlobalData.DebugMode Then
                Try
                    GlobalData.displayMsgThread.Abort()
                Catch
                End Try
                GlobalData.msgboxtext = "An error occurred while attempting to set time: " + ex.Message
                GlobalData.displayMsgThread = New Thread(oThread2)
                GlobalData.displayMsgThread.Start()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Queues a request on cluster 258 with an empty body, written as a quoted empty string with
    ''' length 0 instead of braces.
    ''' </summary>
    Public Sub GetTime(ByVal thridpartydevid As Integer)
        Dim cluster As Integer = 258
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(thridpartydevid).MakoID

        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer
        mbits = cluster >> 8
        lbits = cluster Mod 256
        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = thridpartydevid

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " " & Chr(34) & body & Chr(34) & " " & body.Length.ToString & " " & vbCr

        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub

    ''' <summary>
    ''' Sends the sunrise and sunset table on cluster 259, but only when the location's astro values
    ''' have been calculated; otherwise nothing is queued. Rows 1 to 12 of arrSunriseTable are read,
    ''' column 1 for rise and column 2 for set, each in minutes after midnight.
    ''' </summary>
    Public Sub SetAstro(ByVal thirdpartydevid As Integer)
        Dim cluster As Integer = 259
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(thirdpartydevid).MakoID
        Dim time As Integer
        Dim hr As Integer
        Dim min As Integer
        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer
        Dim tempstr As String
        Dim timestr As String = ""
        Dim timestr2 As String = ""
        Dim i As Integer
        If Me.DeviceList.Item(thirdpartydevid).location.AstroCalculated Then
            For i = 1 To 12

                time = Me.DeviceList.Item(thirdpartydevid).location.arrSunriseTable(i, 1) 'rise
                ' Minutes become hhmm decimal digits: 390 gives 06 and 30, so 0630. The body is
                ' all twelve rise times followed by all twelve set times, 48 characters, so the
                ' length sent is 24.
                hr = time \ 60
                min = time Mod 60
                timestr = timestr & AddZeroes(hr, 2)
                timestr = timestr & AddZeroes(min, 2)

                time = Me.DeviceList.Item(thirdpartydevid).location.arrSunriseTable(i, 2) 'set
                hr = time \ 60
                min = time Mod 60
                timestr2 = timestr2 & AddZeroes(hr, 2)
                timestr2 = timestr2 & AddZeroes(min, 2)

            Next
            body = timestr
            body = body & timestr2

            Dim tempsend As Send = New Send
            tempsend.Time = Me.TimeToWait

            tempsend.Cluster = cluster
            tempsend.DeviceID = tempid
            tempsend.devicelistID = thirdpartydevid

            mbits = cluster >> 8

            lbits = cluster Mod 256

            Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
            strclusterbits = "0x" & strclusterbits
            Dim bodylength As Integer = body.Length / 2
            tempsend.Command = "s " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
            tempstr = Me.SendRoute(tempid)
            If tempstr <> "NULL" Then
                Dim tempsend2 As Send
                tempsend2 = New Send
                tempsend2.Time = Me.routeappendwait
                tempsend2.Type = 2
                tempsend2.Command = tempstr
                Me.syscomm.InsertCommand(tempsend2)
            End If
            Me.syscomm.InsertCommand(tempsend)

        End If
    End Sub

    ''' <summary>
    ''' Queues cluster 256 to the bridge at index thirdpartyid, describing the device at index
    ''' deviceid. The body is its DeviceID as two bytes, four characters of its MakoID starting at
    ''' position 2, and its EmberID as stored. The MakoID must be at least six characters long.
    ''' </summary>
    Public Sub AddThirdPartyBinding(ByVal deviceid As Integer, ByVal thirdpartyid As Integer)
        Dim cluster As Integer = 256
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(thirdpartyid).MakoID
        Dim mbits As Integer
        Dim lbits As Integer
        Dim body As String = ""
        Dim bodylength As Integer
        Dim tempstr As String
        mbits = Me.DeviceList.Item(deviceid).DeviceID >> 8

        lbits = Me.DeviceList.Item(deviceid).DeviceID Mod 256
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        body = body & Me.DeviceList.Item(deviceid).MakoID.Substring(2, 4)

        body = body & Me.DeviceList.Item(deviceid).EmberID

        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = thirdpartyid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        bodylength = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        tempstr = Me.SendRoute(tempid)
        If tempstr <> "NULL" Then
            Dim tempsend2 As Send
            tempsend2 = New Send
            tempsend2.Time = Me.routeappendwait
            tempsend2.Type = 2
            tempsend2.Command = tempstr
            Me.syscomm.InsertCommand(tempsend2)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub

    ''' <summary>
    ''' Same cluster and DeviceID as AddThirdPartyBinding, with FF bytes in place of the address
    ''' fields, 14 bytes in all.
    ''' </summary>
    Public Sub RemoveThirdParyBinding(ByVal deviceid As Integer, ByVal thirdpartyid As Integer)
        Dim cluster As Integer = 256
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(thirdpartyid).MakoID
        Dim mbits As Integer
        Dim lbits As Integer

        Dim body As String = ""
        mbits = Me.DeviceList.Item(deviceid).DeviceID >> 8

        lbits = Me.DeviceList.Item(deviceid).DeviceID Mod 256
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)
        body = body & "FFFF"

        body = body & "FFFF"

        body = body & "FFFFFFFFFFFFFFFF"

        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = thirdpartyid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        Dim bodylength As Integer = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim tempstr As String
        tempstr = Me.SendRoute(tempid)
        If tempstr <> "NULL" Then
            Dim tempsend2 As Send
            tempsend2 = New Send
            tempsend2.Time = Me.routeappendwait
            tempsend2.Type = 2
            tempsend2.Command = tempstr
            Me.syscomm.InsertCommand(tempsend2)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub
    ''' <summary>
    ''' Queues cluster 266 to the device at deviceid for the scene at index sceneid. The body holds
    ''' the scene ID (two bytes), a flags word (1 Active, 2 SendActivate, 4 SendDeactivate) and the
    ''' on and off string lengths capped at 20. Both strings follow, padded or cut to 20 characters
    ''' and passed through StrToHex.
    ''' </summary>
    Public Sub SetAsciiSettings(ByVal deviceid As Integer, ByVal sceneid As Integer)
        Dim cluster As Integer
        Dim temphex As String
        Dim spaces As Integer
        Dim tempid As String = Me.DeviceList.Item(deviceid).MakoID
        Dim scenein As Integer
        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer
        Dim bodylength As Integer
        Dim asciistr As String

        cluster = 266
        mbits = Me.SceneList.Item(sceneid).ID >> 8
        lbits = Me.SceneList.Item(sceneid).ID Mod 256

        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        lbits = 0
        If Me.SceneList.Item(sceneid).asciiinfo.Active = True Then
            lbits = 1
        End If

        If Me.SceneList.Item(sceneid).asciiinfo.SendActivate = True Then
            lbits = lbits + 2
        End If

        If Me.SceneList.Item(sceneid).asciiinfo.SendDeactivate = True Then
            lbits = lbits + 4
        End If

        mbits = 0
        lbits = CByte(lbits)
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)


        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        ' The length bytes give the real length up to 20, while the text fields are always 20
        ' wide. An on string of ON sends length 02 followed by ON and 18 spaces.
        If Me.SceneList.Item(sceneid).asciiinfo.AsciiOn.Length > 20 Then
            scenein = 20
        Else
            scenein = Me.SceneList.Item(sceneid).asciiinfo.AsciiOn.Length
        End If

        temphex = CStr(Hex(scenein))
        body = body & AddZeroes(temphex.ToString(), 2)


        If Me.SceneList.Item(sceneid).asciiinfo.AsciiOff.Length > 20 Then
            scenein = 20
        Else
            scenein = Me.SceneList.Item(sceneid).asciiinfo.AsciiOff.Length
        End If

        temphex = CStr(Hex(scenein))
        body = body & AddZeroes(temphex.ToString(), 2)
        If Me.SceneList.Item(sceneid).asciiinfo.AsciiOn.Length > 20 Then
            asciistr = Me.SceneList.Item(sceneid).asciiinfo.AsciiOn.Substring(0, 20)
        Else
            asciistr = Me.SceneList.Item(sceneid).asciiinfo.AsciiOn
            spaces = 20 - asciistr.Length
            asciistr = asciistr & Space(spaces)
        End If
        body = body & StrToHex(asciistr)

        If Me.SceneList.Item(sceneid).asciiinfo.AsciiOff.Length > 20 Then
            asciistr = Me.SceneList.Item(sceneid).asciiinfo.AsciiOff.Substring(0, 20)
        Else
            asciistr = Me.SceneList.Item(sceneid).asciiinfo.AsciiOff

            spaces = 20 - asciistr.Length
            asciistr = asciistr & Space(spaces)
        End If
        body = body & StrToHex(asciistr)


        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceid
        mbits = cluster >> 8

        lbits = cluster Mod 256
        bodylength = body.Length / 2

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim tempstr As String
        tempstr = Me.SendRoute(tempid)
        If tempstr <> "NULL" Then
            Dim tempsend2 As Send
            tempsend2 = New Send
            tempsend2.Time = Me.routeappendwait
            tempsend2.Type = 2
            tempsend2.Command = tempstr
            Me.syscomm.InsertCommand(tempsend2)
        End If
        Me.syscomm.InsertCommand(tempsend)

    End Sub
    ''' <summary>
    ''' Queues cluster 273 with four one-byte fields: begin nth Sunday, begin month, end nth Sunday
    ''' and end month. The bridge defaults set in AddDevice (2, 3, 1, 11) give 0203010B.
    ''' </summary>
    Public Sub SetDLSavings(ByVal deviceid As Integer)
        Dim cluster As Integer
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(deviceid).MakoID
        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer
        lbits = Me.DeviceList.Item(deviceid).DLSavingsBeginSunday
        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        lbits = Me.DeviceList.Item(deviceid).DLSavingsBeginMonth

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        lbits = Me.DeviceList.Item(deviceid).DLSavingsEndSunday
        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        lbits = Me.DeviceList.Item(deviceid).DLSavingsEndMonth

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)


        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait
        cluster = 273
        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        Dim bodylength As Integer = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim tempstr As String
        tempstr = Me.SendRoute(tempid)
        If tempstr <> "NULL" Then
            Dim tempsend2 As Send
            tempsend2 = New Send
            tempsend2.Time = Me.routeappendwait
            tempsend2.Type = 2
            tempsend2.Command = tempstr
            Me.syscomm.InsertCommand(tempsend2)
        End If
        Me.syscomm.InsertCommand(tempsend)

    End Sub
    ''' <summary>
    ''' Tells the device at deviceid about the bridge at thirdpartyid on cluster 49. The body is the
    ''' bridge's EmberID exactly as stored, so its length must be even hex text for the halved
    ''' length to count bytes.
    ''' </summary>
    Public Sub AddThirdPartyDevice(ByVal deviceid As Integer, ByVal thirdpartyid As Integer)
        Dim cluster As Integer
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(deviceid).MakoID
        Dim body As String = ""
        Dim bodylength As Integer
        Dim mbits As Integer
        Dim lbits As Integer

        cluster = 49
        body = Me.DeviceList.Item(thirdpartyid).EmberID

        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait
        Dim tempstr As String
        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceid
        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        bodylength = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        tempstr = Me.SendRoute(tempid)
        If tempstr <> "NULL" Then
            Dim tempsend2 As Send
            tempsend2 = New Send
            tempsend2.Time = Me.routeappendwait
            tempsend2.Type = 2
            tempsend2.Command = tempstr
            Me.syscomm.InsertCommand(tempsend2)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub
    ''' <summary>
    ''' Reverses AddThirdPartyDevice using an ID string from the caller. The cluster number comes
    ''' from the maxRoom constant, 50.
    ''' </summary>
    Public Sub RemoveThirdPartyDevice(ByVal deviceid As Integer, ByVal thirdpartyid As String)
        Dim cluster As Integer
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(deviceid).MakoID
        Dim body As String = ""
        Dim bodylength As Integer
        Dim mbits As Integer
        Dim lbits As Integer
        cluster = maxRoom
        body = thirdpartyid

        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait
        Dim tempstr As String
        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        bodylength = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr

        tempstr = Me.SendRoute(tempid)
        If tempstr <> "NULL" Then
            Dim tempsend2 As Send
            tempsend2 = New Send
            tempsend2.Time = Me.routeappendwait
            tempsend2.Type = 2
            tempsend2.Command = tempstr
            Me.syscomm.InsertCommand(tempsend2)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub
    ''' <summary>
    ''' Sent on cluster 32 to the device at remoteid, with the EmberID of the device at deviceid as
    ''' the body. deviceid and buttonid are stored on the Send as RemoteID and ButtonID.
    ''' </summary>
    Public Sub AddRemoteDevice(ByVal deviceid As Integer, ByVal remoteid As Integer, ByVal buttonid As Integer)
        Dim cluster As Integer
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(remoteid).MakoID
        Dim body As String = ""
        Dim bodylength As Integer
        Dim mbits As Integer
        Dim lbits As Integer
        cluster = 32
        body = Me.DeviceList.Item(deviceid).EmberID

        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait
        Dim tempstr As String
        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = remoteid
        tempsend.RemoteID = deviceid
        tempsend.ButtonID = buttonid
        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        bodylength = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr

        tempstr = Me.SendRoute(tempid)
        If tempstr <> "NULL" Then
            Dim tempsend2 As Send
            tempsend2 = New Send
            tempsend2.Time = Me.routeappendwait
            tempsend2.Type = 2
            tempsend2.Command = tempstr
            Me.syscomm.InsertCommand(tempsend2)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub
    ''' <summary>
    ''' Cluster 33 to the device at remoteid, with the given EmberID as the body.
    ''' </summary>
    Public Sub RemoveRemoteDevice(ByVal emberid As String, ByVal remoteid As Integer)
        Dim cluster As Integer
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(remoteid).MakoID
        Dim body As String = ""
        Dim bodylength As Integer
        Dim mbits As Integer
        Dim lbits As Integer
        cluster = 33
        body = emberid

        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait
        Dim tempstr As String
        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = remoteid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        bodylength = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        tempstr = Me.SendRoute(tempid)
        If tempstr <> "NULL" Then
            Dim tempsend2 As Send
            tempsend2 = New Send
            tempsend2.Time = Me.routeappendwait
            tempsend2.Type = 2
            tempsend2.Command = tempstr
            Me.syscomm.InsertCommand(tempsend2)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub

    ''' <summary>
    ''' Generic read request on any cluster, with an empty quoted body like GetTime.
    ''' </summary>
    Public Sub GetDevice(ByVal deviceid As Integer, ByVal cluster As Integer)
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(deviceid).MakoID

        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer
        mbits = cluster >> 8
        lbits = cluster Mod 256
        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceid

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits

        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " " & Chr(34) & body & Chr(34) & " " & body.Length.ToString & " " & vbCr

        Dim routestr As String
        routestr = SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub

    ''' <summary>
    ''' Sends nwk_address straight to SendCmd, with the device's EmberID in quotes and the fixed
    ''' arguments 0 1.
    ''' </summary>
    Public Sub GetShortAddress(ByVal deviceid)
        Dim body As String = ""
        Dim tempid As String


        tempid = Me.DeviceList.Item(deviceid).EmberID
        body = tempid
        Me.syscomm.SendCmd("nwk_address " & Chr(34) & body & Chr(34) & " " & "0 1 " & vbCr)


    End Sub

    ''' <summary>
    ''' Requests one button's data by sending the button number as two bytes on the caller's
    ''' cluster.
    ''' </summary>
    Public Sub GetButton(ByVal deviceid As Integer, ByVal button As Integer, ByVal cluster As Integer)
        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer
        Dim temphex As String
        mbits = button >> 8
        lbits = button Mod 256
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)
        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        Dim tempid As String = Me.DeviceList.Item(deviceid).MakoID
        Dim bodylength As Integer


        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        bodylength = body.Length / 2

        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim routestr As String
        routestr = SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub
    ''' <summary>
    ''' Cluster 35 request with the index as two bytes.
    ''' </summary>
    Public Sub GetRemoteDeviceTable(ByVal deviceid As Integer, ByVal index As Integer)
        Dim cluster As Integer = 35
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(deviceid).MakoID
        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer
        mbits = index >> 8
        lbits = index Mod 256

        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)


        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        Dim bodylength As Integer = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr

        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub

    ''' <summary>
    ''' Cluster 51 request with an empty body in braces and length 0.
    ''' </summary>
    Public Sub GetTPDeviceTable(ByVal deviceid As Integer)
        Dim cluster As Integer = 51
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(deviceid).MakoID
        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer
        mbits = cluster >> 8

        lbits = cluster Mod 256
        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceid
        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        Dim bodylength As Integer = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)

    End Sub

    ''' <summary>
    ''' Cluster 20 sends the ID of the scene at list index sceneID, while cluster 24 sends sceneID
    ''' itself as the number. Other clusters send an empty body. deviceID indexes DeviceList.
    ''' </summary>
    Public Sub GetScene(ByVal sceneID As Integer, ByVal deviceID As Integer, ByVal cluster As Integer)

        Dim temphex As String
        Dim body As String = ""


        Dim mbits As Integer
        Dim lbits As Integer
        Select Case cluster
            Case 20
                mbits = Me.SceneList.Item(sceneID).ID >> 8
                lbits = Me.SceneList.Item(sceneID).ID Mod 256
                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString, 2)
            Case 24
                mbits = sceneID >> 8
                lbits = sceneID Mod 256
                temphex = CStr(Hex(mbits))
                body = body & AddZeroes(temphex.ToString(), 2)

                temphex = CStr(Hex(lbits))
                body = body & AddZeroes(temphex.ToString(), 2)

        End Select
        Dim tempid As String = Me.DeviceList.Item(deviceID).MakoID


        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = deviceID

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        Dim bodylength As Integer = body.Length / 2

        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)

    End Sub


    ''' <summary>
    ''' Queues one event of the bridge's eventlist on cluster 262, 24 bytes in all. The body holds
    ''' the name (10 characters), a flags word, and OnceDate, the month mask and the day mask at two
    ''' bytes each. Then come minutes and hour (one byte each), the scene ID with mode bits, and the
    ''' event ID.
    ''' </summary>
    Public Sub SendEvent(ByVal thirdpartydevid As Integer, ByVal eventid As Integer)
        Dim cluster As Integer = 262
        Dim temphex As String
        Dim tempid As String

        Dim body As String = ""
        tempid = Me.DeviceList.Item(thirdpartydevid).MakoID
        Dim spaces As Integer
        Dim scenedec As Integer
        Dim hourdec As Integer
        Dim collection As Integer
        Dim uselights As Integer
        Dim onceaccdec As Integer
        Dim Mask As Integer
        Dim mbits As Integer
        Dim lbits As Integer
        Dim bodylength As Integer
        If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Name.Length > 10 Then
            body = Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Name.Substring(0, 10)
        Else
            body = Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Name
            spaces = 10 - body.Length
            body = body & Space(spaces)
        End If
        body = StrToHex(body)

        ' Flags: 1 when the event does not use astro time, 2 BeforeAstro, 4 SceneOn, 8 Once, 16
        ' Sunrise. The high byte is 00.
        uselights = 0
        If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).UseAstro = False Then
            uselights = 1
        End If

        If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).BeforeAstro = True Then
            uselights = uselights + 2
        End If

        If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).SceneOn = True Then
            uselights = uselights + 4
        End If

        If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Once = True Then
            uselights = uselights + 8
        End If
        If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Sunrise = True Then
            uselights = uselights + 16
        End If

        mbits = 0
        lbits = uselights
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)


        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        onceaccdec = Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).OnceDate

        mbits = onceaccdec >> 8

        lbits = onceaccdec Mod 256

        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        'months of year

        Mask = 0
        Dim count As Integer
        ' Months must hold at least twelve 0/1 characters, and the character at position k sets
        ' bit k. 100000000001 gives 1 + 2048 = 2049, sent as 0801. Days follows the same rule with
        ' seven characters.
        For count = 0 To 11
            If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Months.Substring(count, 1) = "1" Then
                Mask = Mask + (2 ^ count)
            End If
        Next


        mbits = Mask >> 8

        lbits = Mask Mod 256

        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)
        'days


        collection = 0
        For count = 0 To 6
            If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Days.Substring(count, 1) = "1" Then
                collection = collection + (2 ^ count)
            End If
        Next


        mbits = collection >> 8

        lbits = collection Mod 256

        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        ' Minutes and hour go through AddZeroes without Hex, so their decimal digits are read as
        ' one byte each: 45 minutes becomes the byte 0x45.
        body = body & AddZeroes(Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Minutes, 2)

        ' Astro events send Hour unchanged. Clock events convert to 24-hour: 12 AM becomes 0, 12
        ' PM stays 12, and other PM hours gain 12.
        If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).UseAstro = True Then
            hourdec = Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Hour
        Else
            If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).AM = True Then
                If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Hour = 12 Then
                    hourdec = 0
                Else
                    hourdec = Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Hour
                End If
            Else
                If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Hour = 12 Then
                    hourdec = 12
                Else
                    hourdec = Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).Hour + 12
                End If
            End If
        End If
        body = body & AddZeroes(hourdec, 2)

        scenedec = Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).SceneID
        mbits = scenedec >> 8

        lbits = scenedec Mod 256

        ' The mode goes into the high byte of the scene ID: 64 for day mode, otherwise 128 for
        ' night mode, and day mode wins if both are set. Scene 5 in night mode gives 80 and 05.
        If Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).ActivateDayMode Then
            mbits = mbits + 64
        ElseIf Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).ActivateNightMode Then
            mbits = mbits + 128
        End If

        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        scenedec = Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).ID
        mbits = scenedec >> 8

        lbits = scenedec Mod 256

        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)


        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait
        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = thirdpartydevid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        bodylength = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)

    End Sub

    ''' <summary>
    ''' Requests one event by its ID on cluster 260.
    ''' </summary>
    Public Sub GetEvent(ByVal thirdpartydevid As Integer, ByVal eventid As Integer)
        Dim cluster As Integer
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(thirdpartydevid).MakoID

        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer
        mbits = Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).ID >> 8

        lbits = Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).ID Mod 256
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)
        cluster = 260


        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait
        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = thirdpartydevid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits

        Dim bodylength As Integer = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub

    ''' <summary>
    ''' Cluster 268 request with an empty body.
    ''' </summary>
    Public Sub GetLocation(ByVal thirdpartydevid As Integer)
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(thirdpartydevid).MakoID

        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer

        mbits = 268 >> 8

        lbits = 268 Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits

        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = 268
        tempsend.DeviceID = tempid
        tempsend.devicelistID = thirdpartydevid

        Dim bodylength As Integer = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub
    ''' <summary>
    ''' Cluster 270 request with the start index as two bytes.
    ''' </summary>
    Public Sub GetAsciiSettings(ByVal thirdpartydevid As Integer, ByVal startindex As Integer)
        Dim cluster As Integer
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(thirdpartydevid).MakoID

        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer
        mbits = startindex >> 8

        lbits = startindex Mod 256
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        cluster = 270


        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait
        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = thirdpartydevid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits

        Dim bodylength As Integer = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub

    ''' <summary>
    ''' Cluster 274 request with an empty body.
    ''' </summary>
    Public Sub GetDLSavings(ByVal thirdpartydevid As Integer)
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(thirdpartydevid).MakoID

        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer

        mbits = 274 >> 8

        lbits = 274 Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits

        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait

        tempsend.Cluster = 274
        tempsend.DeviceID = tempid
        tempsend.devicelistID = thirdpartydevid


        Dim bodylength As Integer = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub
    ''' <summary>
    ''' Cluster 264 request with the start index as two bytes.
    ''' </summary>
    Public Sub GetAllEvents(ByVal thirdpartydevid As Integer, ByVal startindex As Integer)
        Dim cluster As Integer
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(thirdpartydevid).MakoID

        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer
        mbits = startindex >> 8

        lbits = startindex Mod 256

        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        cluster = 264


        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait
        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = thirdpartydevid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits

        Dim bodylength As Integer = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub

    ''' <summary>
    ''' Cluster 263 with the event's ID as two bytes.
    ''' </summary>
    Public Sub RemoveEvent(ByVal thirdpartydevid As Integer, ByVal eventid As Integer)
        Dim cluster As Integer
        Dim temphex As String
        Dim tempid As String = Me.DeviceList.Item(thirdpartydevid).MakoID

        Dim body As String = ""
        Dim mbits As Integer
        Dim lbits As Integer
        mbits = Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).ID >> 8

        lbits = Me.DeviceList.Item(thirdpartydevid).eventlist.Item(eventid).ID Mod 256
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)
        cluster = 263


        Dim tempsend As Send = New Send
        tempsend.Time = Me.TimeToWait
        tempsend.Cluster = cluster
        tempsend.DeviceID = tempid
        tempsend.devicelistID = thirdpartydevid

        mbits = cluster >> 8

        lbits = cluster Mod 256

        Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterbits = "0x" & strclusterbits
        Dim bodylength As Integer = body.Length / 2
        tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Dim routesend As New Send
            routesend.Time = routeappendwait
            routesend.Type = 2
            routesend.Command = routestr
            Me.syscomm.InsertCommand(routesend)
        End If
        Me.syscomm.InsertCommand(tempsend)
    End Sub

    ''' <summary>
    ''' Immediate control on cluster 2, using the 2 2 form instead of 1 1. The body is preset level
    ''' and soft rate at two bytes each, so level 100 and rate 2 give 00640002. A stored route is
    ''' sent first, followed by a 100 ms pause.
    ''' </summary>
    Public Sub ActivateDevice(ByVal deviceID As Integer, ByVal presetLevel As Integer, ByVal softRate As Integer)

        Dim body As String = ""
        Dim tempid As String = Me.DeviceList.Item(deviceID).MakoID
        Dim mbits As Integer
        Dim lbits As Integer
        Dim temphex As String
        Dim tempfloat As Integer

        tempfloat = presetLevel
        mbits = tempfloat >> 8
        lbits = tempfloat Mod 256
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)
        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)


        tempfloat = softRate
        mbits = tempfloat >> 8
        lbits = tempfloat Mod 256
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)
        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        tempfloat = 2
        mbits = tempfloat >> 8
        lbits = tempfloat Mod 256
        Dim strclusterid As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        strclusterid = "0x" & strclusterid   'ACTIVATE DEVICE --0X02

        Dim bodylength As Integer = body.Length / 2
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Me.syscomm.SendCmd(Me.SendRoute(tempid))
            System.Threading.Thread.Sleep(routeappendwait)

        End If

        Me.syscomm.SendCmd("sendUnicast " & tempid & " 2 2" & " " & strclusterid & " {" & body & "} " & bodylength.ToString & " " & vbCr)

    End Sub

    ''' <summary>
    ''' Cluster 15, with button and action written by AddZeroes without Hex, so each decimal number
    ''' is read as a byte: button 12 becomes 0x12. Sent immediately, after any route line and pause.
    ''' </summary>
    Public Sub VirtualButtonTap(ByVal deviceid As Integer, ByVal buttonid As Integer, ByVal action As Integer)
        Dim mbits As Integer
        Dim lbits As Integer
        Dim tempid As String
        Dim tempstr As String
        Dim bodylength As Integer
        Dim body As String = ""

        tempid = Me.DeviceList.Item(deviceid).MakoID

        body = AddZeroes(buttonid, 2)
        body = body & AddZeroes(action, 2)

        Dim temp As Integer = 15

        mbits = temp >> 8
        lbits = temp Mod 256

        Dim strclusterid As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)

        strclusterid = "0x" & strclusterid
        bodylength = body.Length / 2
        tempstr = Me.SendRoute(tempid)
        If tempstr <> "NULL" Then
            Me.syscomm.SendCmd(Me.SendRoute(tempid))
            System.Threading.Thread.Sleep(routeappendwait)

        End If

        Me.syscomm.SendCmd("sendUnicast " & tempid & " 2 2 " & strclusterid & " {" & body & "} " & bodylength.ToString & " " & vbCr)


    End Sub

    ''' <summary>
    ''' Same cluster 2 message as ActivateDevice, with the level fixed at 0000, so only the soft
    ''' rate varies.
    ''' </summary>
    Public Sub DeactivateDevice(ByVal deviceID As Integer, ByVal softRate As Integer)

        Dim body As String = ""
        Dim tempid As String = Me.DeviceList.Item(deviceID).MakoID
        Dim mbits As Integer
        Dim lbits As Integer
        Dim temphex As String
        Dim tempfloat As Integer


        body = "0000"


        tempfloat = softRate
        mbits = tempfloat >> 8
        lbits = tempfloat Mod 256
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)
        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        tempfloat = 2

        mbits = tempfloat >> 8
        lbits = tempfloat Mod 256

        Dim strclusterid As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)

        strclusterid = "0x" & strclusterid
        Dim bodylength As Integer = body.Length / 2
        Dim routestr As String
        routestr = Me.SendRoute(tempid)
        If routestr <> "NULL" Then
            Me.syscomm.SendCmd(Me.SendRoute(tempid))
            System.Threading.Thread.Sleep(routeappendwait)

        End If

        Me.syscomm.SendCmd("sendUnicast " & tempid & " 2 2 " & strclusterid & " {" & body & "} " & bodylength.ToString & " " & vbCr)

    End Sub
    ''' <summary>
    ''' Broadcasts the scene's ID on cluster 5, with flags 2 2 and final count maxFloor, 10; sceneID
    ''' is a list index. Exceptions from SendCmd are caught and dropped.
    ''' </summary>
    Public Sub ActivateScene(ByVal sceneID As Integer)
        Dim mbits As Integer
        Dim lbits As Integer
        Dim tempint As Integer
        Dim temphex As String
        Dim bodylength As Integer
        Dim body As String = ""

        mbits = Me.SceneList.Item(sceneID).ID >> 8

        lbits = Me.SceneList.Item(sceneID).ID Mod 256
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)
        Dim tempstr As String
        Dim temp As Integer = 5

        mbits = temp >> 8
        lbits = temp Mod 256

        Dim strclusterid As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        Dim routereliability As Integer = 2
        Dim zdoresponse As Integer = 2
        Dim counter As Integer = Me.maxFloor
        strclusterid = "0x" & strclusterid

        bodylength = body.Length / 2
        Try
            Me.syscomm.SendCmd("sendBroadcast " & routereliability.ToString & " " & zdoresponse.ToString & " " & strclusterid & " {" & body & "} " & bodylength.ToString & " " & counter.ToString & vbCr)

        Catch ex As Exception
            tempstr = ex.ToString
        End Try

    End Sub

    ''' <summary>
    ''' Sends the caller's text as is, without adding a carriage return. Exceptions are swallowed.
    ''' </summary>
    Public Sub SendMessage(ByVal strMessage As String)
        Try
            Me.syscomm.SendCmd(strMessage)
        Catch ex As Exception
            Dim tempstr As String
            tempstr = ex.ToString

        End Try

    End Sub

    ''' <summary>
    ''' Mirror of ActivateScene on cluster 6, with the count written as 10 directly.
    ''' </summary>
    Public Sub DeactivateScene(ByVal sceneID As Integer)
        Dim mbits As Integer
        Dim lbits As Integer

        Dim temphex As String
        Dim bodylength As Integer
        Dim body As String = ""

        mbits = Me.SceneList.Item(sceneID).ID >> 8

        lbits = Me.SceneList.Item(sceneID).ID Mod 256
        temphex = CStr(Hex(mbits))
        body = body & AddZeroes(temphex.ToString(), 2)

        temphex = CStr(Hex(lbits))
        body = body & AddZeroes(temphex.ToString(), 2)


        Dim temp As Integer = 6

        mbits = temp >> 8
        lbits = temp Mod 256

        Dim strclusterid As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
        Dim routereliability As Integer = 2
        Dim zdoresponse As Integer = 2
        Dim counter As Integer = 10
        strclusterid = "0x" & strclusterid

        bodylength = body.Length / 2

        Me.syscomm.SendCmd("sendBroadcast " & routereliability.ToString & " " & zdoresponse.ToString & " " & strclusterid & " {" & body & "} " & bodylength.ToString & " " & counter.ToString & vbCr)


    End Sub

    Public Sub GetSwitchVersion(ByVal deviceID As Integer)

    End Sub
    Public Sub GetInputs()

    End Sub

    Public Sub GetMacAdd()

    End Sub

    Public Sub GetSwitchChannel(ByVal deviceID As Integer)

    End Sub


#End Region

#Region "  End Comm - Public Calls"

    ''' <summary>
    ''' Disposes the Comm link.
    ''' </summary>
    Public Sub Dispose()
        Me.syscomm.Dispose()
    End Sub

    ''' <summary>
    ''' Searches Comm's ack array for the first non-empty Send whose Cluster and DeviceID (a MakoID)
    ''' both match. Returns it, or Nothing when none does.
    ''' </summary>
    Public Function GetCommandWaiting(ByVal id As String, ByVal cluster As Integer) As Send
        Dim count As Integer

        For count = 0 To syscomm.AckArray.Length - 1 Step 1
            If Not Me.syscomm.AckArray(count) Is Nothing AndAlso (Me.syscomm.AckArray(count).Cluster = cluster And Me.syscomm.AckArray(count).DeviceID = id) Then
                Return Me.syscomm.AckArray(count)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' With resend, the first match triggers ResendCommand on the whole array. Otherwise the
    ''' matching slot is cleared and progress is reported; if the send queue is empty, QueFinished
    ''' is raised and the send timer is turned off instead. Only the first match is handled in
    ''' either case.
    ''' </summary>
    Public Sub RemoveCommand(ByVal id As String, ByVal cluster As Integer, ByVal resend As Boolean)
        Dim count As Integer
        If resend Then
            For count = 0 To syscomm.AckArray.Length - 1 Step 1
                If Not Me.syscomm.AckArray(count) Is Nothing AndAlso (Me.syscomm.AckArray(count).Cluster = cluster And Me.syscomm.AckArray(count).DeviceID = id) Then
                    syscomm.ResendCommand(syscomm.AckArray, True)
                    Exit For
                End If
            Next
        Else
            For count = 0 To syscomm.AckArray.Length - 1 Step 1
                If Not Me.syscomm.AckArray(count) Is Nothing AndAlso (Me.syscomm.AckArray(count).Cluster = cluster And Me.syscomm.AckArray(count).DeviceID = id) Then
                    syscomm.AckArray(count) = Nothing
                    If syscomm.SendQ.Count > 0 Then
                        RaiseEvent QueProgress(syscomm.SendQ.Count)
                    Else
                        RaiseEvent QueFinished()
                        syscomm.SendTimerEnabled = False
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Records one scanned network, treating any join value above 0 as joining permitted.
    ''' Exceptions are shown only in debug mode.
    ''' </summary>
    Public Sub AddPAN(ByVal panid As String, ByVal join As Integer, ByVal channel As String)
        Try
            Dim pan As New PAN
            pan.ID = panid
            Dim permit As Boolean
            If join > 0 Then
                permit = True
            Else
                permit = False
            End If
            pan.permitJoin = permit
            pan.Channel = channel
            Me.PanList.Add(pan)

        Catch ex As Exception
            If GlobalData.DebugMode Then

                Try
                    GlobalData.displayMsgThread.Abort()
                Catch
                End Try
                GlobalData.msgboxtext = "An error occurred while attempting to add a pan: " + ex.Message
                GlobalData.displayMsgThread = New Thread(oThread2)
                GlobalData.displayMsgThread.Start()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Creates a device with defaults and returns its list index, or -1 on error. Its DeviceID is
    ''' one more than the larger of numDevices and the highest existing DeviceID, and numDevices is
    ''' first raised to that larger value. With IDs 3 and 7 and numDevices 5, the new ID is 8 and
    ''' numDevices becomes 7.
    ''' </summary>
    Public Function AddDevice(ByVal makoid As String, ByVal longid As String, ByVal type As Integer, ByVal dimmer As Boolean, ByVal version As String, ByVal captured As Boolean) As Integer
        Try
            Dim tempint As Integer
            Dim tempdevice As Device
            If Me.prjSettObj.numDevices > Me.MaxDeviceCount Then
                tempint = Me.prjSettObj.numDevices
            Else
                tempint = Me.MaxDeviceCount
                Me.prjSettObj.numDevices = tempint
            End If
            tempdevice = New Device
            tempdevice.DeviceID = tempint + 1
            tempdevice.Dimmer = dimmer
            tempdevice.SoftOn = dimmer
            tempdevice.SoftOff = dimmer
            tempdevice.UseMinLvl = False
            tempdevice.DimRate = 5
            tempdevice.SoftRateOn = 2
            tempdevice.SoftRateOff = 2
            tempdevice.PresetLevel = 100

            ' Types 0 to 3 get a numbered name, while types 4 to 8, 21, 42 and 43 get fixed names.
            ' Other types keep whatever name Device starts with.
            Select Case type
                Case 0
                    tempdevice.Name = "Device " & (tempint + 1)
                Case 1
                    tempdevice.Name = "Device " & (tempint + 1)
                Case 2
                    tempdevice.Name = "Device " & (tempint + 1)
                Case 3
                    tempdevice.Name = "Device " & (tempint + 1)
                Case 4
                    tempdevice.Name = "Device Relay"
                Case 5
                    tempdevice.Name = "Device Relay"
                Case 6
                    tempdevice.Name = "Lamp Module"
                Case 7
                    tempdevice.Name = "Appliance Module"
                Case 8
                    tempdevice.Name = "Table Top"
                Case 21
                    tempdevice.Name = "Thermostat"
                Case 42
                    tempdevice.Name = "RS232 Bridge"
                Case 43
                    tempdevice.Name = "Ethernet Bridge"
            End Select

            tempdevice.Type = type
            tempdevice.FloorID = -1
            tempdevice.RoomID = -1
            tempdevice.MinLevel = 0
            tempdevice.LEDDayOn = 100
            tempdevice.LEDNightOn = 50
            tempdevice.Active = True
            tempdevice.Timeout = 0
            tempdevice.Captured = True

            tempdevice.LEDDayOff = 1
            tempdevice.LEDNightOff = 1
            tempdevice.BacklightOn = 0
            tempdevice.BacklightOff = 0
            tempdevice.DoubleTap = False
            tempdevice.KeypadEmulation = False
            tempdevice.Firmware = version

            tempdevice.SignalStrength = -1
            ' Receives the current list count, which becomes this device's index when it is added
            ' below. At least one button must exist, because button 0 is filled next.
            tempdevice.CreateButtons(Me.DeviceList.Count)

            tempdevice.buttonList.Item(0).tap.BtnAction = 1
            tempdevice.buttonList.Item(0).tap.Toggle = False
            tempdevice.MakoID = makoid
            tempdevice.EmberID = longid

            tempdevice.buttonList.Item(0).tap.RemoteID = longid

            tempdevice.buttonList.Item(0).pressandhold.Load = True
            tempdevice.buttonList.Item(0).pressandhold.BtnAction = 2


            tempdevice.buttonList.Item(0).pressandhold.Toggle = False

            tempdevice.buttonList.Item(0).pressandhold.RemoteID = longid

            ' Types 42 and 43 get events, a location, baud code 8 and DST rules that run from the
            ' second Sunday of the third month to the first Sunday of the eleventh, as IsDateInDST
            ' reads them.
            If tempdevice.Type = 42 Or tempdevice.Type = 43 Then
                tempdevice.CreateEvents()
                tempdevice.SetLocation()
                tempdevice.BaudRate = 8
                tempdevice.DLSavingsBeginMonth = 3
                tempdevice.DLSavingsBeginSunday = 2
                tempdevice.DLSavingsEndMonth = 11
                tempdevice.DLSavingsEndSunday = 1
            End If

            Me.DeviceList.Add(tempdevice)
            Return Me.DeviceList.Count - 1

        Catch ex As Exception
            If GlobalData.DebugMode Then
                Try
                    GlobalData.displayMsgThread.Abort()
                Catch
                End Try
                GlobalData.msgboxtext = "An error occurred while attempting to add a device: " + ex.Message
                GlobalData.displayMsgThread = New Thread(oThread2)
                GlobalData.displayMsgThread.Start()
            End If
            Return (-1)
        End Try
    End Function

    ''' <summary>
    ''' Returns the highest DeviceID in the list, skipping Nothing entries. The result is 0 for an
    ''' empty list or when no ID is above 0, so it is an ID, not a count.
    ''' </summary>
    Public Function MaxDeviceCount() As Integer
        Dim tempint As Integer = 0
        Dim tempcount As Integer

        If DeviceList.Count = 0 Then
            Return tempint
        End If

        For tempcount = 0 To Me.DeviceList.Count - 1 Step 1

            If Not DeviceList.Item(tempcount) Is Nothing Then
                If Me.DeviceList.Item(tempcount).DeviceID > tempint Then
                    tempint = Me.DeviceList.Item(tempcount).DeviceID

                End If

            End If

        Next
        Return tempint

    End Function

    ''' <summary>
    ''' Highest room ID, or 0 when there are no rooms. AddRoom numbers new rooms from it.
    ''' </summary>
    Public Function MaxRoomCount() As Integer
        Dim tempint As Integer = 0
        Dim tempcount As Integer

        If RoomList.Count = 0 Then
            Return tempint
        End If


        For tempcount = 0 To Me.RoomList.Count - 1 Step 1

            If Me.RoomList.Item(tempcount).ID > tempint Then
                tempint = Me.RoomList.Item(tempcount).ID
            End If

        Next
        Return tempint

    End Function

    ''' <summary>
    ''' Highest floor ID, or 0 when there are no floors. AddFloor numbers new floors from it.
    ''' </summary>
    Public Function MaxFloorCount() As Integer
        Dim tempint As Integer = 0
        Dim tempcount As Integer

        If FloorList.Count = 0 Then
            Return tempint
        End If


        For tempcount = 0 To Me.FloorList.Count - 1 Step 1

            If Me.FloorList.Item(tempcount).ID > tempint Then
                tempint = Me.FloorList.Item(tempcount).ID
            End If

        Next
        Return tempint

    End Function

    ''' <summary>
    ''' Queues cluster 37 with an empty body to the device at deviceid.
    ''' </summary>
    Public Sub IdentifyDevice(ByVal deviceid As Integer)
        Try
            Dim cluster As Integer
            Dim temphex As String
            Dim tempid As String = Me.DeviceList.Item(deviceid).MakoID

            Dim body As String = ""
            Dim mbits As Integer
            Dim lbits As Integer
            cluster = 37
            Dim tempsend As Send = New Send
            tempsend.Time = Me.TimeToWait
            tempsend.Cluster = cluster
            tempsend.DeviceID = tempid
            tempsend.devicelistID = deviceid
            tempsend.ResendRemoteDevices = False

            mbits = cluster >> 8

            lbits = cluster Mod 256

            Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
            strclusterbits = "0x" & strclusterbits

            body = ""
            Dim bodylength As Integer = body.Length / 2
            tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
            Dim routestr As String
            routestr = Me.SendRoute(tempid)
            If routestr <> "NULL" Then
                Dim routesend As New Send
                routesend.Time = routeappendwait
                routesend.Type = 2
                routesend.Command = routestr
                Me.syscomm.InsertCommand(routesend)
            End If
            Me.syscomm.InsertCommand(tempsend)
        Catch ex As Exception
            If GlobalData.DebugMode Then

                Try
                    GlobalData.displayMsgThread.Abort()
                Catch
                End Try
                GlobalData.msgboxtext = "An error occurred while attempting to identify device: " + ex.Message
                GlobalData.displayMsgThread = New Thread(oThread2)
                GlobalData.displayMsgThread.Start()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Queues cluster 40 to the device and returns True once it is queued. The device stays in
    ''' DeviceList. Returns False after an exception.
    ''' </summary>
    Public Function DeleteDevice(ByVal deviceID As Integer) As Boolean
        Try
            Dim cluster As Integer
            Dim temphex As String
            Dim tempid As String = Me.DeviceList.Item(deviceID).MakoID

            Dim body As String = ""
            Dim mbits As Integer
            Dim lbits As Integer
            cluster = 40
            Dim tempsend As Send = New Send
            tempsend.Time = Me.TimeToWait
            tempsend.Cluster = cluster
            tempsend.DeviceID = tempid
            tempsend.devicelistID = deviceID
            tempsend.ResendRemoteDevices = False

            mbits = cluster >> 8

            lbits = cluster Mod 256

            Dim strclusterbits As String = AddZeroes(Hex(mbits), 2) & AddZeroes(Hex(lbits), 2)
            strclusterbits = "0x" & strclusterbits

            body = ""
            Dim bodylength As Integer = body.Length / 2
            tempsend.Command = "sendUnicast " & tempid & " 1 1 " & strclusterbits & " {" & body & "} " & bodylength.ToString & " " & vbCr
            Dim routestr As String
            routestr = Me.SendRoute(tempid)
            If routestr <> "NULL" Then
                Dim routesend As New Send
                routesend.Time = routeappendwait
                routesend.Type = 2
                routesend.Command = routestr
                Me.syscomm.InsertCommand(routesend)
            End If
            Me.syscomm.InsertCommand(tempsend)
            Return True
        Catch ex As Exception
            If GlobalData.DebugMode Then
                Try
                    GlobalData.displayMsgThread.Abort()
                Catch
                End Try
                GlobalData.msgboxtext = "An error occurred while attempting to delete device: " + ex.Message
                GlobalData.displayMsgThread = New Thread(oThread2)
                GlobalData.displayMsgThread.Start()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' With roomid above 0, the room is added under that ID with no cap or duplicate check.
    ''' Otherwise the next ID is the highest existing ID plus one, allowed while that highest ID is
    ''' below maxRoom, so 50 is the last automatic ID. Past that, a message is shown regardless of
    ''' debug mode and -1 is returned.
    ''' </summary>
    Public Function AddRoom(ByVal roomid As Integer, ByVal floor As Integer, ByVal name As String, Optional ByVal hash As Integer = 0) As Integer
        Try
            Dim tempint As Integer
            Dim temproom As Room
            tempint = Me.MaxRoomCount
            If roomid > 0 Then
                temproom = New Room
                temproom.ID = roomid
                temproom.Name = name
                temproom.FloorID = floor
                temproom.Hash = hash
                temproom.Active = True
                Me.RoomList.Add(temproom)
                Return Me.RoomList.Count - 1

            Else
                If tempint < maxRoom Then

                    temproom = New Room
                    temproom.ID = tempint + 1
                    temproom.Name = "Room " & tempint + 1
                    temproom.FloorID = floor
                    temproom.Active = True
                    Me.RoomList.Add(temproom)
                    Return Me.RoomList.Count - 1
                Else
                    Try
                        GlobalData.displayMsgThread.Abort()
                    Catch
                    End Try
                    GlobalData.msgboxtext = "The Room could not be added to the project. The maximum number of rooms has been reached. "
                    GlobalData.displayMsgThread = New Thread(oThread2)
                    GlobalData.displayMsgThread.Start()
                    Return -1
                End If
            End If

        Catch ex As Exception
            If GlobalData.DebugMode Then

                Try
                    GlobalData.displayMsgThread.Abort()
                Catch
                End Try
                GlobalData.msgboxtext = "An error occurred while attempting to add a room: " + ex.Message
                GlobalData.displayMsgThread = New Thread(oThread2)
                GlobalData.displayMsgThread.Start()
                Return (-1)
            End If
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' RoomID is a RoomList index, compared with each device's RoomID. Each device in the room is
    ''' moved to no room and its configuration is re-sent: types below 4 through SendDevice cluster
    ''' 5, types 42 and 43 through SendThirdParty cluster 5. The room is then marked inactive, not
    ''' removed.
    ''' </summary>
    Public Function DeleteRoom(ByVal RoomID As Integer) As Boolean
        Try
            Dim tempcount As Integer

            For tempcount = 0 To Me.DeviceList.Count - 1 Step 1
                If Not DeviceList.Item(tempcount) Is Nothing Then
                    If Me.DeviceList.Item(tempcount).RoomID = RoomID Then
                        Me.DeviceList.Item(tempcount).RoomID = -1
                        ' Also clears the room's floor link, which happens only when at least one
                        ' device was in the room.
                        Me.RoomList.Item(RoomID).FloorID = -1
                        If Me.DeviceList.Item(tempcount).Type < 4 Then
                            Me.SendDevice(tempcount, 5, False)
                        ElseIf Me.DeviceList.Item(tempcount).Type = 42 Or Me.DeviceList.Item(tempcount).Type = 43 Then
                            Me.SendThirdParty(tempcount, 5)
                        End If
                    End If
                End If

            Next
            Me.RoomList.Item(RoomID).Active = False
            Return True
        Catch ex As Exception
            If GlobalData.DebugMode Then
                Try
                    GlobalData.displayMsgThread.Abort()
                Catch
                End Try
                GlobalData.msgboxtext = "An error occurred while attempting to delete room: " + ex.Message
                GlobalData.displayMsgThread = New Thread(oThread2)
                GlobalData.displayMsgThread.Start()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as AddRoom for floors, capped at maxFloor, so 10 is the last automatic floor
    ''' ID.
    ''' </summary>
    Public Function AddFloor(ByVal id As Integer, ByVal name As String, Optional ByVal hash As Integer = 0) As Integer
        Try
            Dim tempint As Integer
            Dim tempfloor As Floor
            tempint = Me.MaxFloorCount
            If id > 0 Then
                tempfloor = New Floor
                tempfloor.ID = id
                tempfloor.Name = name
                tempfloor.Hash = hash
                tempfloor.Active = True
                Me.FloorList.Add(tempfloor)
                Return Me.FloorList.Count - 1

            Else
                If tempint < maxFloor Then

                    tempfloor = New Floor
                    tempfloor.ID = tempint + 1
                    tempfloor.Name = "Floor " & tempint + 1
                    tempfloor.Active = True
                    Me.FloorList.Add(tempfloor)
                    Return Me.FloorList.Count - 1
                Else
                    Try
                        GlobalData.displayMsgThread.Abort()
                    Catch
                    End Try
                    GlobalData.msgboxtext = "The Floor could not be added to the project. The maximum number of Floors has been reached. "
                    GlobalData.displayMsgThread = New Thread(oThread2)
                    GlobalData.displayMsgThread.Start()
                    Return -1
                End If
            End If
        Catch ex As Exception
            If GlobalData.DebugMode Then

                Try
                    GlobalData.displayMsgThread.Abort()
                Catch
                End Try
                GlobalData.msgboxtext = "An error occurred while attempting to add a Floor: " + ex.Message
                GlobalData.displayMsgThread = New Thread(oThread2)
                GlobalData.displayMsgThread.Start()
                Return (-1)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Like DeleteRoom, but for floors. Rooms on the floor also lose their FloorID, and the device
    ''' updates are queued before the floor is marked inactive.
    ''' </summary>
    Public Function DeleteFloor(ByVal FloorID As Integer) As Boolean
        Try
            Dim tempcount As Integer


            For tempcount = 0 To Me.DeviceList.Count - 1 Step 1
                If Not Me.DeviceList.Item(tempcount) Is Nothing AndAlso Me.DeviceList.Item(tempcount).FloorID = FloorID Then

                    DeviceList.Item(tempcount).FloorID = -1
                    If Me.DeviceList.Item(tempcount).Type < 4 Then
                        Me.SendDevice(tempcount, 5, False)
                    ElseIf Me.DeviceList.Item(tempcount).Type = 42 Or Me.DeviceList.Item(tempcount).Type = 43 Then
                        Me.SendThirdParty(tempcount, 5)
                    End If

                End If
            Next

            For tempcount = 0 To Me.RoomList.Count - 1 Step 1
                If Me.RoomList.Item(tempcount).FloorID = FloorID Then
                    RoomList.Item(tempcount).FloorID = -1
                End If
            Next

            Me.FloorList.Item(FloorID).Active = False
            Return True
        Catch ex As Exception
            If GlobalData.DebugMode Then
                Try
                    GlobalData.displayMsgThread.Abort()
                Catch
                End Try
                GlobalData.msgboxtext = "An error occurred while attempting to delete Floor: " + ex.Message
                GlobalData.displayMsgThread = New Thread(oThread2)
                GlobalData.displayMsgThread.Start()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True only when all 15 channels are flagged ScanForActive.
    ''' </summary>
    Public Function ScannedAll() As Boolean
        For count As Integer = 0 To maxChannel Step 1
            If Me.Channel(count).ScanForActive = False Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' A sceneid of 0 or more is used as given. -1 asks for the next ID after maxSceneid, allowed
    ''' while that ID is below maxScene, 127. namedevice chooses between the name Scene n and an
    ''' empty name. Returns the list index, or -1.
    ''' </summary>
    Public Function AddScene(ByVal namedevice As Boolean, ByVal sceneid As Integer)
        Try
            Dim tempscene As Scene

            Dim tempint As Integer
            tempint = Me.maxSceneid
            If sceneid > -1 Then
                tempscene = New Scene
                tempscene.ID = sceneid
                If namedevice Then
                    tempscene.Name = "Scene " & sceneid
                Else
                    tempscene.Name = ""
                End If

                tempscene.numLoads = 0
                tempscene.TPPort = 1
                Me.SceneList.Add(tempscene)
                Return Me.SceneList.Count - 1
            Else
                If tempint < maxScene Then
                    tempscene = New Scene
                    tempscene.ID = tempint + 1
                    If namedevice Then
                        tempscene.Name = "Scene " & tempint + 1
                    Else
                        tempscene.Name = ""
                    End If

                    tempscene.numLoads = 0
                    tempscene.TPPort = 1
                    Me.SceneList.Add(tempscene)
                    Return Me.SceneList.Count - 1
                Else
                    Try
                        GlobalData.displayMsgThread.Abort()
                    Catch
                    End Try
                    GlobalData.msgboxtext = "The Scene could not be added to the project. The maximum number of Scenes has been reached. "
                    GlobalData.displayMsgThread = New Thread(oThread2)
                    GlobalData.displayMsgThread.Start()
                    Return -1
                End If
            End If

        Catch ex As Exception
            If GlobalData.DebugMode Then
                Try
                    GlobalData.displayMsgThread.Abort()
                Catch
                End Try
                GlobalData.msgboxtext = "An error occurred while attempting to add a Scene: " + ex.Message
                GlobalData.displayMsgThread = New Thread(oThread2)
                GlobalData.displayMsgThread.Start()
                Return (-1)
            End If
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the largest scene ID, starting from 0, so an empty list or a list of only negative
    ''' IDs gives 0.
    ''' </summary>
    Public Function maxSceneid()
        Dim tempcount As Integer
        Dim templargest As Integer
        For tempcount = 0 To Me.SceneList.Count - 1 Step 1
            If templargest < Me.SceneList.Item(tempcount).ID Then
                templargest = Me.SceneList.Item(tempcount).ID
            End If

        Next
        Return templargest
    End Function

    ''' <summary>
    ''' Finds a load in the scene at list index sceneid, matching emberID when usingember is set and
    ''' DeviceID otherwise. Returns the load's index, or -1.
    ''' </summary>
    Public Function deviceInScene(ByVal devid As Integer, ByVal emberid As String, ByVal sceneid As Integer, ByVal usingember As Boolean) As Integer
        Dim i As Integer
        If usingember Then
            For i = 0 To Me.SceneList.Item(sceneid).loads.Count - 1
                If Not Me.SceneList.Item(sceneid).loads.Item(i) Is Nothing Then
                    If Me.SceneList.Item(sceneid).loads.Item(i).emberID = emberid Then
                        Return i
                    End If
                End If
            Next

        Else
            For i = 0 To Me.SceneList.Item(sceneid).loads.Count - 1
                If Not Me.SceneList.Item(sceneid).loads.Item(i) Is Nothing Then
                    If Me.SceneList.Item(sceneid).loads.Item(i).DeviceID = devid Then
                        Return i
                    End If
                End If
            Next

        End If
        Return -1
    End Function
#End Region


#Region "Utility Functions"

    ''' <summary>
    ''' Reads a reply laid out as SetTime builds it. Characters 1 to 7 hold seconds, minutes, hour,
    ''' weekday, day, month and two-digit year, and each is passed through BCDConv by character
    ''' code; character 0 is skipped. The results land in the fields behind the public date
    ''' properties.
    ''' </summary>
    Public Sub DecodeTime(ByVal strTime As String)
        Try
            strDayofWeek = ""
            strMonth = ""
            Dim sec As Integer
            Dim min As Integer
            Dim hr As Integer
            Dim wday As Integer
            Dim mday As Integer
            Dim mon As Integer
            Dim temp As Integer
            sec = BCDConv(Asc(strTime.Substring(1, 1)))
            min = BCDConv(Asc(strTime.Substring(2, 1)))
            hr = BCDConv(Asc(strTime.Substring(3, 1)))
            wday = BCDConv(Asc(strTime.Substring(4, 1)))
            mday = BCDConv(Asc(strTime.Substring(5, 1)))
            mon = BCDConv(Asc(strTime.Substring(6, 1)))
            temp = BCDConv(Asc(strTime.Substring(7, 1)))
            ' Only two year digits arrive, so the year is built by prefixing them with 20.
            strYear = "20" + AddZeroes(temp, 2)

            intmonth = mon
            ' A month outside 1 to 12 or a weekday outside 1 to 7 leaves its name empty, because
            ' both names were cleared at the start.
            Select Case mon
                Case 1
                    strMonth = "January"
                Case 2
                    strMonth = "February"
                Case 3
                    strMonth = "March"
                Case 4
                    strMonth = "April"
                Case 5
                    strMonth = "May"
                Case 6
                    strMonth = "June"
                Case 7
                    strMonth = "July"
                Case 8
                    strMonth = "August"
                Case 9
                    strMonth = "September"
                Case 10
                    strMonth = "October"
                Case 11
                    strMonth = "November"
                Case 12
                    strMonth = "December"
            End Select
            strDate = mday
            Select Case wday
                Case 1
                    strDayofWeek = "Sunday"
                Case 2
                    strDayofWeek = "Monday"
                Case 3
                    strDayofWeek = "Tuesday"
                Case 4
                    strDayofWeek = "Wednesday"
                Case 5
                    strDayofWeek = "Thursday"
                Case 6
                    strDayofWeek = "Friday"
                Case 7
                    strDayofWeek = "Saturday"
            End Select
            intdayofweek = wday

            ' Converts 24-hour to 12-hour: hour 15 becomes 3 PM, 0 becomes 12 AM, and 12 stays 12
            ' PM.
            If hr < 13 Then
                strHour = hr
            Else
                strHour = hr - 12
            End If
            If hr = 0 Then
                strHour = "12"
            End If
            If hr < 12 Then
                strAMPM = "AM"
            Else
                strAMPM = "PM"
            End If

            strMinute = AddZeroes(min, 2)
            strSecond = AddZeroes(sec, 2)
        Catch ex As Exception
            If GlobalData.DebugMode Then
                Try
                    GlobalData.displayMsgThread.Abort()
                Catch
                End Try
                GlobalData.msgboxtext = "An error occurred while attempting decodetime: " + ex.Message
                GlobalData.displayMsgThread = New Thread(oThread2)
                GlobalData.displayMsgThread.Start()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Decides daylight saving for a month and day of the current year from the bridge's rules, by
    ''' walking day by day from the 1st of the month to the target. It starts in DST when the month
    ''' is after the begin month and no later than the end month. The state switches off from the
    ''' end month's nth Sunday and on from the begin month's nth Sunday, and an nth of zero forces
    ''' it off. Returns False when the location does not use DST or an exception occurs.
    ''' </summary>
    Public Function IsDateInDST(ByVal month As Integer, ByVal day As Integer, ByVal thirdpartyid As Integer) As Boolean
        Dim bolresult As Boolean
        Dim bolCheck As Boolean
        Dim totaldays As Integer
        Dim floatdate As Double
        Dim startdate As DateTime
        Dim nth As Integer
        Dim datedatetime As DateTime
        Dim copydt As DateTime
        Dim i As Integer
        Try
            If Me.DeviceList.Item(thirdpartyid).location.UseDLSavings Then
                Select Case month
                    Case 1
                        totaldays = 31
                        datedatetime = New Date(DateTime.Now.Year, 1, 1)
                        floatdate = datedatetime.ToOADate
                    Case 2
                        ' February is taken as 28 days, so for the 29th the walk ends on the 28th
                        ' and returns that day's state.
                        totaldays = 28
                        datedatetime = New Date(DateTime.Now.Year, 2, 1)
                        floatdate = datedatetime.ToOADate
                    Case 3
                        totaldays = 31
                        datedatetime = New Date(DateTime.Now.Year, 3, 1)
                        floatdate = datedatetime.ToOADate
                    Case 4
                        totaldays = 30
                        datedatetime = New Date(DateTime.Now.Year, 4, 1)
                        floatdate = datedatetime.ToOADate
                    Case 5
                        totaldays = 31
                        datedatetime = New Date(DateTime.Now.Year, 5, 1)
                        floatdate = datedatetime.ToOADate
                    Case 6
                        totaldays = 30
                        datedatetime = New Date(DateTime.Now.Year, 6, 1)
                        floatdate = datedatetime.ToOADate
                    Case 7
                        totaldays = 31
                        datedatetime = New Date(DateTime.Now.Year, 7, 1)
                        floatdate = datedatetime.ToOADate
                    Case 8
                        totaldays = 31
                        datedatetime = New Date(DateTime.Now.Year, 8, 1)
                        floatdate = datedatetime.ToOADate
                    Case 9
                        totaldays = 30
                        datedatetime = New Date(DateTime.Now.Year, 9, 1)
                        floatdate = datedatetime.ToOADate
                    Case 10
                        totaldays = 31
                        datedatetime = New Date(DateTime.Now.Year, 10, 1)
                        floatdate = datedatetime.ToOADate
                    Case 11
                        totaldays = 30
                        datedatetime = New Date(DateTime.Now.Year, 11, 1)
                        floatdate = datedatetime.ToOADate
                    Case 12
                        totaldays = 31
                        datedatetime = New Date(DateTime.Now.Year, 12, 1)
                        floatdate = datedatetime.ToOADate
                End Select

                If Me.DeviceList.Item(thirdpartyid).location.UseDLSavings Then
                    If month > Me.DeviceList.Item(thirdpartyid).DLSavingsBeginMonth And month <= Me.DeviceList.Item(thirdpartyid).DLSavingsEndMonth Then
                        bolCheck = True
                    End If
                Else
                    bolCheck = False
                End If

                startdate = DateTime.FromOADate(floatdate)
                ' With the bridge defaults (begin on the second Sunday of month 3, end on the
                ' first Sunday of month 11), day 20 of month 3 starts outside DST and turns on at
                ' the second Sunday, so True. Day 10 of month 11 starts inside and turns off at
                ' the first Sunday, so False.
                For i = 1 To totaldays
                    copydt = startdate.AddDays(i - 1)
                    If bolCheck Then
                        nth = Me.DeviceList.Item(thirdpartyid).DLSavingsEndSunday
                        If nth = 0 Then
                            bolCheck = False
                        ElseIf startdate.Month = Me.DeviceList.Item(thirdpartyid).DLSavingsEndMonth And Me.IsNthOfMonth(nth, 0, copydt.Month, copydt.Year, copydt) Then
                            bolCheck = False
                        End If
                    ElseIf Me.DeviceList.Item(thirdpartyid).location.UseDLSavings Then
                        nth = Me.DeviceList.Item(thirdpartyid).DLSavingsBeginSunday
                        If nth = 0 Then
                            bolCheck = False
                        ElseIf startdate.Month = Me.DeviceList.Item(thirdpartyid).DLSavingsBeginMonth And Me.IsNthOfMonth(nth, 0, copydt.Month, copydt.Year, copydt) Then
                            bolCheck = True
                        End If
                    Else
                        bolCheck = False
                    End If

                    If copydt.Month = month And copydt.Day = day Then
                        Exit For
                    End If
                Next
                bolresult = bolCheck
            Else
                bolCheck = False
                bolresult = False
            End If
        Catch ex As Exception
            If GlobalData.DebugMode Then
                Try
                    GlobalData.displayMsgThread.Abort()
                Catch
                End Try
                GlobalData.msgboxtext = "An error occurred while attempting dateindst: " + ex.Message
                GlobalData.displayMsgThread = New Thread(oThread2)
                GlobalData.displayMsgThread.Start()
            End If
        End Try
        Return bolresult
    End Function

    ''' <summary>
    ''' Returns True when dt's day is on or after the nth occurrence of the given weekday (0 for
    ''' Sunday) in the month. The offset from the 1st to that weekday wraps into 0 to 6: if the 1st
    ''' is a Wednesday, Sunday is 4 days later, so the second Sunday is day 12. Returns False when
    ''' that day would pass the month's end or the weekday is out of range. Only dt.Day is compared,
    ''' so dt must lie in that month.
    ''' </summary>
    Public Function IsNthOfMonth(ByVal n As Integer, ByVal dayOfWeek As Integer, ByVal month As Integer, ByVal year As Integer, ByVal dt As DateTime)
        If dayOfWeek < 0 Or dayOfWeek > 6 Then
            Return False
        End If
        Dim firstday As New DateTime(year, month, 1)
        Dim nthday As Integer
        Dim offset As Integer = dayOfWeek - firstday.DayOfWeek
        If offset < 0 Then
            offset = 7 + offset
        End If
        nthday = (n - 1) * 7 + offset + 1
        If nthday > DateTime.DaysInMonth(year, month) Then
            Return False
        End If
        Dim nthdate As New DateTime(year, month, nthday)
        If dt.Day >= nthdate.Day Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads a 0/1 string with the first character as the lowest bit: 10100000 gives 1 + 4 = 5.
    ''' Shorter strings are first widened to eight characters by AddZeroes. Each character must be
    ''' numeric, because it is compared with the number 1.
    ''' </summary>
    Public Function ConvertByteToInt(ByVal bytestr As String) As Integer
        If bytestr.Length < 8 Then
            bytestr = AddZeroes(bytestr, 8)
        End If
        Dim result As Integer
        Dim i As Integer
        For i = 0 To bytestr.Length - 1
            If bytestr.Substring(i, 1) = 1 Then
                result = result + 2 ^ i
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Appends strData and a line break to the file, creating the file if needed (FileMode.Append),
    ''' and returns True. On any exception the stream is disposed and False is returned.
    ''' </summary>
    Public Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String, Optional ByVal ErrInfo As String = "") As Boolean
        Dim bAns As Boolean = False
        Dim objStream As FileStream = Nothing
        Try
            objStream = New FileStream(FullPath, FileMode.Append, FileAccess.Write)
            Dim objWriter As New StreamWriter(objStream)
            objWriter.WriteLine(strData)
            objWriter.Flush()
            objWriter.Close()
            objStream.Close()
            bAns = True
        Catch ex As Exception
            ErrInfo = ex.Message
            Try
                If objStream IsNot Nothing Then objStream.Dispose()
            Catch
            End Try
        End Try
        Return bAns
    End Function

    Private Sub GulfStreamCL_QueFinished() Handles Me.QueFinished

    End Sub

#End Region

End Class
