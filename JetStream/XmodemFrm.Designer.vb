<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XmodemFrm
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
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.Label1 = New System.Windows.Forms.Label
        Me.label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblSeparator1 = New Infragistics.Win.Misc.UltraLabel
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.FileTB = New System.Windows.Forms.TextBox
        Me.OpenFileBtn = New System.Windows.Forms.Button
        Me.deviceTB = New System.Windows.Forms.TextBox
        Me.FindDevBtn = New System.Windows.Forms.Button
        Me.StatusTB = New System.Windows.Forms.TextBox
        Me.PacketTB = New System.Windows.Forms.TextBox
        Me.RetriesTB = New System.Windows.Forms.TextBox
        Me.versionTB = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.TotalRetriesTB = New System.Windows.Forms.TextBox
        Me.StartBtn = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.elapsedtimetb = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.closebtn = New System.Windows.Forms.Button
        Me.ElapsedTime = New System.Windows.Forms.Timer(Me.components)
        Me.Label10 = New System.Windows.Forms.Label
        Me.devtypetb = New System.Windows.Forms.TextBox
        Me.devname = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(39, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Sending"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(44, 42)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(41, 13)
        Me.label2.TabIndex = 1
        Me.label2.Text = "Device"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(48, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Status"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(318, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Version"
        '
        'lblSeparator1
        '
        Me.lblSeparator1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance8.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblSeparator1.Appearance = Appearance8
        Me.lblSeparator1.Location = New System.Drawing.Point(12, 121)
        Me.lblSeparator1.Name = "lblSeparator1"
        Me.lblSeparator1.Size = New System.Drawing.Size(503, 1)
        Me.lblSeparator1.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(44, 185)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Packet"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(209, 185)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Retries"
        '
        'FileTB
        '
        Me.FileTB.Location = New System.Drawing.Point(91, 12)
        Me.FileTB.Name = "FileTB"
        Me.FileTB.ReadOnly = True
        Me.FileTB.Size = New System.Drawing.Size(333, 20)
        Me.FileTB.TabIndex = 7
        '
        'OpenFileBtn
        '
        Me.OpenFileBtn.Location = New System.Drawing.Point(440, 12)
        Me.OpenFileBtn.Name = "OpenFileBtn"
        Me.OpenFileBtn.Size = New System.Drawing.Size(75, 21)
        Me.OpenFileBtn.TabIndex = 1
        Me.OpenFileBtn.Text = "Open"
        Me.OpenFileBtn.UseVisualStyleBackColor = True
        '
        'deviceTB
        '
        Me.deviceTB.Location = New System.Drawing.Point(91, 38)
        Me.deviceTB.Name = "deviceTB"
        Me.deviceTB.Size = New System.Drawing.Size(156, 20)
        Me.deviceTB.TabIndex = 2
        '
        'FindDevBtn
        '
        Me.FindDevBtn.Location = New System.Drawing.Point(440, 39)
        Me.FindDevBtn.Name = "FindDevBtn"
        Me.FindDevBtn.Size = New System.Drawing.Size(75, 21)
        Me.FindDevBtn.TabIndex = 3
        Me.FindDevBtn.Text = "Find Device"
        Me.FindDevBtn.UseVisualStyleBackColor = True
        '
        'StatusTB
        '
        Me.StatusTB.Location = New System.Drawing.Point(91, 95)
        Me.StatusTB.Name = "StatusTB"
        Me.StatusTB.ReadOnly = True
        Me.StatusTB.Size = New System.Drawing.Size(333, 20)
        Me.StatusTB.TabIndex = 11
        '
        'PacketTB
        '
        Me.PacketTB.Location = New System.Drawing.Point(91, 182)
        Me.PacketTB.Name = "PacketTB"
        Me.PacketTB.ReadOnly = True
        Me.PacketTB.Size = New System.Drawing.Size(100, 20)
        Me.PacketTB.TabIndex = 12
        '
        'RetriesTB
        '
        Me.RetriesTB.Location = New System.Drawing.Point(255, 182)
        Me.RetriesTB.Name = "RetriesTB"
        Me.RetriesTB.ReadOnly = True
        Me.RetriesTB.Size = New System.Drawing.Size(40, 20)
        Me.RetriesTB.TabIndex = 13
        '
        'versionTB
        '
        Me.versionTB.Location = New System.Drawing.Point(366, 65)
        Me.versionTB.Name = "versionTB"
        Me.versionTB.ReadOnly = True
        Me.versionTB.Size = New System.Drawing.Size(58, 20)
        Me.versionTB.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(37, 146)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Progress"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(311, 185)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 13)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Total Retries"
        '
        'TotalRetriesTB
        '
        Me.TotalRetriesTB.Location = New System.Drawing.Point(384, 182)
        Me.TotalRetriesTB.Name = "TotalRetriesTB"
        Me.TotalRetriesTB.ReadOnly = True
        Me.TotalRetriesTB.Size = New System.Drawing.Size(40, 20)
        Me.TotalRetriesTB.TabIndex = 17
        '
        'StartBtn
        '
        Me.StartBtn.Location = New System.Drawing.Point(101, 254)
        Me.StartBtn.Name = "StartBtn"
        Me.StartBtn.Size = New System.Drawing.Size(90, 23)
        Me.StartBtn.TabIndex = 5
        Me.StartBtn.Text = "Start Transfer"
        Me.StartBtn.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(91, 145)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(333, 20)
        Me.ProgressBar1.TabIndex = 19
        '
        'elapsedtimetb
        '
        Me.elapsedtimetb.Location = New System.Drawing.Point(91, 218)
        Me.elapsedtimetb.Name = "elapsedtimetb"
        Me.elapsedtimetb.ReadOnly = True
        Me.elapsedtimetb.Size = New System.Drawing.Size(100, 20)
        Me.elapsedtimetb.TabIndex = 20
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(14, 221)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(71, 13)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Elapsed Time"
        '
        'closebtn
        '
        Me.closebtn.Location = New System.Drawing.Point(17, 254)
        Me.closebtn.Name = "closebtn"
        Me.closebtn.Size = New System.Drawing.Size(75, 23)
        Me.closebtn.TabIndex = 4
        Me.closebtn.Text = "Close"
        Me.closebtn.UseVisualStyleBackColor = True
        '
        'ElapsedTime
        '
        Me.ElapsedTime.Interval = 1000
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(54, 68)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(31, 13)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Type"
        '
        'devtypetb
        '
        Me.devtypetb.Location = New System.Drawing.Point(91, 65)
        Me.devtypetb.Name = "devtypetb"
        Me.devtypetb.ReadOnly = True
        Me.devtypetb.Size = New System.Drawing.Size(156, 20)
        Me.devtypetb.TabIndex = 23
        Me.devtypetb.TabStop = False
        '
        'devname
        '
        Me.devname.Location = New System.Drawing.Point(253, 38)
        Me.devname.Name = "devname"
        Me.devname.ReadOnly = True
        Me.devname.Size = New System.Drawing.Size(171, 20)
        Me.devname.TabIndex = 24
        Me.devname.TabStop = False
        '
        'XmodemFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(527, 289)
        Me.Controls.Add(Me.devname)
        Me.Controls.Add(Me.devtypetb)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.closebtn)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.elapsedtimetb)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.StartBtn)
        Me.Controls.Add(Me.TotalRetriesTB)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.versionTB)
        Me.Controls.Add(Me.RetriesTB)
        Me.Controls.Add(Me.PacketTB)
        Me.Controls.Add(Me.StatusTB)
        Me.Controls.Add(Me.FindDevBtn)
        Me.Controls.Add(Me.deviceTB)
        Me.Controls.Add(Me.OpenFileBtn)
        Me.Controls.Add(Me.FileTB)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblSeparator1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "XmodemFrm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Update Firmware"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblSeparator1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FileTB As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileBtn As System.Windows.Forms.Button
    Friend WithEvents deviceTB As System.Windows.Forms.TextBox
    Friend WithEvents FindDevBtn As System.Windows.Forms.Button
    Friend WithEvents StatusTB As System.Windows.Forms.TextBox
    Friend WithEvents PacketTB As System.Windows.Forms.TextBox
    Friend WithEvents RetriesTB As System.Windows.Forms.TextBox
    Friend WithEvents versionTB As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TotalRetriesTB As System.Windows.Forms.TextBox
    Friend WithEvents StartBtn As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents elapsedtimetb As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents closebtn As System.Windows.Forms.Button
    Friend WithEvents ElapsedTime As System.Windows.Forms.Timer
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents devtypetb As System.Windows.Forms.TextBox
    Friend WithEvents devname As System.Windows.Forms.TextBox
End Class
