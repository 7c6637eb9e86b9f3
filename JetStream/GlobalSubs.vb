' Keeps the program's startup preferences in the per-user registry store used by GetSetting and
' SaveSetting, and does several setup jobs: it fills the recent-files menu, fills the fade rate
' table, creates per-device control sets and adds floor and room nodes to the device tree.
' LoadRegSettings has to run first, because it creates the shared gulfstreamcl object that the
' settings, save and tree methods read. SaveRegSettings writes back every key that LoadRegSettings
' reads, under the same names, so values saved at exit become the next start's values.
' LoadPrevFiles shows the PreviousFiles entries that LoadRegSettings fills in. A floor node must
' be added before any room placed under it.
Imports JetStream_Lib.GlobalEnums
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinSchedule
Partial Module GlobalSubs

    Public refreshonly As Boolean
    Public reportinnow As Boolean
    ''' <summary>
    ''' An AutoResetEvent releases one waiting thread per Set and then resets itself.
    ''' </summary>
    Public reportinwaithandle As AutoResetEvent
    Public countdown As Boolean
    Public setupworkerdone As Boolean
    ''' <summary>
    ''' These workers are declared WithEvents so that handlers using Handles clauses bind to them
    ''' once an instance is assigned; no instance is created in this module.
    ''' </summary>
    Friend WithEvents WaitBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents RefreshSetupBGWorker As System.ComponentModel.BackgroundWorker
    Private wait As Integer
    Friend WithEvents ReportInBGWorker As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' LoadRegSettings creates this timer, and the WithEvents assignment wires up any
    ''' Handles-declared handlers.
    ''' </summary>
    Friend WithEvents timerDone As System.Windows.Forms.Timer


#Region "Registry Settings"

#Region "Load Registry Settings"
    Sub LoadRegSettings()

        ' The timer and the gulfstreamcl object are created outside the Try, so an exception from
        ' Init reaches the caller instead of the debug message box. A second call replaces the
        ' existing gulfstreamcl instance.
        timerDone = New System.Windows.Forms.Timer

        gulfstreamcl = New JetStream_Lib.GulfStreamCL
        gulfstreamcl.Init()

        Try

            ' GetSetting returns strings, and these are converted implicitly on assignment. If any
            ' read or conversion throws, the rest of the block is skipped and the later settings
            ' keep the values they had before.
            TreeViewWidth = GetSetting("Suite_JetStream", "Startup", "TreeViewWidth", 200)
            PreviousFilesCount = GetSetting("Suite_JetStream", "Startup", "PreviousFilesCount", 0)
            ' The loop runs from 0 to PreviousFilesCount inclusive, so a stored count of 3 reads
            ' four entries, PreviousFiles0 through PreviousFiles3. An entry that was never saved
            ' comes back as an empty string.
            For i As Integer = 0 To PreviousFilesCount
                PreviousFiles(i) = GetSetting("Suite_JetStream", "Startup", "PreviousFiles" & i, "")
            Next

            gulfstreamcl.prjSettObj.CommBaud = GetSetting("Suite_JetStream", "Startup", "BaudRate", "115200")
            gulfstreamcl.prjSettObj.Port = GetSetting("Suite_JetStream", "Startup", "CommPort", "COM7")
            gulfstreamcl.DeviceAckDelay = GetSetting("Suite_JetStream", "Startup", "DeviceAckDelay", 1500)
            gulfstreamcl.BroadcastAckDelay = GetSetting("Suite_JetStream", "Startup", "BroadcastAckDelay", 1500)
            gulfstreamcl.RefreshDelay = GetSetting("Suite_JetStream", "Startup", "RefreshDelay", 50)
            ' CBool parses the stored text, so "True" and numeric text such as "1" both give True
            ' and "0" gives False.
            ErrorAlert = CBool(GetSetting("Suite_JetStream", "Startup", "ErrorAlert", 1))
            ' The default is CInt(True), which is -1 in VB.
            workOffline = GetSetting("Suite_JetStream", "Startup", "DefaultNetwork", CInt(True))
            AnnounceThyself = CBool(GetSetting("Suite_JetStream", "Startup", "Announce", True))
            AutoDownload = CBool(GetSetting("Suite_JetStream", "Startup", "AutoDownload", True))
            gulfstreamcl.AutoConnect = CBool(GetSetting("Suite_JetStream", "Startup", "AutoConnect", True))
            gulfstreamcl.ReportInHops = GetSetting("Suite_JetStream", "Startup", "ReportInHops", 10)
            ExpandAll = CBool(GetSetting("Suite_JetStream", "Startup", "ExpandAll", True))
            UseDevicePreset = CBool(GetSetting("Suite_JetStream", "Startup", "UseDevicePreset", False))
            UseDeviceRate = CBool(GetSetting("Suite_JetStream", "Startup", "UseDeviceRate", False))

            SceneLevelDefault = GetSetting("Suite_JetStream", "Startup", "SceneLevelDefault", 100)
            SceneFadeDefault = GetSetting("Suite_JetStream", "Startup", "SceneFadeDefault", 2)
            SceneDelayDefault = GetSetting("Suite_JetStream", "Startup", "SceneDelayDefault", 0)
            displaymultipledevices = CBool(GetSetting("Suite_JetStream", "Startup", "displaymultipledevices", True))

        Catch ex As Exception
            ' Errors are shown only in DebugMode; otherwise a failed load passes without notice.
            If DebugMode Then
                MsgBox("An error occurred while trying to load reg settings: " & ex.ToString, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub
#End Region

#Region "Save Registry Settings"

    Sub SaveRegSettings()

        Dim strport As String
        Dim strbaud As String

        Try

            'Set the path in the registry
            SaveSetting("Suite_JetStream", "Startup", "TreeViewWidth", TreeViewWidth)
            SaveSetting("Suite_JetStream", "Startup", "PreviousFilesCount", PreviousFilesCount)
            ' The same inclusive range as in LoadRegSettings is used, so the loader finds exactly
            ' the keys written here.
            For i As Integer = 0 To PreviousFilesCount
                SaveSetting("Suite_JetStream", "Startup", "PreviousFiles" & i, PreviousFiles(i))
            Next
            SaveSetting("Suite_JetStream", "Startup", "DeviceAckDelay", gulfstreamcl.DeviceAckDelay)
            SaveSetting("Suite_JetStream", "Startup", "BroadcastAckDelay", gulfstreamcl.BroadcastAckDelay)
            SaveSetting("Suite_JetStream", "Startup", "RefreshDelay", gulfstreamcl.RefreshDelay)
            SaveSetting("Suite_JetStream", "Startup", "ErrorAlert", ErrorAlert)

            ' The live port name is saved only while connected. When disconnected, or if the query
            ' throws, "COM7" is saved instead, which overwrites whatever port LoadRegSettings
            ' read.
            Try
                If gulfstreamcl.Connected Then
                    strport = gulfstreamcl.GetPortName
                Else
                    strport = "COM7"
                End If
            Catch ex As Exception
                strport = "COM7"
            End Try

            ' The baud rate follows the same rule as the port: the connected value, or "115200"
            ' when disconnected or when the query fails.
            Try
                If gulfstreamcl.Connected Then
                    strbaud = gulfstreamcl.GetCommBaud
                Else
                    strbaud = "115200"
                End If
            Catch ex As Exception
                strbaud = "115200"
            End Try

            SaveSetting("Suite_JetStream", "Startup", "CommPort", strport)
            SaveSetting("Suite_JetStream", "Startup", "BaudRate", strbaud)

            SaveSetting("Suite_JetStream", "Startup", "DefaultNetwork", workOffline)
            ' Booleans are stored as the text "True" or "False", which CBool converts back on the
            ' next load.
            SaveSetting("Suite_JetStream", "Startup", "Announce", AnnounceThyself)
            SaveSetting("Suite_JetStream", "Startup", "AutoDownload", AutoDownload)
            SaveSetting("Suite_JetStream", "Startup", "AutoConnect", gulfstreamcl.AutoConnect)
            SaveSetting("Suite_JetStream", "Startup", "ReportInHops", gulfstreamcl.ReportInHops)
            SaveSetting("Suite_JetStream", "Startup", "ExpandAll", ExpandAll)
            SaveSetting("Suite_JetStream", "Startup", "UseDevicePreset", UseDevicePreset)
            SaveSetting("Suite_JetStream", "Startup", "UseDeviceRate", UseDeviceRate)

            SaveSetting("Suite_JetStream", "Startup", "SceneLevelDefault", SceneLevelDefault)
            SaveSetting("Suite_JetStream", "Startup", "SceneFadeDefault", SceneFadeDefault)
            SaveSetting("Suite_JetStream", "Startup", "SceneDelayDefault", SceneDelayDefault)
            SaveSetting("Suite_JetStream", "Startup", "displaymultipledevices", displaymultipledevices)

        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting save reg settings: " & ex.ToString, MsgBoxStyle.Critical)
            End If
        End Try

    End Sub
#End Region

#Region "Load Previous Files"
    Sub LoadPrevFiles()

        Dim temppath() As String
        Dim count As Integer

        ' Only indices 0 to 4 have menu items, so any entries past the fifth are ignored. Empty
        ' entries are skipped, which leaves their menu item in its current state. VB string
        ' comparison treats Nothing as equal to "", so Nothing is skipped as well.
        For fileloop As Integer = 0 To (PreviousFiles.Length - 1)
            If PreviousFiles(fileloop) <> "" Then
                Select Case fileloop
                    Case 0
                        ' Only the last backslash-separated segment is shown. For example,
                        ' "C:\Proj\home.jsp" splits into three parts, count is 2, and the item
                        ' reads "1. home.jsp".
                        temppath = PreviousFiles(fileloop).Split("\"c)
                        count = temppath.Length - 1
                        mainForm.previousfile1.Text = "1. " & temppath(count)
                        mainForm.previousfile1.Visible = True
                        mainForm.previousfile1.Enabled = True
                        ' The separator is shown only when the first slot holds a file.
                        mainForm.ToolStripSeparator8.Visible = True
                    Case 1
                        temppath = PreviousFiles(fileloop).Split("\"c)
                        count = temppath.Length - 1
                        mainForm.previousfile2.Text = "2. " & temppath(count)
                        mainForm.previousfile2.Visible = True
                        mainForm.previousfile2.Enabled = True
                    Case 2
                        temppath = PreviousFiles(fileloop).Split("\"c)
                        count = temppath.Length - 1
                        mainForm.previousfile3.Text = "3. " & temppath(count)
                        mainForm.previousfile3.Visible = True
                        mainForm.previousfile3.Enabled = True
                    Case 3
                        temppath = PreviousFiles(fileloop).Split("\"c)
                        count = temppath.Length - 1
                        mainForm.previousfile4.Text = "4. " & temppath(count)
                        mainForm.previousfile4.Visible = True
                        mainForm.previousfile4.Enabled = True
                    Case 4
                        temppath = PreviousFiles(fileloop).Split("\"c)
                        count = temppath.Length - 1
                        mainForm.previousfile5.Text = "5. " & temppath(count)
                        mainForm.previousfile5.Visible = True
                        mainForm.previousfile5.Enabled = True
                End Select
            End If
        Next
    End Sub
#End Region

#Region "Load Default Fade Rate Table"
    ''' <summary>
    ''' The table has 32 entries at indices 0 to 31. The values rise steadily: they increase by one
    ''' up to index 7, and the gaps then widen until index 31 reaches 800.
    ''' </summary>
    Sub LoadFadeRate()

        'IE: 32 table values

        arrFadeRateTable(0) = 0
        arrFadeRateTable(1) = 1
        arrFadeRateTable(2) = 2
        arrFadeRateTable(3) = 3
        arrFadeRateTable(4) = 4
        arrFadeRateTable(5) = 5
        arrFadeRateTable(6) = 6
        arrFadeRateTable(7) = 7
        arrFadeRateTable(8) = 9
        arrFadeRateTable(9) = 11
        arrFadeRateTable(10) = 13
        arrFadeRateTable(11) = 16
        arrFadeRateTable(12) = 19
        arrFadeRateTable(13) = 23
        arrFadeRateTable(14) = 28
        arrFadeRateTable(15) = 34
        arrFadeRateTable(16) = 41
        arrFadeRateTable(17) = 49
        arrFadeRateTable(18) = 60
        arrFadeRateTable(19) = 75
        arrFadeRateTable(20) = 90
        arrFadeRateTable(21) = 110
        arrFadeRateTable(22) = 140
        arrFadeRateTable(23) = 175
        arrFadeRateTable(24) = 210
        arrFadeRateTable(25) = 250
        arrFadeRateTable(26) = 300
        arrFadeRateTable(27) = 380
        arrFadeRateTable(28) = 450
        arrFadeRateTable(29) = 550
        arrFadeRateTable(30) = 675
        arrFadeRateTable(31) = 800
    End Sub
#End Region

#End Region


#Region "Build New Device Controls based on number of devices"


    Public Sub BuildControls(ByVal numdevices As Integer)
        ' The loop runs from 0 to numdevices inclusive, so numdevices = 4 creates five sets of
        ' device, keypad and scene controls. The arrays must have room for index numdevices.
        For cl As Integer = 0 To numdevices
            arrDeviceControl(cl) = New DeviceCtrl
            arrKeypadControl(cl) = New KeypadCtrl
            arrSceneControl(cl) = New SceneCtrl
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Adds a room node named from gulfstreamcl.RoomList(roomid), under its floor when floorid is
    ''' zero or more, or under RootNode when floorid is negative.
    ''' </summary>
    Sub AddRoomToTree(ByVal roomid As Integer, ByVal floorid As Integer)
        Dim availfloornode As UltraTreeNode
        Dim tempnode As UltraTreeNode

        If floorid >= 0 Then

            ' The floor is found by the same "FLOOR" key that AddFloorToTree builds, so
            ' AddFloorToTree must already have been called for this floorid.
            availfloornode = mainForm.DeviceTree.GetNodeByKey("FLOOR" & AddZeroes(floorid, 2))

            ' The node key uses the room id, not the floor id, so a room key stays the same
            ' whichever parent it sits under.
            tempnode = availfloornode.Nodes.Add("ROOM" & AddZeroes(roomid, 2), gulfstreamcl.RoomList(roomid).Name)
            tempnode.Override.NodeAppearance.Image = 19

            ' When the node is active it is painted with a vertical gradient from light blue to
            ' dark blue. The same styling is used for every room and floor node in this module.
            tempnode.Override.ActiveNodeAppearance.BackColor = Color.FromArgb(124, 128, 255)
            tempnode.Override.ActiveNodeAppearance.BackColor2 = Color.FromArgb(0, 0, 192)
            tempnode.Override.ActiveNodeAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical

            ' The parent floor is expanded so that the new room is visible at once.
            availfloornode.Expanded = True

        Else

            ' A negative floorid means the room belongs to no floor, so it is placed directly
            ' under the tree's root.
            tempnode = RootNode.Nodes.Add("ROOM" & AddZeroes(roomid, 2), gulfstreamcl.RoomList(roomid).Name)
            tempnode.Override.NodeAppearance.Image = 19

            tempnode.Override.ActiveNodeAppearance.BackColor = Color.FromArgb(124, 128, 255)
            tempnode.Override.ActiveNodeAppearance.BackColor2 = Color.FromArgb(0, 0, 192)
            tempnode.Override.ActiveNodeAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical

        End If

    End Sub

    Sub AddFloorToTree(ByVal floorid As Integer)
        Dim tempnode As UltraTreeNode

        ' Floor nodes always go under RootNode, keyed "FLOOR" plus the id, and are named from
        ' gulfstreamcl.FloorList(floorid). AddRoomToTree later looks up this key to nest rooms.
        tempnode = RootNode.Nodes.Add("FLOOR" & AddZeroes(floorid, 2), gulfstreamcl.FloorList(floorid).Name)
        tempnode.Override.NodeAppearance.Image = 19

        tempnode.Override.ActiveNodeAppearance.BackColor = Color.FromArgb(124, 128, 255)
        tempnode.Override.ActiveNodeAppearance.BackColor2 = Color.FromArgb(0, 0, 192)
        tempnode.Override.ActiveNodeAppearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical

    End Sub


End Module
