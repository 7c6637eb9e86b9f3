<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NetworkNameFrm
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
        Me.nameLbl = New System.Windows.Forms.Label
        Me.nameTB = New System.Windows.Forms.TextBox
        Me.channelLbl = New System.Windows.Forms.Label
        Me.createBtn = New System.Windows.Forms.Button
        Me.cancelBtn = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'nameLbl
        '
        Me.nameLbl.AutoSize = True
        Me.nameLbl.Location = New System.Drawing.Point(12, 15)
        Me.nameLbl.Name = "nameLbl"
        Me.nameLbl.Size = New System.Drawing.Size(79, 14)
        Me.nameLbl.TabIndex = 0
        Me.nameLbl.Text = "Network Name"
        '
        'nameTB
        '
        Me.nameTB.Location = New System.Drawing.Point(100, 12)
        Me.nameTB.MaxLength = 8
        Me.nameTB.Name = "nameTB"
        Me.nameTB.Size = New System.Drawing.Size(150, 20)
        Me.nameTB.TabIndex = 1
        '
        'channelLbl
        '
        Me.channelLbl.AutoSize = True
        Me.channelLbl.Location = New System.Drawing.Point(12, 44)
        Me.channelLbl.Name = "channelLbl"
        Me.channelLbl.Size = New System.Drawing.Size(46, 14)
        Me.channelLbl.TabIndex = 2
        Me.channelLbl.Text = "Channel"
        '
        'createBtn
        '
        Me.createBtn.Location = New System.Drawing.Point(94, 72)
        Me.createBtn.Name = "createBtn"
        Me.createBtn.Size = New System.Drawing.Size(75, 26)
        Me.createBtn.TabIndex = 3
        Me.createBtn.Text = "Create"
        Me.createBtn.UseVisualStyleBackColor = True
        '
        'cancelBtn
        '
        Me.cancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancelBtn.Location = New System.Drawing.Point(175, 72)
        Me.cancelBtn.Name = "cancelBtn"
        Me.cancelBtn.Size = New System.Drawing.Size(75, 26)
        Me.cancelBtn.TabIndex = 4
        Me.cancelBtn.Text = "Cancel"
        Me.cancelBtn.UseVisualStyleBackColor = True
        '
        'NetworkNameFrm
        '
        Me.AcceptButton = Me.createBtn
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cancelBtn
        Me.ClientSize = New System.Drawing.Size(264, 110)
        Me.ControlBox = False
        Me.Controls.Add(Me.cancelBtn)
        Me.Controls.Add(Me.createBtn)
        Me.Controls.Add(Me.channelLbl)
        Me.Controls.Add(Me.nameTB)
        Me.Controls.Add(Me.nameLbl)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "NetworkNameFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "New Network"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nameLbl As System.Windows.Forms.Label
    Friend WithEvents nameTB As System.Windows.Forms.TextBox
    Friend WithEvents channelLbl As System.Windows.Forms.Label
    Friend WithEvents createBtn As System.Windows.Forms.Button
    Friend WithEvents cancelBtn As System.Windows.Forms.Button

End Class
