<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogFrm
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
        Me.LogListBox = New System.Windows.Forms.ListBox
        Me.bottomPnl = New System.Windows.Forms.Panel
        Me.keepaliveCB = New System.Windows.Forms.CheckBox
        Me.clearBtn = New System.Windows.Forms.Button
        Me.closeBtn = New System.Windows.Forms.Button
        Me.bottomPnl.SuspendLayout()
        Me.SuspendLayout()
        '
        'LogListBox
        '
        Me.LogListBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogListBox.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogListBox.HorizontalScrollbar = True
        Me.LogListBox.IntegralHeight = False
        Me.LogListBox.Location = New System.Drawing.Point(0, 0)
        Me.LogListBox.Name = "LogListBox"
        Me.LogListBox.Size = New System.Drawing.Size(584, 326)
        Me.LogListBox.TabIndex = 0
        '
        'bottomPnl
        '
        Me.bottomPnl.Controls.Add(Me.keepaliveCB)
        Me.bottomPnl.Controls.Add(Me.clearBtn)
        Me.bottomPnl.Controls.Add(Me.closeBtn)
        Me.bottomPnl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bottomPnl.Location = New System.Drawing.Point(0, 326)
        Me.bottomPnl.Name = "bottomPnl"
        Me.bottomPnl.Size = New System.Drawing.Size(584, 36)
        Me.bottomPnl.TabIndex = 1
        '
        'keepaliveCB
        '
        Me.keepaliveCB.AutoSize = True
        Me.keepaliveCB.Location = New System.Drawing.Point(8, 10)
        Me.keepaliveCB.Name = "keepaliveCB"
        Me.keepaliveCB.Size = New System.Drawing.Size(105, 18)
        Me.keepaliveCB.TabIndex = 0
        Me.keepaliveCB.Text = "Show keep-alive"
        Me.keepaliveCB.UseVisualStyleBackColor = True
        '
        'clearBtn
        '
        Me.clearBtn.Location = New System.Drawing.Point(436, 6)
        Me.clearBtn.Name = "clearBtn"
        Me.clearBtn.Size = New System.Drawing.Size(66, 24)
        Me.clearBtn.TabIndex = 3
        Me.clearBtn.Text = "Clear"
        Me.clearBtn.UseVisualStyleBackColor = True
        '
        'closeBtn
        '
        Me.closeBtn.Location = New System.Drawing.Point(510, 6)
        Me.closeBtn.Name = "closeBtn"
        Me.closeBtn.Size = New System.Drawing.Size(66, 24)
        Me.closeBtn.TabIndex = 4
        Me.closeBtn.Text = "Close"
        Me.closeBtn.UseVisualStyleBackColor = True
        '
        'LogFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 362)
        Me.Controls.Add(Me.LogListBox)
        Me.Controls.Add(Me.bottomPnl)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "LogFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Log"
        Me.bottomPnl.ResumeLayout(False)
        Me.bottomPnl.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LogListBox As System.Windows.Forms.ListBox
    Friend WithEvents bottomPnl As System.Windows.Forms.Panel
    Friend WithEvents keepaliveCB As System.Windows.Forms.CheckBox
    Friend WithEvents clearBtn As System.Windows.Forms.Button
    Friend WithEvents closeBtn As System.Windows.Forms.Button

End Class
