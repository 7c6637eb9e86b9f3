<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SensorFrm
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
        Me.typeLbl = New System.Windows.Forms.Label
        Me.typeTB = New System.Windows.Forms.TextBox
        Me.nameLbl = New System.Windows.Forms.Label
        Me.nameTB = New System.Windows.Forms.TextBox
        Me.contactLbl = New System.Windows.Forms.Label
        Me.contactNUD = New System.Windows.Forms.NumericUpDown
        Me.masterLbl = New System.Windows.Forms.Label
        Me.masterNUD = New System.Windows.Forms.NumericUpDown
        Me.timeoutLbl = New System.Windows.Forms.Label
        Me.timeoutNUD = New System.Windows.Forms.NumericUpDown
        Me.infoLbl = New System.Windows.Forms.Label
        Me.closeBtn = New System.Windows.Forms.Button
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.contactNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.masterNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.timeoutNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.typeLbl, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.typeTB, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.nameLbl, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.nameTB, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.contactLbl, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.contactNUD, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.masterLbl, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.masterNUD, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.timeoutLbl, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.timeoutNUD, 1, 4)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(300, 160)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'typeLbl
        '
        Me.typeLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.typeLbl.AutoSize = True
        Me.typeLbl.Name = "typeLbl"
        Me.typeLbl.TabIndex = 0
        Me.typeLbl.Text = "Sensor Type"
        '
        'typeTB
        '
        Me.typeTB.Name = "typeTB"
        Me.typeTB.ReadOnly = True
        Me.typeTB.Size = New System.Drawing.Size(170, 20)
        Me.typeTB.TabIndex = 1
        Me.typeTB.TabStop = False
        '
        'nameLbl
        '
        Me.nameLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.nameLbl.AutoSize = True
        Me.nameLbl.Name = "nameLbl"
        Me.nameLbl.TabIndex = 2
        Me.nameLbl.Text = "Sensor ID"
        '
        'nameTB
        '
        Me.nameTB.Name = "nameTB"
        Me.nameTB.ReadOnly = True
        Me.nameTB.Size = New System.Drawing.Size(170, 20)
        Me.nameTB.TabIndex = 3
        Me.nameTB.TabStop = False
        '
        'contactLbl
        '
        Me.contactLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.contactLbl.AutoSize = True
        Me.contactLbl.Name = "contactLbl"
        Me.contactLbl.TabIndex = 4
        Me.contactLbl.Text = "Contact Type"
        '
        'contactNUD
        '
        Me.contactNUD.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.contactNUD.Name = "contactNUD"
        Me.contactNUD.Size = New System.Drawing.Size(80, 20)
        Me.contactNUD.TabIndex = 5
        '
        'masterLbl
        '
        Me.masterLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.masterLbl.AutoSize = True
        Me.masterLbl.Name = "masterLbl"
        Me.masterLbl.TabIndex = 6
        Me.masterLbl.Text = "Master ID"
        '
        'masterNUD
        '
        Me.masterNUD.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.masterNUD.Name = "masterNUD"
        Me.masterNUD.Size = New System.Drawing.Size(80, 20)
        Me.masterNUD.TabIndex = 7
        '
        'timeoutLbl
        '
        Me.timeoutLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.timeoutLbl.AutoSize = True
        Me.timeoutLbl.Name = "timeoutLbl"
        Me.timeoutLbl.TabIndex = 8
        Me.timeoutLbl.Text = "Timeout (x 4 min)"
        '
        'timeoutNUD
        '
        Me.timeoutNUD.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.timeoutNUD.Name = "timeoutNUD"
        Me.timeoutNUD.Size = New System.Drawing.Size(80, 20)
        Me.timeoutNUD.TabIndex = 9
        '
        'infoLbl
        '
        Me.infoLbl.Location = New System.Drawing.Point(12, 177)
        Me.infoLbl.Name = "infoLbl"
        Me.infoLbl.Size = New System.Drawing.Size(300, 30)
        Me.infoLbl.TabIndex = 1
        Me.infoLbl.Text = "The settings are sent when the sensor next reports. Trigger the sensor to send them."
        '
        'closeBtn
        '
        Me.closeBtn.Location = New System.Drawing.Point(237, 213)
        Me.closeBtn.Name = "closeBtn"
        Me.closeBtn.Size = New System.Drawing.Size(75, 26)
        Me.closeBtn.TabIndex = 2
        Me.closeBtn.Text = "Close"
        Me.closeBtn.UseVisualStyleBackColor = True
        '
        'SensorFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 251)
        Me.Controls.Add(Me.closeBtn)
        Me.Controls.Add(Me.infoLbl)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SensorFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sensor"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.contactNUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.masterNUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.timeoutNUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents typeLbl As System.Windows.Forms.Label
    Friend WithEvents typeTB As System.Windows.Forms.TextBox
    Friend WithEvents nameLbl As System.Windows.Forms.Label
    Friend WithEvents nameTB As System.Windows.Forms.TextBox
    Friend WithEvents contactLbl As System.Windows.Forms.Label
    Friend WithEvents contactNUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents masterLbl As System.Windows.Forms.Label
    Friend WithEvents masterNUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents timeoutLbl As System.Windows.Forms.Label
    Friend WithEvents timeoutNUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents infoLbl As System.Windows.Forms.Label
    Friend WithEvents closeBtn As System.Windows.Forms.Button

End Class
