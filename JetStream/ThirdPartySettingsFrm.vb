''' <summary>
''' A settings dialog for the device at CurrentDevice: on load it copies that device's carriage
''' flag, baud rate and daylight-saving begin/end choices into the controls. Button1 writes them
''' back and, if the link and device allow, pushes them to hardware. It then refreshes the
''' sunrise/sunset calendar and closes. Button2 closes without saving. CheckBox1 and ComboBox1 set
''' their Tag to "TRUE" on mouse or key input, and their change handlers reset it to "FALSE".
''' </summary>
Public Class ThirdPartySettingsFrm

    Private Sub ThirdPartySettingsFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckBox1.Checked = gulfstreamcl.DeviceList(CurrentDevice).TPCarriage

        ' The stored baud rate is used directly as the list index, so list order must match the
        ' stored codes.
        ComboBox1.SelectedIndex = gulfstreamcl.DeviceList(CurrentDevice).BaudRate

        ' Stored daylight-saving values are one-based and the combo indexes zero-based; a stored
        ' month of 3 selects index 2.
        beginSundayCombo.SelectedIndex = gulfstreamcl.DeviceList(CurrentDevice).DLSavingsBeginSunday - 1
        beginMonthCombo.SelectedIndex = gulfstreamcl.DeviceList(CurrentDevice).DLSavingsBeginMonth - 1

        endSundayCombo.SelectedIndex = gulfstreamcl.DeviceList(CurrentDevice).DLSavingsEndSunday - 1
        endMonthCombo.SelectedIndex = gulfstreamcl.DeviceList(CurrentDevice).DLSavingsEndMonth - 1
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Tag is an Object, so this is a late-bound comparison; an unset Tag (Nothing) compares as
        ' an empty string and does not match.
        If CheckBox1.Tag = "TRUE" Then
            CheckBox1.Tag = "FALSE"
        End If
    End Sub

    Private Sub CheckBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CheckBox1.KeyUp
        CheckBox1.Tag = "TRUE"
    End Sub

    Private Sub CheckBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBox1.MouseDown
        CheckBox1.Tag = "TRUE"
    End Sub

    Private Sub ComboBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyUp
        ComboBox1.Tag = "TRUE"
    End Sub

    Private Sub ComboBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox1.MouseDown
        ComboBox1.Tag = "TRUE"
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If ComboBox1.Tag = "TRUE" Then
            ComboBox1.Tag = "FALSE"
        End If
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer


        ' Reverses the load offset: combo index 2 is saved as 3.
        gulfstreamcl.DeviceList(CurrentDevice).DLSavingsBeginSunday = beginSundayCombo.SelectedIndex + 1
        gulfstreamcl.DeviceList(CurrentDevice).DLSavingsBeginMonth = beginMonthCombo.SelectedIndex + 1
        gulfstreamcl.DeviceList(CurrentDevice).DLSavingsEndMonth = endMonthCombo.SelectedIndex + 1
        gulfstreamcl.DeviceList(CurrentDevice).DLSavingsEndSunday = endSundayCombo.SelectedIndex + 1
        gulfstreamcl.DeviceList(CurrentDevice).BaudRate = ComboBox1.SelectedIndex
        gulfstreamcl.DeviceList(CurrentDevice).TPCarriage = CheckBox1.Checked

        ' Values are always saved to the device list, but they are only sent when the client is
        ' connected and the current device is both captured and active.
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(CurrentDevice).Captured And gulfstreamcl.DeviceList(CurrentDevice).Active Then
            gulfstreamcl.SendThirdParty(CurrentDevice, 5)
            ' Every non-empty slot of type 42 or 43 gets the daylight-saving update, not just the
            ' current device. Astro data also needs that device captured and its location
            ' calculated.
            For i = 0 To gulfstreamcl.DeviceList.Count - 1
                If gulfstreamcl.DeviceList(i) IsNot Nothing Then
                    If gulfstreamcl.DeviceList(i).Type = 42 Or gulfstreamcl.DeviceList(i).Type = 43 Then
                        gulfstreamcl.SetDLSavings(i)
                        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(i).Captured And gulfstreamcl.DeviceList(i).location.AstroCalculated Then
                            gulfstreamcl.SetAstro(i)
                        End If
                    End If
                End If
            Next
        End If

        ' Runs whether or not anything was sent, so the calendar reflects the saved values.
        If gulfstreamcl.DeviceList(CurrentDevice).location.AstroCalculated Then
            AddRiseSetToCAl(CurrentDevice)
            LoadEvents(CurrentDevice)
        Else
            MsgBox("Sunrise and sunset could not be calculated")
        End If

        Me.Close()
    End Sub

    Private Sub beginSundayCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles beginSundayCombo.SelectedIndexChanged

    End Sub

    Private Sub beginMonthCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles beginMonthCombo.SelectedIndexChanged

    End Sub

    Private Sub endSundayCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles endSundayCombo.SelectedIndexChanged

    End Sub

    Private Sub endMonthCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles endMonthCombo.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Closes without writing, so edits since load are discarded.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
