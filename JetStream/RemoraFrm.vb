Imports Infragistics.Win.UltraWinToolbars

''' <summary>
''' Editor of a bridge (types 42 and 43), shown in the main form's panel. FillRemoraForm fills it;
''' the device is the one whose EmberID the form shows. The calendar shows the days of the year;
''' for the day picked, the list below it gives the sunrise and sunset notes and the scheduled
''' events that UltraCalendarInfo1 holds (AddRiseSetToCAl, LoadEvents). The events list holds all
''' of the bridge's events; Edit Event opens the one picked (EventFrm), Test Event tries it on the
''' bridge (TestEventFrm), and Third Party Settings opens the bridge's serial and daylight-saving
''' settings. The clock shows the bridge's time as last read.
''' </summary>
Public Class RemoraFrm

    Private Delegate Sub MetricsUpdate(ByVal dev As Integer, ByVal signal As Integer, ByVal battery As Double, ByVal temperature As Integer)
    Private Delegate Sub TimeUpdate()

    ''' <summary>Event index of each line of dayLB; -1 for a sunrise or sunset note.</summary>
    Private dayEvents As New List(Of Integer)

    ''' <summary>The DeviceList index of the bridge on the form.</summary>
    Private Function id() As Integer
        Return gulfstreamcl.getDeviceID(macTB.Text, 1)
    End Function

    ''' <summary>
    ''' Called by the parser with a status reply (cluster 28); shows it when the reply is from the
    ''' bridge on the form.
    ''' </summary>
    Public Sub UpdateDeviceMetrics(ByVal dev As Integer, ByVal signal As Integer, ByVal battery As Double, ByVal temperature As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New MetricsUpdate(AddressOf UpdateDeviceMetrics), dev, signal, battery, temperature)
        ElseIf dev = id() Then
            signaltb.Text = signal.ToString
            firmtb.Text = gulfstreamcl.DeviceList(dev).Firmware
        End If
    End Sub

    ''' <summary>Called by the parser once DecodeTime has read the bridge's clock (cluster 258).</summary>
    Public Sub UpdateTime()
        If Me.InvokeRequired Then
            Me.Invoke(New TimeUpdate(AddressOf UpdateTime))
        Else
            clockLbl.Text = gulfstreamcl.DayOfWeek & " " & gulfstreamcl.MonthStr & " " & gulfstreamcl.MonthDate & ", " & gulfstreamcl.Year & vbCrLf & _
                gulfstreamcl.Hour & ":" & gulfstreamcl.Minute & ":" & gulfstreamcl.Second & " " & gulfstreamcl.AMPM
        End If
    End Sub

    Private Sub RemoraFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowCalendar()
    End Sub

    ''' <summary>Another bridge was filled into the form.</summary>
    Private Sub macTB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles macTB.TextChanged
        If Me.Visible Then ShowCalendar()
    End Sub

    ''' <summary>
    ''' Adds the sunrise and sunset notes when the bridge's location gives them, then lists the
    ''' events and the picked day.
    ''' </summary>
    Private Sub ShowCalendar()
        If id() < 0 Then Exit Sub
        If gulfstreamcl.DeviceList(id).location.AstroCalculated Then AddRiseSetToCAl(id)
        FillEvents()
    End Sub

    Private Sub FillEvents()
        Dim i As Integer
        eventsLB.Items.Clear()
        For i = 0 To gulfstreamcl.DeviceList(id).eventlist.Count - 1
            If gulfstreamcl.DeviceList(id).eventlist(i).Active Then
                eventsLB.Items.Add(gulfstreamcl.DeviceList(id).eventlist(i).Name & " (active)")
            Else
                eventsLB.Items.Add(gulfstreamcl.DeviceList(id).eventlist(i).Name)
            End If
        Next
        ShowDay()
    End Sub

    ''' <summary>Lists the notes and events of the day picked in the calendar, in time order.</summary>
    Private Sub ShowDay()
        Dim day As Date = MonthCalendar1.SelectionStart.Date
        Dim lines As New SortedList(Of String, Integer)
        Dim i As Integer
        For i = 0 To UltraCalendarInfo1.Notes.Count - 1
            If UltraCalendarInfo1.Notes(i).Date.Date = day Then
                lines.Add(UltraCalendarInfo1.Notes(i).Date.ToString("HH:mm") & " " & i.ToString("0000") & "|" & UltraCalendarInfo1.Notes(i).Description, -1)
            End If
        Next
        For i = 0 To UltraCalendarInfo1.Appointments.Count - 1
            If UltraCalendarInfo1.Appointments(i).StartDateTime.Date = day Then
                ' The tag is the event index (2 digits) and the device index (3 digits).
                lines.Add(UltraCalendarInfo1.Appointments(i).StartDateTime.ToString("HH:mm") & " " & (10000 + i).ToString & "|" & UltraCalendarInfo1.Appointments(i).StartDateTime.ToShortTimeString & " " & UltraCalendarInfo1.Appointments(i).Subject, _
                    CInt(CStr(UltraCalendarInfo1.Appointments(i).Tag).Substring(0, 2)))
            End If
        Next
        dayLB.Items.Clear()
        dayEvents.Clear()
        For Each line As KeyValuePair(Of String, Integer) In lines
            dayLB.Items.Add(line.Key.Substring(line.Key.IndexOf("|") + 1))
            dayEvents.Add(line.Value)
        Next
    End Sub

    Private Sub MonthCalendar1_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateChanged
        ShowDay()
    End Sub

    Private Sub dayLB_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dayLB.DoubleClick
        If dayLB.SelectedIndex >= 0 AndAlso dayEvents(dayLB.SelectedIndex) >= 0 Then EditEvent(dayEvents(dayLB.SelectedIndex))
    End Sub

    Private Sub eventsLB_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles eventsLB.DoubleClick
        If eventsLB.SelectedIndex >= 0 Then EditEvent(eventsLB.SelectedIndex)
    End Sub

    ''' <summary>Opens the event editor; the calendar is rebuilt from the event list afterwards.</summary>
    Private Sub EditEvent(ByVal eventid As Integer)
        Dim devid As Integer = id()
        CurrentDevice = devid
        showevent(eventid, CStr(devid))
        LoadEvents(devid)
        FillEvents()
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
                Case "Edit Event"
                    If eventsLB.SelectedIndex >= 0 Then
                        EditEvent(eventsLB.SelectedIndex)
                    Else
                        MsgBox("Please pick an event from the list")
                    End If
                Case "Test Event"
                    If eventsLB.SelectedIndex >= 0 Then
                        Dim testForm As New TestEventFrm
                        CurrentDevice = id()
                        testForm.eventid = eventsLB.SelectedIndex
                        testForm.testevent = gulfstreamcl.DeviceList(CurrentDevice).eventlist(eventsLB.SelectedIndex)
                        testForm.ShowDialog()
                    Else
                        MsgBox("Please pick an event from the list")
                    End If
                Case "Third Party Settings"
                    CurrentDevice = id()
                    Dim settingsForm As New ThirdPartySettingsFrm
                    settingsForm.ShowDialog()
                    ShowDay()
            End Select
        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting " & e.Tool.Key & ": " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>Asks for the bridge's status (cluster 27) and clock (258).</summary>
    Private Sub refreshbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles refreshbtn.Click
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(id).Captured Then
            gulfstreamcl.GetDevice(id, 27)
            gulfstreamcl.GetTime(id)
        End If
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

    Private Sub tpbox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tpbox.MouseDown
        tpbox.Tag = "TRUE"
    End Sub

    Private Sub tpbox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tpbox.KeyUp
        tpbox.Tag = "TRUE"
    End Sub

    ''' <summary>
    ''' Whether the bridge takes third-party updates from the devices; sent with its configuration.
    ''' </summary>
    Private Sub tpbox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpbox.CheckedChanged
        If tpbox.Tag <> "TRUE" Then Exit Sub
        tpbox.Tag = "FALSE"
        gulfstreamcl.DeviceList(id).SendThirdParty = tpbox.Checked
        DeviceFrm.SendConfiguration(id)
    End Sub

End Class
