<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddDeviceFrm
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Override2 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddDeviceFrm))
        Me.SceneDevTree = New Infragistics.Win.UltraWinTree.UltraTree
        Me.submitBtn = New Infragistics.Win.Misc.UltraButton
        CType(Me.SceneDevTree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SceneDevTree
        '
        Appearance1.BackColor = System.Drawing.SystemColors.Desktop
        Appearance1.BackColor2 = System.Drawing.SystemColors.GradientActiveCaption
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Me.SceneDevTree.Appearance = Appearance1
        Me.SceneDevTree.Location = New System.Drawing.Point(12, 28)
        Me.SceneDevTree.Name = "SceneDevTree"
        Me.SceneDevTree.NodeConnectorColor = System.Drawing.SystemColors.ControlLight
        Appearance4.BackColor = System.Drawing.Color.Gray
        Override2.ActiveNodeAppearance = Appearance4
        Appearance2.FontData.BoldAsString = "True"
        Appearance2.FontData.SizeInPoints = 12.0!
        Appearance2.ForeColor = System.Drawing.Color.White
        Override2.NodeAppearance = Appearance2
        Override2.NodeStyle = Infragistics.Win.UltraWinTree.NodeStyle.Standard
        Me.SceneDevTree.Override = Override2
        Me.SceneDevTree.Size = New System.Drawing.Size(312, 377)
        Me.SceneDevTree.TabIndex = 0
        '
        'submitBtn
        '
        Me.submitBtn.Location = New System.Drawing.Point(12, 433)
        Me.submitBtn.Name = "submitBtn"
        Me.submitBtn.Size = New System.Drawing.Size(75, 23)
        Me.submitBtn.TabIndex = 1
        Me.submitBtn.Text = "OK"
        '
        'AddDeviceFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(341, 487)
        Me.Controls.Add(Me.submitBtn)
        Me.Controls.Add(Me.SceneDevTree)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AddDeviceFrm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.[Hide]
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Devices to Scene"
        CType(Me.SceneDevTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SceneDevTree As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents submitBtn As Infragistics.Win.Misc.UltraButton
End Class
