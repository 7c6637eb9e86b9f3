Imports Infragistics.Win.UltraWinTree
''' <summary>
''' The program's shared state: the open forms, the navigation state of the trees, the control
''' arrays, the mode flags and the registry-backed values that every module reads.
''' </summary>
Public Module GlobalData

#Region "Forms and objects"
    Public mainForm As MainFrm
    Public gulfstreamcl As JetStream_Lib.GulfStreamCL 'created by LoadRegSettings
    Public deviceForm As DeviceFrm
    Public tableTopForm As TableTopFrm
    Public remoraForm As RemoraFrm
    Public sceneForm As ScenesFrm
    Public eventForm As EventFrm
    Public xmodemform As XmodemFrm
    Public ProgressForm As ProgressFrm
    Public DeviceNameForm As DeviceNameFrm
    Public nodeRenameForm As TreeNameFrm
    Public addDeviceForm As AddDeviceFrm
    Public AvailableNetworksFrm As AvailableNetworks
    Public networkNameForm As NetworkNameFrm
    Public sensorform As SensorFrm
    Public remoteform As remoteFrm
    Public dialogform As DialogFrm
    Public deviceremotesform As DeviceRemotes
    Public LogForm As LogFrm
    Public aboutForm As AboutFrm
    Public xmodem As xmodem.XModem
#End Region

#Region "Navigation state"
    ' -1 means nothing is chosen.
    Public CurrentDevice As Integer = -1
    Public CurrentScene As Integer = -1
    Public CurrentRoom As Integer = -1
    Public CurrentFloor As Integer = -1
    Public CurrentNode As UltraTreeNode
    Public RootNode As UltraTreeNode
    Public CurrentForm As Form
    ' "ROOTVIEW", or the key of the shown tree node: "FLOORnn", "ROOMnn", "DEVICEnnn".
    Public pnlView As String = "ROOTVIEW"
    Public TVPoint As Point 'where the mouse last went down on a tree
    Public DisplayMode As Integer '0 devices, 1 scenes
    Public HorizontalThreshold As Integer
#End Region

#Region "Arrays"
    ' Indexed like gulfstreamcl.DeviceList; BuildControls fills every slot.
    Public arrDeviceControl(255) As DeviceCtrl
    Public arrKeypadControl(255) As KeypadCtrl
    Public arrSceneControl(255) As SceneCtrl
    Public arrFadeRateTable(31) As Integer
    Public arrErrorReport(255) As errorObj
    Public oErrObj As errorObj
    Public PreviousFiles(4) As String
    Public PreviousFilesCount As Integer
    Public FileOldEmberID(255) As String
#End Region

#Region "Files"
    Public CurrentFileName As String = ""
    Public updatefilename As String = ""
    Public neighbors As String = ""
#End Region

#Region "Mode flags"
    Public filetransfer As Boolean
    Public marlinxfer As Boolean
    Public ReportIn As Boolean
    Public DiscoveryMode As Boolean
    Public ActiveScan As Boolean
    Public EnergyScan As Boolean
    Public condomode As Boolean
    Public ReplaceMode As Boolean
    Public ReplaceDevice As Boolean
    Public DebugMode As Boolean = True
    Public AdvancedDebugMode As Boolean
    Public ErrorAlert As Boolean
    Public AnnounceThyself As Boolean
    Public AutoDownload As Boolean
    Public ExpandAll As Boolean
    Public UseDevicePreset As Boolean
    Public UseDeviceRate As Boolean
    Public displaymultipledevices As Boolean
    Public AppClosing As Boolean
    Public RouteError As Boolean
    Public USBDetected As Boolean
    Public buttoncapture As Boolean
    Public deviceupdatecapture As Boolean
    Public printkeepalive As Boolean
#End Region

#Region "Numbers"
    Public TreeViewWidth As Integer
    Public workOffline As Integer
    Public SceneLevelDefault As Integer
    Public SceneFadeDefault As Integer
    Public SceneDelayDefault As Integer
    Public CondoModeDevNum As Integer
    Public AliveCount As Integer
    Public usbcount As Integer
    Public intDone As Integer
    Public packetsent As Integer
    Public LatDegrees As Integer
    Public LatMinutes As Integer
    Public LonDegrees As Integer
    Public LonMinutes As Integer
#End Region

#Region "Delegates"
    Delegate Sub refreshDevTree()
    Delegate Sub refreshSceneTree()

    ' Set by the main form and the progress form; other threads call them with DynamicInvoke.
    Public DevTreeRef As System.Delegate
    Public SceneTreeRef As System.Delegate
    Public DiscoveryUpdate As System.Delegate
    Public MainProgUpdate As System.Delegate
    Public ProgUpdate As System.Delegate
    Public ProgClose As System.Delegate

    ''' <summary>
    ''' Sort comparison by ID, for the scene list. Nothing sorts before any scene.
    ''' </summary>
    Public Function CompareListID(ByVal scene1 As JetStream_Lib.Scene, ByVal scene2 As JetStream_Lib.Scene) As Integer
        If scene1 Is Nothing Then
            If scene2 Is Nothing Then Return 0
            Return -1
        ElseIf scene2 Is Nothing Then
            Return 1
        End If
        Return scene1.ID.CompareTo(scene2.ID)
    End Function
#End Region

    Public Enum DayOfWeek
        Sunday = 0
        Monday = 1
        Tuesday = 2
        Wednesday = 3
        Thursday = 4
        Friday = 5
        Saturday = 6
    End Enum

End Module
