<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScenesFrm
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
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("SceneToolBar")
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send All")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send Scene")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Activate Scene")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Deactivate Scene")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Add Devices")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Bridge Inputs")
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Global Settings")
        Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Inputs")
        Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send All")
        Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Send Scene")
        Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Activate Scene")
        Dim ButtonTool12 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Deactivate Scene")
        Dim ButtonTool13 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Add Devices")
        Dim ButtonTool14 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Bridge Inputs")
        Dim ButtonTool15 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Global Settings")
        Dim ButtonTool16 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Inputs")
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._ScenesFrm_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.nameLbl = New System.Windows.Forms.Label
        Me.nameBox = New System.Windows.Forms.TextBox
        Me.idLbl = New System.Windows.Forms.Label
        Me.idBox = New System.Windows.Forms.TextBox
        Me.controlPnl = New System.Windows.Forms.Panel
        Me.devlb = New Infragistics.Win.UltraWinListView.UltraListView
        Me.devGB = New System.Windows.Forms.GroupBox
        Me.eventslb = New Infragistics.Win.UltraWinListView.UltraListView
        Me.eventsGB = New System.Windows.Forms.GroupBox
        Me.inputslb = New Infragistics.Win.UltraWinListView.UltraListView
        Me.inputsGB = New System.Windows.Forms.GroupBox
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.devlb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.devGB.SuspendLayout()
        CType(Me.eventslb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.eventsGB.SuspendLayout()
        CType(Me.inputslb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.inputsGB.SuspendLayout()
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
        UltraToolbar1.Text = "SceneToolBar"
        ButtonTool1.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4, ButtonTool5, ButtonTool6, ButtonTool7, ButtonTool8})
        Me.UltraToolbarsManager1.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1})
        Me.UltraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.ToolbarSettings.BorderStyleDocked = Infragistics.Win.UIElementBorderStyle.Solid
        Me.UltraToolbarsManager1.ToolbarSettings.FillEntireRow = Infragistics.Win.DefaultableBoolean.[True]
        Me.UltraToolbarsManager1.ToolbarSettings.ToolDisplayStyle = Infragistics.Win.UltraWinToolbars.ToolDisplayStyle.TextOnlyAlways
        ButtonTool9.SharedProps.Caption = "Send All"
        ButtonTool10.SharedProps.Caption = "Send Scene"
        ButtonTool11.SharedProps.Caption = "Activate Scene"
        ButtonTool12.SharedProps.Caption = "Deactivate Scene"
        ButtonTool13.SharedProps.Caption = "Add Devices"
        ButtonTool14.SharedProps.Caption = "Bridge Inputs"
        ButtonTool15.SharedProps.Caption = "Global Settings"
        ButtonTool16.SharedProps.Caption = "Inputs"
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool9, ButtonTool10, ButtonTool11, ButtonTool12, ButtonTool13, ButtonTool14, ButtonTool15, ButtonTool16})
        '
        '_ScenesFrm_Toolbars_Dock_Area_Top
        '
        Me._ScenesFrm_Toolbars_Dock_Area_Top.AccessibleRole = System.Windows.Forms.AccessibleRole.Grouping
        Me._ScenesFrm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.SystemColors.Control
        Me._ScenesFrm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._ScenesFrm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._ScenesFrm_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._ScenesFrm_Toolbars_Dock_Area_Top.Name = "_ScenesFrm_Toolbars_Dock_Area_Top"
        Me._ScenesFrm_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(644, 27)
        Me._ScenesFrm_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'nameLbl
        '
        Me.nameLbl.AutoSize = True
        Me.nameLbl.Location = New System.Drawing.Point(12, 41)
        Me.nameLbl.Name = "nameLbl"
        Me.nameLbl.Text = "Scene Name"
        '
        'nameBox
        '
        Me.nameBox.Location = New System.Drawing.Point(82, 38)
        Me.nameBox.MaxLength = 20
        Me.nameBox.Name = "nameBox"
        Me.nameBox.Size = New System.Drawing.Size(220, 20)
        Me.nameBox.TabIndex = 1
        '
        'idLbl
        '
        Me.idLbl.AutoSize = True
        Me.idLbl.Location = New System.Drawing.Point(320, 41)
        Me.idLbl.Name = "idLbl"
        Me.idLbl.Text = "Scene ID"
        '
        'idBox
        '
        Me.idBox.Location = New System.Drawing.Point(372, 38)
        Me.idBox.Name = "idBox"
        Me.idBox.ReadOnly = True
        Me.idBox.Size = New System.Drawing.Size(57, 20)
        Me.idBox.TabIndex = 0
        Me.idBox.TabStop = False
        '
        'controlPnl
        '
        Me.controlPnl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.controlPnl.AutoScroll = True
        Me.controlPnl.Location = New System.Drawing.Point(0, 68)
        Me.controlPnl.Name = "controlPnl"
        Me.controlPnl.Size = New System.Drawing.Size(440, 517)
        Me.controlPnl.TabIndex = 2
        '
        'devlb
        '
        Me.devlb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.devlb.Name = "devlb"
        Me.devlb.TabIndex = 0
        Me.devlb.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List
        '
        'devGB
        '
        Me.devGB.Controls.Add(Me.devlb)
        Me.devGB.Location = New System.Drawing.Point(446, 68)
        Me.devGB.Name = "devGB"
        Me.devGB.Size = New System.Drawing.Size(190, 170)
        Me.devGB.TabIndex = 3
        Me.devGB.TabStop = False
        Me.devGB.Text = "Buttons"
        '
        'eventslb
        '
        Me.eventslb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.eventslb.Name = "eventslb"
        Me.eventslb.TabIndex = 0
        Me.eventslb.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List
        '
        'eventsGB
        '
        Me.eventsGB.Controls.Add(Me.eventslb)
        Me.eventsGB.Location = New System.Drawing.Point(446, 244)
        Me.eventsGB.Name = "eventsGB"
        Me.eventsGB.Size = New System.Drawing.Size(190, 160)
        Me.eventsGB.TabIndex = 4
        Me.eventsGB.TabStop = False
        Me.eventsGB.Text = "Events"
        '
        'inputslb
        '
        Me.inputslb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.inputslb.Name = "inputslb"
        Me.inputslb.TabIndex = 0
        Me.inputslb.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List
        '
        'inputsGB
        '
        Me.inputsGB.Controls.Add(Me.inputslb)
        Me.inputsGB.Location = New System.Drawing.Point(446, 410)
        Me.inputsGB.Name = "inputsGB"
        Me.inputsGB.Size = New System.Drawing.Size(190, 160)
        Me.inputsGB.TabIndex = 5
        Me.inputsGB.TabStop = False
        Me.inputsGB.Text = "Inputs"
        Me.devGB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.eventsGB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.inputsGB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        'ScenesFrm
        '
        AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        ClientSize = New System.Drawing.Size(644, 585)
        Me.Controls.Add(Me.inputsGB)
        Me.Controls.Add(Me.eventsGB)
        Me.Controls.Add(Me.devGB)
        Me.Controls.Add(Me.controlPnl)
        Me.Controls.Add(Me.idBox)
        Me.Controls.Add(Me.idLbl)
        Me.Controls.Add(Me.nameBox)
        Me.Controls.Add(Me.nameLbl)
        Me.Controls.Add(Me._ScenesFrm_Toolbars_Dock_Area_Top)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "ScenesFrm"
        Me.Text = "Scene Form"
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.devlb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.devGB.ResumeLayout(False)
        Me.devGB.PerformLayout()
        CType(Me.eventslb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.eventsGB.ResumeLayout(False)
        Me.eventsGB.PerformLayout()
        CType(Me.inputslb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.inputsGB.ResumeLayout(False)
        Me.inputsGB.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _ScenesFrm_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents nameLbl As System.Windows.Forms.Label
    Friend WithEvents nameBox As System.Windows.Forms.TextBox
    Friend WithEvents idLbl As System.Windows.Forms.Label
    Friend WithEvents idBox As System.Windows.Forms.TextBox
    Friend WithEvents controlPnl As System.Windows.Forms.Panel
    Friend WithEvents devlb As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents devGB As System.Windows.Forms.GroupBox
    Friend WithEvents eventslb As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents eventsGB As System.Windows.Forms.GroupBox
    Friend WithEvents inputslb As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents inputsGB As System.Windows.Forms.GroupBox

End Class
