Option Strict Off

''' <summary>
''' Panel tile for a keypad, a remote, or a dimmer that emulates a keypad. Tag holds the device's
''' index into gulfstreamcl.DeviceList. The tile shows and programs the first button, the one
''' whose tap decides load or scene mode for the tile; Details opens the device with all buttons.
''' </summary>
Public Class KeypadCtrl

    Public Sub FillDeviceCombo()
        DeviceFrm.FillLoadCombo(inputBox, CInt(Tag), 0)
    End Sub

    Public Sub FillSceneCombo()
        DeviceFrm.FillScenesCombo(inputBox, CInt(Tag), 0)
        If gulfstreamcl.DeviceList(CInt(Tag)).buttonList(0).tap.Toggle Then
            toggleBtn.Checked = True
        Else
            activateBtn.Checked = True
        End If
    End Sub

    Private Sub detailBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles detailBtn.Click
        Try
            CurrentDevice = Tag
            pnlView = "DEVICE" & AddZeroes(CurrentDevice, 3)
            ShowDevice(CurrentDevice, 0)
        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting to load device details: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub UserChange_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles loadRadio.MouseDown, sceneRadio.MouseDown, toggleBtn.MouseDown, activateBtn.MouseDown, inputBox.MouseDown
        sender.Tag = "TRUE"
    End Sub

    Private Sub UserChange_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles loadRadio.KeyUp, sceneRadio.KeyUp, toggleBtn.KeyUp, activateBtn.KeyUp, inputBox.KeyUp
        sender.Tag = "TRUE"
    End Sub

    ''' <summary>Load or scene: the list changes; the button is programmed once an entry is picked.</summary>
    Private Sub Radio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles loadRadio.CheckedChanged, sceneRadio.CheckedChanged
        If sender.Tag <> "TRUE" Or Not sender.Checked Then Exit Sub
        sender.Tag = "FALSE"
        toggleGB.Visible = sceneRadio.Checked
        If sceneRadio.Checked Then
            FillSceneCombo()
        Else
            FillDeviceCombo()
        End If
    End Sub

    Private Sub inputBox_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inputBox.ValueChanged
        If inputBox.SelectedIndex < 0 Or inputBox.Tag <> "TRUE" Then Exit Sub
        inputBox.Tag = "FALSE"
        DeviceFrm.ProgramButton(CInt(Tag), 0, sceneRadio.Checked, CInt(inputBox.SelectedItem.DataValue), toggleBtn.Checked)
    End Sub

    Private Sub toggleBtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toggleBtn.CheckedChanged, activateBtn.CheckedChanged
        If sender.Tag <> "TRUE" Or Not sender.Checked Then Exit Sub
        sender.Tag = "FALSE"
        If sceneRadio.Checked And inputBox.SelectedIndex >= 0 Then
            DeviceFrm.ProgramButton(CInt(Tag), 0, True, CInt(inputBox.SelectedItem.DataValue), toggleBtn.Checked)
        End If
    End Sub

End Class
