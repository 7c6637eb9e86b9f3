' Copies one device's details from the shared device list into the shared table-top form, then
' configures the form's event section and highlights the selected button. FillTableTopForm reads
' GlobalData.gulfstreamcl.DeviceList(intdevicenum) and writes only to GlobalData.tableTopForm,
' calling DevType to turn the numeric type code into display text. The global ReplaceMode and
' AdvancedDebugMode flags decide which controls are visible or editable, and
' ThirdPartyUpdateExists decides whether the third-party checkbox can be ticked. Both the form and
' the device list must already exist, and both index arguments must be valid, before the fill
' runs.
Partial Module GlobalSubs
    ''' <summary>
    ''' intdevicenum must be a valid index into DeviceList, and button must be a valid index into
    ''' that device's buttonList, or the lookups below fail. A button value outside 0 to 7 still
    ''' sets CurrentButton and the event section, but it matches no Select Case branch, so the
    ''' button images are left as they were.
    ''' </summary>
    Public Sub FillTableTopForm(ByVal intdevicenum As Integer, ByVal button As Integer)
       
            'device info
            GlobalData.tableTopForm.DevNameTB.Text = GlobalData.gulfstreamcl.DeviceList(intdevicenum).Name
            GlobalData.tableTopForm.devIDTB.Text = GlobalData.gulfstreamcl.DeviceList(intdevicenum).DeviceID
            GlobalData.tableTopForm.macTB.Text = GlobalData.gulfstreamcl.DeviceList(intdevicenum).EmberID
            GlobalData.tableTopForm.shortIDTB.Text = GlobalData.gulfstreamcl.DeviceList(intdevicenum).MakoID
            ' For a type code that DevType does not list, this assigns Nothing to the type box
            ' rather than a name.
            GlobalData.tableTopForm.DevTypeBox.Text = DevType(GlobalData.gulfstreamcl.DeviceList(intdevicenum).Type)

            ' The visibility is set again on every fill, so switching ReplaceMode takes effect the
            ' next time any device is shown.
            If GlobalData.ReplaceMode Then
                GlobalData.tableTopForm.replaceBtn.Visible = True
            Else
                GlobalData.tableTopForm.replaceBtn.Visible = False
            End If

            ' The device ID box is editable only while advanced debug mode is on. In every other
            ' case it is shown read-only.
            If GlobalData.AdvancedDebugMode Then
                GlobalData.tableTopForm.devIDTB.ReadOnly = False
            Else
                GlobalData.tableTopForm.devIDTB.ReadOnly = True
            End If

            ' A device already flagged to send third-party data is shown ticked and always
            ' enabled, so the flag can be cleared even when no update exists. An unflagged device
            ' can be ticked only if ThirdPartyUpdateExists returns True.
            If GlobalData.gulfstreamcl.DeviceList(intdevicenum).SendThirdParty Then
                GlobalData.tableTopForm.sendthirdpartyCB.Checked = True
                GlobalData.tableTopForm.sendthirdpartyCB.Enabled = True
            Else
                GlobalData.tableTopForm.sendthirdpartyCB.Checked = False
                If ThirdPartyUpdateExists() Then
                    GlobalData.tableTopForm.sendthirdpartyCB.Enabled = True
                Else
                    GlobalData.tableTopForm.sendthirdpartyCB.Enabled = False
                End If
            End If

            ' The And operator evaluates both sides, so Captured is read even when not connected.
            ' The request goes out only when both are True. It runs after the device text boxes
            ' are filled, so those boxes show the values held before this call.
            If GlobalData.gulfstreamcl.Connected And GlobalData.gulfstreamcl.DeviceList(intdevicenum).Captured Then
                GlobalData.gulfstreamcl.GetDevice(intdevicenum, 27)
            End If
            ' The selected index is stored before either combo fill runs and before the images
            ' change.
            GlobalData.tableTopForm.CurrentButton = button

            'event info...
            If GlobalData.gulfstreamcl.DeviceList(intdevicenum).buttonList(button).tap.BtnAction < 7 Then
                GlobalData.tableTopForm.FillDeviceCombo()
                GlobalData.tableTopForm.loadRB.Checked = True
                GlobalData.tableTopForm.toggleGB.Visible = False
            ElseIf GlobalData.gulfstreamcl.DeviceList(intdevicenum).buttonList(button).tap.BtnAction > 6 Then
                GlobalData.tableTopForm.FillSceneCombo()
                GlobalData.tableTopForm.sceneRB.Checked = True
                GlobalData.tableTopForm.toggleGB.Visible = True
                ' Only one of the two choices is checked explicitly here. Nothing in this method
                ' clears the other.
                If GlobalData.gulfstreamcl.DeviceList(intdevicenum).buttonList(button).tap.Toggle Then
                    GlobalData.tableTopForm.toggleBtn.Checked = True
                Else
                    GlobalData.tableTopForm.activateBtn.Checked = True
                End If
            End If

            ' Index n highlights control Button(n+1) with the button2 image and resets the other
            ' seven to the plain image, which clears any earlier highlight. For example, button 6
            ' highlights Button7 and button 7 highlights Button8. Within each case the assignment
            ' order does not matter, because every control gets exactly one image.
            Select Case button
                Case 0
                    GlobalData.tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button2
                    GlobalData.tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button

                Case 1
                    GlobalData.tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button2
                    GlobalData.tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button

                Case 2
                    GlobalData.tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button2
                    GlobalData.tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button

                Case 3
                    GlobalData.tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button2
                    GlobalData.tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button

                Case 4
                    GlobalData.tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button2
                    GlobalData.tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button

                Case 5
                    GlobalData.tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button2
                    GlobalData.tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button

                Case 6
                    GlobalData.tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button2

                Case 7
                    GlobalData.tableTopForm.Button1.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button2.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button3.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button4.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button5.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button6.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button7.Appearance.ImageBackground = My.Resources.button
                    GlobalData.tableTopForm.Button8.Appearance.ImageBackground = My.Resources.button2
            End Select

    End Sub

    ''' <summary>
    ''' Maps a device type code to its display name through a fixed table: codes 0 to 9, 21, and 41
    ''' to 43. Any other code, such as 10, 20 or 44, falls through to Case Else and returns Nothing,
    ''' so callers must cope with a missing name.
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
            ' The codes jump from 9 to 21. Values 10 through 20 are not listed and therefore
            ' return Nothing.
            Case 21
                Return "Thermostat"
            Case 41
                Return "USB Bridge"
            Case 42
                Return "RS232 Bridge"
            Case 43
                Return "Ethernet Bridge"
            ' Nothing is returned here instead of a placeholder name, so an unknown code is
            ' distinguishable from every known one.
            Case Else
                Return Nothing
        End Select
    End Function

End Module
