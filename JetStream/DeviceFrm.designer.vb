Partial Class DeviceFrm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("DeviceToolBar")
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send All")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send Device")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Global Settings")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Errors")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Led Intensity")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Advanced Button Settings")
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Remote Devices")
        Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send All")
        Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send Device")
        Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Global Settings")
        Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Repeater Settings")
        Dim ButtonTool12 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Led Intensity")
        Dim ButtonTool13 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Errors")
        Dim ButtonTool14 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Advanced Button Settings")
        Dim ButtonTool15 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Remote Devices")
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.deviceidLbl = New System.Windows.Forms.Label
        Me.devIDTB = New System.Windows.Forms.TextBox
        Me.devtypeLbl = New System.Windows.Forms.Label
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.DevTypeBox = New System.Windows.Forms.TextBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.SoftRateOffBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.SoftRateOnBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.DimmerCB = New System.Windows.Forms.CheckBox
        Me.softOffCB = New System.Windows.Forms.CheckBox
        Me.minLvlCB = New System.Windows.Forms.CheckBox
        Me.softOnCB = New System.Windows.Forms.CheckBox
        Me.DimRateBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.blinkBox = New System.Windows.Forms.CheckBox
        Me.Button7 = New System.Windows.Forms.Button
        Me.KeypadBox = New System.Windows.Forms.CheckBox
        Me.updtTPCB = New System.Windows.Forms.CheckBox
        Me.offBtn = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.presetLbl = New System.Windows.Forms.Label
        Me.presetBar = New System.Windows.Forms.TrackBar
        Me.levelLbl = New System.Windows.Forms.Label
        Me.updatebtn = New System.Windows.Forms.Button
        Me.DevNameTB = New System.Windows.Forms.TextBox
        Me.onBtn = New System.Windows.Forms.Button
        Me.DevNameLbl = New System.Windows.Forms.Label
        Me.shortIDTB = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.macTB = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.currentTB = New System.Windows.Forms.TextBox
        Me.currentlbl = New System.Windows.Forms.Label
        Me.levelnowlbl = New System.Windows.Forms.Label
        Me.Signallbl = New System.Windows.Forms.Label
        Me.Firmwarelbl = New System.Windows.Forms.Label
        Me.signaltb = New System.Windows.Forms.TextBox
        Me.firmtb = New System.Windows.Forms.TextBox
        Me.refreshbtn = New System.Windows.Forms.Button
        Me.levelTB = New System.Windows.Forms.TextBox
        Me.Panel2_Fill_Panel = New System.Windows.Forms.Panel
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.minlvlGB = New System.Windows.Forms.GroupBox
        Me.minimumLbl = New System.Windows.Forms.Label
        Me.minimumBar = New System.Windows.Forms.TrackBar
        Me.BtnSetGB = New System.Windows.Forms.GroupBox
        Me.setlevelLbl = New System.Windows.Forms.Label
        Me.inputBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.toggleGB = New System.Windows.Forms.GroupBox
        Me.activateBtn = New System.Windows.Forms.RadioButton
        Me.toggleBtn = New System.Windows.Forms.RadioButton
        Me.inputLbl = New System.Windows.Forms.Label
        Me.sceneRB = New System.Windows.Forms.RadioButton
        Me.loadRB = New System.Windows.Forms.RadioButton
        Me.btnGB = New System.Windows.Forms.GroupBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Button3 = New Infragistics.Win.Misc.UltraButton
        Me.Button2 = New Infragistics.Win.Misc.UltraButton
        Me.Button1 = New Infragistics.Win.Misc.UltraButton
        Me._Panel2_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._Panel2_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._Panel2_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._Panel2_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.DeviceFrm_Fill_Panel = New System.Windows.Forms.Panel
        Me.BlinkTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.SoftRateOffBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SoftRateOnBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DimRateBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.presetBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel2_Fill_Panel.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.minlvlGB.SuspendLayout()
        CType(Me.minimumBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BtnSetGB.SuspendLayout()
        CType(Me.inputBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toggleGB.SuspendLayout()
        Me.btnGB.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DeviceFrm_Fill_Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'deviceidLbl
        '
        Me.deviceidLbl.AutoSize = True
        Me.deviceidLbl.Location = New System.Drawing.Point(48, 35)
        Me.deviceidLbl.Name = "deviceidLbl"
        Me.deviceidLbl.Size = New System.Drawing.Size(52, 14)
        Me.deviceidLbl.TabIndex = 0
        Me.deviceidLbl.Text = "Device ID"
        '
        'devIDTB
        '
        Me.devIDTB.Location = New System.Drawing.Point(106, 32)
        Me.devIDTB.Name = "devIDTB"
        Me.devIDTB.ReadOnly = True
        Me.devIDTB.Size = New System.Drawing.Size(57, 20)
        Me.devIDTB.TabIndex = 0
        Me.devIDTB.TabStop = False
        '
        'devtypeLbl
        '
        Me.devtypeLbl.AutoSize = True
        Me.devtypeLbl.Location = New System.Drawing.Point(33, 87)
        Me.devtypeLbl.Name = "devtypeLbl"
        Me.devtypeLbl.Size = New System.Drawing.Size(67, 14)
        Me.devtypeLbl.TabIndex = 3
        Me.devtypeLbl.Text = "Device Type"
        '
        'UltraToolbarsManager1
        '
        Me.UltraToolbarsManager1.DesignerFlags = 1
        Me.UltraToolbarsManager1.DockWithinContainer = Me.SplitContainer1.Panel2
        Me.UltraToolbarsManager1.LockToolbars = True
        Me.UltraToolbarsManager1.ShowFullMenusDelay = 500
        Me.UltraToolbarsManager1.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.OfficeXP
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        UltraToolbar1.Text = "DeviceToolBar"
        ButtonTool1.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4, ButtonTool5, ButtonTool6, ButtonTool7})
        Me.UltraToolbarsManager1.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        Me.UltraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.ToolbarSettings.BorderStyleDocked = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraToolbarsManager1.ToolbarSettings.FillEntireRow = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraToolbarsManager1.ToolbarSettings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        ButtonTool8.SharedProps.Caption = "Send All"
        ButtonTool9.SharedProps.Caption = "Send Device"
        ButtonTool10.SharedProps.Caption = "Global Settings"
        ButtonTool11.SharedProps.Caption = "Repeater Settings"
        ButtonTool12.SharedProps.Caption = "Led Intensity"
        ButtonTool13.SharedProps.Caption = "Errors"
        ButtonTool14.SharedProps.Caption = "Advanced Button Settings"
        ButtonTool15.SharedProps.Caption = "Remote Devices"
        ButtonTool15.SharedProps.Visible = False
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool8, ButtonTool9, ButtonTool10, ButtonTool11, ButtonTool12, ButtonTool13, ButtonTool14, ButtonTool15})
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button6)
        Me.SplitContainer1.Panel1.Controls.Add(Me.deviceidLbl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DevTypeBox)
        Me.SplitContainer1.Panel1.Controls.Add(Me.devIDTB)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.devtypeLbl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.offBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.updatebtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DevNameTB)
        Me.SplitContainer1.Panel1.Controls.Add(Me.onBtn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DevNameLbl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.shortIDTB)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.macTB)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2_Fill_Panel)
        Me.SplitContainer1.Panel2.Controls.Add(Me._Panel2_Toolbars_Dock_Area_Left)
        Me.SplitContainer1.Panel2.Controls.Add(Me._Panel2_Toolbars_Dock_Area_Right)
        Me.SplitContainer1.Panel2.Controls.Add(Me._Panel2_Toolbars_Dock_Area_Top)
        Me.SplitContainer1.Panel2.Controls.Add(Me._Panel2_Toolbars_Dock_Area_Bottom)
        Me.SplitContainer1.Size = New System.Drawing.Size(644, 585)
        Me.SplitContainer1.SplitterDistance = 375
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 22
        '
        'Button5
        '
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Location = New System.Drawing.Point(295, 309)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(98, 29)
        Me.Button5.TabIndex = 9
        Me.Button5.Text = "Replace Device"
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(503, 309)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(75, 23)
        Me.Button6.TabIndex = 21
        Me.Button6.Text = "Button6"
        Me.Button6.UseVisualStyleBackColor = True
        Me.Button6.Visible = False
        '
        'DevTypeBox
        '
        Me.DevTypeBox.Location = New System.Drawing.Point(106, 84)
        Me.DevTypeBox.MaxLength = 32
        Me.DevTypeBox.Name = "DevTypeBox"
        Me.DevTypeBox.ReadOnly = True
        Me.DevTypeBox.Size = New System.Drawing.Size(461, 20)
        Me.DevTypeBox.TabIndex = 0
        Me.DevTypeBox.TabStop = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(186, 309)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(103, 29)
        Me.Button4.TabIndex = 7
        Me.Button4.Text = "Refresh"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Location = New System.Drawing.Point(36, 127)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(214, 176)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.SoftRateOffBox, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.SoftRateOnBox, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DimmerCB, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.softOffCB, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.minLvlCB, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.softOnCB, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DimRateBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.blinkBox, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Button7, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.KeypadBox, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.updtTPCB, 0, 6)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(208, 157)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'SoftRateOffBox
        '
        Me.SoftRateOffBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.SoftRateOffBox.Location = New System.Drawing.Point(102, 57)
        Me.SoftRateOffBox.Name = "SoftRateOffBox"
        Me.SoftRateOffBox.NullText = "-Soft Off Rate-"
        Me.SoftRateOffBox.Size = New System.Drawing.Size(100, 21)
        Me.SoftRateOffBox.TabIndex = 6
        '
        'SoftRateOnBox
        '
        Me.SoftRateOnBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.SoftRateOnBox.Location = New System.Drawing.Point(102, 30)
        Me.SoftRateOnBox.Name = "SoftRateOnBox"
        Me.SoftRateOnBox.NullText = "-Soft On Rate-"
        Me.SoftRateOnBox.Size = New System.Drawing.Size(100, 21)
        Me.SoftRateOnBox.TabIndex = 4
        '
        'DimmerCB
        '
        Me.DimmerCB.AutoSize = True
        Me.DimmerCB.Location = New System.Drawing.Point(3, 3)
        Me.DimmerCB.Name = "DimmerCB"
        Me.DimmerCB.Size = New System.Drawing.Size(61, 18)
        Me.DimmerCB.TabIndex = 1
        Me.DimmerCB.Text = "Dimmer"
        Me.DimmerCB.UseVisualStyleBackColor = True
        '
        'softOffCB
        '
        Me.softOffCB.AutoSize = True
        Me.softOffCB.Location = New System.Drawing.Point(3, 57)
        Me.softOffCB.Name = "softOffCB"
        Me.softOffCB.Size = New System.Drawing.Size(65, 18)
        Me.softOffCB.TabIndex = 5
        Me.softOffCB.Text = "Soft Off"
        Me.softOffCB.UseVisualStyleBackColor = True
        '
        'minLvlCB
        '
        Me.minLvlCB.AutoSize = True
        Me.minLvlCB.Location = New System.Drawing.Point(3, 84)
        Me.minLvlCB.Name = "minLvlCB"
        Me.minLvlCB.Size = New System.Drawing.Size(93, 18)
        Me.minLvlCB.TabIndex = 7
        Me.minLvlCB.Text = "Use Min Level"
        Me.minLvlCB.UseVisualStyleBackColor = True
        '
        'softOnCB
        '
        Me.softOnCB.AutoSize = True
        Me.softOnCB.Location = New System.Drawing.Point(3, 30)
        Me.softOnCB.Name = "softOnCB"
        Me.softOnCB.Size = New System.Drawing.Size(63, 18)
        Me.softOnCB.TabIndex = 3
        Me.softOnCB.Text = "Soft On"
        Me.softOnCB.UseVisualStyleBackColor = True
        '
        'DimRateBox
        '
        Me.DimRateBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.DimRateBox.Location = New System.Drawing.Point(102, 3)
        Me.DimRateBox.Name = "DimRateBox"
        Me.DimRateBox.NullText = "-Dim Rate-"
        Me.DimRateBox.Size = New System.Drawing.Size(100, 21)
        Me.DimRateBox.TabIndex = 2
        '
        'blinkBox
        '
        Me.blinkBox.AutoSize = True
        Me.blinkBox.Location = New System.Drawing.Point(102, 108)
        Me.blinkBox.Name = "blinkBox"
        Me.blinkBox.Size = New System.Drawing.Size(48, 18)
        Me.blinkBox.TabIndex = 9
        Me.blinkBox.Text = "Blink"
        Me.blinkBox.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.Location = New System.Drawing.Point(102, 132)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(100, 18)
        Me.Button7.TabIndex = 11
        Me.Button7.Text = "Button Capture"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'KeypadBox
        '
        Me.KeypadBox.AutoSize = True
        Me.KeypadBox.Location = New System.Drawing.Point(3, 108)
        Me.KeypadBox.Name = "KeypadBox"
        Me.KeypadBox.Size = New System.Drawing.Size(66, 18)
        Me.KeypadBox.TabIndex = 8
        Me.KeypadBox.Text = "Keypad "
        Me.KeypadBox.UseVisualStyleBackColor = True
        '
        'updtTPCB
        '
        Me.updtTPCB.AutoSize = True
        Me.updtTPCB.Location = New System.Drawing.Point(3, 132)
        Me.updtTPCB.Name = "updtTPCB"
        Me.updtTPCB.Size = New System.Drawing.Size(89, 18)
        Me.updtTPCB.TabIndex = 10
        Me.updtTPCB.Text = "Send T-Party"
        Me.updtTPCB.UseVisualStyleBackColor = True
        '
        'offBtn
        '
        Me.offBtn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.offBtn.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.offBtn.Location = New System.Drawing.Point(111, 309)
        Me.offBtn.Name = "offBtn"
        Me.offBtn.Size = New System.Drawing.Size(69, 29)
        Me.offBtn.TabIndex = 6
        Me.offBtn.Text = "Off"
        Me.offBtn.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.presetLbl)
        Me.GroupBox3.Controls.Add(Me.presetBar)
        Me.GroupBox3.Controls.Add(Me.levelLbl)
        Me.GroupBox3.Location = New System.Drawing.Point(414, 127)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(153, 176)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        '
        'presetLbl
        '
        Me.presetLbl.BackColor = System.Drawing.Color.Yellow
        Me.presetLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.presetLbl.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.presetLbl.Location = New System.Drawing.Point(55, 46)
        Me.presetLbl.Name = "presetLbl"
        Me.presetLbl.Size = New System.Drawing.Size(91, 123)
        Me.presetLbl.TabIndex = 2
        Me.presetLbl.Text = "100%"
        Me.presetLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'presetBar
        '
        Me.presetBar.Location = New System.Drawing.Point(6, 39)
        Me.presetBar.Maximum = 100
        Me.presetBar.Minimum = 1
        Me.presetBar.Name = "presetBar"
        Me.presetBar.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.presetBar.Size = New System.Drawing.Size(42, 130)
        Me.presetBar.TabIndex = 1
        Me.presetBar.Value = 100
        '
        'levelLbl
        '
        Me.levelLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.levelLbl.Location = New System.Drawing.Point(6, 21)
        Me.levelLbl.Name = "levelLbl"
        Me.levelLbl.Size = New System.Drawing.Size(140, 18)
        Me.levelLbl.TabIndex = 0
        Me.levelLbl.Text = "Preset Level"
        Me.levelLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'updatebtn
        '
        Me.updatebtn.Enabled = False
        Me.updatebtn.Location = New System.Drawing.Point(399, 309)
        Me.updatebtn.Name = "updatebtn"
        Me.updatebtn.Size = New System.Drawing.Size(98, 29)
        Me.updatebtn.TabIndex = 8
        Me.updatebtn.Text = "Update Firmware"
        Me.updatebtn.UseVisualStyleBackColor = True
        Me.updatebtn.Visible = False
        '
        'DevNameTB
        '
        Me.DevNameTB.Location = New System.Drawing.Point(106, 58)
        Me.DevNameTB.MaxLength = 32
        Me.DevNameTB.Name = "DevNameTB"
        Me.DevNameTB.Size = New System.Drawing.Size(461, 20)
        Me.DevNameTB.TabIndex = 1
        '
        'onBtn
        '
        Me.onBtn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.onBtn.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.onBtn.Location = New System.Drawing.Point(36, 309)
        Me.onBtn.Name = "onBtn"
        Me.onBtn.Size = New System.Drawing.Size(69, 29)
        Me.onBtn.TabIndex = 5
        Me.onBtn.Text = "On"
        Me.onBtn.UseVisualStyleBackColor = True
        '
        'DevNameLbl
        '
        Me.DevNameLbl.AutoSize = True
        Me.DevNameLbl.Location = New System.Drawing.Point(30, 61)
        Me.DevNameLbl.Name = "DevNameLbl"
        Me.DevNameLbl.Size = New System.Drawing.Size(70, 14)
        Me.DevNameLbl.TabIndex = 10
        Me.DevNameLbl.Text = "Device Name"
        '
        'shortIDTB
        '
        Me.shortIDTB.Location = New System.Drawing.Point(509, 32)
        Me.shortIDTB.Name = "shortIDTB"
        Me.shortIDTB.ReadOnly = True
        Me.shortIDTB.Size = New System.Drawing.Size(58, 20)
        Me.shortIDTB.TabIndex = 0
        Me.shortIDTB.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(181, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 14)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Mac Address"
        '
        'macTB
        '
        Me.macTB.Location = New System.Drawing.Point(259, 32)
        Me.macTB.Name = "macTB"
        Me.macTB.ReadOnly = True
        Me.macTB.Size = New System.Drawing.Size(153, 20)
        Me.macTB.TabIndex = 0
        Me.macTB.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(418, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 14)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Zigbee Address"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox2.Location = New System.Drawing.Point(256, 127)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(152, 176)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.Controls.Add(Me.currentTB, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.currentlbl, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.levelnowlbl, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Signallbl, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Firmwarelbl, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.signaltb, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.firmtb, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.refreshbtn, 1, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.levelTB, 1, 2)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 5
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(146, 157)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'currentTB
        '
        Me.currentTB.Location = New System.Drawing.Point(62, 81)
        Me.currentTB.Name = "currentTB"
        Me.currentTB.ReadOnly = True
        Me.currentTB.Size = New System.Drawing.Size(75, 20)
        Me.currentTB.TabIndex = 0
        Me.currentTB.TabStop = False
        Me.currentTB.Visible = False
        '
        'currentlbl
        '
        Me.currentlbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.currentlbl.AutoSize = True
        Me.currentlbl.Location = New System.Drawing.Point(13, 84)
        Me.currentlbl.Name = "currentlbl"
        Me.currentlbl.Size = New System.Drawing.Size(43, 14)
        Me.currentlbl.TabIndex = 24
        Me.currentlbl.Text = "Current"
        Me.currentlbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.currentlbl.Visible = False
        '
        'levelnowlbl
        '
        Me.levelnowlbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.levelnowlbl.AutoSize = True
        Me.levelnowlbl.Location = New System.Drawing.Point(23, 58)
        Me.levelnowlbl.Name = "levelnowlbl"
        Me.levelnowlbl.Size = New System.Drawing.Size(33, 14)
        Me.levelnowlbl.TabIndex = 17
        Me.levelnowlbl.Text = "Level"
        Me.levelnowlbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Signallbl
        '
        Me.Signallbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Signallbl.AutoSize = True
        Me.Signallbl.Location = New System.Drawing.Point(20, 32)
        Me.Signallbl.Name = "Signallbl"
        Me.Signallbl.Size = New System.Drawing.Size(36, 14)
        Me.Signallbl.TabIndex = 16
        Me.Signallbl.Text = "Signal"
        Me.Signallbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Firmwarelbl
        '
        Me.Firmwarelbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Firmwarelbl.AutoSize = True
        Me.Firmwarelbl.Location = New System.Drawing.Point(3, 6)
        Me.Firmwarelbl.Name = "Firmwarelbl"
        Me.Firmwarelbl.Size = New System.Drawing.Size(53, 14)
        Me.Firmwarelbl.TabIndex = 18
        Me.Firmwarelbl.Text = "Firmware"
        Me.Firmwarelbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'signaltb
        '
        Me.signaltb.Location = New System.Drawing.Point(62, 29)
        Me.signaltb.Name = "signaltb"
        Me.signaltb.ReadOnly = True
        Me.signaltb.Size = New System.Drawing.Size(75, 20)
        Me.signaltb.TabIndex = 0
        Me.signaltb.TabStop = False
        '
        'firmtb
        '
        Me.firmtb.Location = New System.Drawing.Point(62, 3)
        Me.firmtb.Name = "firmtb"
        Me.firmtb.ReadOnly = True
        Me.firmtb.Size = New System.Drawing.Size(75, 20)
        Me.firmtb.TabIndex = 0
        Me.firmtb.TabStop = False
        '
        'refreshbtn
        '
        Me.refreshbtn.Location = New System.Drawing.Point(62, 107)
        Me.refreshbtn.Name = "refreshbtn"
        Me.refreshbtn.Size = New System.Drawing.Size(75, 46)
        Me.refreshbtn.TabIndex = 1
        Me.refreshbtn.Text = "Get Signal Strength"
        Me.refreshbtn.UseVisualStyleBackColor = True
        '
        'levelTB
        '
        Me.levelTB.AcceptsTab = True
        Me.levelTB.Location = New System.Drawing.Point(62, 55)
        Me.levelTB.Name = "levelTB"
        Me.levelTB.ReadOnly = True
        Me.levelTB.Size = New System.Drawing.Size(75, 20)
        Me.levelTB.TabIndex = 0
        Me.levelTB.TabStop = False
        '
        'Panel2_Fill_Panel
        '
        Me.Panel2_Fill_Panel.Controls.Add(Me.GroupBox4)
        Me.Panel2_Fill_Panel.Controls.Add(Me.minlvlGB)
        Me.Panel2_Fill_Panel.Controls.Add(Me.BtnSetGB)
        Me.Panel2_Fill_Panel.Controls.Add(Me.btnGB)
        Me.Panel2_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel2_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2_Fill_Panel.Location = New System.Drawing.Point(0, 53)
        Me.Panel2_Fill_Panel.Name = "Panel2_Fill_Panel"
        Me.Panel2_Fill_Panel.Size = New System.Drawing.Size(644, 154)
        Me.Panel2_Fill_Panel.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.TextBox1)
        Me.GroupBox4.Location = New System.Drawing.Point(422, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(153, 39)
        Me.GroupBox4.TabIndex = 18
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Timeout (S)"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(17, 13)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(126, 20)
        Me.TextBox1.TabIndex = 4
        '
        'minlvlGB
        '
        Me.minlvlGB.Controls.Add(Me.minimumLbl)
        Me.minlvlGB.Controls.Add(Me.minimumBar)
        Me.minlvlGB.Enabled = False
        Me.minlvlGB.Location = New System.Drawing.Point(422, 53)
        Me.minlvlGB.Name = "minlvlGB"
        Me.minlvlGB.Size = New System.Drawing.Size(152, 117)
        Me.minlvlGB.TabIndex = 17
        Me.minlvlGB.TabStop = False
        Me.minlvlGB.Text = "Minimum Level"
        '
        'minimumLbl
        '
        Me.minimumLbl.BackColor = System.Drawing.Color.Gray
        Me.minimumLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.minimumLbl.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.minimumLbl.Location = New System.Drawing.Point(17, 64)
        Me.minimumLbl.Name = "minimumLbl"
        Me.minimumLbl.Size = New System.Drawing.Size(126, 46)
        Me.minimumLbl.TabIndex = 1
        Me.minimumLbl.Text = "0%"
        Me.minimumLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'minimumBar
        '
        Me.minimumBar.AutoSize = False
        Me.minimumBar.Location = New System.Drawing.Point(6, 21)
        Me.minimumBar.Maximum = 100
        Me.minimumBar.Name = "minimumBar"
        Me.minimumBar.Size = New System.Drawing.Size(140, 36)
        Me.minimumBar.TabIndex = 1
        '
        'BtnSetGB
        '
        Me.BtnSetGB.Controls.Add(Me.setlevelLbl)
        Me.BtnSetGB.Controls.Add(Me.inputBox)
        Me.BtnSetGB.Controls.Add(Me.toggleGB)
        Me.BtnSetGB.Controls.Add(Me.inputLbl)
        Me.BtnSetGB.Controls.Add(Me.sceneRB)
        Me.BtnSetGB.Controls.Add(Me.loadRB)
        Me.BtnSetGB.Location = New System.Drawing.Point(216, 8)
        Me.BtnSetGB.Name = "BtnSetGB"
        Me.BtnSetGB.Size = New System.Drawing.Size(185, 162)
        Me.BtnSetGB.TabIndex = 16
        Me.BtnSetGB.TabStop = False
        Me.BtnSetGB.Text = "Button Settings"
        '
        'setlevelLbl
        '
        Me.setlevelLbl.AutoSize = True
        Me.setlevelLbl.ForeColor = System.Drawing.Color.Red
        Me.setlevelLbl.Location = New System.Drawing.Point(6, 92)
        Me.setlevelLbl.Name = "setlevelLbl"
        Me.setlevelLbl.Size = New System.Drawing.Size(39, 14)
        Me.setlevelLbl.TabIndex = 5
        Me.setlevelLbl.Text = "Label3"
        Me.setlevelLbl.Visible = False
        '
        'inputBox
        '
        Me.inputBox.DropDownListWidth = -1
        Me.inputBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.inputBox.Location = New System.Drawing.Point(6, 67)
        Me.inputBox.Name = "inputBox"
        Me.inputBox.NullText = "None Selected"
        Me.inputBox.Size = New System.Drawing.Size(173, 21)
        Me.inputBox.TabIndex = 3
        '
        'toggleGB
        '
        Me.toggleGB.Controls.Add(Me.activateBtn)
        Me.toggleGB.Controls.Add(Me.toggleBtn)
        Me.toggleGB.Location = New System.Drawing.Point(6, 107)
        Me.toggleGB.Name = "toggleGB"
        Me.toggleGB.Size = New System.Drawing.Size(173, 49)
        Me.toggleGB.TabIndex = 4
        Me.toggleGB.TabStop = False
        '
        'activateBtn
        '
        Me.activateBtn.Location = New System.Drawing.Point(70, 20)
        Me.activateBtn.Name = "activateBtn"
        Me.activateBtn.Size = New System.Drawing.Size(90, 18)
        Me.activateBtn.TabIndex = 2
        Me.activateBtn.TabStop = True
        Me.activateBtn.Text = "Activate Only"
        Me.activateBtn.UseVisualStyleBackColor = True
        '
        'toggleBtn
        '
        Me.toggleBtn.AutoSize = True
        Me.toggleBtn.Location = New System.Drawing.Point(7, 20)
        Me.toggleBtn.Name = "toggleBtn"
        Me.toggleBtn.Size = New System.Drawing.Size(57, 18)
        Me.toggleBtn.TabIndex = 1
        Me.toggleBtn.TabStop = True
        Me.toggleBtn.Text = "Toggle"
        Me.toggleBtn.UseVisualStyleBackColor = True
        '
        'inputLbl
        '
        Me.inputLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.inputLbl.Location = New System.Drawing.Point(6, 49)
        Me.inputLbl.Name = "inputLbl"
        Me.inputLbl.Size = New System.Drawing.Size(173, 18)
        Me.inputLbl.TabIndex = 4
        Me.inputLbl.Text = "Input"
        Me.inputLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sceneRB
        '
        Me.sceneRB.AutoSize = True
        Me.sceneRB.Location = New System.Drawing.Point(76, 19)
        Me.sceneRB.Name = "sceneRB"
        Me.sceneRB.Size = New System.Drawing.Size(56, 18)
        Me.sceneRB.TabIndex = 2
        Me.sceneRB.TabStop = True
        Me.sceneRB.Text = "Scene"
        Me.sceneRB.UseVisualStyleBackColor = True
        '
        'loadRB
        '
        Me.loadRB.AutoSize = True
        Me.loadRB.Location = New System.Drawing.Point(13, 19)
        Me.loadRB.Name = "loadRB"
        Me.loadRB.Size = New System.Drawing.Size(49, 18)
        Me.loadRB.TabIndex = 1
        Me.loadRB.TabStop = True
        Me.loadRB.Text = "Load"
        Me.loadRB.UseVisualStyleBackColor = True
        '
        'btnGB
        '
        Me.btnGB.Controls.Add(Me.PictureBox1)
        Me.btnGB.Controls.Add(Me.Button3)
        Me.btnGB.Controls.Add(Me.Button2)
        Me.btnGB.Controls.Add(Me.Button1)
        Me.btnGB.Location = New System.Drawing.Point(43, 8)
        Me.btnGB.Name = "btnGB"
        Me.btnGB.Size = New System.Drawing.Size(152, 162)
        Me.btnGB.TabIndex = 15
        Me.btnGB.TabStop = False
        Me.btnGB.Text = "Buttons"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.Lampps1
        Me.PictureBox1.Location = New System.Drawing.Point(20, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(107, 137)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'Button3
        '
        Me.Button3.AcceptsFocus = False
        Appearance3.ImageBackground = My.Resources.Resources.button
        Me.Button3.Appearance = Appearance3
        Me.Button3.Location = New System.Drawing.Point(33, 105)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(84, 46)
        Me.Button3.StyleSetName = " DeviceArr(deviceID).buttonArr(X).ControlID"
        Me.Button3.TabIndex = 3
        Me.Button3.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'Button2
        '
        Me.Button2.AcceptsFocus = False
        Appearance4.ImageBackground = My.Resources.Resources.button
        Me.Button2.Appearance = Appearance4
        Me.Button2.Location = New System.Drawing.Point(33, 62)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(84, 41)
        Me.Button2.StyleSetName = " DeviceArr(deviceID).buttonArr(X).ControlID"
        Me.Button2.TabIndex = 2
        Me.Button2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'Button1
        '
        Me.Button1.AcceptsFocus = False
        Appearance5.ImageBackground = My.Resources.Resources.button2
        Appearance5.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Appearance5.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance5.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.Button1.Appearance = Appearance5
        Me.Button1.Location = New System.Drawing.Point(33, 18)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(84, 42)
        Me.Button1.StyleSetName = " DeviceArr(deviceID).buttonArr(X).ControlID"
        Me.Button1.TabIndex = 1
        Me.Button1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        '_Panel2_Toolbars_Dock_Area_Left
        '
        Me._Panel2_Toolbars_Dock_Area_Left.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._Panel2_Toolbars_Dock_Area_Left.BackColor = System.Drawing.SystemColors.Control
        Me._Panel2_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._Panel2_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Panel2_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 53)
        Me._Panel2_Toolbars_Dock_Area_Left.Name = "_Panel2_Toolbars_Dock_Area_Left"
        Me._Panel2_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 154)
        Me._Panel2_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_Panel2_Toolbars_Dock_Area_Right
        '
        Me._Panel2_Toolbars_Dock_Area_Right.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._Panel2_Toolbars_Dock_Area_Right.BackColor = System.Drawing.SystemColors.Control
        Me._Panel2_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._Panel2_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Panel2_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(644, 53)
        Me._Panel2_Toolbars_Dock_Area_Right.Name = "_Panel2_Toolbars_Dock_Area_Right"
        Me._Panel2_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 154)
        Me._Panel2_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_Panel2_Toolbars_Dock_Area_Top
        '
        Me._Panel2_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._Panel2_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._Panel2_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._Panel2_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Panel2_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._Panel2_Toolbars_Dock_Area_Top.Name = "_Panel2_Toolbars_Dock_Area_Top"
        Me._Panel2_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(644, 53)
        Me._Panel2_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_Panel2_Toolbars_Dock_Area_Bottom
        '
        Me._Panel2_Toolbars_Dock_Area_Bottom.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._Panel2_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.SystemColors.Control
        Me._Panel2_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._Panel2_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Panel2_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 207)
        Me._Panel2_Toolbars_Dock_Area_Bottom.Name = "_Panel2_Toolbars_Dock_Area_Bottom"
        Me._Panel2_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(644, 0)
        Me._Panel2_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'DeviceFrm_Fill_Panel
        '
        Me.DeviceFrm_Fill_Panel.Controls.Add(Me.SplitContainer1)
        Me.DeviceFrm_Fill_Panel.Cursor = System.Windows.Forms.Cursors.Default
        Me.DeviceFrm_Fill_Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DeviceFrm_Fill_Panel.Location = New System.Drawing.Point(0, 0)
        Me.DeviceFrm_Fill_Panel.Name = "DeviceFrm_Fill_Panel"
        Me.DeviceFrm_Fill_Panel.Size = New System.Drawing.Size(644, 585)
        Me.DeviceFrm_Fill_Panel.TabIndex = 0
        '
        'BlinkTimer
        '
        Me.BlinkTimer.Interval = 1000
        '
        'DeviceFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(644, 585)
        Me.Controls.Add(Me.DeviceFrm_Fill_Panel)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "DeviceFrm"
        Me.Text = "Device Form"
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.SoftRateOffBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SoftRateOnBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DimRateBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.presetBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.Panel2_Fill_Panel.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.minlvlGB.ResumeLayout(False)
        CType(Me.minimumBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BtnSetGB.ResumeLayout(False)
        Me.BtnSetGB.PerformLayout()
        CType(Me.inputBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toggleGB.ResumeLayout(False)
        Me.toggleGB.PerformLayout()
        Me.btnGB.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DeviceFrm_Fill_Panel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
