<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TableTopFrm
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
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("TableTopToolBar")
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send All")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send Device")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Errors")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send All")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send Device")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Errors")
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._TableTopFrm_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.deviceidLbl = New System.Windows.Forms.Label
        Me.devIDTB = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.macTB = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.shortIDTB = New System.Windows.Forms.TextBox
        Me.DevNameLbl = New System.Windows.Forms.Label
        Me.DevNameTB = New System.Windows.Forms.TextBox
        Me.devtypeLbl = New System.Windows.Forms.Label
        Me.DevTypeBox = New System.Windows.Forms.TextBox
        Me.Button1 = New Infragistics.Win.Misc.UltraButton
        Me.Button2 = New Infragistics.Win.Misc.UltraButton
        Me.Button3 = New Infragistics.Win.Misc.UltraButton
        Me.Button4 = New Infragistics.Win.Misc.UltraButton
        Me.Button5 = New Infragistics.Win.Misc.UltraButton
        Me.Button6 = New Infragistics.Win.Misc.UltraButton
        Me.Button7 = New Infragistics.Win.Misc.UltraButton
        Me.Button8 = New Infragistics.Win.Misc.UltraButton
        Me.btnGB = New System.Windows.Forms.GroupBox
        Me.loadRB = New System.Windows.Forms.RadioButton
        Me.sceneRB = New System.Windows.Forms.RadioButton
        Me.inputLbl = New System.Windows.Forms.Label
        Me.inputBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.activateBtn = New System.Windows.Forms.RadioButton
        Me.toggleBtn = New System.Windows.Forms.RadioButton
        Me.toggleGB = New System.Windows.Forms.GroupBox
        Me.BtnSetGB = New System.Windows.Forms.GroupBox
        Me.Firmwarelbl = New System.Windows.Forms.Label
        Me.firmtb = New System.Windows.Forms.TextBox
        Me.Signallbl = New System.Windows.Forms.Label
        Me.signaltb = New System.Windows.Forms.TextBox
        Me.batterylbl = New System.Windows.Forms.Label
        Me.batterytb = New System.Windows.Forms.TextBox
        Me.templbl = New System.Windows.Forms.Label
        Me.temptb = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.refreshbtn = New System.Windows.Forms.Button
        Me.sendthirdpartyCB = New System.Windows.Forms.CheckBox
        Me.replaceBtn = New System.Windows.Forms.Button
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.btnGB.SuspendLayout()
        CType(Me.inputBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toggleGB.SuspendLayout()
        Me.BtnSetGB.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraToolbarsManager1
        '
        Me.UltraToolbarsManager1.DesignerFlags = 1
        Me.UltraToolbarsManager1.DockWithinContainer = Me
        Me.UltraToolbarsManager1.LockToolbars = True
        Me.UltraToolbarsManager1.ShowFullMenusDelay = 500
        Me.UltraToolbarsManager1.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.OfficeXP
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        UltraToolbar1.Text = "TableTopToolBar"
        ButtonTool1.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3})
        Me.UltraToolbarsManager1.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        Me.UltraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.ToolbarSettings.BorderStyleDocked = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraToolbarsManager1.ToolbarSettings.FillEntireRow = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraToolbarsManager1.ToolbarSettings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        ButtonTool4.SharedProps.Caption = "Send All"
        ButtonTool5.SharedProps.Caption = "Send Device"
        ButtonTool6.SharedProps.Caption = "Errors"
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool4, ButtonTool5, ButtonTool6})
        '
        '_TableTopFrm_Toolbars_Dock_Area_Top
        '
        Me._TableTopFrm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._TableTopFrm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._TableTopFrm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._TableTopFrm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._TableTopFrm_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._TableTopFrm_Toolbars_Dock_Area_Top.Name = "_TableTopFrm_Toolbars_Dock_Area_Top"
        Me._TableTopFrm_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(644, 27)
        Me._TableTopFrm_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'deviceidLbl
        '
        Me.deviceidLbl.AutoSize = True
        Me.deviceidLbl.Location = New System.Drawing.Point(48, 45)
        Me.deviceidLbl.Name = "deviceidLbl"
        Me.deviceidLbl.Text = "Device ID"
        '
        'devIDTB
        '
        Me.devIDTB.Location = New System.Drawing.Point(106, 42)
        Me.devIDTB.Name = "devIDTB"
        Me.devIDTB.ReadOnly = True
        Me.devIDTB.Size = New System.Drawing.Size(57, 20)
        Me.devIDTB.TabIndex = 0
        Me.devIDTB.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(181, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Mac Address"
        '
        'macTB
        '
        Me.macTB.Location = New System.Drawing.Point(259, 42)
        Me.macTB.Name = "macTB"
        Me.macTB.ReadOnly = True
        Me.macTB.Size = New System.Drawing.Size(153, 20)
        Me.macTB.TabIndex = 0
        Me.macTB.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(418, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Zigbee Address"
        '
        'shortIDTB
        '
        Me.shortIDTB.Location = New System.Drawing.Point(509, 42)
        Me.shortIDTB.Name = "shortIDTB"
        Me.shortIDTB.ReadOnly = True
        Me.shortIDTB.Size = New System.Drawing.Size(58, 20)
        Me.shortIDTB.TabIndex = 0
        Me.shortIDTB.TabStop = False
        '
        'DevNameLbl
        '
        Me.DevNameLbl.AutoSize = True
        Me.DevNameLbl.Location = New System.Drawing.Point(30, 71)
        Me.DevNameLbl.Name = "DevNameLbl"
        Me.DevNameLbl.Text = "Device Name"
        '
        'DevNameTB
        '
        Me.DevNameTB.Location = New System.Drawing.Point(106, 68)
        Me.DevNameTB.MaxLength = 32
        Me.DevNameTB.Name = "DevNameTB"
        Me.DevNameTB.Size = New System.Drawing.Size(461, 20)
        Me.DevNameTB.TabIndex = 1
        '
        'devtypeLbl
        '
        Me.devtypeLbl.AutoSize = True
        Me.devtypeLbl.Location = New System.Drawing.Point(33, 97)
        Me.devtypeLbl.Name = "devtypeLbl"
        Me.devtypeLbl.Text = "Device Type"
        '
        'DevTypeBox
        '
        Me.DevTypeBox.Location = New System.Drawing.Point(106, 94)
        Me.DevTypeBox.Name = "DevTypeBox"
        Me.DevTypeBox.ReadOnly = True
        Me.DevTypeBox.Size = New System.Drawing.Size(461, 20)
        Me.DevTypeBox.TabIndex = 0
        Me.DevTypeBox.TabStop = False
        '
        'Button1
        '
        Me.Button1.AcceptsFocus = False
        Appearance1.ImageBackground = My.Resources.Resources.button
        Appearance1.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.Button1.Appearance = Appearance1
        Me.Button1.Location = New System.Drawing.Point(20, 20)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(84, 38)
        Me.Button1.TabIndex = 1
        Me.Button1.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'Button2
        '
        Me.Button2.AcceptsFocus = False
        Appearance2.ImageBackground = My.Resources.Resources.button
        Appearance2.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.Button2.Appearance = Appearance2
        Me.Button2.Location = New System.Drawing.Point(112, 20)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(84, 38)
        Me.Button2.TabIndex = 2
        Me.Button2.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'Button3
        '
        Me.Button3.AcceptsFocus = False
        Appearance3.ImageBackground = My.Resources.Resources.button
        Appearance3.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.Button3.Appearance = Appearance3
        Me.Button3.Location = New System.Drawing.Point(20, 62)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(84, 38)
        Me.Button3.TabIndex = 3
        Me.Button3.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'Button4
        '
        Me.Button4.AcceptsFocus = False
        Appearance4.ImageBackground = My.Resources.Resources.button
        Appearance4.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.Button4.Appearance = Appearance4
        Me.Button4.Location = New System.Drawing.Point(112, 62)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(84, 38)
        Me.Button4.TabIndex = 4
        Me.Button4.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'Button5
        '
        Me.Button5.AcceptsFocus = False
        Appearance5.ImageBackground = My.Resources.Resources.button
        Appearance5.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.Button5.Appearance = Appearance5
        Me.Button5.Location = New System.Drawing.Point(20, 104)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(84, 38)
        Me.Button5.TabIndex = 5
        Me.Button5.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'Button6
        '
        Me.Button6.AcceptsFocus = False
        Appearance6.ImageBackground = My.Resources.Resources.button
        Appearance6.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.Button6.Appearance = Appearance6
        Me.Button6.Location = New System.Drawing.Point(112, 104)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(84, 38)
        Me.Button6.TabIndex = 6
        Me.Button6.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'Button7
        '
        Me.Button7.AcceptsFocus = False
        Appearance7.ImageBackground = My.Resources.Resources.button
        Appearance7.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.Button7.Appearance = Appearance7
        Me.Button7.Location = New System.Drawing.Point(20, 146)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(84, 38)
        Me.Button7.TabIndex = 7
        Me.Button7.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'Button8
        '
        Me.Button8.AcceptsFocus = False
        Appearance8.ImageBackground = My.Resources.Resources.button
        Appearance8.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Stretched
        Me.Button8.Appearance = Appearance8
        Me.Button8.Location = New System.Drawing.Point(112, 146)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(84, 38)
        Me.Button8.TabIndex = 8
        Me.Button8.UseOsThemes = Infragistics.Win.DefaultableBoolean.[False]
        '
        'btnGB
        '
        Me.btnGB.Controls.Add(Me.Button1)
        Me.btnGB.Controls.Add(Me.Button2)
        Me.btnGB.Controls.Add(Me.Button3)
        Me.btnGB.Controls.Add(Me.Button4)
        Me.btnGB.Controls.Add(Me.Button5)
        Me.btnGB.Controls.Add(Me.Button6)
        Me.btnGB.Controls.Add(Me.Button7)
        Me.btnGB.Controls.Add(Me.Button8)
        Me.btnGB.Location = New System.Drawing.Point(36, 127)
        Me.btnGB.Name = "btnGB"
        Me.btnGB.Size = New System.Drawing.Size(214, 200)
        Me.btnGB.TabIndex = 2
        Me.btnGB.TabStop = False
        Me.btnGB.Text = "Buttons"
        '
        'loadRB
        '
        Me.loadRB.AutoSize = True
        Me.loadRB.Location = New System.Drawing.Point(13, 19)
        Me.loadRB.Name = "loadRB"
        Me.loadRB.TabIndex = 1
        Me.loadRB.TabStop = True
        Me.loadRB.Text = "Load"
        Me.loadRB.UseVisualStyleBackColor = True
        '
        'sceneRB
        '
        Me.sceneRB.AutoSize = True
        Me.sceneRB.Location = New System.Drawing.Point(76, 19)
        Me.sceneRB.Name = "sceneRB"
        Me.sceneRB.TabIndex = 2
        Me.sceneRB.TabStop = True
        Me.sceneRB.Text = "Scene"
        Me.sceneRB.UseVisualStyleBackColor = True
        '
        'inputLbl
        '
        Me.inputLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.inputLbl.Location = New System.Drawing.Point(6, 49)
        Me.inputLbl.Name = "inputLbl"
        Me.inputLbl.Size = New System.Drawing.Size(173, 18)
        Me.inputLbl.TabIndex = 3
        Me.inputLbl.Text = "Input"
        Me.inputLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'inputBox
        '
        Me.inputBox.DropDownListWidth = -1
        Me.inputBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.inputBox.Location = New System.Drawing.Point(6, 67)
        Me.inputBox.Name = "inputBox"
        Me.inputBox.NullText = "None Selected"
        Me.inputBox.Size = New System.Drawing.Size(173, 21)
        Me.inputBox.TabIndex = 4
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
        Me.toggleBtn.TabIndex = 1
        Me.toggleBtn.TabStop = True
        Me.toggleBtn.Text = "Toggle"
        Me.toggleBtn.UseVisualStyleBackColor = True
        '
        'toggleGB
        '
        Me.toggleGB.Controls.Add(Me.activateBtn)
        Me.toggleGB.Controls.Add(Me.toggleBtn)
        Me.toggleGB.Location = New System.Drawing.Point(6, 107)
        Me.toggleGB.Name = "toggleGB"
        Me.toggleGB.Size = New System.Drawing.Size(173, 49)
        Me.toggleGB.TabIndex = 5
        Me.toggleGB.TabStop = False
        Me.toggleGB.Text = ""
        '
        'BtnSetGB
        '
        Me.BtnSetGB.Controls.Add(Me.toggleGB)
        Me.BtnSetGB.Controls.Add(Me.inputBox)
        Me.BtnSetGB.Controls.Add(Me.inputLbl)
        Me.BtnSetGB.Controls.Add(Me.sceneRB)
        Me.BtnSetGB.Controls.Add(Me.loadRB)
        Me.BtnSetGB.Location = New System.Drawing.Point(256, 127)
        Me.BtnSetGB.Name = "BtnSetGB"
        Me.BtnSetGB.Size = New System.Drawing.Size(185, 200)
        Me.BtnSetGB.TabIndex = 3
        Me.BtnSetGB.TabStop = False
        Me.BtnSetGB.Text = "Button Settings"
        '
        'Firmwarelbl
        '
        Me.Firmwarelbl.AutoSize = True
        Me.Firmwarelbl.Location = New System.Drawing.Point(8, 20)
        Me.Firmwarelbl.Name = "Firmwarelbl"
        Me.Firmwarelbl.Text = "Firmware"
        '
        'firmtb
        '
        Me.firmtb.Location = New System.Drawing.Point(8, 36)
        Me.firmtb.Name = "firmtb"
        Me.firmtb.ReadOnly = True
        Me.firmtb.Size = New System.Drawing.Size(100, 20)
        Me.firmtb.TabIndex = 0
        Me.firmtb.TabStop = False
        '
        'Signallbl
        '
        Me.Signallbl.AutoSize = True
        Me.Signallbl.Location = New System.Drawing.Point(8, 60)
        Me.Signallbl.Name = "Signallbl"
        Me.Signallbl.Text = "Signal"
        '
        'signaltb
        '
        Me.signaltb.Location = New System.Drawing.Point(8, 76)
        Me.signaltb.Name = "signaltb"
        Me.signaltb.ReadOnly = True
        Me.signaltb.Size = New System.Drawing.Size(100, 20)
        Me.signaltb.TabIndex = 0
        Me.signaltb.TabStop = False
        '
        'batterylbl
        '
        Me.batterylbl.AutoSize = True
        Me.batterylbl.Location = New System.Drawing.Point(8, 100)
        Me.batterylbl.Name = "batterylbl"
        Me.batterylbl.Text = "Battery"
        '
        'batterytb
        '
        Me.batterytb.Location = New System.Drawing.Point(8, 116)
        Me.batterytb.Name = "batterytb"
        Me.batterytb.ReadOnly = True
        Me.batterytb.Size = New System.Drawing.Size(100, 20)
        Me.batterytb.TabIndex = 0
        Me.batterytb.TabStop = False
        '
        'templbl
        '
        Me.templbl.AutoSize = True
        Me.templbl.Location = New System.Drawing.Point(8, 140)
        Me.templbl.Name = "templbl"
        Me.templbl.Text = "Temperature"
        '
        'temptb
        '
        Me.temptb.Location = New System.Drawing.Point(8, 156)
        Me.temptb.Name = "temptb"
        Me.temptb.ReadOnly = True
        Me.temptb.Size = New System.Drawing.Size(100, 20)
        Me.temptb.TabIndex = 0
        Me.temptb.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Firmwarelbl)
        Me.GroupBox2.Controls.Add(Me.firmtb)
        Me.GroupBox2.Controls.Add(Me.Signallbl)
        Me.GroupBox2.Controls.Add(Me.signaltb)
        Me.GroupBox2.Controls.Add(Me.batterylbl)
        Me.GroupBox2.Controls.Add(Me.batterytb)
        Me.GroupBox2.Controls.Add(Me.templbl)
        Me.GroupBox2.Controls.Add(Me.temptb)
        Me.GroupBox2.Location = New System.Drawing.Point(447, 127)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(120, 200)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Status"
        '
        'refreshbtn
        '
        Me.refreshbtn.Location = New System.Drawing.Point(447, 333)
        Me.refreshbtn.Name = "refreshbtn"
        Me.refreshbtn.Size = New System.Drawing.Size(120, 29)
        Me.refreshbtn.TabIndex = 5
        Me.refreshbtn.Text = "Get Status"
        Me.refreshbtn.UseVisualStyleBackColor = True
        '
        'sendthirdpartyCB
        '
        Me.sendthirdpartyCB.AutoSize = True
        Me.sendthirdpartyCB.Location = New System.Drawing.Point(36, 339)
        Me.sendthirdpartyCB.Name = "sendthirdpartyCB"
        Me.sendthirdpartyCB.TabIndex = 6
        Me.sendthirdpartyCB.Text = "Send T-Party"
        Me.sendthirdpartyCB.UseVisualStyleBackColor = True
        '
        'replaceBtn
        '
        Me.replaceBtn.Location = New System.Drawing.Point(256, 333)
        Me.replaceBtn.Name = "replaceBtn"
        Me.replaceBtn.Size = New System.Drawing.Size(98, 29)
        Me.replaceBtn.TabIndex = 7
        Me.replaceBtn.Text = "Replace Device"
        Me.replaceBtn.UseVisualStyleBackColor = True
        Me.replaceBtn.Visible = False
        '
        'TableTopFrm
        '
        AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ClientSize = New System.Drawing.Size(644, 585)
        Me.Controls.Add(Me.refreshbtn)
        Me.Controls.Add(Me.sendthirdpartyCB)
        Me.Controls.Add(Me.replaceBtn)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.BtnSetGB)
        Me.Controls.Add(Me.btnGB)
        Me.Controls.Add(Me.DevTypeBox)
        Me.Controls.Add(Me.devtypeLbl)
        Me.Controls.Add(Me.DevNameTB)
        Me.Controls.Add(Me.DevNameLbl)
        Me.Controls.Add(Me.shortIDTB)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.macTB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.devIDTB)
        Me.Controls.Add(Me.deviceidLbl)
        Me.Controls.Add(Me._TableTopFrm_Toolbars_Dock_Area_Top)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "TableTopFrm"
        Me.Text = "Table Top Form"
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.btnGB.ResumeLayout(False)
        Me.btnGB.PerformLayout()
        CType(Me.inputBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toggleGB.ResumeLayout(False)
        Me.toggleGB.PerformLayout()
        Me.BtnSetGB.ResumeLayout(False)
        Me.BtnSetGB.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _TableTopFrm_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents deviceidLbl As System.Windows.Forms.Label
    Friend WithEvents devIDTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents macTB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents shortIDTB As System.Windows.Forms.TextBox
    Friend WithEvents DevNameLbl As System.Windows.Forms.Label
    Friend WithEvents DevNameTB As System.Windows.Forms.TextBox
    Friend WithEvents devtypeLbl As System.Windows.Forms.Label
    Friend WithEvents DevTypeBox As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Button2 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Button3 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Button4 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Button5 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Button6 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Button7 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Button8 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnGB As System.Windows.Forms.GroupBox
    Friend WithEvents loadRB As System.Windows.Forms.RadioButton
    Friend WithEvents sceneRB As System.Windows.Forms.RadioButton
    Friend WithEvents inputLbl As System.Windows.Forms.Label
    Friend WithEvents inputBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents activateBtn As System.Windows.Forms.RadioButton
    Friend WithEvents toggleBtn As System.Windows.Forms.RadioButton
    Friend WithEvents toggleGB As System.Windows.Forms.GroupBox
    Friend WithEvents BtnSetGB As System.Windows.Forms.GroupBox
    Friend WithEvents Firmwarelbl As System.Windows.Forms.Label
    Friend WithEvents firmtb As System.Windows.Forms.TextBox
    Friend WithEvents Signallbl As System.Windows.Forms.Label
    Friend WithEvents signaltb As System.Windows.Forms.TextBox
    Friend WithEvents batterylbl As System.Windows.Forms.Label
    Friend WithEvents batterytb As System.Windows.Forms.TextBox
    Friend WithEvents templbl As System.Windows.Forms.Label
    Friend WithEvents temptb As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents refreshbtn As System.Windows.Forms.Button
    Friend WithEvents sendthirdpartyCB As System.Windows.Forms.CheckBox
    Friend WithEvents replaceBtn As System.Windows.Forms.Button

End Class
