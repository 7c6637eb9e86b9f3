<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class remoteFrm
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.nameLbl = New System.Windows.Forms.Label
        Me.nameTB = New System.Windows.Forms.TextBox
        Me.button1Lbl = New System.Windows.Forms.Label
        Me.button1CB = New System.Windows.Forms.ComboBox
        Me.button2Lbl = New System.Windows.Forms.Label
        Me.button2CB = New System.Windows.Forms.ComboBox
        Me.button3Lbl = New System.Windows.Forms.Label
        Me.button3CB = New System.Windows.Forms.ComboBox
        Me.infoLbl = New System.Windows.Forms.Label
        Me.closeBtn = New System.Windows.Forms.Button
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.nameLbl, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.nameTB, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.button1Lbl, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.button1CB, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.button2Lbl, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.button2CB, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.button3Lbl, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.button3CB, 1, 3)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(300, 124)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'nameLbl
        '
        Me.nameLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.nameLbl.AutoSize = True
        Me.nameLbl.Name = "nameLbl"
        Me.nameLbl.TabIndex = 0
        Me.nameLbl.Text = "Remote Name"
        '
        'nameTB
        '
        Me.nameTB.MaxLength = 32
        Me.nameTB.Name = "nameTB"
        Me.nameTB.Size = New System.Drawing.Size(200, 20)
        Me.nameTB.TabIndex = 1
        '
        'button1Lbl
        '
        Me.button1Lbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.button1Lbl.AutoSize = True
        Me.button1Lbl.Name = "button1Lbl"
        Me.button1Lbl.TabIndex = 2
        Me.button1Lbl.Text = "Button 1"
        '
        'button1CB
        '
        Me.button1CB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.button1CB.Name = "button1CB"
        Me.button1CB.Size = New System.Drawing.Size(200, 22)
        Me.button1CB.TabIndex = 3
        '
        'button2Lbl
        '
        Me.button2Lbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.button2Lbl.AutoSize = True
        Me.button2Lbl.Name = "button2Lbl"
        Me.button2Lbl.TabIndex = 4
        Me.button2Lbl.Text = "Button 2"
        '
        'button2CB
        '
        Me.button2CB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.button2CB.Name = "button2CB"
        Me.button2CB.Size = New System.Drawing.Size(200, 22)
        Me.button2CB.TabIndex = 5
        '
        'button3Lbl
        '
        Me.button3Lbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.button3Lbl.AutoSize = True
        Me.button3Lbl.Name = "button3Lbl"
        Me.button3Lbl.TabIndex = 6
        Me.button3Lbl.Text = "Button 3"
        '
        'button3CB
        '
        Me.button3CB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.button3CB.Name = "button3CB"
        Me.button3CB.Size = New System.Drawing.Size(200, 22)
        Me.button3CB.TabIndex = 7
        '
        'infoLbl
        '
        Me.infoLbl.Location = New System.Drawing.Point(12, 142)
        Me.infoLbl.Name = "infoLbl"
        Me.infoLbl.Size = New System.Drawing.Size(300, 30)
        Me.infoLbl.TabIndex = 1
        Me.infoLbl.Text = "The settings are sent when the remote next reports. Press a button on the remote to send them."
        '
        'closeBtn
        '
        Me.closeBtn.Location = New System.Drawing.Point(237, 178)
        Me.closeBtn.Name = "closeBtn"
        Me.closeBtn.Size = New System.Drawing.Size(75, 26)
        Me.closeBtn.TabIndex = 2
        Me.closeBtn.Text = "Close"
        Me.closeBtn.UseVisualStyleBackColor = True
        '
        'remoteFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 216)
        Me.Controls.Add(Me.closeBtn)
        Me.Controls.Add(Me.infoLbl)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "remoteFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Remote Control"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents nameLbl As System.Windows.Forms.Label
    Friend WithEvents nameTB As System.Windows.Forms.TextBox
    Friend WithEvents button1Lbl As System.Windows.Forms.Label
    Friend WithEvents button1CB As System.Windows.Forms.ComboBox
    Friend WithEvents button2Lbl As System.Windows.Forms.Label
    Friend WithEvents button2CB As System.Windows.Forms.ComboBox
    Friend WithEvents button3Lbl As System.Windows.Forms.Label
    Friend WithEvents button3CB As System.Windows.Forms.ComboBox
    Friend WithEvents infoLbl As System.Windows.Forms.Label
    Friend WithEvents closeBtn As System.Windows.Forms.Button

End Class
