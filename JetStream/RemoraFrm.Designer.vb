<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RemoraFrm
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
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("RemoraToolBar")
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send All")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send Device")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Errors")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Edit Event")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Test Event")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Third Party Settings")
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send All")
        Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send Device")
        Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Errors")
        Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Edit Event")
        Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Test Event")
        Dim ButtonTool12 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Third Party Settings")
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._RemoraFrm_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.UltraCalendarInfo1 = New Infragistics.Win.UltraWinSchedule.UltraCalendarInfo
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
        Me.tpbox = New System.Windows.Forms.CheckBox
        Me.replaceBtn = New System.Windows.Forms.Button
        Me.MonthCalendar1 = New System.Windows.Forms.MonthCalendar
        Me.dayLB = New System.Windows.Forms.ListBox
        Me.eventsLB = New System.Windows.Forms.ListBox
        Me.eventsGB = New System.Windows.Forms.GroupBox
        Me.Signallbl = New System.Windows.Forms.Label
        Me.signaltb = New System.Windows.Forms.TextBox
        Me.Firmwarelbl = New System.Windows.Forms.Label
        Me.firmtb = New System.Windows.Forms.TextBox
        Me.timeLbl = New System.Windows.Forms.Label
        Me.clockLbl = New System.Windows.Forms.Label
        Me.refreshbtn = New System.Windows.Forms.Button
        Me.statusGB = New System.Windows.Forms.GroupBox
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.eventsGB.SuspendLayout()
        Me.statusGB.SuspendLayout()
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
        UltraToolbar1.Text = "RemoraToolBar"
        ButtonTool1.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4, ButtonTool5, ButtonTool6})
        Me.UltraToolbarsManager1.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        Me.UltraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.ToolbarSettings.BorderStyleDocked = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraToolbarsManager1.ToolbarSettings.FillEntireRow = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraToolbarsManager1.ToolbarSettings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        ButtonTool7.SharedProps.Caption = "Send All"
        ButtonTool8.SharedProps.Caption = "Send Device"
        ButtonTool9.SharedProps.Caption = "Errors"
        ButtonTool10.SharedProps.Caption = "Edit Event"
        ButtonTool11.SharedProps.Caption = "Test Event"
        ButtonTool12.SharedProps.Caption = "Third Party Settings"
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool7, ButtonTool8, ButtonTool9, ButtonTool10, ButtonTool11, ButtonTool12})
        '
        '_RemoraFrm_Toolbars_Dock_Area_Top
        '
        Me._RemoraFrm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._RemoraFrm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._RemoraFrm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._RemoraFrm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._RemoraFrm_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._RemoraFrm_Toolbars_Dock_Area_Top.Name = "_RemoraFrm_Toolbars_Dock_Area_Top"
        Me._RemoraFrm_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(644, 27)
        Me._RemoraFrm_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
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
        'tpbox
        '
        Me.tpbox.AutoSize = True
        Me.tpbox.Location = New System.Drawing.Point(106, 122)
        Me.tpbox.Name = "tpbox"
        Me.tpbox.TabIndex = 2
        Me.tpbox.Text = "Send T-Party"
        Me.tpbox.UseVisualStyleBackColor = True
        '
        'replaceBtn
        '
        Me.replaceBtn.Location = New System.Drawing.Point(259, 118)
        Me.replaceBtn.Name = "replaceBtn"
        Me.replaceBtn.Size = New System.Drawing.Size(98, 29)
        Me.replaceBtn.TabIndex = 3
        Me.replaceBtn.Text = "Replace Device"
        Me.replaceBtn.UseVisualStyleBackColor = True
        Me.replaceBtn.Visible = False
        '
        'MonthCalendar1
        '
        Me.MonthCalendar1.Location = New System.Drawing.Point(36, 156)
        Me.MonthCalendar1.MaxSelectionCount = 1
        Me.MonthCalendar1.Name = "MonthCalendar1"
        Me.MonthCalendar1.TabIndex = 4
        '
        'dayLB
        '
        Me.dayLB.IntegralHeight = False
        Me.dayLB.Location = New System.Drawing.Point(36, 330)
        Me.dayLB.Name = "dayLB"
        Me.dayLB.Size = New System.Drawing.Size(227, 130)
        Me.dayLB.TabIndex = 5
        '
        'eventsLB
        '
        Me.eventsLB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.eventsLB.IntegralHeight = False
        Me.eventsLB.Name = "eventsLB"
        Me.eventsLB.TabIndex = 0
        '
        'eventsGB
        '
        Me.eventsGB.Controls.Add(Me.eventsLB)
        Me.eventsGB.Location = New System.Drawing.Point(276, 150)
        Me.eventsGB.Name = "eventsGB"
        Me.eventsGB.Size = New System.Drawing.Size(150, 310)
        Me.eventsGB.TabIndex = 6
        Me.eventsGB.TabStop = False
        Me.eventsGB.Text = "Events"
        '
        'Signallbl
        '
        Me.Signallbl.AutoSize = True
        Me.Signallbl.Location = New System.Drawing.Point(8, 20)
        Me.Signallbl.Name = "Signallbl"
        Me.Signallbl.Text = "Signal"
        '
        'signaltb
        '
        Me.signaltb.Location = New System.Drawing.Point(8, 36)
        Me.signaltb.Name = "signaltb"
        Me.signaltb.ReadOnly = True
        Me.signaltb.Size = New System.Drawing.Size(120, 20)
        Me.signaltb.TabIndex = 0
        Me.signaltb.TabStop = False
        '
        'Firmwarelbl
        '
        Me.Firmwarelbl.AutoSize = True
        Me.Firmwarelbl.Location = New System.Drawing.Point(8, 60)
        Me.Firmwarelbl.Name = "Firmwarelbl"
        Me.Firmwarelbl.Text = "Firmware"
        '
        'firmtb
        '
        Me.firmtb.Location = New System.Drawing.Point(8, 76)
        Me.firmtb.Name = "firmtb"
        Me.firmtb.ReadOnly = True
        Me.firmtb.Size = New System.Drawing.Size(120, 20)
        Me.firmtb.TabIndex = 0
        Me.firmtb.TabStop = False
        '
        'timeLbl
        '
        Me.timeLbl.AutoSize = True
        Me.timeLbl.Location = New System.Drawing.Point(8, 100)
        Me.timeLbl.Name = "timeLbl"
        Me.timeLbl.Text = "Clock"
        '
        'clockLbl
        '
        Me.clockLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.clockLbl.Location = New System.Drawing.Point(8, 116)
        Me.clockLbl.Name = "clockLbl"
        Me.clockLbl.Size = New System.Drawing.Size(120, 44)
        Me.clockLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'refreshbtn
        '
        Me.refreshbtn.Location = New System.Drawing.Point(8, 160)
        Me.refreshbtn.Name = "refreshbtn"
        Me.refreshbtn.Size = New System.Drawing.Size(120, 29)
        Me.refreshbtn.TabIndex = 7
        Me.refreshbtn.Text = "Refresh"
        Me.refreshbtn.UseVisualStyleBackColor = True
        '
        'statusGB
        '
        Me.statusGB.Controls.Add(Me.Signallbl)
        Me.statusGB.Controls.Add(Me.signaltb)
        Me.statusGB.Controls.Add(Me.Firmwarelbl)
        Me.statusGB.Controls.Add(Me.firmtb)
        Me.statusGB.Controls.Add(Me.timeLbl)
        Me.statusGB.Controls.Add(Me.clockLbl)
        Me.statusGB.Controls.Add(Me.refreshbtn)
        Me.statusGB.Location = New System.Drawing.Point(436, 150)
        Me.statusGB.Name = "statusGB"
        Me.statusGB.Size = New System.Drawing.Size(136, 200)
        Me.statusGB.TabIndex = 7
        Me.statusGB.TabStop = False
        Me.statusGB.Text = "Bridge"
        '
        'RemoraFrm
        '
        AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ClientSize = New System.Drawing.Size(644, 585)
        Me.Controls.Add(Me.statusGB)
        Me.Controls.Add(Me.eventsGB)
        Me.Controls.Add(Me.dayLB)
        Me.Controls.Add(Me.MonthCalendar1)
        Me.Controls.Add(Me.replaceBtn)
        Me.Controls.Add(Me.tpbox)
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
        Me.Controls.Add(Me._RemoraFrm_Toolbars_Dock_Area_Top)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "RemoraFrm"
        Me.Text = "Bridge Form"
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.eventsGB.ResumeLayout(False)
        Me.eventsGB.PerformLayout()
        Me.statusGB.ResumeLayout(False)
        Me.statusGB.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _RemoraFrm_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraCalendarInfo1 As Infragistics.Win.UltraWinSchedule.UltraCalendarInfo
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
    Friend WithEvents tpbox As System.Windows.Forms.CheckBox
    Friend WithEvents replaceBtn As System.Windows.Forms.Button
    Friend WithEvents MonthCalendar1 As System.Windows.Forms.MonthCalendar
    Friend WithEvents dayLB As System.Windows.Forms.ListBox
    Friend WithEvents eventsLB As System.Windows.Forms.ListBox
    Friend WithEvents eventsGB As System.Windows.Forms.GroupBox
    Friend WithEvents Signallbl As System.Windows.Forms.Label
    Friend WithEvents signaltb As System.Windows.Forms.TextBox
    Friend WithEvents Firmwarelbl As System.Windows.Forms.Label
    Friend WithEvents firmtb As System.Windows.Forms.TextBox
    Friend WithEvents timeLbl As System.Windows.Forms.Label
    Friend WithEvents clockLbl As System.Windows.Forms.Label
    Friend WithEvents refreshbtn As System.Windows.Forms.Button
    Friend WithEvents statusGB As System.Windows.Forms.GroupBox

End Class
