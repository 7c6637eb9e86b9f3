Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' Editor of a table-top keypad (type 8, eight buttons), shown in the main form's panel.
''' FillTableTopForm fills it; the device is the one whose EmberID the form shows and
''' CurrentButton the button (0 to 7) whose settings are shown. Each change the user makes is
''' stored in DeviceList and sent to the device at once.
''' </summary>
Public Class TableTopFrm

    Public CurrentButton As Integer

    Private Delegate Sub MetricsUpdate(ByVal dev As Integer, ByVal signal As Integer, ByVal battery As Double, ByVal temperature As Integer)

    ''' <summary>The DeviceList index of the device on the form.</summary>
    Private Function id() As Integer
        Return gulfstreamcl.getDeviceID(macTB.Text, 1)
    End Function

    Public Sub FillDeviceCombo()
        DeviceFrm.FillLoadCombo(inputBox, id, CurrentButton)
    End Sub

    Public Sub FillSceneCombo()
        DeviceFrm.FillScenesCombo(inputBox, id, CurrentButton)
    End Sub

    ''' <summary>
    ''' Called by the parser with a status reply (cluster 28); shows it when the reply is from the
    ''' device on the form.
    ''' </summary>
    Public Sub UpdateDeviceMetrics(ByVal dev As Integer, ByVal signal As Integer, ByVal battery As Double, ByVal temperature As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New MetricsUpdate(AddressOf UpdateDeviceMetrics), dev, signal, battery, temperature)
        ElseIf dev = id() Then
            signaltb.Text = signal.ToString
            batterytb.Text = battery.ToString("0.0")
            temptb.Text = temperature.ToString
            firmtb.Text = gulfstreamcl.DeviceList(dev).Firmware
        End If
    End Sub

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
            End Select
        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting " & e.Tool.Key & ": " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>ButtonN shows button N - 1.</summary>
    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click, Button5.Click, Button6.Click, Button7.Click, Button8.Click
        FillTableTopForm(id, CInt(CType(sender, Control).Name.Substring(6)) - 1)
    End Sub

    Private Sub DevNameTB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DevNameTB.KeyPress
        DevNameTB.Tag = "TRUE"
        If e.KeyChar = Chr(13) Then
            DevNameTB.Tag = ""
            DeviceFrm.RenameDevice(id, DevNameTB.Text)
        End If
    End Sub

    Private Sub DevNameTB_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DevNameTB.Leave
        If DevNameTB.Tag = "TRUE" Then
            DevNameTB.Tag = ""
            DeviceFrm.RenameDevice(id, DevNameTB.Text)
        End If
    End Sub

    Private Sub devIDTB_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles devIDTB.Leave
        DeviceFrm.ChangeDeviceID(id, devIDTB)
    End Sub

    Private Sub replaceBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles replaceBtn.Click
        DeviceFrm.StartReplace(id)
    End Sub

    ''' <summary>Asks for the status (cluster 27); the reply fills the status boxes.</summary>
    Private Sub refreshbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles refreshbtn.Click
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(id).Captured Then
            gulfstreamcl.GetDevice(id, 27)
        End If
    End Sub

    Private Sub UserChange_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles sendthirdpartyCB.MouseDown, inputBox.MouseDown, loadRB.MouseDown, sceneRB.MouseDown, toggleBtn.MouseDown, activateBtn.MouseDown
        sender.Tag = "TRUE"
    End Sub

    Private Sub UserChange_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles sendthirdpartyCB.KeyUp, inputBox.KeyUp, loadRB.KeyUp, sceneRB.KeyUp, toggleBtn.KeyUp, activateBtn.KeyUp
        sender.Tag = "TRUE"
    End Sub

    Private Sub sendthirdpartyCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sendthirdpartyCB.CheckedChanged
        If sendthirdpartyCB.Tag <> "TRUE" Then Exit Sub
        sendthirdpartyCB.Tag = "FALSE"
        DeviceFrm.SetSendThirdParty(id, sendthirdpartyCB.Checked)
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
        DeviceFrm.ProgramButton(id, CurrentButton, sceneRB.Checked, CInt(inputBox.SelectedItem.DataValue), toggleBtn.Checked)
    End Sub

    Private Sub toggleBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toggleBtn.Click, activateBtn.Click
        If sender.Tag <> "TRUE" Or Not sender.Checked Then Exit Sub
        sender.Tag = "FALSE"
        If sceneRB.Checked And inputBox.SelectedIndex >= 0 Then
            DeviceFrm.ProgramButton(id, CurrentButton, True, CInt(inputBox.SelectedItem.DataValue), toggleBtn.Checked)
        End If
    End Sub

End Class
