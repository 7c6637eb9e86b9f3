''' <summary>
''' This form sets the device clock to just before testevent's time and shows a local running copy
''' of that clock. Finished puts the device back on the PC's current time.
''' </summary>
Public Class TestEventFrm

    Public testevent As JetStream_Lib.Events
    Public eventid As Integer

    Private Sub TestEventFrm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stopping the timer prevents ticks from touching the picker after the form closes.
        TimeUpdateTimer.Enabled = False
    End Sub

    Private Sub TestEventFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim eventHours As Integer = CInt(testevent.Hour)
        Dim eventMinutes As Integer = CInt(testevent.Minutes)

        Dim statusString As String

        ' A negative hour or minute means the event has no time set.
        If eventHours >= 0 And eventMinutes >= 0 Then
            If testevent.UseAstro Then
                If eventHours <> 1 Then
                    statusString = CStr(eventHours) & " hours "
                Else
                    statusString = CStr(eventHours) & " hour "
                End If

                If eventMinutes <> 1 Then
                    statusString = statusString & AddZeroes(eventMinutes, 2) & " minutes"
                Else
                    statusString = statusString & AddZeroes(eventMinutes, 2) & " minute"
                End If

                If testevent.BeforeAstro Then
                    statusString = statusString & " Before"
                Else
                    statusString = statusString & " After"
                End If

                If testevent.Sunrise Then
                    statusString = statusString & " Sunrise"
                Else
                    statusString = statusString & " Sunset"
                End If

            Else
                statusString = CStr(eventHours) & ":" & AddZeroes(eventMinutes, 2)
                If testevent.AM Then
                    statusString = statusString & " AM"
                Else
                    statusString = statusString & " PM"
                End If
            End If

        Else
            statusString = "Time not set "
        End If

        statusString = statusString & " - TEST"

        lblStatus.Text = "Event Status: " & statusString

        DateTimePicker1.Format = DateTimePickerFormat.Time
        DateTimePicker1.ShowUpDown = True

        ' The timer starts before UpdateTime, so the picker keeps ticking even if UpdateTime exits
        ' early or throws.
        TimeUpdateTimer.Enabled = True

        UpdateTime()

    End Sub

    Private Sub UpdateTime()
        'If the parameters are set to 1 = true, then calculate for SUNRISE IN HOURS and MINUTES
        Dim Days, Months As String
        Dim Hours, Minutes As Integer
        Dim DateInDST, TestDate As String
        Dim Year, Month, Day As String
        Dim DateTest As Date
        Dim DayInt As Integer
        Dim PM As Boolean

        Try

            ' Both branches depend on testevent.Days having at least 7 characters and
            ' testevent.Months at least 12. Shorter strings make Substring throw.
            If testevent.UseAstro Then

                'Get the next a valid day of the week
                Days = testevent.Days
                Months = testevent.Months

                ' Each of the 7 characters in Days flags one weekday. x+1 is compared with
                ' DatePart Weekday below, which by default counts Sunday as 1, so index 0 is
                ' Sunday. If today is flagged it wins; otherwise the last flagged day is kept.
                For x = 0 To 6
                    If Days.Substring(x, 1) = "1" Then
                        DayInt = AddZeroes(x + 1, 2)

                        If DayInt = AddZeroes(gulfstreamcl.DayofWeekInt, 2) Then
                            Exit For
                        End If
                    End If
                Next
                Month = ""
                Day = ""
                For x = 0 To 11
                    If Months.Substring(x, 1) = "1" Then
                        Month = AddZeroes(x + 1, 2)
                        If Month = AddZeroes(gulfstreamcl.MonthInt, 2) Then
                            Exit For
                        End If
                    End If
                Next
                Year = gulfstreamcl.Year


                'Get the next valid date.
                If DayInt = AddZeroes(gulfstreamcl.DayofWeekInt, 2) And Month = AddZeroes(gulfstreamcl.MonthInt, 2) Then
                    'The current DOW works for this event
                    Day = AddZeroes(gulfstreamcl.MonthDate, 2)

                Else
                    ' The first 14 days of any month contain every weekday, so the first date with
                    ' DayInt is always found. If no day or month is flagged, Day or Month stays
                    ' empty and the CInt conversion throws into the Catch.
                    For x = 1 To 14

                        DateTest = New Date(CInt(Year), CInt(Month), x)

                        If DatePart(DateInterval.Weekday, DateTest) = DayInt Then
                            Day = AddZeroes(x, 2)
                            Exit For
                        End If
                    Next x
                End If

                'Figure out the total number of minutes entered for the event
                Minutes = CInt(testevent.Hour * 60)
                ' This is the total offset from sunrise or sunset in minutes. Example: 1 hour 30
                ' minutes gives 90.
                Minutes = CInt(Minutes + testevent.Minutes)

                Dim DeviceMasked As JetStream_Lib.Device = New JetStream_Lib.Device

                'Next, calculate the astronomical time
                DeviceMasked = gulfstreamcl.DeviceList(CurrentDevice)

                Minutes = CalcAstroForMonth(DeviceMasked, CInt(Month), CInt(Day), testevent.Sunrise, testevent.BeforeAstro, Minutes, False)

                'If minutes is negative, then tell the user they need to lower the minutes
                If Minutes < 0 Then

                    lblStatus.Text = "The hours selected for this event are incorrect." & vbCrLf & "Please decrease the hours and try again."
                    lblStatus.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
                    lblStatus.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    lblStatus.Size = New Size(406, 110)
                    repeatbtn.Visible = False
                    finishedbtn.Visible = False
                    cnclbtn.Visible = True
                    Exit Sub
                End If

                'Then, check to see if the time is in DST or EST to check to see if the hours are correct.
                If gulfstreamcl.IsDateInDST(CInt(Month), CInt(Day), CurrentDevice) And Minutes > 1339 Then
                    lblStatus.Text = "The hours selected for this event are incorrect." & vbCrLf & "Please decrease the hours and try again."
                    lblStatus.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
                    lblStatus.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    lblStatus.Size = New Size(406, 110)
                    repeatbtn.Visible = False
                    finishedbtn.Visible = False
                    cnclbtn.Visible = True
                    Exit Sub
                End If

                If gulfstreamcl.IsDateInDST(CInt(Month), CInt(Day), CurrentDevice) = False And Minutes > 1439 Then
                    lblStatus.Text = "The hours selected for this event are incorrect." & vbCrLf & "Please decrease the hours and try again."
                    lblStatus.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
                    lblStatus.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    lblStatus.Size = New Size(406, 110)
                    repeatbtn.Visible = False
                    finishedbtn.Visible = False
                    cnclbtn.Visible = True
                    Exit Sub
                End If

                'Then, convert the number of minutes back into HOURS and MINUTES
                Hours = CInt(Minutes \ 60)

                ' Subtracting one minute and then setting seconds to 55 puts the device clock 5
                ' seconds before the event, so it fires shortly after the test starts. Example:
                ' 390 minutes gives Hours 6 and Minutes 29, which becomes 06:29:55.
                Minutes = CInt(Minutes - (Hours * 60) - 1)
                ' A whole-hour result leaves Minutes at -1, so the hour is borrowed instead.
                ' Example: 420 minutes gives 6 and -1, which becomes 06:59:55.
                If Minutes = -1 Then
                    'If minutes is zero (and ends in a -1) then drop down an hour and set minutes to 59
                    If Hours = 1 Then
                        Hours = 12
                    Else
                        Hours = Hours - 1
                    End If

                    Minutes = 59
                End If

                'Convert the date so it has the proper time.
                DateTest = New Date(CInt(Year), CInt(Month), CInt(Day), Hours, Minutes, 55)

                ' The date is built anew and the time added piece by piece, then one more
                ' hour. This can roll DateTest into the next day, which is why the date sent below
                ' is read back from DateTest.
                If gulfstreamcl.IsDateInDST(CInt(Month), CInt(Day), CurrentDevice) Then
                    'If it is DST then add one hour to the time.
                    DateTest = New Date(CInt(Year), CInt(Month), CInt(Day))
                    DateTest = DateTest.AddHours(CDbl(Hours))
                    DateTest = DateTest.AddMinutes(CDbl(Minutes))
                    DateTest = DateTest.AddSeconds(CDbl(55))

                    DateTest = DateTest.AddHours(1)
                    Hours = CInt(Format(DateTest, "HH"))
                    DateTest = DateTest
                Else
                    'If standard add 0.00 to time
                    DateTest = DateTest
                End If

                ' This converts DateTest to a 12-hour value for the device. Hours from 12 on drop by
                ' 12 with PM set (SetTime reads 0 PM as noon), and midnight shows as 12.
                If DateTest.Hour >= 12 Then
                    Hours = DateTest.Hour - 12
                    PM = True
                ElseIf DateTest.Hour = 0 Then
                    Hours = 12
                    PM = False
                Else
                    Hours = DateTest.Hour
                End If

                DateInDST = AddZeroes(DateTest.Month, 2) & "/" & AddZeroes(DateTest.Day, 2) & "/" & DateTest.Year
                TestDate = AddZeroes(Hours, 2) & ":" & AddZeroes(Minutes, 2) & ":" & "55"

                'Now, generate the command to send to the device
                gulfstreamcl.SetTime(CurrentDevice, TestDate, DateInDST, DayInt - 1, PM)

                DateTimePicker1.Value = DateTest
                UltraDateTimeEditor1.Value = DateTest

                TimeUpdateTimer.Enabled = True

            Else

                ' This is the same minus-one-minute rule for a fixed time. Example: 7:00 AM
                ' becomes 6:59:55, and 1:00 gives 12:59.
                If testevent.Minutes = 0 Then
                    If testevent.Hour = 1 Then
                        'If it is NOT sunrise/sunset, then drop down by one second to
                        'get the proper amount of time

                        Hours = 12
                    Else
                        Hours = testevent.Hour - 1
                    End If

                    Minutes = 59

                Else
                    Hours = testevent.Hour
                    Minutes = testevent.Minutes - 1
                End If

                Dim eventHours As Integer

                'Get next valid DOW
                Days = testevent.Days
                Months = testevent.Months

                eventHours = Hours
                ' This converts to 24-hour form for the Date built below. 12 AM becomes 0, and PM
                ' adds 12 unless the event's own hour or the hour borrowed above is 12. Examples: 3:30 PM
                ' becomes 15:29:55, 1:00 PM becomes 12:59:55.
                If testevent.AM Then
                    If Hours = 12 Then
                        Hours = 0
                    End If
                Else
                    'If PM hours are > 12, then add 12 to get hours
                    If testevent.Hour <> 12 And Hours <> 12 Then
                        Hours = Hours + 12
                    End If
                End If

                For x = 0 To 6
                    If Days.Substring(x, 1) = "1" Then
                        DayInt = AddZeroes(x + 1, 2)
                        If DayInt = AddZeroes(gulfstreamcl.DayofWeekInt, 2) Then
                            Exit For
                        End If
                    End If
                Next
                Month = ""
                Day = ""
                For x = 0 To 11
                    If Months.Substring(x, 1) = "1" Then
                        Month = AddZeroes(x + 1, 2)
                        If Month = AddZeroes(gulfstreamcl.MonthInt, 2) Then
                            Exit For
                        End If
                    End If
                Next
                Year = gulfstreamcl.Year

                If DayInt = AddZeroes(gulfstreamcl.DayofWeekInt, 2) And Month = AddZeroes(gulfstreamcl.MonthInt, 2) Then
                    'The current DOW works for this event
                    Day = AddZeroes(gulfstreamcl.MonthDate, 2)
                Else

                    For x = 1 To 14
                        DateTest = New Date(CInt(Year), CInt(Month), x)

                        If DatePart(DateInterval.Weekday, DateTest) = DayInt Then
                            Day = AddZeroes(x, 2)
                            Exit For
                        End If
                    Next
                End If

                DateInDST = Month & "/" & Day & "/" & Year
                TestDate = AddZeroes(Hours, 2) & ":" & AddZeroes(Minutes, 2) & ":" & "55"

                ' PM keeps its default of False for AM events and for PM events that fall before noon
                ' (12:00 PM is tested from 11:59:55).
                If testevent.AM Then
                    If testevent.Hour < 12 Then
                        PM = False
                    End If
                Else
                    If Hours >= 12 Then
                        PM = True
                    End If
                End If

                'Now, generate the command to send to the device
                gulfstreamcl.SetTime(CurrentDevice, TestDate, DateInDST, DayInt - 1, PM)
                DateTest = New Date(CInt(Year), CInt(Month), CInt(Day), Hours, Minutes, 55)

                DateTimePicker1.Value = DateTest
                UltraDateTimeEditor1.Value = DateTest

                TimeUpdateTimer.Enabled = True
            End If

        Catch ex As Exception
            ' The failure takes the place of the test's status, as the device clock may not have
            ' been set. Finished still sets the clock back.
            lblStatus.Text = "The event could not be tested: " & ex.Message
            lblStatus.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
            lblStatus.Appearance.TextVAlign = Infragistics.Win.VAlign.Middle
            lblStatus.Size = New Size(406, 110)
            If DebugMode Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The picker is advanced one second per 1000 ms tick to mirror the device clock. The device is
    ''' never read, and UltraDateTimeEditor1 keeps the start time.
    ''' </summary>
    Private Sub TimeUpdateTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeUpdateTimer.Tick
        Dim CurrentTime As Date = New Date

        CurrentTime = DateTimePicker1.Value
        DateTimePicker1.Value = CurrentTime.AddSeconds(1)
    End Sub

    Private Sub cnclbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cnclbtn.Click
        Me.Close()
    End Sub

    Private Sub finishedbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles finishedbtn.Click

        Try

            Dim TimeStamp As String
            Dim DateStamp As String
            Dim tempStr As String
            Dim minutes As String
            Dim seconds As String
            Dim month As String
            Dim date1 As String
            Dim year As String
            Dim DOW As String
            Dim useAM As Boolean

            tempStr = System.DateTime.Now.Hour
            ' useAM is True for hours 12 to 23. It fills the same SetTime argument that UpdateTime
            ' passes as PM. Example: 14:05:09 is sent as 02:05:09 with useAM True, and hour 0 is
            ' sent as 12.
            If CInt(tempStr) > 11 Then
                useAM = True
                If tempStr <> "12" Then
                    tempStr = CInt(tempStr) - 12
                End If
            Else
                If tempStr = "0" Then
                    tempStr = "12"
                End If
                useAM = False
            End If

            TimeStamp = AddZeroes(tempStr, 2) & ":"
            minutes = AddZeroes(System.DateTime.Now.Minute, 2)

            TimeStamp = TimeStamp & minutes & ":"
            seconds = AddZeroes(System.DateTime.Now.Second, 2)

            TimeStamp = TimeStamp & seconds

            month = System.DateTime.Now.Month
            DateStamp = AddZeroes(month, 2) & "/"
            date1 = System.DateTime.Now.Day
            DateStamp = DateStamp & AddZeroes(date1, 2) & "/"
            year = System.DateTime.Now.Year
            DateStamp = DateStamp & year

            DOW = System.DateTime.Now.DayOfWeek

            gulfstreamcl.SetTime(CurrentDevice, TimeStamp, DateStamp, DOW, useAM)

            ' This gives the device 100 ms after SetTime before the clock is read back.
            System.Threading.Thread.Sleep(100)

            gulfstreamcl.GetTime(CurrentDevice)

            ' The form closes only after the clock is restored; on an exception it stays open so
            ' Finished can be tried again.
            Me.Close()

        Catch ex As Exception

            If DebugMode Then
                MsgBox("An error occurred while saving event: " & ex.Message, MsgBoxStyle.Critical)
            End If

        End Try
    End Sub

    Private Sub repeatbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles repeatbtn.Click
        Dim statusString As String

        'When repeat button is used. Go to device and send event.

        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(CurrentDevice).Captured Then

            gulfstreamcl.SendEvent(CurrentDevice, eventid)

            Dim eventHours As Integer = CInt(testevent.Hour)
            Dim eventMinutes As Integer = CInt(testevent.Minutes)


            If eventHours >= 0 And eventMinutes >= 0 Then
                If testevent.UseAstro Then
                    If eventHours <> 1 Then
                        statusString = CStr(eventHours) & " hours "
                    Else
                        statusString = CStr(eventHours) & " hour "
                    End If

                    If eventMinutes <> 1 Then
                        statusString = statusString & AddZeroes(eventMinutes, 2) & " minutes"
                    Else
                        statusString = statusString & AddZeroes(eventMinutes, 2) & " minute"
                    End If

                    If testevent.BeforeAstro Then
                        statusString = statusString & " Before"
                    Else
                        statusString = statusString & " After"
                    End If

                    If testevent.Sunrise Then
                        statusString = statusString & " Sunrise"
                    Else
                        statusString = statusString & " Sunset"
                    End If

                Else
                    statusString = CStr(eventHours) & ":" & AddZeroes(eventMinutes, 2)
                    If testevent.AM Then
                        statusString = statusString & " AM"
                    Else
                        statusString = statusString & " PM"
                    End If
                End If

            Else
                statusString = "Time not set "
            End If

            statusString = statusString & " - TEST"

            lblStatus.Text = "Event Status: " & statusString

            UpdateTime()

            DateTimePicker1.Format = DateTimePickerFormat.Time
            DateTimePicker1.ShowUpDown = True

            TimeUpdateTimer.Enabled = True
        Else
            MsgBox("Could not test event. Not connected to Base Station", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
    End Sub
End Class
