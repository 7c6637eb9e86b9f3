' Binds one device's row of controls to its entry in gulfstreamcl.DeviceList, and uses the
' control's own Tag as the device index throughout. Each editable control follows a two-step
' handshake. A MouseDown or KeyUp handler sets that control's Tag to "TRUE". Its change handler
' then writes the new setting into the device entry only while that mark is present, and clears
' the mark afterwards, so changes made in code are ignored. After storing a setting, a handler
' resends the device with Script.GATE, but only while gulfstreamcl is connected and the device is
' captured.
Option Strict Off

Public Class DeviceCtrl
    ''' <summary>
    ''' Makes this control's device the current one and points pnlView at a name built from "DEVICE"
    ''' plus the index passed through AddZeroes, then shows its details; errors are reported only in
    ''' DebugMode.
    ''' </summary>
    Private Sub detailBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles detailBtn.Click
        Try
            CurrentDevice = Tag
            pnlView = "DEVICE" & AddZeroes(CurrentDevice, 3)
            ShowDevice(CurrentDevice, 0)
        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting to load device details: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the slider value when a key is released, so keyboard changes are stored and pushed
    ''' once per release rather than on every scroll step. If the device is captured and the link is
    ''' up, it is first activated at the new level with its soft-on rate and then resent with
    ''' Script.GATE.
    ''' </summary>
    Private Sub presetBar_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles presetBar.KeyUp
        Try
            presetLbl.Text = presetBar.Value & "%"
            gulfstreamcl.DeviceList(Tag).PresetLevel = presetBar.Value
            ' Shades the label by level: each percentage point maps to 2.55 colour units, so 40%
            ' gives a back colour of (102, 102, 0) and a fore colour of (153, 0, 153), and 100%
            ' gives yellow on black. Option Strict Off lets these Double results pass to FromArgb
            ' as integers.
            presetLbl.BackColor = Color.FromArgb((presetBar.Value * 2.55), (presetBar.Value * 2.55), 0)
            presetLbl.ForeColor = Color.FromArgb((255 - presetBar.Value * 2.55), 0, (255 - presetBar.Value * 2.55))
            If gulfstreamcl.DeviceList(Tag).Captured And gulfstreamcl.Connected Then _
                    gulfstreamcl.ActivateDevice(CInt(Tag), gulfstreamcl.DeviceList(Tag).PresetLevel, gulfstreamcl.DeviceList(Tag).Softrateon)
            If gulfstreamcl.Connected And gulfstreamcl.DeviceList(Tag).Captured Then gulfstreamcl.SendDevice(CInt(Tag), Script.GATE, False)
        Catch ex As Exception
            MsgBox("An error occurred while attempting to send the preset level to the device: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Mouse counterpart of presetBar_KeyUp with the same steps, committing the level when the
    ''' button is released after a drag or click.
    ''' </summary>
    Private Sub presetBar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles presetBar.MouseUp
        Try
            presetLbl.Text = presetBar.Value & "%"
            gulfstreamcl.DeviceList(Tag).PresetLevel = presetBar.Value
            presetLbl.BackColor = Color.FromArgb((presetBar.Value * 2.55), (presetBar.Value * 2.55), 0)
            presetLbl.ForeColor = Color.FromArgb((255 - presetBar.Value * 2.55), 0, (255 - presetBar.Value * 2.55))
            If gulfstreamcl.DeviceList(Tag).Captured And gulfstreamcl.Connected Then _
                    gulfstreamcl.ActivateDevice(Tag, gulfstreamcl.DeviceList(Tag).PresetLevel, gulfstreamcl.DeviceList(Tag).Softrateon)
            If gulfstreamcl.Connected And gulfstreamcl.DeviceList(Tag).Captured Then gulfstreamcl.SendDevice(Tag, Script.GATE, False)
        Catch ex As Exception
            MsgBox("An error occurred while attempting to send the preset level to the device: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Runs while the slider moves and only previews the level on the label; nothing is stored or
    ''' sent until the key or mouse is released.
    ''' </summary>
    Private Sub presetBar_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles presetBar.Scroll
        presetLbl.Text = presetBar.Value & "%"
        presetLbl.BackColor = Color.FromArgb((presetBar.Value * 2.55), (presetBar.Value * 2.55), 0)
        presetLbl.ForeColor = Color.FromArgb((255 - presetBar.Value * 2.55), 0, (255 - presetBar.Value * 2.55))
    End Sub

    Private Sub dimmerCB_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dimmerCB.MouseDown
        ' Marks the next checked change as made by the user; dimmerCB_CheckedChanged acts only
        ' while this flag reads "TRUE".
        dimmerCB.Tag = "TRUE"
    End Sub

    ''' <summary>
    ''' Switches the device between dimmable and plain on/off, enabling or disabling the soft-on,
    ''' soft-off, rate and preset controls to match.
    ''' </summary>
    Private Sub dimmerCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dimmerCB.CheckedChanged
        Try
            If dimmerCB.Tag = "TRUE" Then

                gulfstreamcl.DeviceList(Tag).Dimmer = dimmerCB.Checked
                If gulfstreamcl.DeviceList(Tag).Dimmer = True Then
                    softoncb.Enabled = True
                    SoftOffcb.Enabled = True
                    SoftRateOnBox.Enabled = True
                    SoftRateOffBox.Enabled = True
                    DimRateBox.Enabled = True
                    presetBar.Enabled = True
                    ' While dimming is allowed the slider cannot go below 1. The stored preset is
                    ' then put back on it, so that value must lie within the slider's range;
                    ' otherwise the assignment throws and the empty Catch skips the rest of this
                    ' handler.
                    presetBar.Minimum = 1
                    presetBar.Value = gulfstreamcl.DeviceList(Tag).PresetLevel
                    presetLbl.Text = gulfstreamcl.DeviceList(Tag).PresetLevel.ToString & "%"
                    presetLbl.BackColor = Color.FromArgb((presetBar.Value * 2.55), (presetBar.Value * 2.55), 0)
                    presetLbl.ForeColor = Color.FromArgb((255 - presetBar.Value * 2.55), 0, (255 - presetBar.Value * 2.55))
                Else
                    ' A non-dimmer cannot fade or hold a partial level, so both soft options are
                    ' cleared and the preset is forced to 100%. Setting the checkboxes here raises
                    ' their CheckedChanged events, but those handlers do nothing unless their own
                    ' flag was already set by the user.
                    SoftOffcb.Checked = False
                    gulfstreamcl.DeviceList(Tag).SoftOn = False
                    gulfstreamcl.DeviceList(Tag).SoftOff = False
                    gulfstreamcl.DeviceList(Tag).PresetLevel = 100
                    softoncb.Checked = False
                    softoncb.Enabled = False
                    SoftOffcb.Enabled = False
                    SoftRateOnBox.Enabled = False
                    SoftRateOffBox.Enabled = False
                    DimRateBox.Enabled = False
                    presetBar.Enabled = False
                    presetBar.Value = 100
                    presetLbl.Text = "100%"
                    presetLbl.BackColor = Color.FromArgb(255, 255, 0)
                    presetLbl.ForeColor = Color.FromArgb(0, 0, 0)
                End If
                ' Resends the device once, after either branch has updated the entry.
                If gulfstreamcl.Connected And gulfstreamcl.DeviceList(Tag).Captured Then gulfstreamcl.SendDevice(Tag, Script.GATE, False)
                ' Cleared only after the work above. If something throws first, the empty Catch
                ' leaves the flag set, and the next change made in code is then treated as a user
                ' change.
                dimmerCB.Tag = "FALSE"
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub softoncb_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles softoncb.MouseDown
        softoncb.Tag = "TRUE"
    End Sub

    Private Sub softoncb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles softoncb.CheckedChanged
        Try
            'since this checkbox is pretty simple, we just enable or disable the rate box
            'based on the device's softon property
            If softoncb.Tag = "TRUE" Then  'make sure user intentionally did this

                'enable or disable the soft on rate box based on checkbox
                gulfstreamcl.DeviceList(Tag).SoftOn = softoncb.Checked
                ' Rate box availability follows the checkbox, so a soft-on rate can only be picked
                ' while soft-on is enabled.
                If softoncb.Checked = True Then SoftRateOnBox.Enabled = True Else SoftRateOnBox.Enabled = False
                If gulfstreamcl.Connected And gulfstreamcl.DeviceList(Tag).Captured Then gulfstreamcl.SendDevice(Tag, Script.GATE, False)
                softoncb.Tag = "FALSE"

            End If
        Catch ex As Exception
        End Try
    End Sub
  
    Private Sub SoftOffcb_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SoftOffcb.KeyUp
        SoftOffcb.Tag = "TRUE"
    End Sub

    ''' <summary>
    ''' SoftOffcb's flag is set from both KeyUp and MouseDown. This handler is wired to MouseDown
    ''' and the next one to CheckedChanged, so rely on the Handles clauses rather than the method
    ''' names.
    ''' </summary>
    Private Sub SoftOffcb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SoftOffcb.MouseDown
        SoftOffcb.Tag = "TRUE"
    End Sub

    Private Sub SoftOffcb_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftOffcb.CheckedChanged
        Try
            'since this checkbox is pretty simple, we just enable or disable the rate box
            'based on the device's softoff property
            If SoftOffcb.Tag = "TRUE" Then  'make sure user intentionally did this

                'enable or disable the soft off rate box based on checkbox
                gulfstreamcl.DeviceList(Tag).SoftOff = SoftOffcb.Checked
                If SoftOffcb.Checked = True Then SoftRateOffBox.Enabled = True Else SoftRateOffBox.Enabled = False
                If gulfstreamcl.Connected And gulfstreamcl.DeviceList(Tag).Captured Then gulfstreamcl.SendDevice(Tag, Script.GATE, False)
                SoftOffcb.Tag = "FALSE"

            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SoftRateBox_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SoftRateOnBox.MouseDown
        SoftRateOnBox.Tag = "TRUE"
    End Sub

    Private Sub SoftRateBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftRateOnBox.ValueChanged
        Try
            'first check to make sure value is >-1 (i.e., not null) and that the user changed it
            'this fires when first loading controls
            If SoftRateOnBox.SelectedIndex >= 0 And SoftRateOnBox.Tag = "TRUE" Then

                'then assign it.
                gulfstreamcl.DeviceList(Tag).SoftRateOn = SoftRateOnBox.SelectedItem.ToString

                'ensure that the gulfstream module is connected to the server, that the device is captured, and send it command
                If gulfstreamcl.Connected And gulfstreamcl.DeviceList(Tag).Captured Then _
                    gulfstreamcl.SendDevice(Tag, Script.GATE, False)
                ' Resetting the flag means the next change needs a fresh mouse press or key
                ' release before it is stored.
                SoftRateOnBox.Tag = "FALSE"
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DimRateBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DimRateBox.KeyUp
        DimRateBox.Tag = "TRUE"
    End Sub

    Private Sub DimRateBox_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DimRateBox.MouseDown
        DimRateBox.Tag = "TRUE"
    End Sub

    Private Sub DimRateBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DimRateBox.ValueChanged
        Try
            'first check to make sure value is >-1 (i.e., not null) and that the user changed it
            'this is so this event won't fire when first loading the control
            If DimRateBox.SelectedIndex >= 0 And DimRateBox.Tag = "TRUE" Then
                'then assign it.
                gulfstreamcl.DeviceList(Tag).DimRate = DimRateBox.SelectedItem.ToString

                'ensure that the gulfstream module is connected to the server, that the device is captured, and send it command
                If gulfstreamcl.Connected And gulfstreamcl.DeviceList(Tag).Captured Then _
                    gulfstreamcl.SendDevice(Tag, Script.GATE, False)
                DimRateBox.Tag = "FALSE"
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turns the device on at its stored preset. It fades in at the soft-on rate only when the
    ''' soft-on box is ticked, and otherwise uses rate 0. Nothing happens while disconnected or
    ''' uncaptured. There is no Try here, so errors are not caught in this handler.
    ''' </summary>
    Private Sub onBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles onBtn.Click
        Dim preset As Integer
        Dim fadeRate As Integer

        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(Tag).Captured Then
            If softoncb.Checked Then
                preset = gulfstreamcl.DeviceList(Tag).PresetLevel
                ' Option Strict Off lets the stored rate be assigned to this Integer without an
                ' explicit conversion, so the value must convert to a number.
                fadeRate = gulfstreamcl.DeviceList(Tag).SoftRateOn
                gulfstreamcl.ActivateDevice(CInt(Tag), preset, fadeRate)
            Else
                preset = gulfstreamcl.DeviceList(Tag).PresetLevel
                gulfstreamcl.ActivateDevice(CInt(Tag), preset, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the device off the same way onBtn_Click turns it on: the soft-off rate is used only
    ''' when SoftOffcb is ticked, and otherwise the device goes off with rate 0.
    ''' </summary>
    Private Sub offBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles offBtn.Click

        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(Tag).Captured Then
            If SoftOffcb.Checked Then
                Dim fadeRate As Integer
                fadeRate = gulfstreamcl.DeviceList(Tag).SoftRateOff
                gulfstreamcl.DeactivateDevice(CInt(Tag), fadeRate)
            Else
                gulfstreamcl.DeactivateDevice(CInt(Tag), 0)
            End If
        End If
    End Sub

    Private Sub DeviceCtrl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'this subroutine loads the comboboxes with the pre-defined
        'list of fade rates
        Dim ctr As Integer

        ' Fills all three boxes with the same entries in the same order, so a given index names
        ' the same fade rate in each. No flag has been set yet, so any change events raised while
        ' loading are ignored by the change handlers.
        For ctr = 0 To arrFadeRateTable.Length - 1
            Me.SoftRateOnBox.Items.Add(arrFadeRateTable(ctr))
            Me.SoftRateOffBox.Items.Add(arrFadeRateTable(ctr))
            Me.DimRateBox.Items.Add(arrFadeRateTable(ctr))
        Next
    End Sub

    Private Sub SoftRateOffBox_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SoftRateOffBox.MouseDown
        SoftRateOffBox.Tag = "TRUE"
    End Sub

    Private Sub SoftRateOffBox_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoftRateOffBox.ValueChanged
        Try
            'first check to make sure value is >-1 (i.e., not null)
            'this is so this event won't fire when first loading the control
            If SoftRateOffBox.SelectedIndex >= 0 Then
                If SoftRateOffBox.Tag = "TRUE" Then

                    'then assign it.
                    gulfstreamcl.DeviceList(Tag).SoftRateOff = SoftRateOffBox.SelectedItem.ToString

                    'ensure that the gulfstream module is connected to the server, that the device is captured, and send it command
                    If gulfstreamcl.Connected And gulfstreamcl.DeviceList(Tag).Captured Then gulfstreamcl.SendDevice(Tag, Script.GATE, False)
                    SoftRateOffBox.Tag = "FALSE"
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keyboard counterpart of dimmerCB_MouseDown, so the flag can also be set without the mouse.
    ''' </summary>
    Private Sub dimmerCB_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dimmerCB.KeyUp
        dimmerCB.Tag = "TRUE"
    End Sub

    Private Sub softoncb_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles softoncb.KeyUp
        softoncb.Tag = "TRUE"
    End Sub

    ''' <summary>
    ''' Lets keyboard edits of the soft-on rate pass the flag check in
    ''' SoftRateBox_SelectedIndexChanged.
    ''' </summary>
    Private Sub SoftRateOnBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SoftRateOnBox.KeyUp
        SoftRateOnBox.Tag = "TRUE"
    End Sub


End Class
