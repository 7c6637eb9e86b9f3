<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AvailableNetworks
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AvailableNetworks))
        Dim UltraExplorerBarGroup1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraExplorerBarItem1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim UltraExplorerBarItem2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim UltraExplorerBarItem3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim UltraExplorerBarItem4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem
        Dim UltraExplorerBarGroup2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup
        Dim UltraToolTipInfo2 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo("", Infragistics.Win.ToolTipImage.Default, "This network is not permitting joins. Press and hold any button" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "on a dimmer that is part of t" & _
                "he network to allow joining.", Infragistics.Win.DefaultableBoolean.[False])
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.expBar = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.UltraListView1 = New Infragistics.Win.UltraWinListView.UltraListView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.UltraButton2 = New Infragistics.Win.Misc.UltraButton
        Me.progressLbl = New System.Windows.Forms.Label
        Me.networkScanProg = New System.Windows.Forms.ProgressBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.UltraButton1 = New Infragistics.Win.Misc.UltraButton
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel
        Me.timerActiveScan = New System.Windows.Forms.Timer(Me.components)
        Me.UltraToolTipManager1 = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.expBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.UltraListView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.expBar)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(181, 361)
        Me.Panel1.TabIndex = 0
        '
        'expBar
        '
        Me.expBar.AcceptsFocus = Infragistics.Win.DefaultableBoolean.[True]
        Appearance2.BackColor = System.Drawing.Color.WhiteSmoke
        Appearance2.BackColor2 = System.Drawing.Color.DarkGray
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance2.BorderColor = System.Drawing.Color.Gray
        Me.expBar.Appearance = Appearance2
        Me.expBar.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.expBar.ColumnSpacing = 12
        Me.expBar.Dock = System.Windows.Forms.DockStyle.Fill
        UltraExplorerBarItem1.Settings.ReserveImageSpace = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarItem1.Settings.UseDefaultImage = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarItem1.Text = "Refresh network list"
        UltraExplorerBarItem2.Settings.ReserveImageSpace = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarItem2.Settings.UseDefaultImage = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarItem2.Text = "Set up a new network"
        UltraExplorerBarItem3.Settings.ReserveImageSpace = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarItem3.Settings.UseDefaultImage = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarItem3.Text = "Get Existing Network Info"
        UltraExplorerBarItem4.Settings.ReserveImageSpace = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarItem4.Settings.UseDefaultImage = Infragistics.Win.DefaultableBoolean.[False]
        UltraExplorerBarItem4.Text = "Leave Network"
        UltraExplorerBarGroup1.Items.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarItem() {UltraExplorerBarItem1, UltraExplorerBarItem2, UltraExplorerBarItem3, UltraExplorerBarItem4})
        UltraExplorerBarGroup1.Settings.ContainerHeight = 72
        UltraExplorerBarGroup1.Text = "Network Tasks"
        UltraExplorerBarGroup2.Enabled = False
        UltraExplorerBarGroup2.Expanded = False
        UltraExplorerBarGroup2.Settings.ContainerHeight = 80
        UltraExplorerBarGroup2.Visible = False
        Me.expBar.Groups.AddRange(New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup() {UltraExplorerBarGroup1, UltraExplorerBarGroup2})
        Me.expBar.GroupSettings.BorderStyleItemArea = Infragistics.Win.UIElementBorderStyle.Solid
        Me.expBar.GroupSettings.Style = Infragistics.Win.UltraWinExplorerBar.GroupStyle.LargeImages
        Me.expBar.Location = New System.Drawing.Point(0, 0)
        Me.expBar.Name = "expBar"
        Me.expBar.ShowDefaultContextMenu = False
        Me.expBar.Size = New System.Drawing.Size(181, 361)
        Me.expBar.TabIndex = 0
        Me.expBar.ViewStyle = Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarViewStyle.VisualStudio2005
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.LightGray
        Me.Panel2.Controls.Add(Me.UltraListView1)
        Me.Panel2.Controls.Add(Me.UltraButton2)
        Me.Panel2.Controls.Add(Me.progressLbl)
        Me.Panel2.Controls.Add(Me.networkScanProg)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.UltraButton1)
        Me.Panel2.Controls.Add(Me.UltraLabel1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(181, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(516, 361)
        Me.Panel2.TabIndex = 1
        '
        'UltraListView1
        '
        Me.UltraListView1.GroupHeadersVisible = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraListView1.Location = New System.Drawing.Point(7, 63)
        Me.UltraListView1.Name = "UltraListView1"
        Me.UltraListView1.Size = New System.Drawing.Size(497, 231)
        Me.UltraListView1.TabIndex = 1
        Me.UltraListView1.Text = "UltraListView1"
        UltraToolTipInfo2.Enabled = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolTipInfo2.ToolTipTitle = "This network is not permitting joins. Press and hold any button" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "on a dimmer that is part of t" & _
            "he network to allow joining."
        Me.UltraToolTipManager1.SetUltraToolTip(Me.UltraListView1, UltraToolTipInfo2)
        Me.UltraListView1.ViewSettingsList.ImageList = Me.ImageList1
        Me.UltraListView1.ViewSettingsList.MultiColumn = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "fullsignal.ico")
        Me.ImageList1.Images.SetKeyName(1, "medsignal.ico")
        Me.ImageList1.Images.SetKeyName(2, "lowsignal.ico")
        Me.ImageList1.Images.SetKeyName(3, "na.ico")
        Me.ImageList1.Images.SetKeyName(4, "NetworkDrive.ICO")
        Me.ImageList1.Images.SetKeyName(5, "NETHOOD.ICO")
        '
        'UltraButton2
        '
        Me.UltraButton2.Location = New System.Drawing.Point(429, 327)
        Me.UltraButton2.Name = "UltraButton2"
        Me.UltraButton2.Size = New System.Drawing.Size(75, 23)
        Me.UltraButton2.TabIndex = 3
        Me.UltraButton2.Text = "Close"
        '
        'progressLbl
        '
        Me.progressLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.progressLbl.Location = New System.Drawing.Point(7, 321)
        Me.progressLbl.Name = "progressLbl"
        Me.progressLbl.Size = New System.Drawing.Size(207, 31)
        Me.progressLbl.TabIndex = 5
        Me.progressLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.progressLbl.Visible = False
        '
        'networkScanProg
        '
        Me.networkScanProg.Location = New System.Drawing.Point(220, 327)
        Me.networkScanProg.Name = "networkScanProg"
        Me.networkScanProg.Size = New System.Drawing.Size(122, 25)
        Me.networkScanProg.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.networkScanProg.TabIndex = 4
        Me.networkScanProg.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(300, 14)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Click an item in the list below to connect to a zigbee network."
        '
        'UltraButton1
        '
        Me.UltraButton1.Location = New System.Drawing.Point(348, 327)
        Me.UltraButton1.Name = "UltraButton1"
        Me.UltraButton1.Size = New System.Drawing.Size(75, 23)
        Me.UltraButton1.TabIndex = 2
        Me.UltraButton1.Text = "Connect"
        '
        'UltraLabel1
        '
        Me.UltraLabel1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel1.Location = New System.Drawing.Point(7, 12)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(195, 31)
        Me.UltraLabel1.TabIndex = 1
        Me.UltraLabel1.Text = "Zigbee Networks"
        '
        'timerActiveScan
        '
        Me.timerActiveScan.Interval = 50
        '
        'UltraToolTipManager1
        '
        Me.UltraToolTipManager1.ContainingControl = Me
        Me.UltraToolTipManager1.DisplayStyle = Infragistics.Win.ToolTipDisplayStyle.BalloonTip
        '
        'AvailableNetworks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(697, 361)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AvailableNetworks"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Available Networks"
        Me.Panel1.ResumeLayout(False)
        CType(Me.expBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.UltraListView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents expBar As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraButton1 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents progressLbl As System.Windows.Forms.Label
    Friend WithEvents networkScanProg As System.Windows.Forms.ProgressBar
    Friend WithEvents timerActiveScan As System.Windows.Forms.Timer
    Friend WithEvents UltraButton2 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraToolTipManager1 As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents UltraListView1 As Infragistics.Win.UltraWinListView.UltraListView
End Class
