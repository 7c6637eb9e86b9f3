Partial Class MainFrm
    Inherits System.Windows.Forms.Form
    '_________________________________________________________________________
    '
    ' This file contains all objects of the Main form Except the menus.
    '_________________________________________________________________________

    Friend WithEvents StatusBar1 As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents PnlStatus As System.Windows.Forms.Panel
    Friend WithEvents MainFrm_Fill_Panel As System.Windows.Forms.Panel 'this holds the left hand and right hand panels
    Friend WithEvents PnlRightHand As System.Windows.Forms.Panel ' this holds the Panel conatining the toptool and the main form
    Friend WithEvents PnlPnl As System.Windows.Forms.Panel
    Friend WithEvents PnlTop As System.Windows.Forms.Panel
    Friend WithEvents mainLbl As System.Windows.Forms.Label 'this is part of the top tool
    Friend WithEvents PnlFrm As System.Windows.Forms.Panel
    Friend WithEvents splitter1 As System.Windows.Forms.Splitter 'this is the splitter between the left hand and right hand panels
    Friend WithEvents PnlLefthand As System.Windows.Forms.Panel
    Friend WithEvents ExpMenu As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar 'this is the holder for the left hand menu
    Friend WithEvents UltraExplorerBarContainerControl3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UltraExplorerBarContainerControl1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents DeviceTree As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents SceneTree As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents DeviceTools As System.Windows.Forms.ToolStrip
    Friend WithEvents SceneTools As System.Windows.Forms.ToolStrip
    Public WithEvents SendAllDevBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents SendAllScenesBtn As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents reusescenebtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents ReportInButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddScnBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents discoveryLbl As System.Windows.Forms.Label 'this is on the statusbar
    Friend WithEvents discoveryBar As System.Windows.Forms.ProgressBar 'this is on the statusbqr
    Friend WithEvents ToolStrip3 As System.Windows.Forms.ToolStrip
    Friend WithEvents openbtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents saveBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents graphBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents discoveryBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents DiscoveryBeaconTimer As System.Windows.Forms.Timer
    Friend WithEvents ExitTimer As System.Windows.Forms.Timer
    Friend WithEvents timerReportSequence As System.Windows.Forms.Timer
    Friend WithEvents KeepAliveBackground As System.ComponentModel.BackgroundWorker
    Friend WithEvents UltraToolTipManager1 As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents allonBtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents alloffbtn As System.Windows.Forms.ToolStripButton
    Friend WithEvents timerAutodownload As System.Windows.Forms.Timer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2, Appearance3, Appearance4, Appearance5, Appearance6 As Infragistics.Win.Appearance
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Appearance2 = New Infragistics.Win.Appearance()
        Appearance3 = New Infragistics.Win.Appearance()
        Dim Override2 As Infragistics.Win.UltraWinTree.Override
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainFrm))
        Appearance4 = New Infragistics.Win.Appearance()
        Override2 = New Infragistics.Win.UltraWinTree.Override()
        Appearance5 = New Infragistics.Win.Appearance()
        Appearance6 = New Infragistics.Win.Appearance()
        Dim UltraExplorerBarGroup1, UltraExplorerBarGroup2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraStatusPanel1, UltraStatusPanel2 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel
        Dim UltraToolTipInfo1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("", Infragistics.Win.ToolTipImage.[Default], "An external programming bridge has been detected which could cause programming conflicts", Infragistics.Win.DefaultableBoolean.[False])
        UltraStatusPanel1 = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        UltraStatusPanel2 = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        UltraExplorerBarGroup1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        UltraExplorerBarGroup2 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup()
        Me.UltraExplorerBarContainerControl1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.DeviceTree = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeviceTools = New System.Windows.Forms.ToolStrip()
        Me.SendAllDevBtn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReportInButton = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.UltraExplorerBarContainerControl3 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.SceneTree = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SceneTools = New System.Windows.Forms.ToolStrip()
        Me.SendAllScenesBtn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddScnBtn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.reusescenebtn = New System.Windows.Forms.ToolStripButton()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.previousfile1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.previousfile2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.previousfile3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.previousfile4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.previousfile5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NetworkConfigurationToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CreateReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.DefaultSwitchesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateDeviceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.SendFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConnectionToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoConnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.DisconnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.PortsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.UpdateFirmwareToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EleganceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LiteJetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StarLiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ErrorReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.LogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WwwjalrelixcomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.PnlStatus = New System.Windows.Forms.Panel()
        Me.discoveryLbl = New System.Windows.Forms.Label()
        Me.discoveryBar = New System.Windows.Forms.ProgressBar()
        Me.StatusBar1 = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me.MainFrm_Fill_Panel = New System.Windows.Forms.Panel()
        Me.PnlRightHand = New System.Windows.Forms.Panel()
        Me.PnlPnl = New System.Windows.Forms.Panel()
        Me.PnlTop = New System.Windows.Forms.Panel()
        Me.mainLbl = New System.Windows.Forms.Label()
        Me.PnlFrm = New System.Windows.Forms.Panel()
        Me.splitter1 = New System.Windows.Forms.Splitter()
        Me.PnlLefthand = New System.Windows.Forms.Panel()
        Me.ExpMenu = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip3 = New System.Windows.Forms.ToolStrip()
        Me.openbtn = New System.Windows.Forms.ToolStripButton()
        Me.saveBtn = New System.Windows.Forms.ToolStripButton()
        Me.graphBtn = New System.Windows.Forms.ToolStripButton()
        Me.discoveryBtn = New System.Windows.Forms.ToolStripButton()
        Me.allonBtn = New System.Windows.Forms.ToolStripButton()
        Me.alloffbtn = New System.Windows.Forms.ToolStripButton()
        Me.DiscoveryBeaconTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ExitTimer = New System.Windows.Forms.Timer(Me.components)
        Me.timerReportSequence = New System.Windows.Forms.Timer(Me.components)
        Me.KeepAliveBackground = New System.ComponentModel.BackgroundWorker()
        Me.UltraToolTipManager1 = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.timerAutodownload = New System.Windows.Forms.Timer(Me.components)
        Me.UltraExplorerBarContainerControl1.SuspendLayout()
        CType(Me.DeviceTree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DeviceTools.SuspendLayout()
        Me.UltraExplorerBarContainerControl3.SuspendLayout()
        CType(Me.SceneTree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SceneTools.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.PnlStatus.SuspendLayout()
        Me.MainFrm_Fill_Panel.SuspendLayout()
        Me.PnlRightHand.SuspendLayout()
        Me.PnlPnl.SuspendLayout()
        Me.PnlTop.SuspendLayout()
        Me.PnlLefthand.SuspendLayout()
        CType(Me.ExpMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ExpMenu.SuspendLayout()
        Me.ToolStrip3.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraExplorerBarContainerControl1
        '
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.DeviceTree)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.DeviceTools)
        Me.UltraExplorerBarContainerControl1.Location = New System.Drawing.Point(1, 26)
        Me.UltraExplorerBarContainerControl1.Name = "UltraExplorerBarContainerControl1"
        Me.UltraExplorerBarContainerControl1.Size = New System.Drawing.Size(202, 529)
        Me.UltraExplorerBarContainerControl1.TabIndex = 0
        '
        'DeviceTree
        '
        Me.DeviceTree.AllowDrop = True
        Appearance1.BackColor = System.Drawing.SystemColors.Desktop
        Appearance1.BackColor2 = System.Drawing.SystemColors.GradientActiveCaption
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.DeviceTree.Appearance = Appearance1
        Me.DeviceTree.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DeviceTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DeviceTree.Location = New System.Drawing.Point(0, 25)
        Me.DeviceTree.Name = "DeviceTree"
        Me.DeviceTree.NodeConnectorColor = System.Drawing.SystemColors.ControlLight
        Appearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Override1.ActiveNodeAppearance = Appearance2
        Override1.HotTracking = Infragistics.Win.DefaultableBoolean.[False]
        Override1.LabelEdit = Infragistics.Win.DefaultableBoolean.[True]
        Appearance3.FontData.BoldAsString = "True"
        Appearance3.FontData.SizeInPoints = 12.0!
        Appearance3.ForeColor = System.Drawing.Color.White
        Override1.NodeAppearance = Appearance3
        Me.DeviceTree.Override = Override1
        Me.DeviceTree.Size = New System.Drawing.Size(202, 504)
        Me.DeviceTree.TabIndex = 1
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'DeviceTools
        '
        Me.DeviceTools.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.DeviceTools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SendAllDevBtn, Me.ToolStripSeparator1, Me.ToolStripButton1, Me.ToolStripSeparator4, Me.ReportInButton, Me.toolStripSeparator, Me.ToolStripButton2})
        Me.DeviceTools.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.DeviceTools.Location = New System.Drawing.Point(0, 0)
        Me.DeviceTools.Name = "DeviceTools"
        Me.DeviceTools.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.DeviceTools.Size = New System.Drawing.Size(202, 25)
        Me.DeviceTools.TabIndex = 0
        Me.DeviceTools.Text = "ToolStrip1"
        '
        'SendAllDevBtn
        '
        Me.SendAllDevBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SendAllDevBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SendAllDevBtn.Name = "SendAllDevBtn"
        Me.SendAllDevBtn.Size = New System.Drawing.Size(49, 22)
        Me.SendAllDevBtn.Text = "Send All"
        Me.SendAllDevBtn.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.SendAllDevBtn.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator1.Visible = False
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(49, 22)
        Me.ToolStripButton1.Text = "Refresh"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator4.Visible = False
        '
        'ReportInButton
        '
        Me.ReportInButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ReportInButton.Image = CType(resources.GetObject("ReportInButton.Image"), System.Drawing.Image)
        Me.ReportInButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ReportInButton.Name = "ReportInButton"
        Me.ReportInButton.Size = New System.Drawing.Size(57, 22)
        Me.ReportInButton.Text = "Report In"
        Me.ReportInButton.Visible = False
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        Me.toolStripSeparator.Visible = False
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(59, 22)
        Me.ToolStripButton2.Text = "Announce"
        Me.ToolStripButton2.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.ToolStripButton2.ToolTipText = "Announce"
        Me.ToolStripButton2.Visible = False
        '
        'UltraExplorerBarContainerControl3
        '
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.SceneTree)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.SceneTools)
        Me.UltraExplorerBarContainerControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExplorerBarContainerControl3.Name = "UltraExplorerBarContainerControl3"
        Me.UltraExplorerBarContainerControl3.Size = New System.Drawing.Size(202, 529)
        Me.UltraExplorerBarContainerControl3.TabIndex = 2
        Me.UltraExplorerBarContainerControl3.Visible = False
        '
        'SceneTree
        '
        Appearance4.BackColor = System.Drawing.SystemColors.Desktop
        Appearance4.BackColor2 = System.Drawing.SystemColors.GradientActiveCaption
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.SceneTree.Appearance = Appearance4
        Me.SceneTree.ContextMenuStrip = Me.ContextMenuStrip2
        Me.SceneTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SceneTree.Location = New System.Drawing.Point(0, 25)
        Me.SceneTree.Name = "SceneTree"
        Me.SceneTree.NodeConnectorColor = System.Drawing.SystemColors.ControlLight
        Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Appearance5.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Override2.ActiveNodeAppearance = Appearance5
        Override2.LabelEdit = Infragistics.Win.DefaultableBoolean.[True]
        Appearance6.FontData.BoldAsString = "True"
        Appearance6.FontData.SizeInPoints = 12.0!
        Appearance6.ForeColor = System.Drawing.Color.White
        Override2.NodeAppearance = Appearance6
        Me.SceneTree.Override = Override2
        Me.SceneTree.Size = New System.Drawing.Size(202, 504)
        Me.SceneTree.TabIndex = 1
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(61, 4)
        '
        'SceneTools
        '
        Me.SceneTools.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SceneTools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SendAllScenesBtn, Me.ToolStripSeparator9, Me.AddScnBtn, Me.ToolStripSeparator3, Me.reusescenebtn})
        Me.SceneTools.Location = New System.Drawing.Point(0, 0)
        Me.SceneTools.Name = "SceneTools"
        Me.SceneTools.Size = New System.Drawing.Size(202, 25)
        Me.SceneTools.TabIndex = 0
        Me.SceneTools.Text = "ToolStrip2"
        '
        'SendAllScenesBtn
        '
        Me.SendAllScenesBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SendAllScenesBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SendAllScenesBtn.Name = "SendAllScenesBtn"
        Me.SendAllScenesBtn.Size = New System.Drawing.Size(49, 22)
        Me.SendAllScenesBtn.Text = "Send All"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'AddScnBtn
        '
        Me.AddScnBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.AddScnBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddScnBtn.Name = "AddScnBtn"
        Me.AddScnBtn.Size = New System.Drawing.Size(62, 22)
        Me.AddScnBtn.Text = "Add Scene"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'reusescenebtn
        '
        Me.reusescenebtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.reusescenebtn.Image = CType(resources.GetObject("reusescenebtn.Image"), System.Drawing.Image)
        Me.reusescenebtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.reusescenebtn.Name = "reusescenebtn"
        Me.reusescenebtn.Size = New System.Drawing.Size(73, 22)
        Me.reusescenebtn.Text = "Reuse Scene"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.NetworkConfigurationToolStripMenuItem1, Me.ConnectionToolStripMenuItem, Me.EditToolStripMenuItem, Me.ConnectionToolStripMenuItem1, Me.SystemToolStripMenuItem, Me.ViewToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(820, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.ToolStripSeparator6, Me.CloseToolStripMenuItem, Me.ToolStripSeparator7, Me.SaveToolStripMenuItem, Me.SaveToolStripMenuItem1, Me.ToolStripSeparator8, Me.previousfile1, Me.previousfile2, Me.previousfile3, Me.previousfile4, Me.previousfile5, Me.ToolStripSeparator10, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.OpenToolStripMenuItem.Text = "Open... "
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(163, 6)
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(163, 6)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'SaveToolStripMenuItem1
        '
        Me.SaveToolStripMenuItem1.Name = "SaveToolStripMenuItem1"
        Me.SaveToolStripMenuItem1.Size = New System.Drawing.Size(166, 22)
        Me.SaveToolStripMenuItem1.Text = "Save As..."
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(163, 6)
        Me.ToolStripSeparator8.Visible = False
        '
        'previousfile1
        '
        Me.previousfile1.Name = "previousfile1"
        Me.previousfile1.Size = New System.Drawing.Size(166, 22)
        Me.previousfile1.Text = "1."
        Me.previousfile1.Visible = False
        '
        'previousfile2
        '
        Me.previousfile2.Name = "previousfile2"
        Me.previousfile2.Size = New System.Drawing.Size(166, 22)
        Me.previousfile2.Text = "2."
        Me.previousfile2.Visible = False
        '
        'previousfile3
        '
        Me.previousfile3.Name = "previousfile3"
        Me.previousfile3.Size = New System.Drawing.Size(166, 22)
        Me.previousfile3.Text = "3."
        Me.previousfile3.Visible = False
        '
        'previousfile4
        '
        Me.previousfile4.Name = "previousfile4"
        Me.previousfile4.Size = New System.Drawing.Size(166, 22)
        Me.previousfile4.Text = "4."
        Me.previousfile4.Visible = False
        '
        'previousfile5
        '
        Me.previousfile5.Name = "previousfile5"
        Me.previousfile5.Size = New System.Drawing.Size(166, 22)
        Me.previousfile5.Text = "5."
        Me.previousfile5.Visible = False
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(163, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'NetworkConfigurationToolStripMenuItem1
        '
        Me.NetworkConfigurationToolStripMenuItem1.Name = "NetworkConfigurationToolStripMenuItem1"
        Me.NetworkConfigurationToolStripMenuItem1.Size = New System.Drawing.Size(127, 20)
        Me.NetworkConfigurationToolStripMenuItem1.Text = "Network Configuration"
        '
        'ConnectionToolStripMenuItem
        '
        Me.ConnectionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem1, Me.ToolStripSeparator2, Me.CreateReportToolStripMenuItem, Me.ToolStripSeparator14, Me.DefaultSwitchesToolStripMenuItem, Me.UpdateDeviceToolStripMenuItem, Me.ToolStripSeparator11, Me.SendFileToolStripMenuItem})
        Me.ConnectionToolStripMenuItem.Name = "ConnectionToolStripMenuItem"
        Me.ConnectionToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ConnectionToolStripMenuItem.Text = "Tools"
        '
        'SettingsToolStripMenuItem1
        '
        Me.SettingsToolStripMenuItem1.Name = "SettingsToolStripMenuItem1"
        Me.SettingsToolStripMenuItem1.Size = New System.Drawing.Size(160, 22)
        Me.SettingsToolStripMenuItem1.Text = "Settings"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(157, 6)
        '
        'CreateReportToolStripMenuItem
        '
        Me.CreateReportToolStripMenuItem.Name = "CreateReportToolStripMenuItem"
        Me.CreateReportToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.CreateReportToolStripMenuItem.Text = "Create Report"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(157, 6)
        '
        'DefaultSwitchesToolStripMenuItem
        '
        Me.DefaultSwitchesToolStripMenuItem.Enabled = False
        Me.DefaultSwitchesToolStripMenuItem.Name = "DefaultSwitchesToolStripMenuItem"
        Me.DefaultSwitchesToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.DefaultSwitchesToolStripMenuItem.Text = "Default Devices"
        '
        'UpdateDeviceToolStripMenuItem
        '
        Me.UpdateDeviceToolStripMenuItem.Enabled = False
        Me.UpdateDeviceToolStripMenuItem.Name = "UpdateDeviceToolStripMenuItem"
        Me.UpdateDeviceToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.UpdateDeviceToolStripMenuItem.Text = "Update Device"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(157, 6)
        '
        'SendFileToolStripMenuItem
        '
        Me.SendFileToolStripMenuItem.Enabled = False
        Me.SendFileToolStripMenuItem.Name = "SendFileToolStripMenuItem"
        Me.SendFileToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.SendFileToolStripMenuItem.Text = "Send File"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Enabled = False
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.EditToolStripMenuItem.Text = "Edit"
        Me.EditToolStripMenuItem.Visible = False
        '
        'ConnectionToolStripMenuItem1
        '
        Me.ConnectionToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutoConnectToolStripMenuItem, Me.ToolStripSeparator12, Me.DisconnectToolStripMenuItem, Me.ToolStripSeparator15, Me.PortsToolStripMenuItem, Me.ToolStripSeparator13, Me.UpdateFirmwareToolStripMenuItem1})
        Me.ConnectionToolStripMenuItem1.Name = "ConnectionToolStripMenuItem1"
        Me.ConnectionToolStripMenuItem1.Size = New System.Drawing.Size(49, 20)
        Me.ConnectionToolStripMenuItem1.Text = "Bridge"
        '
        'AutoConnectToolStripMenuItem
        '
        Me.AutoConnectToolStripMenuItem.Checked = True
        Me.AutoConnectToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoConnectToolStripMenuItem.Name = "AutoConnectToolStripMenuItem"
        Me.AutoConnectToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.AutoConnectToolStripMenuItem.Text = "Auto Connect"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(164, 6)
        '
        'DisconnectToolStripMenuItem
        '
        Me.DisconnectToolStripMenuItem.Name = "DisconnectToolStripMenuItem"
        Me.DisconnectToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.DisconnectToolStripMenuItem.Text = "Disconnect"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(164, 6)
        '
        'PortsToolStripMenuItem
        '
        Me.PortsToolStripMenuItem.Name = "PortsToolStripMenuItem"
        Me.PortsToolStripMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.PortsToolStripMenuItem.Text = "Ports"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(164, 6)
        '
        'UpdateFirmwareToolStripMenuItem1
        '
        Me.UpdateFirmwareToolStripMenuItem1.Name = "UpdateFirmwareToolStripMenuItem1"
        Me.UpdateFirmwareToolStripMenuItem1.Size = New System.Drawing.Size(167, 22)
        Me.UpdateFirmwareToolStripMenuItem1.Text = "Update Firmware"
        '
        'SystemToolStripMenuItem
        '
        Me.SystemToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EleganceToolStripMenuItem, Me.LiteJetToolStripMenuItem, Me.StarLiteToolStripMenuItem})
        Me.SystemToolStripMenuItem.Enabled = False
        Me.SystemToolStripMenuItem.Name = "SystemToolStripMenuItem"
        Me.SystemToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
        Me.SystemToolStripMenuItem.Text = "System"
        Me.SystemToolStripMenuItem.Visible = False
        '
        'EleganceToolStripMenuItem
        '
        Me.EleganceToolStripMenuItem.Name = "EleganceToolStripMenuItem"
        Me.EleganceToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.EleganceToolStripMenuItem.Text = "Elegance"
        '
        'LiteJetToolStripMenuItem
        '
        Me.LiteJetToolStripMenuItem.Name = "LiteJetToolStripMenuItem"
        Me.LiteJetToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.LiteJetToolStripMenuItem.Text = "LiteJet"
        '
        'StarLiteToolStripMenuItem
        '
        Me.StarLiteToolStripMenuItem.Name = "StarLiteToolStripMenuItem"
        Me.StarLiteToolStripMenuItem.Size = New System.Drawing.Size(128, 22)
        Me.StarLiteToolStripMenuItem.Text = "StarLite"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ErrorReportToolStripMenuItem, Me.ToolStripSeparator5, Me.LogToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(41, 20)
        Me.ViewToolStripMenuItem.Text = "View"
        '
        'ErrorReportToolStripMenuItem
        '
        Me.ErrorReportToolStripMenuItem.Name = "ErrorReportToolStripMenuItem"
        Me.ErrorReportToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.ErrorReportToolStripMenuItem.Text = "Error Report"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(142, 6)
        '
        'LogToolStripMenuItem
        '
        Me.LogToolStripMenuItem.Name = "LogToolStripMenuItem"
        Me.LogToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.LogToolStripMenuItem.Text = "Log"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.WwwjalrelixcomToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'WwwjalrelixcomToolStripMenuItem
        '
        Me.WwwjalrelixcomToolStripMenuItem.Name = "WwwjalrelixcomToolStripMenuItem"
        Me.WwwjalrelixcomToolStripMenuItem.Size = New System.Drawing.Size(181, 22)
        Me.WwwjalrelixcomToolStripMenuItem.Text = "www.vendor.example"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'PnlStatus
        '
        Me.PnlStatus.Controls.Add(Me.discoveryLbl)
        Me.PnlStatus.Controls.Add(Me.discoveryBar)
        Me.PnlStatus.Controls.Add(Me.StatusBar1)
        Me.PnlStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlStatus.Location = New System.Drawing.Point(0, 654)
        Me.PnlStatus.Name = "PnlStatus"
        Me.PnlStatus.Size = New System.Drawing.Size(820, 30)
        Me.PnlStatus.TabIndex = 2
        '
        'discoveryLbl
        '
        Me.discoveryLbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.discoveryLbl.BackColor = System.Drawing.Color.Transparent
        Me.discoveryLbl.ForeColor = System.Drawing.Color.Black
        Me.discoveryLbl.Location = New System.Drawing.Point(716, 3)
        Me.discoveryLbl.Name = "discoveryLbl"
        Me.discoveryLbl.Size = New System.Drawing.Size(99, 23)
        Me.discoveryLbl.TabIndex = 3
        Me.discoveryLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        UltraToolTipInfo1.Enabled = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolTipInfo1.ToolTipTitle = "An external programming bridge has been detected which could cause programming conflicts"
        Me.UltraToolTipManager1.SetUltraToolTip(Me.discoveryLbl, UltraToolTipInfo1)
        Me.discoveryLbl.Visible = False
        '
        'discoveryBar
        '
        Me.discoveryBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.discoveryBar.Enabled = False
        Me.discoveryBar.Location = New System.Drawing.Point(533, 3)
        Me.discoveryBar.Name = "discoveryBar"
        Me.discoveryBar.Size = New System.Drawing.Size(177, 23)
        Me.discoveryBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.discoveryBar.TabIndex = 2
        Me.discoveryBar.Visible = False
        '
        'StatusBar1
        '
        Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusBar1.Location = New System.Drawing.Point(0, 0)
        Me.StatusBar1.Name = "StatusBar1"
        UltraStatusPanel1.Width = 275
        UltraStatusPanel2.ProgressBarInfo.Style = Infragistics.Win.UltraWinProgressBar.ProgressBarStyle.Continuous
        UltraStatusPanel2.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.Progress
        UltraStatusPanel2.Visible = False
        UltraStatusPanel2.Width = 250
        Me.StatusBar1.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel1, UltraStatusPanel2})
        Me.StatusBar1.ResizeStyle = Infragistics.Win.UltraWinStatusBar.ResizeStyle.Immediate
        Me.StatusBar1.Size = New System.Drawing.Size(820, 30)
        Me.StatusBar1.TabIndex = 1
        Me.StatusBar1.ViewStyle = Infragistics.Win.UltraWinStatusBar.ViewStyle.Office2003
        '
        'MainFrm_Fill_Panel
        '
        Me.MainFrm_Fill_Panel.Controls.Add(Me.PnlRightHand)
        Me.MainFrm_Fill_Panel.Controls.Add(Me.splitter1)
        Me.MainFrm_Fill_Panel.Controls.Add(Me.PnlLefthand)
        Me.MainFrm_Fill_Panel.Controls.Add(Me.PnlStatus)
        Me.MainFrm_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.MainFrm_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainFrm_Fill_Panel.Location = New System.Drawing.Point(0, 49)
        Me.MainFrm_Fill_Panel.Name = "MainFrm_Fill_Panel"
        Me.MainFrm_Fill_Panel.Size = New System.Drawing.Size(820, 684)
        Me.MainFrm_Fill_Panel.TabIndex = 1
        '
        'PnlRightHand
        '
        Me.PnlRightHand.Controls.Add(Me.PnlPnl)
        Me.PnlRightHand.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlRightHand.Location = New System.Drawing.Point(213, 0)
        Me.PnlRightHand.Name = "PnlRightHand"
        Me.PnlRightHand.Padding = New System.Windows.Forms.Padding(0, 4, 4, 4)
        Me.PnlRightHand.Size = New System.Drawing.Size(607, 654)
        Me.PnlRightHand.TabIndex = 7
        '
        'PnlPnl
        '
        Me.PnlPnl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlPnl.Controls.Add(Me.PnlTop)
        Me.PnlPnl.Controls.Add(Me.PnlFrm)
        Me.PnlPnl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlPnl.ForeColor = System.Drawing.Color.Black
        Me.PnlPnl.Location = New System.Drawing.Point(0, 4)
        Me.PnlPnl.Name = "PnlPnl"
        Me.PnlPnl.Size = New System.Drawing.Size(603, 646)
        Me.PnlPnl.TabIndex = 2
        '
        'PnlTop
        '
        Me.PnlTop.Controls.Add(Me.mainLbl)
        Me.PnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTop.Location = New System.Drawing.Point(0, 0)
        Me.PnlTop.Name = "PnlTop"
        Me.PnlTop.Size = New System.Drawing.Size(601, 26)
        Me.PnlTop.TabIndex = 0
        '
        'mainLbl
        '
        Me.mainLbl.BackColor = System.Drawing.Color.Gray
        Me.mainLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainLbl.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mainLbl.ForeColor = System.Drawing.Color.White
        Me.mainLbl.Location = New System.Drawing.Point(0, 0)
        Me.mainLbl.Name = "mainLbl"
        Me.mainLbl.Size = New System.Drawing.Size(601, 26)
        Me.mainLbl.TabIndex = 1
        Me.mainLbl.Text = "Project"
        Me.mainLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PnlFrm
        '
        Me.PnlFrm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlFrm.AutoScroll = True
        Me.PnlFrm.BackColor = System.Drawing.Color.White
        Me.PnlFrm.Location = New System.Drawing.Point(0, 25)
        Me.PnlFrm.Name = "PnlFrm"
        Me.PnlFrm.Size = New System.Drawing.Size(601, 619)
        Me.PnlFrm.TabIndex = 1
        '
        'splitter1
        '
        Me.splitter1.Location = New System.Drawing.Point(208, 0)
        Me.splitter1.Name = "splitter1"
        Me.splitter1.Size = New System.Drawing.Size(5, 654)
        Me.splitter1.TabIndex = 6
        Me.splitter1.TabStop = False
        '
        'PnlLefthand
        '
        Me.PnlLefthand.Controls.Add(Me.ExpMenu)
        Me.PnlLefthand.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlLefthand.Location = New System.Drawing.Point(0, 0)
        Me.PnlLefthand.Name = "PnlLefthand"
        Me.PnlLefthand.Padding = New System.Windows.Forms.Padding(4, 4, 0, 4)
        Me.PnlLefthand.Size = New System.Drawing.Size(208, 654)
        Me.PnlLefthand.TabIndex = 3
        '
        'ExpMenu
        '
        Me.ExpMenu.AnimationSpeed = Infragistics.Win.UltraWinExplorerBar.AnimationSpeed.Medium
        Me.ExpMenu.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ExpMenu.ColumnSpacing = 4
        Me.ExpMenu.Controls.Add(Me.UltraExplorerBarContainerControl1)
        Me.ExpMenu.Controls.Add(Me.UltraExplorerBarContainerControl3)
        Me.ExpMenu.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarGroup1.Container = Me.UltraExplorerBarContainerControl1
        UltraExplorerBarGroup1.Expanded = False
        UltraExplorerBarGroup1.ItemSettings.Enabled = Infragistics.Win.DefaultableBoolean.[True]
        UltraExplorerBarGroup1.Settings.ContainerHeight = 104
        UltraExplorerBarGroup1.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer
        UltraExplorerBarGroup1.Text = "Devices"
        UltraExplorerBarGroup2.Container = Me.UltraExplorerBarContainerControl3
        UltraExplorerBarGroup2.Settings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.ControlContainer
        UltraExplorerBarGroup2.Text = "Scenes"
        Me.ExpMenu.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup1, UltraExplorerBarGroup2})
        Me.ExpMenu.ItemSettings.Style = Infragistics.Win.UltraWinExplorerBar.ItemStyle.StateButton
        Me.ExpMenu.Location = New System.Drawing.Point(4, 4)
        Me.ExpMenu.Name = "ExpMenu"
        Me.ExpMenu.Size = New System.Drawing.Size(204, 646)
        Me.ExpMenu.Style = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarStyle.OutlookNavigationPane
        Me.ExpMenu.TabIndex = 4
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "sun.gif")
        '
        'ToolStrip3
        '
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.openbtn, Me.saveBtn, Me.graphBtn, Me.discoveryBtn, Me.allonBtn, Me.alloffbtn})
        Me.ToolStrip3.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip3.Name = "ToolStrip3"
        Me.ToolStrip3.Size = New System.Drawing.Size(820, 25)
        Me.ToolStrip3.TabIndex = 2
        Me.ToolStrip3.Text = "MainTools"
        '
        'openbtn
        '
        Me.openbtn.Image = Global.JetStream.My.Resources.Resources.FolderOpen
        Me.openbtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.openbtn.Name = "openbtn"
        Me.openbtn.Size = New System.Drawing.Size(53, 22)
        Me.openbtn.Text = "Open"
        '
        'saveBtn
        '
        Me.saveBtn.Image = Global.JetStream.My.Resources.Resources.Save
        Me.saveBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.saveBtn.Name = "saveBtn"
        Me.saveBtn.Size = New System.Drawing.Size(51, 22)
        Me.saveBtn.Text = "Save"
        '
        'graphBtn
        '
        Me.graphBtn.Enabled = False
        Me.graphBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.graphBtn.Name = "graphBtn"
        Me.graphBtn.Size = New System.Drawing.Size(40, 22)
        Me.graphBtn.Text = "Graph"
        Me.graphBtn.Visible = False
        '
        'discoveryBtn
        '
        Me.discoveryBtn.Image = Global.JetStream.My.Resources.Resources.BINOCULR
        Me.discoveryBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.discoveryBtn.Name = "discoveryBtn"
        Me.discoveryBtn.Size = New System.Drawing.Size(74, 22)
        Me.discoveryBtn.Text = "Discovery"
        '
        'allonBtn
        '
        Me.allonBtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.allonBtn.Name = "allonBtn"
        Me.allonBtn.Size = New System.Drawing.Size(39, 22)
        Me.allonBtn.Text = "All On"
        '
        'alloffbtn
        '
        Me.alloffbtn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.alloffbtn.Name = "alloffbtn"
        Me.alloffbtn.Size = New System.Drawing.Size(41, 22)
        Me.alloffbtn.Text = "All Off"
        '
        'DiscoveryBeaconTimer
        '
        Me.DiscoveryBeaconTimer.Interval = 4000
        '
        'ExitTimer
        '
        Me.ExitTimer.Interval = 10
        '
        'UltraToolTipManager1
        '
        Me.UltraToolTipManager1.ContainingControl = Me
        Me.UltraToolTipManager1.DisplayStyle = Infragistics.Win.ToolTipDisplayStyle.BalloonTip
        Me.UltraToolTipManager1.ToolTipTitle = "An external programming bridge has been detected which could cause programming conflicts"
        '
        'timerAutodownload
        '
        Me.timerAutodownload.Enabled = True
        Me.timerAutodownload.Interval = 1000
        '
        'MainFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(820, 733)
        Me.Controls.Add(Me.MainFrm_Fill_Panel)
        Me.Controls.Add(Me.ToolStrip3)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "MainFrm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.UltraExplorerBarContainerControl1.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl1.PerformLayout()
        CType(Me.DeviceTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DeviceTools.ResumeLayout(False)
        Me.DeviceTools.PerformLayout()
        Me.UltraExplorerBarContainerControl3.ResumeLayout(False)
        Me.UltraExplorerBarContainerControl3.PerformLayout()
        CType(Me.SceneTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SceneTools.ResumeLayout(False)
        Me.SceneTools.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.PnlStatus.ResumeLayout(False)
        Me.MainFrm_Fill_Panel.ResumeLayout(False)
        Me.PnlRightHand.ResumeLayout(False)
        Me.PnlPnl.ResumeLayout(False)
        Me.PnlTop.ResumeLayout(False)
        Me.PnlLefthand.ResumeLayout(False)
        CType(Me.ExpMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ExpMenu.ResumeLayout(False)
        Me.ToolStrip3.ResumeLayout(False)
        Me.ToolStrip3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
