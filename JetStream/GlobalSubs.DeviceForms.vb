' Copies one entry of gulfstreamcl.DeviceList, chosen by index, into one of two editing forms:
' deviceForm for button and dimmer devices, remoraForm for the other kind. FillDeviceForm fills
' the identity fields first and then enables, checks or hides controls according to the device's
' Type, its Dimmer, SoftOn, SoftOff and UseMinLvl flags and the chosen button's tap action. Rate
' combos are matched to the stored rates, and the button images show which button is being edited.
' Both subs read the global ReplaceMode and AdvancedDebugMode flags. When gulfstreamcl is
' connected and the device is captured, both also send requests to the device. Callers must pass
' an index that exists in DeviceList.
Imports System.Drawing.Color
Imports System.Drawing.Imaging
Imports System.Threading

Imports VB = Microsoft.VisualBasic
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports Infragistics.Win.Misc

Partial Module GlobalSubs

#Region "Fill Forms"
    ''' <summary>
    ''' Fills the shared deviceForm for the device at intDeviceNum, with button as the index into
    ''' that device's buttonList. Many controls are only changed in some Type branches, so controls
    ''' a branch does not touch keep whatever state an earlier call left.
    ''' </summary>
    Public Sub FillDeviceForm(ByVal intDeviceNum As Integer, ByVal button As Integer)
        Dim intL As Integer

        ' The device index is stored on the form so that the form's own code knows which
        ' DeviceList entry it is editing.
        deviceForm.id = intDeviceNum
        deviceForm.DevNameTB.Text = gulfstreamcl.DeviceList(intDeviceNum).Name
        deviceForm.devIDTB.Text = CStr(gulfstreamcl.DeviceList(intDeviceNum).DeviceID)
        deviceForm.macTB.Text = gulfstreamcl.DeviceList(intDeviceNum).EmberID
        deviceForm.shortIDTB.Text = gulfstreamcl.DeviceList(intDeviceNum).MakoID
        deviceForm.firmtb.Text = gulfstreamcl.DeviceList(intDeviceNum).Firmware
        ' A request goes out only when all three conditions hold: connected, active and captured.
        ' The text boxes above are filled from the cached list entry, not from any reply.
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(intDeviceNum).Active And gulfstreamcl.DeviceList(intDeviceNum).Captured Then
            gulfstreamcl.GetDevice(intDeviceNum, 27)
        End If
        deviceForm.DevTypeBox.Text = DevType(gulfstreamcl.DeviceList(intDeviceNum).Type)

        ' A MinLevel of zero or less falls back to 1, so the slider's lower bound is never below
        ' 1. The bound is set here, before presetBar.Value is assigned further down.
        If gulfstreamcl.DeviceList(intDeviceNum).MinLevel > 0 Then
            deviceForm.presetBar.Minimum = gulfstreamcl.DeviceList(intDeviceNum).MinLevel
        Else
            deviceForm.presetBar.Minimum = 1
        End If
        If gulfstreamcl.DeviceList(intDeviceNum).Dimmer Then
            deviceForm.DimRateBox.Enabled = True
            deviceForm.softOnCB.Enabled = True
            deviceForm.softOffCB.Enabled = True
            If gulfstreamcl.DeviceList(intDeviceNum).SoftOn Then
                deviceForm.SoftRateOnBox.Enabled = True
            Else
                deviceForm.SoftRateOnBox.Enabled = False
            End If
            If gulfstreamcl.DeviceList(intDeviceNum).SoftOff Then
                deviceForm.SoftRateOffBox.Enabled = True
            Else
                deviceForm.SoftRateOffBox.Enabled = False
            End If
            deviceForm.minLvlCB.Enabled = True
            deviceForm.minlvlGB.Enabled = True
            deviceForm.presetBar.Enabled = True
            deviceForm.presetBar.Value = gulfstreamcl.DeviceList(intDeviceNum).PresetLevel
            deviceForm.presetLbl.Text = CStr(gulfstreamcl.DeviceList(intDeviceNum).PresetLevel) & "%"
            ' set background color
            deviceForm.presetLbl.BackColor = System.Drawing.Color.FromArgb(CInt(deviceForm.presetBar.Value * 2.55), CInt(deviceForm.presetBar.Value * 2.55), 0)
            ' set text color
            deviceForm.presetLbl.ForeColor = System.Drawing.Color.FromArgb(CInt(255 - (deviceForm.presetBar.Value * 2.55)), 0, CInt(255 - (deviceForm.presetBar.Value * 2.55)))
        Else
            ' Devices without dimming get a fixed 100% preset. The hard-coded yellow and black
            ' below match what the formula gives at 100.
            deviceForm.DimRateBox.Enabled = False
            deviceForm.softOnCB.Enabled = False
            deviceForm.softOffCB.Enabled = False
            deviceForm.SoftRateOnBox.Enabled = False
            deviceForm.SoftRateOffBox.Enabled = False
            deviceForm.presetBar.Enabled = False
            deviceForm.minLvlCB.Enabled = False
            deviceForm.minlvlGB.Enabled = False
            deviceForm.presetBar.Value = 100
            deviceForm.presetLbl.Text = "100%"
            ' set background color
            deviceForm.presetLbl.BackColor = System.Drawing.Color.FromArgb(255, 255, 0)
            ' set text color
            deviceForm.presetLbl.ForeColor = System.Drawing.Color.FromArgb(0, 0, 0)
        End If

        ' Clearing the selections first means that a rate with no matching item leaves the combo
        ' empty, rather than showing the previous device's value.
        deviceForm.DimRateBox.SelectedIndex = -1
        deviceForm.SoftRateOnBox.SelectedIndex = -1
        deviceForm.SoftRateOffBox.SelectedIndex = -1

        ' Each item's text is converted with CDbl and compared exactly with the stored rate, and
        ' the first equal item is selected. This relies on every item's text being numeric.
        For intL = 0 To deviceForm.DimRateBox.Items.Count - 1
            If CDbl(deviceForm.DimRateBox.Items.Item(intL).ToString) = gulfstreamcl.DeviceList(intDeviceNum).DimRate Then
                deviceForm.DimRateBox.SelectedIndex = intL
                Exit For
            End If
        Next

        For intL = 0 To deviceForm.SoftRateOnBox.Items.Count - 1
            If CDbl(deviceForm.SoftRateOnBox.Items.Item(intL).ToString) = gulfstreamcl.DeviceList(intDeviceNum).SoftRateOn Then
                deviceForm.SoftRateOnBox.SelectedIndex = intL
                Exit For
            End If
        Next

        For intL = 0 To deviceForm.SoftRateOffBox.Items.Count - 1
            If CDbl(deviceForm.SoftRateOffBox.Items.Item(intL).ToString) = gulfstreamcl.DeviceList(intDeviceNum).SoftRateOff Then
                deviceForm.SoftRateOffBox.SelectedIndex = intL
                Exit For
            End If
        Next

        deviceForm.TextBox1.Text = CStr(gulfstreamcl.DeviceList(intDeviceNum).Timeout)
        ' The box is checked only for Type 0 or 1, or Type 6, and only when the device is a
        ' dimmer. Any other type always leaves it unchecked.
        If gulfstreamcl.DeviceList(intDeviceNum).Dimmer And gulfstreamcl.DeviceList(intDeviceNum).Type < 2 Then
            deviceForm.DimmerCB.Checked = True
        ElseIf gulfstreamcl.DeviceList(intDeviceNum).Dimmer And gulfstreamcl.DeviceList(intDeviceNum).Type = 6 Then
            deviceForm.DimmerCB.Checked = True
        Else
            deviceForm.DimmerCB.Checked = False
        End If

        ' For Type 0 or 1 this box follows SoftOn. For Type 6 it follows the Dimmer flag instead.
        ' The soft-off box below uses the same pattern.
        If gulfstreamcl.DeviceList(intDeviceNum).SoftOn And gulfstreamcl.DeviceList(intDeviceNum).Type < 2 Then
            deviceForm.softOnCB.Checked = True
        ElseIf gulfstreamcl.DeviceList(intDeviceNum).Dimmer And gulfstreamcl.DeviceList(intDeviceNum).Type = 6 Then
            deviceForm.softOnCB.Checked = True
        Else
            deviceForm.softOnCB.Checked = False
        End If

        If gulfstreamcl.DeviceList(intDeviceNum).SoftOff And gulfstreamcl.DeviceList(intDeviceNum).Type < 2 Then
            deviceForm.softOffCB.Checked = True
        ElseIf gulfstreamcl.DeviceList(intDeviceNum).Dimmer And gulfstreamcl.DeviceList(intDeviceNum).Type = 6 Then
            deviceForm.softOffCB.Checked = True
        Else
            deviceForm.softOffCB.Checked = False
        End If

        ' Minimum-level handling applies only to Type 0, 1 and 6. In those cases presetBar's lower
        ' bound is recomputed from MinLevel, the same way as at the top of the sub.
        If gulfstreamcl.DeviceList(intDeviceNum).UseMinLvl And gulfstreamcl.DeviceList(intDeviceNum).Type < 2 Then
            deviceForm.minLvlCB.Checked = True
            deviceForm.minlvlGB.Enabled = True
            If gulfstreamcl.DeviceList(intDeviceNum).MinLevel > 0 Then
                deviceForm.presetBar.Minimum = gulfstreamcl.DeviceList(intDeviceNum).MinLevel
            Else
                deviceForm.presetBar.Minimum = 1
            End If
            ' minimumBar shows the raw MinLevel, so it can show 0 even while presetBar's minimum
            ' was raised to 1.
            deviceForm.minimumBar.Value = gulfstreamcl.DeviceList(intDeviceNum).MinLevel
            deviceForm.minimumLbl.Text = CStr(gulfstreamcl.DeviceList(intDeviceNum).MinLevel) & "%"
            ' set background color
            deviceForm.minimumLbl.BackColor = System.Drawing.Color.FromArgb(CInt(deviceForm.minimumBar.Value * 2.55), CInt(deviceForm.minimumBar.Value * 2.55), 0)
            ' set text color
            deviceForm.minimumLbl.ForeColor = System.Drawing.Color.FromArgb(CInt(255 - (deviceForm.minimumBar.Value * 2.55)), 0, CInt(255 - (deviceForm.minimumBar.Value * 2.55)))
        ElseIf gulfstreamcl.DeviceList(intDeviceNum).UseMinLvl And gulfstreamcl.DeviceList(intDeviceNum).Type = 6 Then
            deviceForm.minLvlCB.Checked = True
            deviceForm.minlvlGB.Enabled = True
            If gulfstreamcl.DeviceList(intDeviceNum).MinLevel > 0 Then
                deviceForm.presetBar.Minimum = gulfstreamcl.DeviceList(intDeviceNum).MinLevel
            Else
                deviceForm.presetBar.Minimum = 1
            End If
            deviceForm.minimumBar.Value = gulfstreamcl.DeviceList(intDeviceNum).MinLevel
            deviceForm.minimumLbl.Text = CStr(gulfstreamcl.DeviceList(intDeviceNum).MinLevel) & "%"
            ' set background color
            deviceForm.minimumLbl.BackColor = System.Drawing.Color.FromArgb(CInt(deviceForm.minimumBar.Value * 2.55), CInt(deviceForm.minimumBar.Value * 2.55), 0)
            ' set text color
            deviceForm.minimumLbl.ForeColor = System.Drawing.Color.FromArgb(CInt(255 - (deviceForm.minimumBar.Value * 2.55)), 0, CInt(255 - (deviceForm.minimumBar.Value * 2.55)))
            ' For Type 6 this is the only place in the sub that enables TextBox1, because the Type
            ' 6 branch further down does not set it.
            deviceForm.TextBox1.Enabled = True
        Else
            ' Without a minimum level, presetBar's lower bound goes back to 1. This overrides any
            ' MinLevel-based bound set at the top of the sub, and the label is greyed.
            deviceForm.minLvlCB.Checked = False
            deviceForm.minlvlGB.Enabled = False
            deviceForm.presetBar.Minimum = 1
            deviceForm.minimumBar.Value = 0
            deviceForm.minimumLbl.Text = "0%"
            ' set background color
            deviceForm.minimumLbl.BackColor = System.Drawing.Color.Gray
            ' set text color
            deviceForm.minimumLbl.ForeColor = System.Drawing.Color.Black
        End If

        ' The blink box is always cleared when the form is filled, whatever the device state.
        deviceForm.blinkBox.Checked = False

        ' The third-party checkbox stays usable if the device already sends updates. Otherwise it
        ' is usable only when ThirdPartyUpdateExists returns True.
        If gulfstreamcl.DeviceList(intDeviceNum).SendThirdParty Then
            deviceForm.updtTPCB.Checked = True
            deviceForm.updtTPCB.Enabled = True
        Else
            deviceForm.updtTPCB.Checked = False
            If ThirdPartyUpdateExists() = True Then
                deviceForm.updtTPCB.Enabled = True
            Else
                deviceForm.updtTPCB.Enabled = False
            End If
        End If

        ' The selected button index is recorded before the layout code below, which uses the same
        ' index to pick button images.
        deviceForm.CurrentButton = button

        ' Types 0 and 1 get every group enabled. Whether keypad emulation is on then decides
        ' whether the dimmer options are usable.
        If gulfstreamcl.DeviceList(intDeviceNum).Type = 0 Or gulfstreamcl.DeviceList(intDeviceNum).Type = 1 Then

            ' Enable everything!
            deviceForm.GroupBox1.Enabled = True
            deviceForm.GroupBox3.Enabled = True
            deviceForm.GroupBox2.Enabled = True
            deviceForm.KeypadBox.Enabled = True
            deviceForm.BtnSetGB.Enabled = True
            deviceForm.TextBox1.Enabled = True
            deviceForm.UltraToolbarsManager1.Toolbars(0).Tools(5).SharedProps.Visible = True

            If gulfstreamcl.DeviceList(intDeviceNum).KeypadEmulation Then
                deviceForm.KeypadBox.Checked = True
                deviceForm.DimmerOptionsEnabled(False)
            Else
                deviceForm.KeypadBox.Checked = False
                deviceForm.DimmerOptionsEnabled(True)
            End If
        ElseIf gulfstreamcl.DeviceList(intDeviceNum).Type = 2 Or gulfstreamcl.DeviceList(intDeviceNum).Type = 3 Then
            deviceForm.GroupBox1.Enabled = False
            deviceForm.GroupBox3.Enabled = False
            deviceForm.GroupBox2.Enabled = False
            deviceForm.TextBox1.Enabled = False
            deviceForm.loadRB.Enabled = True
            deviceForm.inputBox.Enabled = True
            deviceForm.toggleGB.Enabled = True
            deviceForm.sceneRB.Enabled = True
            deviceForm.KeypadBox.Enabled = False
            deviceForm.UltraToolbarsManager1.Toolbars(0).Tools(5).SharedProps.Visible = True
        ElseIf gulfstreamcl.DeviceList(intDeviceNum).Type = 6 Then

            ' Enable everything!
            deviceForm.GroupBox1.Enabled = True
            deviceForm.GroupBox3.Enabled = True
            deviceForm.GroupBox2.Enabled = True
            deviceForm.DimmerOptionsEnabled(True)
            deviceForm.KeypadBox.Enabled = False
            deviceForm.BtnSetGB.Enabled = False
            deviceForm.UltraToolbarsManager1.Toolbars(0).Tools(5).SharedProps.Visible = False
        End If

        ' Exactly one branch runs for any integer action. Values below 7 fill the device combo
        ' with the load option, and values from 7 up fill the scene combo with the toggle choice
        ' shown.
        If gulfstreamcl.DeviceList(intDeviceNum).buttonList(button).tap.BtnAction < 7 Then
            deviceForm.FillDeviceCombo()
            deviceForm.loadRB.Checked = True
            deviceForm.toggleGB.Visible = False
        ElseIf gulfstreamcl.DeviceList(intDeviceNum).buttonList(button).tap.BtnAction > 6 Then
            deviceForm.FillSceneCombo()
            deviceForm.sceneRB.Checked = True
            deviceForm.toggleGB.Visible = True
            ' Toggle and activate are the two scene modes. The stored Toggle flag picks which
            ' radio button is checked.
            If gulfstreamcl.DeviceList(intDeviceNum).buttonList(button).tap.Toggle Then
                deviceForm.toggleBtn.Checked = True
            Else
                deviceForm.activateBtn.Checked = True
            End If
        End If

        ' Types 0 and 2 use a single tall button (84×133) with the one-button image. Type 6 shows
        ' only the picture box. Every other type shows three short buttons.
        If gulfstreamcl.DeviceList(intDeviceNum).Type = 0 Or gulfstreamcl.DeviceList(intDeviceNum).Type = 2 Then
            deviceForm.Button1.Appearance.ImageBackground = My.Resources.onebutton
            deviceForm.Button1.Size = New Size(84, 133)
            deviceForm.Button1.Show()
            deviceForm.Button2.Hide()
            deviceForm.Button3.Hide()
            deviceForm.PictureBox1.Visible = False
        ElseIf gulfstreamcl.DeviceList(intDeviceNum).Type = 6 Then
            deviceForm.Button1.Hide()
            deviceForm.Button2.Hide()
            deviceForm.Button3.Hide()
            deviceForm.PictureBox1.Visible = True
        Else
            deviceForm.PictureBox1.Visible = False
            ' set up buttons
            Select Case button
                Case 0
                    deviceForm.Button1.Appearance.ImageBackground = My.Resources.button2
                    deviceForm.Button2.Appearance.ImageBackground = My.Resources.button
                    deviceForm.Button3.Appearance.ImageBackground = My.Resources.button
                Case 1
                    deviceForm.Button1.Appearance.ImageBackground = My.Resources.button
                    deviceForm.Button2.Appearance.ImageBackground = My.Resources.button2
                    deviceForm.Button3.Appearance.ImageBackground = My.Resources.button
                Case 2
                    deviceForm.Button1.Appearance.ImageBackground = My.Resources.button
                    deviceForm.Button2.Appearance.ImageBackground = My.Resources.button
                    deviceForm.Button3.Appearance.ImageBackground = My.Resources.button2
            End Select
            ' Button1 is shrunk back to 84×42 here because a single-button layout may have
            ' enlarged it on an earlier fill.
            deviceForm.Button1.Size = New Size(84, 42)
            deviceForm.Button1.Show()
            deviceForm.Button2.Show()
            deviceForm.Button3.Show()
        End If

        ' The Button5 control is shown only while the global ReplaceMode flag is set.
        If ReplaceMode Then
            deviceForm.Button5.Visible = True
        Else
            deviceForm.Button5.Visible = False
        End If

        ' Toolbar tool 6 is visible only in DebugMode. The device ID box becomes editable only in
        ' AdvancedDebugMode.
        If DebugMode Then
            deviceForm.UltraToolbarsManager1.Toolbars(0).Tools(6).SharedProps.Visible = True
        Else
            deviceForm.UltraToolbarsManager1.Toolbars(0).Tools(6).SharedProps.Visible = False
        End If

        If AdvancedDebugMode Then
            deviceForm.devIDTB.ReadOnly = False
        Else
            deviceForm.devIDTB.ReadOnly = True
        End If

        ' The signal, current and level boxes are always blank when this sub returns.
        deviceForm.signaltb.Text = ""
        deviceForm.currentTB.Text = ""
        deviceForm.levelTB.Text = ""
    End Sub


    ''' <summary>
    ''' Fills the shared remoraForm for the device at intdevicenum. It copies the identity fields
    ''' and the third-party flag, loads the device's events, and applies the replace and debug mode
    ''' flags.
    ''' </summary>
    Public Sub FillRemoraForm(ByVal intdevicenum As Integer)
        remoraForm.DevNameTB.Text = gulfstreamcl.DeviceList(intdevicenum).Name
        remoraForm.devIDTB.Text = CStr(gulfstreamcl.DeviceList(intdevicenum).DeviceID)
        remoraForm.macTB.Text = gulfstreamcl.DeviceList(intdevicenum).EmberID
        remoraForm.shortIDTB.Text = gulfstreamcl.DeviceList(intdevicenum).MakoID
        remoraForm.DevTypeBox.Text = DevType(gulfstreamcl.DeviceList(intdevicenum).Type)
        ' The checkbox is set straight from SendThirdParty. Unlike deviceForm, it is not enabled
        ' or disabled based on ThirdPartyUpdateExists.
        remoraForm.tpbox.Checked = gulfstreamcl.DeviceList(intdevicenum).SendThirdParty

        ' load events
        LoadEvents(intdevicenum)

        If ReplaceMode Then
            remoraForm.replaceBtn.Visible = True
        Else
            remoraForm.replaceBtn.Visible = False
        End If

        If AdvancedDebugMode Then
            remoraForm.devIDTB.ReadOnly = False
        Else
            remoraForm.devIDTB.ReadOnly = True
        End If
        ' Unlike FillDeviceForm, this does not check the Active flag. Both the device request and
        ' the time request are sent whenever the connection is up and the device is captured.
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(intdevicenum).Captured Then
            gulfstreamcl.GetDevice(intdevicenum, 27)
            gulfstreamcl.GetTime(intdevicenum)
        End If

    End Sub

#End Region

End Module
