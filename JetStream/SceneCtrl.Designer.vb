<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SceneCtrl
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
        Me.fadeLbl = New System.Windows.Forms.Label
        Me.delayLbl = New System.Windows.Forms.Label
        Me.FadeRateBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.DelayRateBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        CType(Me.presetBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FadeRateBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DelayRateBox, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.presetBar.Name = "presetBar"
        Me.presetBar.Size = New System.Drawing.Size(163, 42)
        Me.presetBar.TabIndex = 2
        Me.presetBar.Value = 100
        '
        'fadeLbl
        '
        Me.fadeLbl.AutoSize = True
        Me.fadeLbl.Location = New System.Drawing.Point(13, 127)
        Me.fadeLbl.Name = "fadeLbl"
        Me.fadeLbl.Size = New System.Drawing.Size(30, 14)
        Me.fadeLbl.TabIndex = 3
        Me.fadeLbl.Text = "Fade"
        '
        'delayLbl
        '
        Me.delayLbl.AutoSize = True
        Me.delayLbl.Location = New System.Drawing.Point(13, 154)
        Me.delayLbl.Name = "delayLbl"
        Me.delayLbl.Size = New System.Drawing.Size(34, 14)
        Me.delayLbl.TabIndex = 5
        Me.delayLbl.Text = "Delay"
        '
        'FadeRateBox
        '
        Me.FadeRateBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.FadeRateBox.Location = New System.Drawing.Point(84, 123)
        Me.FadeRateBox.Name = "FadeRateBox"
        Me.FadeRateBox.NullText = "-Rate-"
        Me.FadeRateBox.Size = New System.Drawing.Size(81, 21)
        Me.FadeRateBox.TabIndex = 4
        '
        'DelayRateBox
        '
        Me.DelayRateBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.DelayRateBox.Location = New System.Drawing.Point(84, 150)
        Me.DelayRateBox.Name = "DelayRateBox"
        Me.DelayRateBox.NullText = "-Delay-"
        Me.DelayRateBox.Size = New System.Drawing.Size(81, 21)
        Me.DelayRateBox.TabIndex = 6
        '
        'SceneCtrl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.DelayRateBox)
        Me.Controls.Add(Me.FadeRateBox)
        Me.Controls.Add(Me.delayLbl)
        Me.Controls.Add(Me.fadeLbl)
        Me.Controls.Add(Me.presetBar)
        Me.Controls.Add(Me.presetLbl)
        Me.Controls.Add(Me.devNameLbl)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "SceneCtrl"
        Me.Size = New System.Drawing.Size(173, 180)
        CType(Me.presetBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FadeRateBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DelayRateBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents devNameLbl As System.Windows.Forms.Label
    Friend WithEvents presetLbl As System.Windows.Forms.Label
    Friend WithEvents presetBar As System.Windows.Forms.TrackBar
    Friend WithEvents fadeLbl As System.Windows.Forms.Label
    Friend WithEvents delayLbl As System.Windows.Forms.Label
    Friend WithEvents FadeRateBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents DelayRateBox As Infragistics.Win.UltraWinEditors.UltraComboEditor

End Class
