<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeviceCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.devNameLbl = New System.Windows.Forms.Label
        Me.presetLbl = New System.Windows.Forms.Label
        Me.presetBar = New System.Windows.Forms.TrackBar
        Me.detailBtn = New System.Windows.Forms.Button
        Me.dimmerCB = New System.Windows.Forms.CheckBox
        Me.softoncb = New System.Windows.Forms.CheckBox
        Me.SoftOffcb = New System.Windows.Forms.CheckBox
        Me.onBtn = New Infragistics.Win.Misc.UltraButton
        Me.offBtn = New Infragistics.Win.Misc.UltraButton
        Me.SoftRateOnBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.DimRateBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.SoftRateOffBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        CType(Me.presetBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SoftRateOnBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DimRateBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SoftRateOffBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'devNameLbl
        '
        Me.devNameLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.devNameLbl.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.devNameLbl.Location = New System.Drawing.Point(4, 6)
        Me.devNameLbl.Name = "devNameLbl"
        Me.devNameLbl.Size = New System.Drawing.Size(164, 34)
        Me.devNameLbl.TabIndex = 0
        Me.devNameLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'presetLbl
        '
        Me.presetLbl.BackColor = System.Drawing.Color.Yellow
        Me.presetLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.presetLbl.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.presetLbl.Location = New System.Drawing.Point(4, 44)
        Me.presetLbl.Name = "presetLbl"
        Me.presetLbl.Size = New System.Drawing.Size(164, 33)
        Me.presetLbl.TabIndex = 1
        Me.presetLbl.Text = "100%"
        Me.presetLbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'presetBar
        '
        Me.presetBar.Location = New System.Drawing.Point(4, 80)
        Me.presetBar.Maximum = 100
        Me.presetBar.Minimum = 1
        Me.presetBar.Name = "presetBar"
        Me.presetBar.Size = New System.Drawing.Size(163, 42)
        Me.presetBar.TabIndex = 1
        Me.presetBar.Value = 100
        '
        'detailBtn
        '
        Me.detailBtn.Location = New System.Drawing.Point(4, 231)
        Me.detailBtn.Name = "detailBtn"
        Me.detailBtn.Size = New System.Drawing.Size(163, 28)
        Me.detailBtn.TabIndex = 10
        Me.detailBtn.Text = "Details"
        Me.detailBtn.UseVisualStyleBackColor = True
        '
        'dimmerCB
        '
        Me.dimmerCB.AutoSize = True
        Me.dimmerCB.Location = New System.Drawing.Point(13, 125)
        Me.dimmerCB.Name = "dimmerCB"
        Me.dimmerCB.Size = New System.Drawing.Size(61, 18)
        Me.dimmerCB.TabIndex = 2
        Me.dimmerCB.Text = "Dimmer"
        Me.dimmerCB.UseVisualStyleBackColor = True
        '
        'softoncb
        '
        Me.softoncb.AutoSize = True
        Me.softoncb.Location = New System.Drawing.Point(13, 152)
        Me.softoncb.Name = "softoncb"
        Me.softoncb.Size = New System.Drawing.Size(63, 18)
        Me.softoncb.TabIndex = 4
        Me.softoncb.Text = "Soft On"
        Me.softoncb.UseVisualStyleBackColor = True
        '
        'SoftOffcb
        '
        Me.SoftOffcb.AutoSize = True
        Me.SoftOffcb.Location = New System.Drawing.Point(13, 179)
        Me.SoftOffcb.Name = "SoftOffcb"
        Me.SoftOffcb.Size = New System.Drawing.Size(65, 18)
        Me.SoftOffcb.TabIndex = 6
        Me.SoftOffcb.Text = "Soft Off"
        Me.SoftOffcb.UseVisualStyleBackColor = True
        '
        'onBtn
        '
        Me.onBtn.Location = New System.Drawing.Point(84, 202)
        Me.onBtn.Name = "onBtn"
        Me.onBtn.Size = New System.Drawing.Size(40, 23)
        Me.onBtn.TabIndex = 8
        Me.onBtn.Text = "On"
        '
        'offBtn
        '
        Me.offBtn.Location = New System.Drawing.Point(125, 202)
        Me.offBtn.Name = "offBtn"
        Me.offBtn.Size = New System.Drawing.Size(40, 23)
        Me.offBtn.TabIndex = 9
        Me.offBtn.Text = "Off"
        '
        'SoftRateOnBox
        '
        Me.SoftRateOnBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.SoftRateOnBox.Location = New System.Drawing.Point(84, 150)
        Me.SoftRateOnBox.Name = "SoftRateOnBox"
        Me.SoftRateOnBox.NullText = "-Rate-"
        Me.SoftRateOnBox.Size = New System.Drawing.Size(81, 21)
        Me.SoftRateOnBox.TabIndex = 5
        '
        'DimRateBox
        '
        Me.DimRateBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.DimRateBox.Location = New System.Drawing.Point(84, 123)
        Me.DimRateBox.Name = "DimRateBox"
        Me.DimRateBox.NullText = "-Rate-"
        Me.DimRateBox.Size = New System.Drawing.Size(81, 21)
        Me.DimRateBox.TabIndex = 3
        '
        'SoftRateOffBox
        '
        Me.SoftRateOffBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.SoftRateOffBox.Location = New System.Drawing.Point(84, 177)
        Me.SoftRateOffBox.Name = "SoftRateOffBox"
        Me.SoftRateOffBox.NullText = "-Rate-"
        Me.SoftRateOffBox.Size = New System.Drawing.Size(81, 21)
        Me.SoftRateOffBox.TabIndex = 7
        '
        'DeviceCtrl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.SoftRateOffBox)
        Me.Controls.Add(Me.DimRateBox)
        Me.Controls.Add(Me.SoftRateOnBox)
        Me.Controls.Add(Me.offBtn)
        Me.Controls.Add(Me.onBtn)
        Me.Controls.Add(Me.SoftOffcb)
        Me.Controls.Add(Me.softoncb)
        Me.Controls.Add(Me.dimmerCB)
        Me.Controls.Add(Me.detailBtn)
        Me.Controls.Add(Me.presetBar)
        Me.Controls.Add(Me.presetLbl)
        Me.Controls.Add(Me.devNameLbl)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "DeviceCtrl"
        Me.Size = New System.Drawing.Size(173, 264)
        CType(Me.presetBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SoftRateOnBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DimRateBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SoftRateOffBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents devNameLbl As System.Windows.Forms.Label
    Friend WithEvents presetLbl As System.Windows.Forms.Label
    Friend WithEvents presetBar As System.Windows.Forms.TrackBar
    Friend WithEvents detailBtn As System.Windows.Forms.Button
    Friend WithEvents dimmerCB As System.Windows.Forms.CheckBox
    Friend WithEvents softoncb As System.Windows.Forms.CheckBox
    Friend WithEvents SoftOffcb As System.Windows.Forms.CheckBox
    Friend WithEvents onBtn As Infragistics.Win.Misc.UltraButton
    Friend WithEvents offBtn As Infragistics.Win.Misc.UltraButton
    Friend WithEvents SoftRateOnBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents DimRateBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents SoftRateOffBox As Infragistics.Win.UltraWinEditors.UltraComboEditor

End Class
