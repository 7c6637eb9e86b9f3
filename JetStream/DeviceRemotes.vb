''' <summary>
''' A form that shows and deletes the remote button addresses stored on the currently selected
''' device. Loading the form or pressing getDevices clears the text boxes, disables every checkbox,
''' empties that device's cached remote list and requests the device's table in two calls, at 0 and
''' 4. FillTextBoxes shows one slot at a time and re-enables its checkbox, so only slots that hold
''' an address can be ticked. Both delete paths change the cached list and send delete commands
''' through gulfstreamcl; a selective delete then reloads the whole table.
''' </summary>
Public Class DeviceRemotes

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub RemoveDevices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveDevices.Click
        If MsgBox("Are you sure you want to remove all remote buttons from this device? LEDs may not function properly.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ClearTextboxes()
            ' Clear remote device list and send delete msg to device
            gulfstreamcl.DeviceList(CurrentDevice).remoteDeviceList.Clear()
            gulfstreamcl.SendDevice(CurrentDevice, Command.DeleteAllRemoteAddresses, False)
        End If
    End Sub

    Private Sub getDevices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles getDevices.Click
        gulfstreamcl.DeviceList(CurrentDevice).remoteDeviceList.Clear()
        ClearTextboxes()
        ' No text box is written here; the boxes stay blank until FillTextBoxes is called for each
        ' slot.
        gulfstreamcl.GetRemoteDeviceTable(CurrentDevice, 0)
        gulfstreamcl.GetRemoteDeviceTable(CurrentDevice, 4)

    End Sub

    ''' <summary>
    ''' Checkboxes are only disabled and keep their Checked state; FillTextBoxes enables each one
    ''' again as its slot is filled.
    ''' </summary>
    Private Sub ClearTextboxes()
        Dim ctl As Control
        For Each ctl In Me.Controls
            If TypeOf ctl Is TextBox Then
                ctl.Text = ""
            End If
        Next

        For Each ctl In Me.Controls
            If TypeOf ctl Is CheckBox Then
                ctl.Enabled = False
            End If
        Next

    End Sub

    ' Fill the text boxes with the device names
    Delegate Sub Updateme(ByVal num As Integer)
    Sub FillTextBoxes(ByVal num As Integer)
        If Me.InvokeRequired Then
            Dim d As New Updateme(AddressOf FillTextBoxes)
            ' BeginInvoke queues the same call on the UI thread and returns at once, so the caller
            ' does not wait for the boxes to change.
            Me.BeginInvoke(d, New Object() {num})
        Else
            If gulfstreamcl.DeviceList(CurrentDevice).remoteDeviceList(num) IsNot Nothing Then
                Dim addrs As String = gulfstreamcl.DeviceList(CurrentDevice).remoteDeviceList(num)
                ' A result above -1 means the address matches a known device. For example, device
                ' 3 named Porch is shown as "Porch - " followed by the address; otherwise only the
                ' address is shown.
                Dim devID As Integer = gulfstreamcl.getDeviceID(addrs, 1)
                Dim nametoset As String
                If devID > -1 Then
                    nametoset = gulfstreamcl.DeviceList(devID).Name & " - " & addrs
                Else
                    nametoset = addrs
                End If
                ' Slots 0 to 7 map to TextBox1-8 and CheckBox0-7; any other index changes nothing
                ' on screen.
                Select Case num
                    Case 0
                        TextBox1.Text = nametoset
                        CheckBox0.Enabled = True
                    Case 1
                        TextBox2.Text = nametoset
                        CheckBox1.Enabled = True
                    Case 2
                        TextBox3.Text = nametoset
                        CheckBox2.Enabled = True
                    Case 3
                        TextBox4.Text = nametoset
                        CheckBox3.Enabled = True
                    Case 4
                        TextBox5.Text = nametoset
                        CheckBox4.Enabled = True
                    Case 5
                        TextBox6.Text = nametoset
                        CheckBox5.Enabled = True
                    Case 6
                        TextBox7.Text = nametoset
                        CheckBox6.Enabled = True
                    Case 7
                        TextBox8.Text = nametoset
                        CheckBox7.Enabled = True
                End Select

            End If

        End If
    End Sub

    Private Sub DeviceRemotes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim d As New Updateme(AddressOf FillTextBoxes)
        ' Clear the text boxes
        ClearTextboxes()
        ' Clear remote device list and reload with data from device
        gulfstreamcl.DeviceList(CurrentDevice).remoteDeviceList.Clear()
        gulfstreamcl.GetRemoteDeviceTable(CurrentDevice, 0)
        gulfstreamcl.GetRemoteDeviceTable(CurrentDevice, 4)

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If MsgBox("Are you sure you want to remove the selected remote buttons from this device? LEDs may not function properly.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Dim ctl As Control
            Dim ischecked As Boolean = False
            For Each ctl In Me.Controls
                If TypeOf ctl Is CheckBox Then
                    Dim chk As CheckBox = CType(ctl, CheckBox)
                    If chk.Checked Then
                        ' "CheckBox" is eight characters long, so for CheckBox5 this reads "5" as
                        ' slot 5. It depends on the checkbox names ending in a single digit.
                        Dim num As Integer = CInt(chk.Name.Substring(8, 1))
                        If gulfstreamcl.DeviceList(CurrentDevice).remoteDeviceList(num) IsNot Nothing Then
                            Dim addrs As String = gulfstreamcl.DeviceList(CurrentDevice).remoteDeviceList(num)
                            gulfstreamcl.RemoveRemoteDevice(addrs, CurrentDevice)
                            ' The slot is set to Nothing instead of being removed, so the other
                            ' indexes keep their positions for the rest of the loop.
                            gulfstreamcl.DeviceList(CurrentDevice).remoteDeviceList(num) = Nothing
                            ischecked = True
                            chk.Checked = False
                        End If
                    End If
                End If
            Next

            ' The table is reloaded only when at least one address was removed.
            If ischecked Then
                ' Clear remote device list and reload with data from device
                gulfstreamcl.DeviceList(CurrentDevice).remoteDeviceList.Clear()
                ClearTextboxes()
                gulfstreamcl.GetRemoteDeviceTable(CurrentDevice, 0)
                gulfstreamcl.GetRemoteDeviceTable(CurrentDevice, 4)

            Else
                MsgBox("No devices were selected for deletion")
            End If

        End If
    End Sub
End Class
