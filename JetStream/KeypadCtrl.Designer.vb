<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KeypadCtrl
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
        Me.modeGB = New System.Windows.Forms.GroupBox
        Me.loadRadio = New System.Windows.Forms.RadioButton
        Me.sceneRadio = New System.Windows.Forms.RadioButton
        Me.inputBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.toggleGB = New System.Windows.Forms.GroupBox
        Me.toggleBtn = New System.Windows.Forms.RadioButton
        Me.activateBtn = New System.Windows.Forms.RadioButton
        Me.detailBtn = New System.Windows.Forms.Button
        Me.modeGB.SuspendLayout()
        CType(Me.inputBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toggleGB.SuspendLayout()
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
        'modeGB
        '
        Me.modeGB.Controls.Add(Me.loadRadio)
        Me.modeGB.Controls.Add(Me.sceneRadio)
        Me.modeGB.Location = New System.Drawing.Point(4, 44)
        Me.modeGB.Name = "modeGB"
        Me.modeGB.Size = New System.Drawing.Size(164, 44)
        Me.modeGB.TabIndex = 1
        Me.modeGB.TabStop = False
        Me.modeGB.Text = "Button 1"
        '
        'loadRadio
        '
        Me.loadRadio.AutoSize = True
        Me.loadRadio.Location = New System.Drawing.Point(13, 18)
        Me.loadRadio.Name = "loadRadio"
        Me.loadRadio.Size = New System.Drawing.Size(49, 18)
        Me.loadRadio.TabIndex = 0
        Me.loadRadio.TabStop = True
        Me.loadRadio.Text = "Load"
        Me.loadRadio.UseVisualStyleBackColor = True
        '
        'sceneRadio
        '
        Me.sceneRadio.AutoSize = True
        Me.sceneRadio.Location = New System.Drawing.Point(80, 18)
        Me.sceneRadio.Name = "sceneRadio"
        Me.sceneRadio.Size = New System.Drawing.Size(56, 18)
        Me.sceneRadio.TabIndex = 1
        Me.sceneRadio.TabStop = True
        Me.sceneRadio.Text = "Scene"
        Me.sceneRadio.UseVisualStyleBackColor = True
        '
        'inputBox
        '
        Me.inputBox.DropDownListWidth = -1
        Me.inputBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Me.inputBox.Location = New System.Drawing.Point(4, 96)
        Me.inputBox.Name = "inputBox"
        Me.inputBox.NullText = "None Selected"
        Me.inputBox.Size = New System.Drawing.Size(164, 21)
        Me.inputBox.TabIndex = 2
        '
        'toggleGB
        '
        Me.toggleGB.Controls.Add(Me.toggleBtn)
        Me.toggleGB.Controls.Add(Me.activateBtn)
        Me.toggleGB.Location = New System.Drawing.Point(4, 123)
        Me.toggleGB.Name = "toggleGB"
        Me.toggleGB.Size = New System.Drawing.Size(164, 44)
        Me.toggleGB.TabIndex = 3
        Me.toggleGB.TabStop = False
        '
        'toggleBtn
        '
        Me.toggleBtn.AutoSize = True
        Me.toggleBtn.Location = New System.Drawing.Point(7, 18)
        Me.toggleBtn.Name = "toggleBtn"
        Me.toggleBtn.Size = New System.Drawing.Size(57, 18)
        Me.toggleBtn.TabIndex = 0
        Me.toggleBtn.TabStop = True
        Me.toggleBtn.Text = "Toggle"
        Me.toggleBtn.UseVisualStyleBackColor = True
        '
        'activateBtn
        '
        Me.activateBtn.Location = New System.Drawing.Point(70, 18)
        Me.activateBtn.Name = "activateBtn"
        Me.activateBtn.Size = New System.Drawing.Size(90, 18)
        Me.activateBtn.TabIndex = 1
        Me.activateBtn.TabStop = True
        Me.activateBtn.Text = "Activate Only"
        Me.activateBtn.UseVisualStyleBackColor = True
        '
        'detailBtn
        '
        Me.detailBtn.Location = New System.Drawing.Point(4, 231)
        Me.detailBtn.Name = "detailBtn"
        Me.detailBtn.Size = New System.Drawing.Size(163, 28)
        Me.detailBtn.TabIndex = 4
        Me.detailBtn.Text = "Details"
        Me.detailBtn.UseVisualStyleBackColor = True
        '
        'KeypadCtrl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.detailBtn)
        Me.Controls.Add(Me.toggleGB)
        Me.Controls.Add(Me.inputBox)
        Me.Controls.Add(Me.modeGB)
        Me.Controls.Add(Me.devNameLbl)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "KeypadCtrl"
        Me.Size = New System.Drawing.Size(173, 264)
        Me.modeGB.ResumeLayout(False)
        Me.modeGB.PerformLayout()
        CType(Me.inputBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toggleGB.ResumeLayout(False)
        Me.toggleGB.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents devNameLbl As System.Windows.Forms.Label
    Friend WithEvents modeGB As System.Windows.Forms.GroupBox
    Friend WithEvents loadRadio As System.Windows.Forms.RadioButton
    Friend WithEvents sceneRadio As System.Windows.Forms.RadioButton
    Friend WithEvents inputBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents toggleGB As System.Windows.Forms.GroupBox
    Friend WithEvents toggleBtn As System.Windows.Forms.RadioButton
    Friend WithEvents activateBtn As System.Windows.Forms.RadioButton
    Friend WithEvents detailBtn As System.Windows.Forms.Button

End Class
