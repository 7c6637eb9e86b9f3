<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TestEventFrm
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
        Me.components = New System.ComponentModel.Container()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TestEventFrm))
        Me.repeatbtn = New System.Windows.Forms.Button()
        Me.finishedbtn = New System.Windows.Forms.Button()
        Me.cnclbtn = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.UltraDateTimeEditor1 = New Infragistics.Win.UltraWinEditors.UltraDateTimeEditor()
        Me.lblStatus = New Infragistics.Win.Misc.UltraLabel()
        Me.TimeUpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox4.SuspendLayout()
        CType(Me.UltraDateTimeEditor1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'repeatbtn
        '
        Me.repeatbtn.Location = New System.Drawing.Point(108, 144)
        Me.repeatbtn.Name = "repeatbtn"
        Me.repeatbtn.Size = New System.Drawing.Size(75, 23)
        Me.repeatbtn.TabIndex = 1
        Me.repeatbtn.Text = "Try Again"
        Me.repeatbtn.UseVisualStyleBackColor = True
        '
        'finishedbtn
        '
        Me.finishedbtn.Location = New System.Drawing.Point(227, 144)
        Me.finishedbtn.Name = "finishedbtn"
        Me.finishedbtn.Size = New System.Drawing.Size(75, 23)
        Me.finishedbtn.TabIndex = 2
        Me.finishedbtn.Text = "Finished"
        Me.finishedbtn.UseVisualStyleBackColor = True
        '
        'cnclbtn
        '
        Me.cnclbtn.Location = New System.Drawing.Point(171, 144)
        Me.cnclbtn.Name = "cnclbtn"
        Me.cnclbtn.Size = New System.Drawing.Size(75, 23)
        Me.cnclbtn.TabIndex = 3
        Me.cnclbtn.Text = "Cancel"
        Me.cnclbtn.UseVisualStyleBackColor = True
        Me.cnclbtn.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.DateTimePicker1)
        Me.GroupBox4.Controls.Add(Me.UltraDateTimeEditor1)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 43)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(406, 79)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Date - Time"
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Enabled = False
        Me.DateTimePicker1.Location = New System.Drawing.Point(24, 33)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(200, 20)
        Me.DateTimePicker1.TabIndex = 1
        '
        'UltraDateTimeEditor1
        '
        Me.UltraDateTimeEditor1.Enabled = False
        Me.UltraDateTimeEditor1.Location = New System.Drawing.Point(239, 32)
        Me.UltraDateTimeEditor1.Name = "UltraDateTimeEditor1"
        Me.UltraDateTimeEditor1.Nullable = False
        Me.UltraDateTimeEditor1.Size = New System.Drawing.Size(144, 21)
        Me.UltraDateTimeEditor1.TabIndex = 2
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance1.BackColor = System.Drawing.Color.FromArgb(CType(CType(144, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(174, Byte), Integer))
        Appearance1.BorderColor = System.Drawing.SystemColors.ControlDark
        Appearance1.ForeColor = System.Drawing.SystemColors.HighlightText
        Appearance1.TextHAlignAsString = "Left"
        Me.lblStatus.Appearance = Appearance1
        Me.lblStatus.BorderStyleOuter = Infragistics.Win.UIElementBorderStyle.Solid
        Me.lblStatus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(12, 12)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(406, 25)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "[Event status]"
        Me.lblStatus.WrapText = False
        '
        'TimeUpdateTimer
        '
        Me.TimeUpdateTimer.Interval = 1000
        '
        'TestEventFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 190)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.cnclbtn)
        Me.Controls.Add(Me.finishedbtn)
        Me.Controls.Add(Me.repeatbtn)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "TestEventFrm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Test Event"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.UltraDateTimeEditor1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents repeatbtn As System.Windows.Forms.Button
    Friend WithEvents finishedbtn As System.Windows.Forms.Button
    Friend WithEvents cnclbtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents UltraDateTimeEditor1 As Infragistics.Win.UltraWinEditors.UltraDateTimeEditor
    Friend WithEvents lblStatus As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents TimeUpdateTimer As System.Windows.Forms.Timer

End Class
