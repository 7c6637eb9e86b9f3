Partial Class EventFrm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EventFrm))
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.actDayCB = New System.Windows.Forms.CheckBox
        Me.actNightCB = New System.Windows.Forms.CheckBox
        Me.TestBtn1 = New Infragistics.Win.Misc.UltraButton
        Me.Cancelbtn = New Infragistics.Win.Misc.UltraButton
        Me.submitBtn = New Infragistics.Win.Misc.UltraButton
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel
        Me.lblStatus = New Infragistics.Win.Misc.UltraLabel
        Me.OffRB = New System.Windows.Forms.RadioButton
        Me.OnRB = New System.Windows.Forms.RadioButton
        Me.sceneBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.SceneLbl = New System.Windows.Forms.Label
        Me.NameTB = New System.Windows.Forms.TextBox
        Me.lblSeparator1 = New Infragistics.Win.Misc.UltraLabel
        Me.nameLbl = New System.Windows.Forms.Label
        Me.activeCB = New System.Windows.Forms.CheckBox
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Minutebox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.HourBox = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.monthGB = New System.Windows.Forms.GroupBox
        Me.CheckAll2CB = New System.Windows.Forms.CheckBox
        Me.DecemberCB = New System.Windows.Forms.CheckBox
        Me.NovemberCB = New System.Windows.Forms.CheckBox
        Me.OctoberCB = New System.Windows.Forms.CheckBox
        Me.SeptemberCB = New System.Windows.Forms.CheckBox
        Me.AugustCB = New System.Windows.Forms.CheckBox
        Me.JulyCB = New System.Windows.Forms.CheckBox
        Me.JuneCB = New System.Windows.Forms.CheckBox
        Me.MayCB = New System.Windows.Forms.CheckBox
        Me.AprilCB = New System.Windows.Forms.CheckBox
        Me.MarchCB = New System.Windows.Forms.CheckBox
        Me.FebruaryCB = New System.Windows.Forms.CheckBox
        Me.janCB = New System.Windows.Forms.CheckBox
        Me.DaysGB = New System.Windows.Forms.GroupBox
        Me.CheckAllCB = New System.Windows.Forms.CheckBox
        Me.SundayCB = New System.Windows.Forms.CheckBox
        Me.SaturdayCB = New System.Windows.Forms.CheckBox
        Me.FridayCB = New System.Windows.Forms.CheckBox
        Me.ThursdayCB = New System.Windows.Forms.CheckBox
        Me.WednesdayCB = New System.Windows.Forms.CheckBox
        Me.TuesdayCB = New System.Windows.Forms.CheckBox
        Me.MondayCB = New System.Windows.Forms.CheckBox
        Me.TestBtn2 = New Infragistics.Win.Misc.UltraButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SunsetRB = New System.Windows.Forms.RadioButton
        Me.sunriseRB = New System.Windows.Forms.RadioButton
        Me.CancelBtn2 = New Infragistics.Win.Misc.UltraButton
        Me.submitBtn2 = New Infragistics.Win.Misc.UltraButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.afterRB = New System.Windows.Forms.RadioButton
        Me.beforeRB = New System.Windows.Forms.RadioButton
        Me.astroCB = New System.Windows.Forms.CheckBox
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel
        Me.pmRB = New System.Windows.Forms.RadioButton
        Me.amRB = New System.Windows.Forms.RadioButton
        Me.TimeLbl = New System.Windows.Forms.Label
        Me.UltraTabControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.UltraTabPageControl1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.sceneBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl2.SuspendLayout()
        CType(Me.Minutebox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HourBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.monthGB.SuspendLayout()
        Me.DaysGB.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.GroupBox3)
        Me.UltraTabPageControl1.Controls.Add(Me.TestBtn1)
        Me.UltraTabPageControl1.Controls.Add(Me.Cancelbtn)
        Me.UltraTabPageControl1.Controls.Add(Me.submitBtn)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraLabel1)
        Me.UltraTabPageControl1.Controls.Add(Me.lblStatus)
        Me.UltraTabPageControl1.Controls.Add(Me.OffRB)
        Me.UltraTabPageControl1.Controls.Add(Me.OnRB)
        Me.UltraTabPageControl1.Controls.Add(Me.sceneBox)
        Me.UltraTabPageControl1.Controls.Add(Me.SceneLbl)
        Me.UltraTabPageControl1.Controls.Add(Me.NameTB)
        Me.UltraTabPageControl1.Controls.Add(Me.lblSeparator1)
        Me.UltraTabPageControl1.Controls.Add(Me.nameLbl)
        Me.UltraTabPageControl1.Controls.Add(Me.activeCB)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(2, 24)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(636, 305)
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.actDayCB)
        Me.GroupBox3.Controls.Add(Me.actNightCB)
        Me.GroupBox3.Location = New System.Drawing.Point(117, 165)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(173, 38)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "LED Mode"
        '
        'actDayCB
        '
        Me.actDayCB.AutoSize = True
        Me.actDayCB.Location = New System.Drawing.Point(93, 13)
        Me.actDayCB.Name = "actDayCB"
        Me.actDayCB.Size = New System.Drawing.Size(65, 18)
        Me.actDayCB.TabIndex = 2
        Me.actDayCB.Text = "Act Day"
        Me.actDayCB.UseVisualStyleBackColor = True
        '
        'actNightCB
        '
        Me.actNightCB.AutoSize = True
        Me.actNightCB.Location = New System.Drawing.Point(6, 13)
        Me.actNightCB.Name = "actNightCB"
        Me.actNightCB.Size = New System.Drawing.Size(70, 18)
        Me.actNightCB.TabIndex = 1
        Me.actNightCB.Text = "Act Night"
        Me.actNightCB.UseVisualStyleBackColor = True
        '
        'TestBtn1
        '
        Me.TestBtn1.Location = New System.Drawing.Point(185, 259)
        Me.TestBtn1.Name = "TestBtn1"
        Me.TestBtn1.Size = New System.Drawing.Size(75, 23)
        Me.TestBtn1.TabIndex = 8
        Me.TestBtn1.Text = "Test"
        '
        'Cancelbtn
        '
        Me.Cancelbtn.Location = New System.Drawing.Point(104, 259)
        Me.Cancelbtn.Name = "Cancelbtn"
        Me.Cancelbtn.Size = New System.Drawing.Size(75, 23)
        Me.Cancelbtn.TabIndex = 7
        Me.Cancelbtn.Text = "Cancel"
        '
        'submitBtn
        '
        Me.submitBtn.Location = New System.Drawing.Point(23, 259)
        Me.submitBtn.Name = "submitBtn"
        Me.submitBtn.Size = New System.Drawing.Size(75, 23)
        Me.submitBtn.TabIndex = 6
        Me.submitBtn.Text = "Submit"
        '
        'UltraLabel1
        '
        Me.UltraLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance5.BackColor = System.Drawing.SystemColors.ControlDark
        Me.UltraLabel1.Appearance = Appearance5
        Me.UltraLabel1.Location = New System.Drawing.Point(23, 209)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(586, 1)
        Me.UltraLabel1.TabIndex = 0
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
        Me.lblStatus.Location = New System.Drawing.Point(23, 19)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(586, 21)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "[Event status]"
        Me.lblStatus.WrapText = False
        '
        'OffRB
        '
        Me.OffRB.AutoSize = True
        Me.OffRB.Location = New System.Drawing.Point(70, 173)
        Me.OffRB.Name = "OffRB"
        Me.OffRB.Size = New System.Drawing.Size(41, 18)
        Me.OffRB.TabIndex = 5
        Me.OffRB.TabStop = True
        Me.OffRB.Text = "Off"
        Me.OffRB.UseVisualStyleBackColor = True
        '
        'OnRB
        '
        Me.OnRB.AutoSize = True
        Me.OnRB.Location = New System.Drawing.Point(23, 173)
        Me.OnRB.Name = "OnRB"
        Me.OnRB.Size = New System.Drawing.Size(39, 18)
        Me.OnRB.TabIndex = 4
        Me.OnRB.TabStop = True
        Me.OnRB.Text = "On"
        Me.OnRB.UseVisualStyleBackColor = True
        '
        'sceneBox
        '
        Me.sceneBox.DropDownListWidth = -1
        Me.sceneBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.sceneBox.Location = New System.Drawing.Point(88, 128)
        Me.sceneBox.Name = "sceneBox"
        Me.sceneBox.NullText = "None Selected"
        Me.sceneBox.Size = New System.Drawing.Size(202, 21)
        Me.sceneBox.TabIndex = 3
        '
        'SceneLbl
        '
        Me.SceneLbl.AutoSize = True
        Me.SceneLbl.Location = New System.Drawing.Point(20, 131)
        Me.SceneLbl.Name = "SceneLbl"
        Me.SceneLbl.Size = New System.Drawing.Size(41, 14)
        Me.SceneLbl.TabIndex = 0
        Me.SceneLbl.Text = "Scene:"
        '
        'NameTB
        '
        Me.NameTB.Location = New System.Drawing.Point(70, 46)
        Me.NameTB.MaxLength = 10
        Me.NameTB.Name = "NameTB"
        Me.NameTB.Size = New System.Drawing.Size(310, 20)
        Me.NameTB.TabIndex = 1
        '
        'lblSeparator1
        '
        Me.lblSeparator1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance4.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblSeparator1.Appearance = Appearance4
        Me.lblSeparator1.Location = New System.Drawing.Point(23, 112)
        Me.lblSeparator1.Name = "lblSeparator1"
        Me.lblSeparator1.Size = New System.Drawing.Size(586, 1)
        Me.lblSeparator1.TabIndex = 0
        '
        'nameLbl
        '
        Me.nameLbl.Location = New System.Drawing.Point(20, 49)
        Me.nameLbl.Name = "nameLbl"
        Me.nameLbl.Size = New System.Drawing.Size(39, 13)
        Me.nameLbl.TabIndex = 0
        Me.nameLbl.Text = "Name:"
        '
        'activeCB
        '
        Me.activeCB.AutoSize = True
        Me.activeCB.Location = New System.Drawing.Point(23, 81)
        Me.activeCB.Name = "activeCB"
        Me.activeCB.Size = New System.Drawing.Size(57, 18)
        Me.activeCB.TabIndex = 2
        Me.activeCB.Text = "Active"
        Me.activeCB.UseVisualStyleBackColor = True
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.Minutebox)
        Me.UltraTabPageControl2.Controls.Add(Me.HourBox)
        Me.UltraTabPageControl2.Controls.Add(Me.monthGB)
        Me.UltraTabPageControl2.Controls.Add(Me.DaysGB)
        Me.UltraTabPageControl2.Controls.Add(Me.TestBtn2)
        Me.UltraTabPageControl2.Controls.Add(Me.GroupBox2)
        Me.UltraTabPageControl2.Controls.Add(Me.CancelBtn2)
        Me.UltraTabPageControl2.Controls.Add(Me.submitBtn2)
        Me.UltraTabPageControl2.Controls.Add(Me.GroupBox1)
        Me.UltraTabPageControl2.Controls.Add(Me.astroCB)
        Me.UltraTabPageControl2.Controls.Add(Me.UltraLabel2)
        Me.UltraTabPageControl2.Controls.Add(Me.pmRB)
        Me.UltraTabPageControl2.Controls.Add(Me.amRB)
        Me.UltraTabPageControl2.Controls.Add(Me.TimeLbl)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(636, 305)
        '
        'Minutebox
        '
        Me.Minutebox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.Minutebox.Location = New System.Drawing.Point(117, 77)
        Me.Minutebox.Name = "Minutebox"
        Me.Minutebox.NullText = "-MIN-"
        Me.Minutebox.Size = New System.Drawing.Size(52, 21)
        Me.Minutebox.TabIndex = 12
        '
        'HourBox
        '
        Me.HourBox.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        Me.HourBox.Location = New System.Drawing.Point(59, 77)
        Me.HourBox.Name = "HourBox"
        Me.HourBox.NullText = "-HR-"
        Me.HourBox.Size = New System.Drawing.Size(52, 21)
        Me.HourBox.TabIndex = 11
        '
        'monthGB
        '
        Me.monthGB.Controls.Add(Me.CheckAll2CB)
        Me.monthGB.Controls.Add(Me.DecemberCB)
        Me.monthGB.Controls.Add(Me.NovemberCB)
        Me.monthGB.Controls.Add(Me.OctoberCB)
        Me.monthGB.Controls.Add(Me.SeptemberCB)
        Me.monthGB.Controls.Add(Me.AugustCB)
        Me.monthGB.Controls.Add(Me.JulyCB)
        Me.monthGB.Controls.Add(Me.JuneCB)
        Me.monthGB.Controls.Add(Me.MayCB)
        Me.monthGB.Controls.Add(Me.AprilCB)
        Me.monthGB.Controls.Add(Me.MarchCB)
        Me.monthGB.Controls.Add(Me.FebruaryCB)
        Me.monthGB.Controls.Add(Me.janCB)
        Me.monthGB.Location = New System.Drawing.Point(419, 28)
        Me.monthGB.Name = "monthGB"
        Me.monthGB.Size = New System.Drawing.Size(193, 204)
        Me.monthGB.TabIndex = 18
        Me.monthGB.TabStop = False
        Me.monthGB.Text = "Months"
        '
        'CheckAll2CB
        '
        Me.CheckAll2CB.AutoSize = True
        Me.CheckAll2CB.Location = New System.Drawing.Point(7, 16)
        Me.CheckAll2CB.Name = "CheckAll2CB"
        Me.CheckAll2CB.Size = New System.Drawing.Size(71, 18)
        Me.CheckAll2CB.TabIndex = 0
        Me.CheckAll2CB.Text = "Check All"
        Me.CheckAll2CB.UseVisualStyleBackColor = True
        '
        'DecemberCB
        '
        Me.DecemberCB.AutoSize = True
        Me.DecemberCB.Location = New System.Drawing.Point(99, 158)
        Me.DecemberCB.Name = "DecemberCB"
        Me.DecemberCB.Size = New System.Drawing.Size(75, 18)
        Me.DecemberCB.TabIndex = 12
        Me.DecemberCB.Text = "December"
        Me.DecemberCB.UseVisualStyleBackColor = True
        '
        'NovemberCB
        '
        Me.NovemberCB.AutoSize = True
        Me.NovemberCB.Location = New System.Drawing.Point(99, 134)
        Me.NovemberCB.Name = "NovemberCB"
        Me.NovemberCB.Size = New System.Drawing.Size(75, 18)
        Me.NovemberCB.TabIndex = 11
        Me.NovemberCB.Text = "November"
        Me.NovemberCB.UseVisualStyleBackColor = True
        '
        'OctoberCB
        '
        Me.OctoberCB.AutoSize = True
        Me.OctoberCB.Location = New System.Drawing.Point(99, 110)
        Me.OctoberCB.Name = "OctoberCB"
        Me.OctoberCB.Size = New System.Drawing.Size(65, 18)
        Me.OctoberCB.TabIndex = 10
        Me.OctoberCB.Text = "October"
        Me.OctoberCB.UseVisualStyleBackColor = True
        '
        'SeptemberCB
        '
        Me.SeptemberCB.AutoSize = True
        Me.SeptemberCB.Location = New System.Drawing.Point(99, 86)
        Me.SeptemberCB.Name = "SeptemberCB"
        Me.SeptemberCB.Size = New System.Drawing.Size(78, 18)
        Me.SeptemberCB.TabIndex = 9
        Me.SeptemberCB.Text = "September"
        Me.SeptemberCB.UseVisualStyleBackColor = True
        '
        'AugustCB
        '
        Me.AugustCB.AutoSize = True
        Me.AugustCB.Location = New System.Drawing.Point(99, 62)
        Me.AugustCB.Name = "AugustCB"
        Me.AugustCB.Size = New System.Drawing.Size(61, 18)
        Me.AugustCB.TabIndex = 8
        Me.AugustCB.Text = "August"
        Me.AugustCB.UseVisualStyleBackColor = True
        '
        'JulyCB
        '
        Me.JulyCB.AutoSize = True
        Me.JulyCB.Location = New System.Drawing.Point(99, 38)
        Me.JulyCB.Name = "JulyCB"
        Me.JulyCB.Size = New System.Drawing.Size(45, 18)
        Me.JulyCB.TabIndex = 7
        Me.JulyCB.Text = "July"
        Me.JulyCB.UseVisualStyleBackColor = True
        '
        'JuneCB
        '
        Me.JuneCB.AutoSize = True
        Me.JuneCB.Location = New System.Drawing.Point(7, 158)
        Me.JuneCB.Name = "JuneCB"
        Me.JuneCB.Size = New System.Drawing.Size(49, 18)
        Me.JuneCB.TabIndex = 6
        Me.JuneCB.Text = "June"
        Me.JuneCB.UseVisualStyleBackColor = True
        '
        'MayCB
        '
        Me.MayCB.AutoSize = True
        Me.MayCB.Location = New System.Drawing.Point(7, 134)
        Me.MayCB.Name = "MayCB"
        Me.MayCB.Size = New System.Drawing.Size(46, 18)
        Me.MayCB.TabIndex = 5
        Me.MayCB.Text = "May"
        Me.MayCB.UseVisualStyleBackColor = True
        '
        'AprilCB
        '
        Me.AprilCB.AutoSize = True
        Me.AprilCB.Location = New System.Drawing.Point(7, 110)
        Me.AprilCB.Name = "AprilCB"
        Me.AprilCB.Size = New System.Drawing.Size(48, 18)
        Me.AprilCB.TabIndex = 4
        Me.AprilCB.Text = "April"
        Me.AprilCB.UseVisualStyleBackColor = True
        '
        'MarchCB
        '
        Me.MarchCB.AutoSize = True
        Me.MarchCB.Location = New System.Drawing.Point(7, 86)
        Me.MarchCB.Name = "MarchCB"
        Me.MarchCB.Size = New System.Drawing.Size(56, 18)
        Me.MarchCB.TabIndex = 3
        Me.MarchCB.Text = "March"
        Me.MarchCB.UseVisualStyleBackColor = True
        '
        'FebruaryCB
        '
        Me.FebruaryCB.AutoSize = True
        Me.FebruaryCB.Location = New System.Drawing.Point(7, 62)
        Me.FebruaryCB.Name = "FebruaryCB"
        Me.FebruaryCB.Size = New System.Drawing.Size(70, 18)
        Me.FebruaryCB.TabIndex = 2
        Me.FebruaryCB.Text = "February"
        Me.FebruaryCB.UseVisualStyleBackColor = True
        '
        'janCB
        '
        Me.janCB.AutoSize = True
        Me.janCB.Location = New System.Drawing.Point(7, 38)
        Me.janCB.Name = "janCB"
        Me.janCB.Size = New System.Drawing.Size(65, 18)
        Me.janCB.TabIndex = 1
        Me.janCB.Text = "January"
        Me.janCB.UseVisualStyleBackColor = True
        '
        'DaysGB
        '
        Me.DaysGB.Controls.Add(Me.CheckAllCB)
        Me.DaysGB.Controls.Add(Me.SundayCB)
        Me.DaysGB.Controls.Add(Me.SaturdayCB)
        Me.DaysGB.Controls.Add(Me.FridayCB)
        Me.DaysGB.Controls.Add(Me.ThursdayCB)
        Me.DaysGB.Controls.Add(Me.WednesdayCB)
        Me.DaysGB.Controls.Add(Me.TuesdayCB)
        Me.DaysGB.Controls.Add(Me.MondayCB)
        Me.DaysGB.Location = New System.Drawing.Point(257, 28)
        Me.DaysGB.Name = "DaysGB"
        Me.DaysGB.Size = New System.Drawing.Size(138, 204)
        Me.DaysGB.TabIndex = 17
        Me.DaysGB.TabStop = False
        Me.DaysGB.Text = "Days"
        '
        'CheckAllCB
        '
        Me.CheckAllCB.AutoSize = True
        Me.CheckAllCB.Location = New System.Drawing.Point(7, 14)
        Me.CheckAllCB.Name = "CheckAllCB"
        Me.CheckAllCB.Size = New System.Drawing.Size(71, 18)
        Me.CheckAllCB.TabIndex = 0
        Me.CheckAllCB.Text = "Check All"
        Me.CheckAllCB.UseVisualStyleBackColor = True
        '
        'SundayCB
        '
        Me.SundayCB.AutoSize = True
        Me.SundayCB.Location = New System.Drawing.Point(7, 182)
        Me.SundayCB.Name = "SundayCB"
        Me.SundayCB.Size = New System.Drawing.Size(63, 18)
        Me.SundayCB.TabIndex = 7
        Me.SundayCB.Text = "Sunday"
        Me.SundayCB.UseVisualStyleBackColor = True
        '
        'SaturdayCB
        '
        Me.SaturdayCB.AutoSize = True
        Me.SaturdayCB.Location = New System.Drawing.Point(7, 158)
        Me.SaturdayCB.Name = "SaturdayCB"
        Me.SaturdayCB.Size = New System.Drawing.Size(70, 18)
        Me.SaturdayCB.TabIndex = 6
        Me.SaturdayCB.Text = "Saturday"
        Me.SaturdayCB.UseVisualStyleBackColor = True
        '
        'FridayCB
        '
        Me.FridayCB.AutoSize = True
        Me.FridayCB.Location = New System.Drawing.Point(7, 134)
        Me.FridayCB.Name = "FridayCB"
        Me.FridayCB.Size = New System.Drawing.Size(56, 18)
        Me.FridayCB.TabIndex = 5
        Me.FridayCB.Text = "Friday"
        Me.FridayCB.UseVisualStyleBackColor = True
        '
        'ThursdayCB
        '
        Me.ThursdayCB.AutoSize = True
        Me.ThursdayCB.Location = New System.Drawing.Point(7, 110)
        Me.ThursdayCB.Name = "ThursdayCB"
        Me.ThursdayCB.Size = New System.Drawing.Size(72, 18)
        Me.ThursdayCB.TabIndex = 4
        Me.ThursdayCB.Text = "Thursday"
        Me.ThursdayCB.UseVisualStyleBackColor = True
        '
        'WednesdayCB
        '
        Me.WednesdayCB.AutoSize = True
        Me.WednesdayCB.Location = New System.Drawing.Point(7, 86)
        Me.WednesdayCB.Name = "WednesdayCB"
        Me.WednesdayCB.Size = New System.Drawing.Size(84, 18)
        Me.WednesdayCB.TabIndex = 3
        Me.WednesdayCB.Text = "Wednesday"
        Me.WednesdayCB.UseVisualStyleBackColor = True
        '
        'TuesdayCB
        '
        Me.TuesdayCB.AutoSize = True
        Me.TuesdayCB.Location = New System.Drawing.Point(7, 62)
        Me.TuesdayCB.Name = "TuesdayCB"
        Me.TuesdayCB.Size = New System.Drawing.Size(68, 18)
        Me.TuesdayCB.TabIndex = 2
        Me.TuesdayCB.Text = "Tuesday"
        Me.TuesdayCB.UseVisualStyleBackColor = True
        '
        'MondayCB
        '
        Me.MondayCB.AutoSize = True
        Me.MondayCB.Location = New System.Drawing.Point(7, 38)
        Me.MondayCB.Name = "MondayCB"
        Me.MondayCB.Size = New System.Drawing.Size(64, 18)
        Me.MondayCB.TabIndex = 1
        Me.MondayCB.Text = "Monday"
        Me.MondayCB.UseVisualStyleBackColor = True
        '
        'TestBtn2
        '
        Me.TestBtn2.Location = New System.Drawing.Point(185, 259)
        Me.TestBtn2.Name = "TestBtn2"
        Me.TestBtn2.Size = New System.Drawing.Size(75, 23)
        Me.TestBtn2.TabIndex = 21
        Me.TestBtn2.Text = "Test"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.SunsetRB)
        Me.GroupBox2.Controls.Add(Me.sunriseRB)
        Me.GroupBox2.Location = New System.Drawing.Point(23, 183)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 49)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        '
        'SunsetRB
        '
        Me.SunsetRB.AutoSize = True
        Me.SunsetRB.Location = New System.Drawing.Point(107, 19)
        Me.SunsetRB.Name = "SunsetRB"
        Me.SunsetRB.Size = New System.Drawing.Size(59, 18)
        Me.SunsetRB.TabIndex = 2
        Me.SunsetRB.TabStop = True
        Me.SunsetRB.Text = "Sunset"
        Me.SunsetRB.UseVisualStyleBackColor = True
        '
        'sunriseRB
        '
        Me.sunriseRB.AutoSize = True
        Me.sunriseRB.Location = New System.Drawing.Point(11, 19)
        Me.sunriseRB.Name = "sunriseRB"
        Me.sunriseRB.Size = New System.Drawing.Size(62, 18)
        Me.sunriseRB.TabIndex = 1
        Me.sunriseRB.TabStop = True
        Me.sunriseRB.Text = "Sunrise"
        Me.sunriseRB.UseVisualStyleBackColor = True
        '
        'CancelBtn2
        '
        Me.CancelBtn2.Location = New System.Drawing.Point(104, 259)
        Me.CancelBtn2.Name = "CancelBtn2"
        Me.CancelBtn2.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn2.TabIndex = 20
        Me.CancelBtn2.Text = "Cancel"
        '
        'submitBtn2
        '
        Me.submitBtn2.Location = New System.Drawing.Point(23, 259)
        Me.submitBtn2.Name = "submitBtn2"
        Me.submitBtn2.Size = New System.Drawing.Size(75, 23)
        Me.submitBtn2.TabIndex = 19
        Me.submitBtn2.Text = "Submit"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.afterRB)
        Me.GroupBox1.Controls.Add(Me.beforeRB)
        Me.GroupBox1.Location = New System.Drawing.Point(23, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 49)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'afterRB
        '
        Me.afterRB.AutoSize = True
        Me.afterRB.Location = New System.Drawing.Point(107, 20)
        Me.afterRB.Name = "afterRB"
        Me.afterRB.Size = New System.Drawing.Size(50, 18)
        Me.afterRB.TabIndex = 2
        Me.afterRB.TabStop = True
        Me.afterRB.Text = "After"
        Me.afterRB.UseVisualStyleBackColor = True
        '
        'beforeRB
        '
        Me.beforeRB.AutoSize = True
        Me.beforeRB.Location = New System.Drawing.Point(11, 19)
        Me.beforeRB.Name = "beforeRB"
        Me.beforeRB.Size = New System.Drawing.Size(58, 18)
        Me.beforeRB.TabIndex = 1
        Me.beforeRB.TabStop = True
        Me.beforeRB.Text = "Before"
        Me.beforeRB.UseVisualStyleBackColor = True
        '
        'astroCB
        '
        Me.astroCB.AutoSize = True
        Me.astroCB.Location = New System.Drawing.Point(23, 28)
        Me.astroCB.Name = "astroCB"
        Me.astroCB.Size = New System.Drawing.Size(100, 18)
        Me.astroCB.TabIndex = 10
        Me.astroCB.Text = "Sunrise/Sunset"
        Me.astroCB.UseVisualStyleBackColor = True
        '
        'UltraLabel2
        '
        Me.UltraLabel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance3.BackColor = System.Drawing.SystemColors.ControlDark
        Me.UltraLabel2.Appearance = Appearance3
        Me.UltraLabel2.Location = New System.Drawing.Point(23, 238)
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.UltraLabel2.Size = New System.Drawing.Size(588, 1)
        Me.UltraLabel2.TabIndex = 9
        '
        'pmRB
        '
        Me.pmRB.AutoSize = True
        Me.pmRB.Location = New System.Drawing.Point(193, 91)
        Me.pmRB.Name = "pmRB"
        Me.pmRB.Size = New System.Drawing.Size(39, 18)
        Me.pmRB.TabIndex = 14
        Me.pmRB.TabStop = True
        Me.pmRB.Text = "PM"
        Me.pmRB.UseVisualStyleBackColor = True
        '
        'amRB
        '
        Me.amRB.AutoSize = True
        Me.amRB.Location = New System.Drawing.Point(193, 67)
        Me.amRB.Name = "amRB"
        Me.amRB.Size = New System.Drawing.Size(41, 18)
        Me.amRB.TabIndex = 13
        Me.amRB.TabStop = True
        Me.amRB.Text = "AM"
        Me.amRB.UseVisualStyleBackColor = True
        '
        'TimeLbl
        '
        Me.TimeLbl.AutoSize = True
        Me.TimeLbl.Location = New System.Drawing.Point(21, 79)
        Me.TimeLbl.Name = "TimeLbl"
        Me.TimeLbl.Size = New System.Drawing.Size(32, 14)
        Me.TimeLbl.TabIndex = 0
        Me.TimeLbl.Text = "Time:"
        '
        'UltraTabControl1
        '
        Me.UltraTabControl1.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl1)
        Me.UltraTabControl1.Controls.Add(Me.UltraTabPageControl2)
        Me.UltraTabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraTabControl1.Location = New System.Drawing.Point(0, 0)
        Me.UltraTabControl1.Name = "UltraTabControl1"
        Me.UltraTabControl1.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.UltraTabControl1.Size = New System.Drawing.Size(640, 331)
        Me.UltraTabControl1.TabIndex = 9
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Event"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "Scheduling"
        Me.UltraTabControl1.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(636, 305)
        '
        'EventFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 331)
        Me.Controls.Add(Me.UltraTabControl1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EventFrm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Untitled - Event"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.sceneBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        CType(Me.Minutebox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HourBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.monthGB.ResumeLayout(False)
        Me.monthGB.PerformLayout()
        Me.DaysGB.ResumeLayout(False)
        Me.DaysGB.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.UltraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
