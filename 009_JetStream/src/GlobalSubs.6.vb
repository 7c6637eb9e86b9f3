Partial Module GlobalSubs
    ''' <summary>
    ''' Fills the tabletop setup form for one device and one button. intdevicenum indexes
    ''' DeviceList, and button is a zero-based index from 0 to 7 used both for buttonList and for
    ''' the highlight below.
    ''' </summary>
    Public Sub FillTableTopForm(ByVal intdevicenum As Integer, ByVal button As Integer)
       
        With GlobalData
            'device info
            .tableTopForm.DevNameTB.Text = .gulfstreamcl.DeviceList(intdevicenum).Name
            .tableTopForm.devIDTB.Text = .gulfstreamcl.DeviceList(intdevicenum).DeviceID
            .tableTopForm.macTB.Text = .gulfstreamcl.DeviceList(intdevicenum).EmberID
            .tableTopForm.shortIDTB.Text = .gulfstreamcl.DeviceList(intdevicenum).MakoID
            ' Type codes with no name in DevType give Nothing here rather than an error.
            .tableTopForm.DevTypeBox.Text = DevType(.gulfstreamcl.DeviceList(intdevicenum).Type)

            ' The replace button is shown only in replace mode and hidden otherwise, so a form
            ' reused across modes never keeps a stale state.
            If .ReplaceMode Then
                .tableTopForm.replaceBtn.Visible = True
            Else
                .tableTopForm.replaceBtn.Visible = False
            End If

            ' The device ID can be edited only in advanced debug mode.
            If .AdvancedDebugMode Then
                .tableTopForm.devIDTB.ReadOnly = False
            Else
                .tableTopForm.devIDTB.ReadOnly = True
            End If

            ' A device already set to send third party stays enabled so the user can clear it.
            ' Otherwise the box is unchecked and enabled only if a third party update exists.
            If .gulfstreamcl.DeviceList(intdevicenum).SendThirdParty Then
                .tableTopForm.sendthirdpartyCB.Checked = True
                .tableTopForm.sendthirdpartyCB.Enabled = True
            Else
                .tableTopForm.sendthirdpartyCB.Checked = False
                If ThirdPartyUpdateExists() Then
                    .tableTopForm.sendthirdpartyCB.Enabled = True
                Else
                    .tableTopForm.sendthirdpartyCB.Enabled = False
                End If
            End If

            ' The device is fetched only when connected and the device is captured. And evaluates
            ' both sides, so DeviceList(intdevicenum) is read even when not connected.
            If .gulfstreamcl.Connected And .gulfstreamcl.DeviceList(intdevicenum).Captured Then
                .gulfstreamcl.GetDevice(intdevicenum, 27)
            End If
            ' The selected button is stored on the form before the event section fills its combos.
            .tableTopForm.CurrentButton = button

            'event info...
            If .gulfstreamcl.DeviceList(intdevicenum).buttonList(button).tap.BtnAction < 7 Then
                .tableTopForm.FillDeviceCombo()
                .tableTopForm.loadRB.Checked = True
                .tableTopForm.toggleGB.Visible = False
            ' Actions 0 to 6 are loads shown through the device combo. Actions 7 and up are
            ' scenes, which also show the toggle/activate choice.
            ElseIf .gulfstreamcl.DeviceList(intdevicenum).buttonList(button).tap.BtnAction > 6 Then
                .tableTopForm.FillSceneCombo()
                .tableTopForm.sceneRB.Checked = True
                .tableTopForm.toggleGB.Visible = True
                ' Only the scene branch sets toggleBtn or activateBtn. A load action leaves both
                ' as they were and hides their group.
                If .gulfstreamcl.DeviceList(intdevicenum).buttonList(button).tap.Toggle Then
                    .tableTopForm.toggleBtn.Checked = True
                Else
                    .tableTopForm.activateBtn.Checked = True
                End If
            End If

            ' Index n highlights ButtonN+1, so case 6 lights Button7 and case 7 lights Button8.
            ' Every case resets all eight images so only one stays highlighted. A button outside 0
            ' to 7 matches no case and leaves the images as they were.
            Select Case button
                Case 0
                    .tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button2
                    .tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button

                Case 1
                    .tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button2
                    .tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button

                Case 2
                    .tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button2
                    .tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button

                Case 3
                    .tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button2
                    .tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button

                Case 4
                    .tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button2
                    .tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button

                Case 5
                    .tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button2
                    .tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button

                Case 6
                    .tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button2

                Case 7
                    .tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button
                    .tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button2
            End Select

        End With
    End Sub

    ''' <summary>
    ''' Maps a device type code to its display name. Codes 0 to 9, 21 and 41 to 43 are named. Every
    ''' other code, including the gaps 10 to 20 and 22 to 40, returns Nothing, so a new type code
    ''' needs a case here to show a name.
    ''' </summary>
    Public Function DevType(ByVal type As Integer) As String

        Select Case type
            Case 0
                Return "One Button Dimmer"
            Case 1
                Return "Three Button Dimmer"
            Case 2
                Return "One Button Keypad"
            Case 3
                Return "Three Button Keypad"
            Case 4
                Return "One Button Relay"
            Case 5
                Return "Three Button Relay"
            Case 6
                Return "Lamp Module"
            Case 7
                Return "Appliance Module"
            Case 8
                Return "Table Top"
            Case 9
                Return "Car Remote"
            Case 21
                Return "Thermostat"
            Case 41
                Return "USB Bridge"
            Case 42
                Return "RS232 Bridge"
            Case 43
                Return "Ethernet Bridge"
            Case Else
                Return Nothing
        End Select
    End Function

End Module
