<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeviceNameFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeviceNameFrm))
        Me.DeviceNametb = New System.Windows.Forms.TextBox
        Me.deviceIDTB = New System.Windows.Forms.TextBox
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.locationbox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.Label1 = New System.Windows.Forms.Label
        Me.DevTypeBox = New System.Windows.Forms.TextBox
        Me.DeviceNameLBl = New System.Windows.Forms.Label
        Me.DeviceID = New System.Windows.Forms.Label
        Me.DeviceTypeLbl = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SoftRateOffBox = New System.Windows.Forms.ComboBox
        Me.SoftRateOffLbl = New System.Windows.Forms.Label
        Me.dimRateBox = New System.Windows.Forms.ComboBox
        Me.SoftRateOnBox = New System.Windows.Forms.ComboBox
        Me.DimRatelbl = New System.Windows.Forms.Label
        Me.SoftRateOnlbl = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SoftOffCB = New System.Windows.Forms.CheckBox
        Me.SoftonCB = New System.Windows.Forms.CheckBox
        Me.DimmerCB = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.locationbox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DeviceNametb
        '
        Me.DeviceNametb.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DeviceNametb.Location = New System.Drawing.Point(106, 29)
        Me.DeviceNametb.MaxLength = 32
        Me.DeviceNametb.Name = "DeviceNametb"
        Me.DeviceNametb.Size = New System.Drawing.Size(289, 20)
        Me.DeviceNametb.TabIndex = 1
        '
        'deviceIDTB
        '
        Me.deviceIDTB.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.deviceIDTB.Location = New System.Drawing.Point(106, 3)
        Me.deviceIDTB.Name = "deviceIDTB"
        Me.deviceIDTB.ReadOnly = True
        Me.deviceIDTB.Size = New System.Drawing.Size(142, 20)
        Me.deviceIDTB.TabIndex = 0
        Me.deviceIDTB.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.locationbox, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.DevTypeBox, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.deviceIDTB, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DeviceNametb, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DeviceNameLBl, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DeviceID, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DeviceTypeLbl, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 4)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(461, 207)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'locationbox
        '
        Me.locationbox.DropDownListWidth = -1
        Me.locationbox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.locationbox.Location = New System.Drawing.Point(106, 81)
        Me.locationbox.Name = "locationbox"
        Me.locationbox.Nullable = False
        Me.locationbox.Size = New System.Drawing.Size(142, 21)
        Me.locationbox.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(52, 84)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 14)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Location"
        '
        'DevTypeBox
        '
        Me.DevTypeBox.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.DevTypeBox.Location = New System.Drawing.Point(106, 55)
        Me.DevTypeBox.Name = "DevTypeBox"
        Me.DevTypeBox.ReadOnly = True
        Me.DevTypeBox.Size = New System.Drawing.Size(289, 20)
        Me.DevTypeBox.TabIndex = 0
        Me.DevTypeBox.TabStop = False
        '
        'DeviceNameLBl
        '
        Me.DeviceNameLBl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DeviceNameLBl.AutoSize = True
        Me.DeviceNameLBl.Location = New System.Drawing.Point(30, 32)
        Me.DeviceNameLBl.Name = "DeviceNameLBl"
        Me.DeviceNameLBl.Size = New System.Drawing.Size(70, 14)
        Me.DeviceNameLBl.TabIndex = 7
        Me.DeviceNameLBl.Text = "Device Name"
        '
        'DeviceID
        '
        Me.DeviceID.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DeviceID.AutoSize = True
        Me.DeviceID.Location = New System.Drawing.Point(15, 6)
        Me.DeviceID.Name = "DeviceID"
        Me.DeviceID.Size = New System.Drawing.Size(85, 14)
        Me.DeviceID.TabIndex = 6
        Me.DeviceID.Text = "Zigbee Address"
        '
        'DeviceTypeLbl
        '
        Me.DeviceTypeLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.DeviceTypeLbl.AutoSize = True
        Me.DeviceTypeLbl.Location = New System.Drawing.Point(33, 58)
        Me.DeviceTypeLbl.Name = "DeviceTypeLbl"
        Me.DeviceTypeLbl.Size = New System.Drawing.Size(67, 14)
        Me.DeviceTypeLbl.TabIndex = 10
        Me.DeviceTypeLbl.Text = "Device Type"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.SoftRateOffBox)
        Me.GroupBox2.Controls.Add(Me.SoftRateOffLbl)
        Me.GroupBox2.Controls.Add(Me.dimRateBox)
        Me.GroupBox2.Controls.Add(Me.SoftRateOnBox)
        Me.GroupBox2.Controls.Add(Me.DimRatelbl)
        Me.GroupBox2.Controls.Add(Me.SoftRateOnlbl)
        Me.GroupBox2.Location = New System.Drawing.Point(106, 108)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(289, 96)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        '
        'SoftRateOffBox
        '
        Me.SoftRateOffBox.FormattingEnabled = True
        Me.SoftRateOffBox.ItemHeight = 14
        Me.SoftRateOffBox.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "9", "11", "13", "16", "19", "23", "28", "34", "41", "49", "60", "75", "90", "110", "140", "175", "210", "250", "300", "380", "450", "550", "675", "800"})
        Me.SoftRateOffBox.Location = New System.Drawing.Point(104, 49)
        Me.SoftRateOffBox.Name = "SoftRateOffBox"
        Me.SoftRateOffBox.Size = New System.Drawing.Size(80, 22)
        Me.SoftRateOffBox.TabIndex = 2
        '
        'SoftRateOffLbl
        '
        Me.SoftRateOffLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SoftRateOffLbl.Location = New System.Drawing.Point(104, 32)
        Me.SoftRateOffLbl.Name = "SoftRateOffLbl"
        Me.SoftRateOffLbl.Size = New System.Drawing.Size(80, 17)
        Me.SoftRateOffLbl.TabIndex = 9
        Me.SoftRateOffLbl.Text = "Soft Off Rate"
        Me.SoftRateOffLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dimRateBox
        '
        Me.dimRateBox.FormattingEnabled = True
        Me.dimRateBox.ItemHeight = 14
        Me.dimRateBox.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "9", "11", "13", "16", "19", "23", "28", "34", "41", "49", "60", "75", "90", "110", "140", "175", "210", "250", "300", "380", "450", "550", "675", "800"})
        Me.dimRateBox.Location = New System.Drawing.Point(190, 49)
        Me.dimRateBox.Name = "dimRateBox"
        Me.dimRateBox.Size = New System.Drawing.Size(80, 22)
        Me.dimRateBox.TabIndex = 3
        '
        'SoftRateOnBox
        '
        Me.SoftRateOnBox.FormattingEnabled = True
        Me.SoftRateOnBox.ItemHeight = 14
        Me.SoftRateOnBox.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "9", "11", "13", "16", "19", "23", "28", "34", "41", "49", "60", "75", "90", "110", "140", "175", "210", "250", "300", "380", "450", "550", "675", "800"})
        Me.SoftRateOnBox.Location = New System.Drawing.Point(18, 49)
        Me.SoftRateOnBox.Name = "SoftRateOnBox"
        Me.SoftRateOnBox.Size = New System.Drawing.Size(80, 22)
        Me.SoftRateOnBox.TabIndex = 1
        '
        'DimRatelbl
        '
        Me.DimRatelbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DimRatelbl.Location = New System.Drawing.Point(190, 32)
        Me.DimRatelbl.Name = "DimRatelbl"
        Me.DimRatelbl.Size = New System.Drawing.Size(80, 17)
        Me.DimRatelbl.TabIndex = 3
        Me.DimRatelbl.Text = "Dim Rate"
        Me.DimRatelbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SoftRateOnlbl
        '
        Me.SoftRateOnlbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SoftRateOnlbl.Location = New System.Drawing.Point(18, 32)
        Me.SoftRateOnlbl.Name = "SoftRateOnlbl"
        Me.SoftRateOnlbl.Size = New System.Drawing.Size(80, 17)
        Me.SoftRateOnlbl.TabIndex = 2
        Me.SoftRateOnlbl.Text = "Soft On Rate"
        Me.SoftRateOnlbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GroupBox1.Controls.Add(Me.SoftOffCB)
        Me.GroupBox1.Controls.Add(Me.SoftonCB)
        Me.GroupBox1.Controls.Add(Me.DimmerCB)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 108)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(97, 96)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'SoftOffCB
        '
        Me.SoftOffCB.AutoSize = True
        Me.SoftOffCB.Location = New System.Drawing.Point(22, 70)
        Me.SoftOffCB.Name = "SoftOffCB"
        Me.SoftOffCB.Size = New System.Drawing.Size(65, 18)
        Me.SoftOffCB.TabIndex = 3
        Me.SoftOffCB.Text = "Soft Off"
        Me.SoftOffCB.UseVisualStyleBackColor = True
        '
        'SoftonCB
        '
        Me.SoftonCB.AutoSize = True
        Me.SoftonCB.Location = New System.Drawing.Point(22, 45)
        Me.SoftonCB.Name = "SoftonCB"
        Me.SoftonCB.Size = New System.Drawing.Size(63, 18)
        Me.SoftonCB.TabIndex = 2
        Me.SoftonCB.Text = "Soft On"
        Me.SoftonCB.UseVisualStyleBackColor = True
        '
        'DimmerCB
        '
        Me.DimmerCB.AutoSize = True
        Me.DimmerCB.Location = New System.Drawing.Point(22, 20)
        Me.DimmerCB.Name = "DimmerCB"
        Me.DimmerCB.Size = New System.Drawing.Size(61, 18)
        Me.DimmerCB.TabIndex = 1
        Me.DimmerCB.Text = "Dimmer"
        Me.DimmerCB.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(3, 213)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 25)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "close"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'DeviceNameFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(461, 250)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "DeviceNameFrm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Device Info"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.locationbox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DeviceNametb As System.Windows.Forms.TextBox
    Friend WithEvents cancelBtn As System.Windows.Forms.Button
    Friend WithEvents deviceIDTB As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DeviceNameLBl As System.Windows.Forms.Label
    Friend WithEvents DeviceID As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SoftOffCB As System.Windows.Forms.CheckBox
    Friend WithEvents SoftonCB As System.Windows.Forms.CheckBox
    Friend WithEvents DimmerCB As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents DimRatelbl As System.Windows.Forms.Label
    Friend WithEvents SoftRateOnlbl As System.Windows.Forms.Label
    Friend WithEvents DeviceTypeLbl As System.Windows.Forms.Label
    Friend WithEvents dimRateBox As System.Windows.Forms.ComboBox
    Friend WithEvents SoftRateOnBox As System.Windows.Forms.ComboBox
    Friend WithEvents SoftRateOffBox As System.Windows.Forms.ComboBox
    Friend WithEvents SoftRateOffLbl As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents DevTypeBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents locationbox As Infragistics.Win.UltraWinEditors.UltraComboEditor
End Class
