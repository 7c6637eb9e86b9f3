Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' Editor of one load device (types 0 to 7), shown in the main form's panel. FillDeviceForm fills
''' it; id is the DeviceList index it shows and CurrentButton the button whose settings are shown.
''' Each change the user makes is stored in DeviceList and sent to the device at once.
''' </summary>
Partial Public Class DeviceFrm

    Public id As Integer
    Public CurrentButton As Integer
    Public RefForm As Form

    Private Delegate Sub DeviceIdUpdate(ByVal devid As Integer)
    Private Delegate Sub MetricsUpdate(ByVal dev As Integer, ByVal signal As Integer, ByVal battery As Double, ByVal temperature As Integer, ByVal revision As Integer)

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Filling "
    ''' <summary>
    ''' Loads the three rate boxes with the fade rate table, in the same order as the device tiles.
    ''' </summary>
    Public Sub LoadBoxes()
        Dim ctr As Integer
        DimRateBox.Items.Clear()
        SoftRateOnBox.Items.Clear()
        SoftRateOffBox.Items.Clear()
        For ctr = 0 To arrFadeRateTable.Length - 1
            DimRateBox.Items.Add(arrFadeRateTable(ctr))
            SoftRateOnBox.Items.Add(arrFadeRateTable(ctr))
            SoftRateOffBox.Items.Add(arrFadeRateTable(ctr))
        Next
    End Sub

    ''' <summary>
    ''' Lists the loads a button can switch (active devices of types 0, 1 and 6, the ones scenes
    ''' take) and selects the one the current button's tap names.
    ''' </summary>
    Public Sub FillDeviceCombo()
        FillLoadCombo(inputBox, id, CurrentButton)
    End Sub

    ''' <summary>
    ''' Lists the scenes and selects the one the current button's tap names.
    ''' </summary>
    Public Sub FillSceneCombo()
        FillScenesCombo(inputBox, id, CurrentButton)
    End Sub

    ''' <summary>
    ''' Enables or disables the dimming options. Enabling follows the device's own flags, as
    ''' FillDeviceForm does, so a rate box stays off while its soft on or soft off is off.
    ''' </summary>
    Public Sub DimmerOptionsEnabled(ByVal enable As Boolean)
        Dim dimmer As Boolean = enable And gulfstreamcl.DeviceList(id).Dimmer
        DimmerCB.Enabled = enable
        GroupBox3.Enabled = enable
        presetBar.Enabled = dimmer
        DimRateBox.Enabled = dimmer
        softOnCB.Enabled = dimmer
        softOffCB.Enabled = dimmer
        SoftRateOnBox.Enabled = dimmer And gulfstreamcl.DeviceList(id).SoftOn
        SoftRateOffBox.Enabled = dimmer And gulfstreamcl.DeviceList(id).SoftOff
        minLvlCB.Enabled = dimmer
        minlvlGB.Enabled = dimmer And gulfstreamcl.DeviceList(id).UseMinLvl
    End Sub

    ''' <summary>
    ''' Called by the parser after the device's buttons were read back; refills the form when it
    ''' still shows that device.
    ''' </summary>
    Public Sub UpdateDeviceForm(ByVal devid As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New DeviceIdUpdate(AddressOf UpdateDeviceForm), devid)
        ElseIf devid = id Then
            FillDeviceForm(id, CurrentButton)
        End If
    End Sub

    ''' <summary>
    ''' Called by the parser with a status reply (cluster 28); shows the signal and firmware when
    ''' the reply is from the device on the form.
    ''' </summary>
    Public Sub UpdateDeviceMetrics(ByVal dev As Integer, ByVal signal As Integer, ByVal battery As Double, ByVal temperature As Integer, ByVal revision As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New MetricsUpdate(AddressOf UpdateDeviceMetrics), dev, signal, battery, temperature, revision)
        ElseIf dev = id Then
            signaltb.Text = signal.ToString
            firmtb.Text = gulfstreamcl.DeviceList(dev).Firmware & " (rev " & revision.ToString & ")"
        End If
    End Sub
#End Region

#Region " Shared button programming "
    ''' <summary>
    ''' Fills a combo with the loads a button can switch; DataValue is the DeviceList index.
    ''' </summary>
    Friend Shared Sub FillLoadCombo(ByVal box As Infragistics.Win.UltraWinEditors.UltraComboEditor, ByVal devid As Integer, ByVal button As Integer)
        Dim i As Integer
        box.Items.Clear()
        box.SelectedIndex = -1
        For i = 0 To gulfstreamcl.DeviceList.Count - 1
            If gulfstreamcl.DeviceList(i) IsNot Nothing Then
                If gulfstreamcl.DeviceList(i).Active And (gulfstreamcl.DeviceList(i).Type < 2 Or gulfstreamcl.DeviceList(i).Type = 6) Then
                    box.Items.Add(gulfstreamcl.DeviceList(i).Name)
                    box.Items(box.Items.Count - 1).DataValue = i
                    If gulfstreamcl.DeviceList(devid).buttonList(button).tap.Load And gulfstreamcl.DeviceList(devid).buttonList(button).tap.RemoteID = gulfstreamcl.DeviceList(i).EmberID Then
                        box.SelectedIndex = box.Items.Count - 1
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills a combo with the scenes; DataValue is the SceneList index. A scene tap keeps the
    ''' scene ID in RemoteID ("&amp;H" and hex, as the parser stores it).
    ''' </summary>
    Friend Shared Sub FillScenesCombo(ByVal box As Infragistics.Win.UltraWinEditors.UltraComboEditor, ByVal devid As Integer, ByVal button As Integer)
        Dim i As Integer
        Dim tap As JetStream_Lib.ButtonFunction = gulfstreamcl.DeviceList(devid).buttonList(button).tap
        box.Items.Clear()
        box.SelectedIndex = -1
        For i = 0 To gulfstreamcl.SceneList.Count - 1
            If gulfstreamcl.SceneList(i) IsNot Nothing Then
                box.Items.Add(gulfstreamcl.SceneList(i).Name)
                box.Items(box.Items.Count - 1).DataValue = i
                If Not tap.Load And tap.BtnAction > 6 And tap.RemoteID <> "" Then
                    If CInt(tap.RemoteID) = gulfstreamcl.SceneList(i).ID Then
                        box.SelectedIndex = box.Items.Count - 1
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Programs the tap of one button: a load (target is a DeviceList index; the device's own load
    ''' is a local toggle, another device's a remote toggle) or a scene (target is a SceneList index,
    ''' toggled or only activated). The button and, for a scene toggle, its LED masks are sent to
    ''' the device; a remote load is told of the new remote and a load no longer switched is told to
    ''' forget it. Returns False when the change is refused because the device's own load would be
    ''' left without a button.
    ''' </summary>
    Friend Shared Function ProgramButton(ByVal devid As Integer, ByVal button As Integer, ByVal isScene As Boolean, ByVal target As Integer, ByVal toggle As Boolean) As Boolean
        Dim dev As JetStream_Lib.Device = gulfstreamcl.DeviceList(devid)
        Dim tap As JetStream_Lib.ButtonFunction = dev.buttonList(button).tap
        Dim online As Boolean = gulfstreamcl.Connected And dev.Captured
        Dim oldremote As Integer = -1

        If tap.Load And tap.RemoteID = dev.EmberID And (isScene Or target <> devid) Then
            If Not localloadctrl(devid, button) Then
                MsgBox("At least one button must control the device's own load.", MsgBoxStyle.Exclamation)
                Return False
            End If
        End If
        If tap.BtnAction >= JetStream_Lib.Button.action.RemoteToggle And tap.BtnAction <= JetStream_Lib.Button.action.RemoteToLevel Then
            oldremote = gulfstreamcl.getDeviceID(tap.RemoteID, 1)
        End If

        If isScene Then
            If toggle Then
                tap.BtnAction = JetStream_Lib.Button.action.SceneToggle
            Else
                tap.BtnAction = JetStream_Lib.Button.action.SceneActivate
            End If
            tap.RemoteID = "&H" & Hex(gulfstreamcl.SceneList(target).ID)
            tap.Load = False
            tap.Toggle = toggle
            If toggle Then
                dev.buttonList(button).SceneActMask = getActMask(target)
                dev.buttonList(button).SceneDeActMask = getDeActMask(target)
            End If
        Else
            If target = devid Then
                tap.BtnAction = JetStream_Lib.Button.action.LocalToggle
            Else
                tap.BtnAction = JetStream_Lib.Button.action.RemoteToggle
            End If
            tap.RemoteID = gulfstreamcl.DeviceList(target).EmberID
            tap.Load = True
            tap.Toggle = False
        End If

        If online Then
            If oldremote > -1 And (isScene Or oldremote <> target) Then
                If Not ButtonTargets(devid, gulfstreamcl.DeviceList(oldremote).EmberID) Then
                    gulfstreamcl.RemoveRemoteDevice(dev.EmberID, oldremote)
                End If
            End If
            gulfstreamcl.SendButton(devid, button, 15)
            If isScene And toggle Then
                gulfstreamcl.SendButton(devid, button, 43)
                gulfstreamcl.SendButton(devid, button, 46)
            ElseIf Not isScene And target <> devid And target <> oldremote Then
                gulfstreamcl.AddRemoteDevice(devid, target, button)
            End If
        End If
        Return True
    End Function

    ''' <summary>True while any button of the device still switches the load with this EmberID.</summary>
    Private Shared Function ButtonTargets(ByVal devid As Integer, ByVal emberid As String) As Boolean
        For Each btn As JetStream_Lib.Button In gulfstreamcl.DeviceList(devid).buttonList
            If btn.tap.Load And btn.tap.RemoteID = emberid Then Return True
        Next
        Return False
    End Function
#End Region

#Region " Shared device editing "
    ''' <summary>
    ''' Sends a device's configuration (cluster 5; the bridge form of it for types 42 and 43) when
    ''' the device can be reached.
    ''' </summary>
    Friend Shared Sub SendConfiguration(ByVal devid As Integer)
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(devid).Captured Then
            If gulfstreamcl.DeviceList(devid).Type = 42 Or gulfstreamcl.DeviceList(devid).Type = 43 Then
                gulfstreamcl.SendThirdParty(devid, 5)
            Else
                gulfstreamcl.SendDevice(devid, 5, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores a new name, renames the tree node and sends the name (cluster 7), as the naming
    ''' dialog does.
    ''' </summary>
    Friend Shared Sub RenameDevice(ByVal devid As Integer, ByVal name As String)
        gulfstreamcl.DeviceList(devid).Name = name
        mainForm.ChangeNodeName(mainForm.DeviceTree.GetNodeByKey("DEVICE" & AddZeroes(devid, 3)), name)
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(devid).Captured Then
            If gulfstreamcl.DeviceList(devid).Type < 9 Then
                gulfstreamcl.SendDevice(devid, 7, False)
            ElseIf gulfstreamcl.DeviceList(devid).Type = 42 Or gulfstreamcl.DeviceList(devid).Type = 43 Then
                gulfstreamcl.SendThirdParty(devid, 7)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the device ID typed in box (editable only in advanced debug mode); an ID that another
    ''' device has is refused and the box shows the old one again.
    ''' </summary>
    Friend Shared Sub ChangeDeviceID(ByVal devid As Integer, ByVal box As TextBox)
        If box.ReadOnly Or Not IsNumeric(box.Text) Then Exit Sub
        If CInt(box.Text) = gulfstreamcl.DeviceList(devid).DeviceID Then Exit Sub
        CurrentDevice = devid
        If deviceidisvalid(CInt(box.Text)) Then
            gulfstreamcl.DeviceList(devid).DeviceID = CInt(box.Text)
            SendConfiguration(devid)
        Else
            box.Text = CStr(gulfstreamcl.DeviceList(devid).DeviceID)
        End If
    End Sub

    ''' <summary>
    ''' Starts capture of the device that replaces this one; the parser's capture then moves the
    ''' device's settings onto it.
    ''' </summary>
    Friend Shared Sub StartReplace(ByVal devid As Integer)
        If gulfstreamcl.Connected = True And gulfstreamcl.netSettObj.JoinedNetwork And Not ReportIn Then
            CurrentDevice = devid
            ReplaceDevice = True
            gulfstreamcl.DiscoverSwitches()
            ProgressForm = New ProgressFrm
            ProgressForm.ShowDialog()
        Else
            MsgBox("Must be connected to a network to replace a device")
        End If
    End Sub

    ''' <summary>
    ''' Binds the device to every bridge that takes third-party updates, or removes those bindings,
    ''' and sends the flag with the configuration.
    ''' </summary>
    Friend Shared Sub SetSendThirdParty(ByVal devid As Integer, ByVal send As Boolean)
        If send Then
            gulfstreamcl.DeviceList(devid).SendThirdParty = True
            If Not AddThirdPartyToDevice(devid) Then MsgBox("A device can be bound to three bridges at most.", MsgBoxStyle.Exclamation)
        Else
            RemoveThirdPartyFromDevice(devid)
            gulfstreamcl.DeviceList(devid).SendThirdParty = False
        End If
        SendConfiguration(devid)
    End Sub
#End Region

#Region " Toolbar "
    Private Sub UltraToolbarsManager1_ToolClick(ByVal sender As Object, ByVal e As ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Try
            Select Case e.Tool.Key
                Case "Send All"
                    SendAllDevices()
                Case "Send Device"
                    GlobalSubs.SendDevice(id)
                Case "Errors"
                    Dim errorForm As New ErrorReportFrm
                    errorForm.ShowDialog()
                    errorForm.Dispose()
                Case "Remote Devices"
                    CurrentDevice = id
                    deviceremotesform = New DeviceRemotes
                    deviceremotesform.ShowDialog()
                    deviceremotesform.Dispose()
            End Select
        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting " & e.Tool.Key & ": " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
#End Region

#Region " Device "
    Private Sub DevNameTB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DevNameTB.KeyPress
        DevNameTB.Tag = "TRUE"
        If e.KeyChar = Chr(13) Then
            SendName()
        End If
    End Sub

    Private Sub DevNameTB_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DevNameTB.Leave
        If DevNameTB.Tag = "TRUE" Then SendName()
    End Sub

    Private Sub SendName()
        DevNameTB.Tag = ""
        RenameDevice(id, DevNameTB.Text)
    End Sub

    Private Sub devIDTB_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles devIDTB.Leave
        ChangeDeviceID(id, devIDTB)
    End Sub

    Private Sub onBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles onBtn.Click
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(id).Captured Then
            If gulfstreamcl.DeviceList(id).SoftOn Then
                gulfstreamcl.ActivateDevice(id, gulfstreamcl.DeviceList(id).PresetLevel, gulfstreamcl.DeviceList(id).SoftRateOn)
            Else
                gulfstreamcl.ActivateDevice(id, gulfstreamcl.DeviceList(id).PresetLevel, 0)
            End If
        End If
    End Sub

    Private Sub offBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles offBtn.Click
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(id).Captured Then
            If gulfstreamcl.DeviceList(id).SoftOff Then
                gulfstreamcl.DeactivateDevice(id, gulfstreamcl.DeviceList(id).SoftRateOff)
            Else
                gulfstreamcl.DeactivateDevice(id, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the device back from the hardware with the same two requests report-in sends; the
    ''' replies refill the lists and this form.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(id).Captured Then
            gulfstreamcl.GetDevice(id, ZigBeeMessageTypes.SetLED_Load)
            gulfstreamcl.GetDevice(id, ZigBeeMessageTypes.SetLevel)
        End If
    End Sub

    ''' <summary>Asks for the status (cluster 27); the reply fills signal and firmware.</summary>
    Private Sub refreshbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles refreshbtn.Click
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(id).Captured Then
            gulfstreamcl.GetDevice(id, 27)
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        StartReplace(id)
    End Sub

    ''' <summary>The firmware update, hidden in the designer, is offered while connected.</summary>
    Private Sub DeviceFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        updatebtn.Visible = gulfstreamcl.Connected
        updatebtn.Enabled = gulfstreamcl.Connected
    End Sub

    ''' <summary>Opens the firmware update form for this device.</summary>
    Private Sub updatebtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updatebtn.Click
        CurrentDevice = id
        marlinxfer = False
        xmodemform = New XmodemFrm
        xmodemform.Show()
    End Sub

    ''' <summary>
    ''' The next button pressed on any device is reported (cluster 39) and shown in
    ''' ButtonCaptureFrm.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If gulfstreamcl.Connected Then
            buttoncapture = True
            gulfstreamcl.SendBroadCast(38)
        End If
    End Sub

    Private Sub blinkBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles blinkBox.CheckedChanged
        BlinkTimer.Enabled = blinkBox.Checked
    End Sub

    ''' <summary>While Blink is checked the device is told to identify itself every second.</summary>
    Private Sub BlinkTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlinkTimer.Tick
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(id).Captured Then
            gulfstreamcl.IdentifyDevice(id)
        End If
    End Sub

    Private Sub DeviceFrm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        BlinkTimer.Enabled = False
    End Sub
#End Region

#Region " Dimming "
    ''' <summary>Sends the device's configuration (cluster 5) when it can be reached.</summary>
    Private Sub SendConfig()
        SendConfiguration(id)
    End Sub

    Private Sub UserChange_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DimmerCB.MouseDown, softOnCB.MouseDown, softOffCB.MouseDown, minLvlCB.MouseDown, KeypadBox.MouseDown, updtTPCB.MouseDown, DimRateBox.MouseDown, SoftRateOnBox.MouseDown, SoftRateOffBox.MouseDown, inputBox.MouseDown, loadRB.MouseDown, sceneRB.MouseDown, toggleBtn.MouseDown, activateBtn.MouseDown
        sender.Tag = "TRUE"
    End Sub

    Private Sub UserChange_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DimmerCB.KeyUp, softOnCB.KeyUp, softOffCB.KeyUp, minLvlCB.KeyUp, KeypadBox.KeyUp, updtTPCB.KeyUp, DimRateBox.KeyUp, SoftRateOnBox.KeyUp, SoftRateOffBox.KeyUp, inputBox.KeyUp, loadRB.KeyUp, sceneRB.KeyUp, toggleBtn.KeyUp, activateBtn.KeyUp
        sender.Tag = "TRUE"
    End Sub

    Private Sub DimmerCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DimmerCB.CheckedChanged
        If DimmerCB.Tag <> "TRUE" Then Exit Sub
        DimmerCB.Tag = "FALSE"
        gulfstreamcl.DeviceList(id).Dimmer = DimmerCB.Checked
        If Not DimmerCB.Checked Then
            ' A switched load has no soft on or off and always goes to 100%.
            gulfstreamcl.DeviceList(id).SoftOn = False
            gulfstreamcl.DeviceList(id).SoftOff = False
            gulfstreamcl.DeviceList(id).PresetLevel = 100
            softOnCB.Checked = False
            softOffCB.Checked = False
        End If
        FillDeviceForm(id, CurrentButton)
        SendConfig()
    End Sub

    Private Sub softOnCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles softOnCB.CheckedChanged
        If softOnCB.Tag <> "TRUE" Then Exit Sub
        softOnCB.Tag = "FALSE"
        gulfstreamcl.DeviceList(id).SoftOn = softOnCB.Checked
        SoftRateOnBox.Enabled = softOnCB.Checked
        SendConfig()
    End Sub

    Private Sub softOffCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles softOffCB.CheckedChanged
        If softOffCB.Tag <> "TRUE" Then Exit Sub
        softOffCB.Tag = "FALSE"
        gulfstreamcl.DeviceList(id).SoftOff = softOffCB.Checked
        SoftRateOffBox.Enabled = softOffCB.Checked
        SendConfig()
    End Sub

    Private Sub minLvlCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles minLvlCB.CheckedChanged
        If minLvlCB.Tag <> "TRUE" Then Exit Sub
        minLvlCB.Tag = "FALSE"
        gulfstreamcl.DeviceList(id).UseMinLvl = minLvlCB.Checked
        FillDeviceForm(id, CurrentButton)
        SendConfig()
    End Sub

    ''' <summary>A dimmer that emulates a keypad has no dimming options of its own.</summary>
    Private Sub KeypadBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KeypadBox.CheckedChanged
        If KeypadBox.Tag <> "TRUE" Then Exit Sub
        KeypadBox.Tag = "FALSE"
        gulfstreamcl.DeviceList(id).KeypadEmulation = KeypadBox.Checked
        DimmerOptionsEnabled(Not KeypadBox.Checked)
        SendConfig()
    End Sub

    Private Sub updtTPCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updtTPCB.CheckedChanged
        If updtTPCB.Tag <> "TRUE" Then Exit Sub
        updtTPCB.Tag = "FALSE"
        SetSendThirdParty(id, updtTPCB.Checked)
    End Sub

    Private Sub DimRateBox_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DimRateBox.ValueChanged
        If DimRateBox.SelectedIndex >= 0 And DimRateBox.Tag = "TRUE" Then
            DimRateBox.Tag = "FALSE"
            gulfstreamcl.DeviceList(id).DimRate = DimRateBox.SelectedItem.ToString
            SendConfig()
        End If
    End Sub

    Private Sub SoftRateOnBox_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftRateOnBox.ValueChanged
        If SoftRateOnBox.SelectedIndex >= 0 And SoftRateOnBox.Tag = "TRUE" Then
            SoftRateOnBox.Tag = "FALSE"
            gulfstreamcl.DeviceList(id).SoftRateOn = SoftRateOnBox.SelectedItem.ToString
            SendConfig()
        End If
    End Sub

    Private Sub SoftRateOffBox_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftRateOffBox.ValueChanged
        If SoftRateOffBox.SelectedIndex >= 0 And SoftRateOffBox.Tag = "TRUE" Then
            SoftRateOffBox.Tag = "FALSE"
            gulfstreamcl.DeviceList(id).SoftRateOff = SoftRateOffBox.SelectedItem.ToString
            SendConfig()
        End If
    End Sub

    ''' <summary>
    ''' Only the label follows the bar while it moves; the level is stored and sent when the bar
    ''' is let go, as on the device tiles.
    ''' </summary>
    Private Sub presetBar_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles presetBar.Scroll
        ShowLevel(presetLbl, presetBar.Value)
    End Sub

    Private Sub presetBar_Release(ByVal sender As Object, ByVal e As System.EventArgs) Handles presetBar.MouseUp, presetBar.KeyUp
        ShowLevel(presetLbl, presetBar.Value)
        If gulfstreamcl.DeviceList(id).PresetLevel = presetBar.Value Then Exit Sub
        gulfstreamcl.DeviceList(id).PresetLevel = presetBar.Value
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(id).Captured Then
            gulfstreamcl.ActivateDevice(id, presetBar.Value, gulfstreamcl.DeviceList(id).SoftRateOn)
        End If
        SendConfig()
    End Sub

    Private Sub minimumBar_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles minimumBar.Scroll
        ShowLevel(minimumLbl, minimumBar.Value)
    End Sub

    ''' <summary>The preset can't go below the minimum level.</summary>
    Private Sub minimumBar_Release(ByVal sender As Object, ByVal e As System.EventArgs) Handles minimumBar.MouseUp, minimumBar.KeyUp
        ShowLevel(minimumLbl, minimumBar.Value)
        If gulfstreamcl.DeviceList(id).MinLevel = minimumBar.Value Then Exit Sub
        gulfstreamcl.DeviceList(id).MinLevel = minimumBar.Value
        If gulfstreamcl.DeviceList(id).PresetLevel < minimumBar.Value Then gulfstreamcl.DeviceList(id).PresetLevel = minimumBar.Value
        FillDeviceForm(id, CurrentButton)
        SendConfig()
    End Sub

    ''' <summary>Level label in the colours FillDeviceForm uses: dark at 0%, yellow on black at 100%.</summary>
    Private Sub ShowLevel(ByVal lbl As Label, ByVal level As Integer)
        lbl.Text = level & "%"
        lbl.BackColor = Color.FromArgb(CInt(level * 2.55), CInt(level * 2.55), 0)
        lbl.ForeColor = Color.FromArgb(CInt(255 - level * 2.55), 0, CInt(255 - level * 2.55))
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        If e.KeyChar = Chr(13) Then SendTimeout()
    End Sub

    Private Sub TextBox1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        SendTimeout()
    End Sub

    ''' <summary>Stores the timeout in seconds and sends it with the configuration.</summary>
    Private Sub SendTimeout()
        If Not IsNumeric(TextBox1.Text) Then
            TextBox1.Text = CStr(gulfstreamcl.DeviceList(id).Timeout)
        ElseIf CInt(TextBox1.Text) <> gulfstreamcl.DeviceList(id).Timeout Then
            gulfstreamcl.DeviceList(id).Timeout = CInt(TextBox1.Text)
            SendConfig()
        End If
    End Sub
#End Region

#Region " Buttons "
    ''' <summary>Shows the settings of the button clicked in the picture.</summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        FillDeviceForm(id, 0)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        FillDeviceForm(id, 1)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        FillDeviceForm(id, 2)
    End Sub

    ''' <summary>Load or scene: the list changes; the button is programmed once an entry is picked.</summary>
    Private Sub loadRB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles loadRB.CheckedChanged, sceneRB.CheckedChanged
        If sender.Tag <> "TRUE" Or Not sender.Checked Then Exit Sub
        sender.Tag = "FALSE"
        toggleGB.Visible = sceneRB.Checked
        If sceneRB.Checked Then
            FillSceneCombo()
        Else
            FillDeviceCombo()
        End If
    End Sub

    Private Sub inputBox_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inputBox.ValueChanged
        If inputBox.SelectedIndex < 0 Or inputBox.Tag <> "TRUE" Then Exit Sub
        inputBox.Tag = "FALSE"
        If Not ProgramButton(id, CurrentButton, sceneRB.Checked, CInt(inputBox.SelectedItem.DataValue), toggleBtn.Checked) Then
            FillDeviceForm(id, CurrentButton)
        End If
    End Sub

    Private Sub toggleBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toggleBtn.Click, activateBtn.Click
        If sender.Tag <> "TRUE" Or Not sender.Checked Then Exit Sub
        sender.Tag = "FALSE"
        If sceneRB.Checked And inputBox.SelectedIndex >= 0 Then
            ProgramButton(id, CurrentButton, True, CInt(inputBox.SelectedItem.DataValue), toggleBtn.Checked)
        End If
    End Sub
#End Region

#Region " Windows Form Designer fields "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents deviceidLbl As System.Windows.Forms.Label
    Friend WithEvents devIDTB As System.Windows.Forms.TextBox
    Friend WithEvents devtypeLbl As System.Windows.Forms.Label
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents DevTypeBox As System.Windows.Forms.TextBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SoftRateOffBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents SoftRateOnBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents DimmerCB As System.Windows.Forms.CheckBox
    Friend WithEvents softOffCB As System.Windows.Forms.CheckBox
    Friend WithEvents minLvlCB As System.Windows.Forms.CheckBox
    Friend WithEvents softOnCB As System.Windows.Forms.CheckBox
    Friend WithEvents DimRateBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents blinkBox As System.Windows.Forms.CheckBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents KeypadBox As System.Windows.Forms.CheckBox
    Friend WithEvents updtTPCB As System.Windows.Forms.CheckBox
    Friend WithEvents offBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents presetLbl As System.Windows.Forms.Label
    Friend WithEvents presetBar As System.Windows.Forms.TrackBar
    Friend WithEvents levelLbl As System.Windows.Forms.Label
    Friend WithEvents updatebtn As System.Windows.Forms.Button
    Friend WithEvents DevNameTB As System.Windows.Forms.TextBox
    Friend WithEvents onBtn As System.Windows.Forms.Button
    Friend WithEvents DevNameLbl As System.Windows.Forms.Label
    Friend WithEvents shortIDTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents macTB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents currentTB As System.Windows.Forms.TextBox
    Friend WithEvents currentlbl As System.Windows.Forms.Label
    Friend WithEvents levelnowlbl As System.Windows.Forms.Label
    Friend WithEvents Signallbl As System.Windows.Forms.Label
    Friend WithEvents Firmwarelbl As System.Windows.Forms.Label
    Friend WithEvents signaltb As System.Windows.Forms.TextBox
    Friend WithEvents firmtb As System.Windows.Forms.TextBox
    Friend WithEvents refreshbtn As System.Windows.Forms.Button
    Friend WithEvents levelTB As System.Windows.Forms.TextBox
    Friend WithEvents Panel2_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents minlvlGB As System.Windows.Forms.GroupBox
    Friend WithEvents minimumLbl As System.Windows.Forms.Label
    Friend WithEvents minimumBar As System.Windows.Forms.TrackBar
    Friend WithEvents BtnSetGB As System.Windows.Forms.GroupBox
    Friend WithEvents setlevelLbl As System.Windows.Forms.Label
    Friend WithEvents inputBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents toggleGB As System.Windows.Forms.GroupBox
    Friend WithEvents activateBtn As System.Windows.Forms.RadioButton
    Friend WithEvents toggleBtn As System.Windows.Forms.RadioButton
    Friend WithEvents inputLbl As System.Windows.Forms.Label
    Friend WithEvents sceneRB As System.Windows.Forms.RadioButton
    Friend WithEvents loadRB As System.Windows.Forms.RadioButton
    Friend WithEvents btnGB As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button3 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Button2 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Button1 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents _Panel2_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _Panel2_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _Panel2_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _Panel2_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents DeviceFrm_Fill_Panel As System.Windows.Forms.Panel
    Friend WithEvents BlinkTimer As System.Windows.Forms.Timer
#End Region

End Class
