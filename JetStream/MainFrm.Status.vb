Imports Infragistics.Win.UltraWinTree
Imports System.Threading
''' <summary>
''' The rest of the main form: its construction, the menus, the start-up and the members that the
''' modules call to update the trees, the status bar and the discovery display.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents previousfile1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents previousfile2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents previousfile3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents previousfile4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents previousfile5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NetworkConfigurationToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CreateReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DefaultSwitchesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateDeviceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SendFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectionToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoConnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DisconnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PortsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UpdateFirmwareToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EleganceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LiteJetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StarLiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ErrorReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WwwjalrelixcomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private queuePeak As Integer

    Delegate Sub CloseMe(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region " Start "

    ''' <summary>
    ''' Loads the saved settings into a new controller, builds the device panels, the file and
    ''' port menus and both trees, then connects to the gateway when Auto Connect is on.
    ''' </summary>
    Private Sub MainFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mainForm = Me
        LoadRegSettings()
        LoadFadeRate()
        BuildControls(arrDeviceControl.Length - 1)
        LoadPrevFiles()
        DevTreeRef = New refreshDevTree(AddressOf devTreeUpdate)
        SceneTreeRef = New refreshSceneTree(AddressOf sceneTreeUpdate)
        DiscoveryUpdate = New Action(Of String, Boolean, Boolean, Boolean)(AddressOf UpdateDiscovery)
        MainProgUpdate = New Action(Of Integer, Integer)(AddressOf UpdateMainProgress)
        reportinwaithandle = New AutoResetEvent(False)
        AddHandler gulfstreamcl.receivedQhandler, AddressOf parseData
        AddHandler gulfstreamcl.QueHandler, AddressOf QueueChanged
        AddHandler gulfstreamcl.QueProgress, AddressOf QueueChanged
        AddHandler gulfstreamcl.QueFinished, AddressOf QueueFinished
        UltraTree_DropHightLight_DrawFilter = New UltraTree_DropHightLight_DrawFilter_Class
        AutoConnectToolStripMenuItem.Checked = gulfstreamcl.AutoConnect
        GenerateDevTree()
        GenerateSceneTree()
        pnlView = "ROOTVIEW"
        GetPorts()
        If gulfstreamcl.AutoConnect Then
            gulfstreamcl.SystemConnect()
        End If
        ShowConnection()
    End Sub

    ''' <summary>
    ''' Commands still waiting when the window was closed defer the exit (MainFrm_FormClosing);
    ''' the close is tried again until the queue is empty.
    ''' </summary>
    Private Sub ExitTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitTimer.Tick
        ExitTimer.Enabled = False
        Me.Close()
    End Sub

#End Region

#Region " Called from the modules "

    ''' <summary>Sets a tree node's caption; a missing node is ignored.</summary>
    Public Sub ChangeNodeName(ByVal node As UltraTreeNode, ByVal text As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of UltraTreeNode, String)(AddressOf ChangeNodeName), node, text)
            Exit Sub
        End If
        If node IsNot Nothing Then
            node.Text = text
        End If
    End Sub

    ''' <summary>Shows the connection state in the status bar; the connection item names what a click will do.</summary>
    Public Sub SetText(ByVal text As String, ByVal connected As Boolean)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String, Boolean)(AddressOf SetText), text, connected)
            Exit Sub
        End If
        StatusBar1.Panels(0).Text = text
        If connected Then
            DisconnectToolStripMenuItem.Text = "Disconnect"
        Else
            DisconnectToolStripMenuItem.Text = "Connect"
        End If
    End Sub

    ''' <summary>Shows in the status bar the gateway the port is connected to, as OpenFile does.</summary>
    Public Sub ShowConnection()
        If gulfstreamcl.Connected Then
            SetText("Connected to " & gulfstreamcl.JalrelixGateway & " v" & gulfstreamcl.Firmware, True)
        Else
            SetText("Not Connected", False)
        End If
    End Sub

    ''' <summary>Empties the right-hand panel.</summary>
    Public Sub ClearPanel()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(AddressOf ClearPanel))
            Exit Sub
        End If
        PnlFrm.Controls.Clear()
    End Sub

    ''' <summary>
    ''' Shows the discovery state next to the status bar: started shows the running bar, stopped
    ''' hides it, externalBridge tells of another programming bridge on the network, and any other
    ''' call only shows the text (a captured or replaced device).
    ''' </summary>
    Public Sub UpdateDiscovery(ByVal text As String, ByVal started As Boolean, ByVal stopped As Boolean, ByVal externalBridge As Boolean)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of String, Boolean, Boolean, Boolean)(AddressOf UpdateDiscovery), text, started, stopped, externalBridge)
            Exit Sub
        End If
        If started Then
            DiscoveryMode = True
            discoveryBtn.Checked = True
            discoveryBar.Enabled = True
            discoveryBar.Visible = True
        ElseIf stopped Then
            DiscoveryMode = False
            discoveryBtn.Checked = False
            discoveryBar.Enabled = False
            discoveryBar.Visible = False
        End If
        If externalBridge Then
            discoveryLbl.ForeColor = Color.Red
        Else
            discoveryLbl.ForeColor = Color.Black
        End If
        discoveryLbl.Text = text
        discoveryLbl.Visible = True
    End Sub

    ''' <summary>Moves the progress panel of the status bar; a maximum of 0 hides it.</summary>
    Private Sub UpdateMainProgress(ByVal value As Integer, ByVal maximum As Integer)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of Integer, Integer)(AddressOf UpdateMainProgress), value, maximum)
            Exit Sub
        End If
        If maximum > 0 Then
            StatusBar1.Panels(1).ProgressBarInfo.Maximum = maximum
            StatusBar1.Panels(1).ProgressBarInfo.Value = Math.Min(value, maximum)
            StatusBar1.Panels(1).Visible = True
        Else
            StatusBar1.Panels(1).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The send queue's events: the progress panel counts the commands sent since the queue was
    ''' last empty, out of the most that were waiting at once.
    ''' </summary>
    Private Sub QueueChanged(ByVal count As Integer)
        queuePeak = Math.Max(queuePeak, count)
        UpdateMainProgress(queuePeak - count, queuePeak)
    End Sub

    Private Sub QueueFinished()
        queuePeak = 0
        UpdateMainProgress(0, 0)
    End Sub

    ''' <summary>
    ''' Sets a device node's icon from the last reported signal strength: ImageList1 images 0 to
    ''' 2 are full, medium and low signal, 3 is a device whose signal is not known.
    ''' </summary>
    Public Sub ChangeDevIcon(ByVal node As UltraTreeNode, ByVal deviceIndex As Integer)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of UltraTreeNode, Integer)(AddressOf ChangeDevIcon), node, deviceIndex)
            Exit Sub
        End If
        If node Is Nothing OrElse gulfstreamcl.DeviceList(deviceIndex) Is Nothing Then Exit Sub
        Dim image As Integer = 3
        Dim signal As Integer
        If Integer.TryParse(gulfstreamcl.DeviceList(deviceIndex).SignalStrength, signal) Then
            If signal > 84 Then
                image = 0
            ElseIf signal > 42 Then
                image = 1
            Else
                image = 2
            End If
        End If
        node.Override.NodeAppearance.Image = ImageList1.Images(image)
    End Sub

    ''' <summary>Marks an event node active (image 4) or clears the mark.</summary>
    Public Sub ChangeEventIcon(ByVal node As UltraTreeNode, ByVal active As Boolean)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of UltraTreeNode, Boolean)(AddressOf ChangeEventIcon), node, active)
            Exit Sub
        End If
        If node Is Nothing Then Exit Sub
        If active Then
            node.Override.NodeAppearance.Image = ImageList1.Images(4)
        Else
            node.Override.NodeAppearance.Image = Nothing
        End If
    End Sub

    ''' <summary>Makes the node the device tree's active, selected node.</summary>
    Private Sub ActiveNode(ByVal node As UltraTreeNode)
        DeviceTree.ActiveNode = node
        node.Selected = True
    End Sub

#End Region

#Region " Menus "

    ''' <summary>
    ''' Offers, for the device tree node under the last mouse-down, what can be done to it: add a
    ''' floor to the root, add a room to the root or a floor, remove a floor, a room or a device.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Dim node As UltraTreeNode = DeviceTree.GetNodeFromPoint(TVPoint)
        ContextMenuStrip1.Items.Clear()
        ' Add Room takes its floor from CurrentNode.
        CurrentNode = node
        If node Is Nothing Then
            e.Cancel = True
        ElseIf node.Key.StartsWith("ROOT") Then
            ContextMenuStrip1.Items.Add("Add Floor", Nothing, AddressOf menuAddFloor_Click)
            ContextMenuStrip1.Items.Add("Add Room", Nothing, AddressOf menuAddRoom_Click)
        ElseIf node.Key.StartsWith("FLOOR") Then
            ContextMenuStrip1.Items.Add("Add Room", Nothing, AddressOf menuAddRoom_Click)
            ContextMenuStrip1.Items.Add("Remove Floor", Nothing, AddressOf menuRemoveFloor_Click)
        ElseIf node.Key.StartsWith("ROOM") Then
            ContextMenuStrip1.Items.Add("Remove Room", Nothing, AddressOf menuRemoveRoom_Click)
        ElseIf node.Key.StartsWith("DEVICE") Then
            ContextMenuStrip1.Items.Add("Remove Device", Nothing, AddressOf menuRemoveDevice_Click)
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>For a scene under the last mouse-down: add or remove its devices, rename it.</summary>
    Private Sub ContextMenuStrip2_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip2.Opening
        Dim node As UltraTreeNode = SceneTree.GetNodeFromPoint(TVPoint)
        ContextMenuStrip2.Items.Clear()
        If node IsNot Nothing AndAlso node.Key.StartsWith("SCENE") Then
            ContextMenuStrip2.Items.Add("Add Devices", Nothing, AddressOf menuSceneDevices_Click)
            ContextMenuStrip2.Items.Add("Rename Scene", Nothing, AddressOf menuRenameScene_Click)
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub FileToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileToolStripMenuItem.DropDownOpening
        LoadPrevFiles()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFile("")
    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        refreshData()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        SaveFile(False)
    End Sub

    Private Sub SaveToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem1.Click
        SaveFile(True)
    End Sub

    Private Sub previousfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles previousfile1.Click, previousfile2.Click, previousfile3.Click, previousfile4.Click, previousfile5.Click
        Dim items() As ToolStripMenuItem = {previousfile1, previousfile2, previousfile3, previousfile4, previousfile5}
        OpenFile(PreviousFiles(Array.IndexOf(items, sender)))
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub NetworkConfigurationToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetworkConfigurationToolStripMenuItem1.Click
        AvailableNetworksFrm = New AvailableNetworks
        AvailableNetworksFrm.Show()
    End Sub

    Private Sub AutoConnectToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoConnectToolStripMenuItem.Click
        AutoConnectToolStripMenuItem.Checked = Not AutoConnectToolStripMenuItem.Checked
        gulfstreamcl.AutoConnect = AutoConnectToolStripMenuItem.Checked
    End Sub

    ''' <summary>Opens the gateway port while not connected, else closes it.</summary>
    Private Sub DisconnectToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisconnectToolStripMenuItem.Click
        If Not gulfstreamcl.Connected Then
            gulfstreamcl.SystemConnect()
            ShowConnection()
        Else
            gulfstreamcl.ClosePort()
            gulfstreamcl.Connected = False
            SetText("Not Connected", False)
        End If
    End Sub

    Private Sub PortsToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles PortsToolStripMenuItem.DropDownOpening
        GetPorts()
    End Sub

    ''' <summary>
    ''' Puts the opened file onto the network's devices: discovery runs, and each device captured
    ''' takes the place of the next device of the file (the parser's condomode branch).
    ''' </summary>
    Private Sub SendFileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendFileToolStripMenuItem.Click
        If gulfstreamcl.Connected = True And gulfstreamcl.netSettObj.JoinedNetwork And Not ReportIn Then
            condomode = True
            gulfstreamcl.DiscoverSwitches()
            ProgressForm = New ProgressFrm
            ProgressForm.ShowDialog()
        Else
            MsgBox("Must be connected to a network to send the file")
        End If
    End Sub

    Private Sub UpdateFirmwareToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateFirmwareToolStripMenuItem1.Click
        marlinxfer = True
        xmodemform = New XmodemFrm
        xmodemform.Show()
    End Sub

    Private Sub ErrorReportToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ErrorReportToolStripMenuItem.Click
        Dim errorForm As New ErrorReportFrm
        errorForm.ShowDialog()
    End Sub

    Private Sub LogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LogToolStripMenuItem.Click
        If LogForm Is Nothing OrElse LogForm.IsDisposed Then
            LogForm = New LogFrm
        End If
        LogForm.Show()
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        aboutForm = New AboutFrm
        aboutForm.ShowDialog()
    End Sub

#End Region

#Region " Tool strips "

    ''' <summary>Rebuilds the project from the devices that report in.</summary>
    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        RefreshDevices()
    End Sub

#End Region

End Class
