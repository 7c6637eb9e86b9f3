Imports JetStream_Lib
Imports Com_Lib
Imports System.Data.OleDb

Partial Module GlobalSubs


    ''' <summary>
    ''' Rebuilds the remote form's calendar from one device's event list, where deviceid is an index
    ''' into DeviceList. For every active event with at least one day and one month selected, it
    ''' adds one locked appointment on each matching weekday of each selected month of the current
    ''' year. Astronomical events take their time from CalcAstroForMonth, and fixed events convert
    ''' their 12-hour time. FillRemoraForm calls it. Any exception ends the load, and appointments
    ''' already added stay on the calendar.
    ''' </summary>
    Public Sub LoadEvents(ByVal deviceid As Integer)
        Dim i, j, k, m, y As Integer
        Dim starttime As String
        Dim name As String
        Dim days As String
        Dim months As String
        ' The eight slots are indexed by tDate.DayOfWeek, 0 for Sunday to 6 for Saturday, so the
        ' first character of Days stands for Sunday.
        Dim dowarray(7) As Integer
        ' Month k reads moarray(k - 1), so the first character of Months stands for January.
        Dim moarray(12) As Integer
        Dim tDate As Date
        Dim sDate As Date
        Dim minutes As Integer
        Dim DayOfWeek As Integer
        Dim days_in_month As Integer
        Dim x As Integer
        Dim Appt As Infragistics.Win.UltraWinSchedule.Appointment
        Dim DateDouble As Double
        Dim bDLSav As Boolean
        Try

            ' Clearing first lets the sub run again for the same or another device without leaving
            ' earlier appointments on the calendar.
            remoraForm.UltraCalendarInfo1.Appointments.Clear()

            For i = 0 To gulfstreamcl.DeviceList(deviceid).eventlist.Count - 1
                ' Inactive events are skipped, and so are events with no day or no month selected,
                ' because they could never produce an appointment.
                If gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Active And gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Days <> "0000000" And gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Months <> "000000000000" Then
                    m = m + 1
                    name = gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Name
                    days = gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Days
                    months = gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Months
                    For k = 0 To days.Length - 1
                        ' The one-character string is compared with the number 1 through VB's
                        ' implicit conversion, so "1" marks the day and any other digit clears it;
                        ' a non-numeric character throws and ends the load through the Catch.
                        If days.Substring(k, 1) = 1 Then
                            dowarray(k) = 1
                        Else
                            dowarray(k) = 0
                        End If
                    Next
                    For k = 0 To months.Length - 1
                        If months.Substring(k, 1) = 1 Then
                            moarray(k) = 1
                        Else
                            moarray(k) = 0
                        End If
                    Next
                    If gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).UseAstro = True Then
                        ' The daylight saving flag is reset once per event and then carries from
                        ' month to month. A month inside the begin and end range starts with it
                        ' set, and any other month keeps the value left at the end of the previous
                        ' selected month.
                        bDLSav = False
                        For k = 1 To 12 'CHECK YEAR LOOP
                            If moarray(k - 1) = 1 Then
                                'look if daylight savings is on for this month, (Note: If savings starts in march ends in Oct
                                'then gulfstreamcl.DeviceList(deviceid).DLSavingsBGeginMonth = 3 and gulfstreamcl.DeviceList(deviceid).DLSavingsEndMonth = 10)
                                Select Case k
                                    ' Each case gives the month's length and its first day in the
                                    ' current year. Only February asks DaysInMonth, so it gets 29
                                    ' days in a leap year.
                                    Case 1
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 1, 1).ToOADate
                                    Case 2
                                        days_in_month = DateTime.DaysInMonth(DateTime.Now.Year, 2)
                                        DateDouble = New Date(DateTime.Now.Year, 2, 1).ToOADate
                                    Case 3
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 3, 1).ToOADate
                                    Case 4
                                        days_in_month = 30
                                        DateDouble = New Date(DateTime.Now.Year, 4, 1).ToOADate
                                    Case 5
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 5, 1).ToOADate
                                    Case 6
                                        days_in_month = 30
                                        DateDouble = New Date(DateTime.Now.Year, 6, 1).ToOADate
                                    Case 7
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 7, 1).ToOADate
                                    Case 8
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 8, 1).ToOADate
                                    Case 9
                                        days_in_month = 30
                                        DateDouble = New Date(DateTime.Now.Year, 9, 1).ToOADate
                                    Case 10
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 10, 1).ToOADate
                                    Case 11
                                        days_in_month = 30
                                        DateDouble = New Date(DateTime.Now.Year, 11, 1).ToOADate
                                    Case 12
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 12, 1).ToOADate
                                End Select
                                If gulfstreamcl.DeviceList(deviceid).location.UseDLSavings = True Then
                                    ' The begin month itself is excluded and the end month
                                    ' included. With begin 3 and end 10, months 4 to 10 start with
                                    ' the flag set, while in month 3 the flag is turned on by the
                                    ' day loop below.
                                    If k > gulfstreamcl.DeviceList(deviceid).DLSavingsBeginMonth And k <= gulfstreamcl.DeviceList(deviceid).DLSavingsEndMonth Then
                                        bDLSav = True
                                    End If
                                Else
                                    bDLSav = False
                                End If

                                ' The OLE Automation double is turned back into the first day of
                                ' month k at midnight, and every day of the month is offset from
                                ' it.
                                sDate = DateTime.FromOADate(DateDouble)
                                For x = 1 To days_in_month
                                    tDate = sDate.AddDays(x - 1)
                                    'Check for DLSavings
                                    If bDLSav = True Then
                                        ' The flag is on, so the loop watches for the end day. It
                                        ' turns off on the day IsNthOfMonth matches in the end
                                        ' month and stays off for the rest of that month, and the
                                        ' change already applies to that day's appointment.
                                        y = gulfstreamcl.DeviceList(deviceid).DLSavingsEndSunday
                                        If y = 0 Then
                                            bDLSav = False 'Should never happen
                                        ElseIf sDate.Month = gulfstreamcl.DeviceList(deviceid).DLSavingsEndMonth And _
                                                            IsNthOfMonth(y, 0, tDate.Month, tDate.Year, tDate) Then
                                            bDLSav = False
                                        End If
                                    Else
                                        If gulfstreamcl.DeviceList(deviceid).location.UseDLSavings = True Then
                                            ' The flag is off, so the loop watches for the begin
                                            ' day. When IsNthOfMonth matches in the begin month,
                                            ' the flag turns on from that day onward.
                                            y = gulfstreamcl.DeviceList(deviceid).DLSavingsBeginSunday
                                            If y = 0 Then
                                                bDLSav = False 'Should never happen
                                            ElseIf sDate.Month = gulfstreamcl.DeviceList(deviceid).DLSavingsBeginMonth And _
                                                                IsNthOfMonth(y, 0, tDate.Month, tDate.Year, tDate) Then
                                                bDLSav = True
                                            End If
                                        Else
                                            bDLSav = False
                                        End If
                                    End If
                                    ' Only weekdays marked in the event's day string get an
                                    ' appointment.
                                    If dowarray(tDate.DayOfWeek) = 1 Then
                                        'Calc astro event for every day so we'll get the correct astro time for that day
                                        minutes = CInt(gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Hour * 60)
                                        minutes = CInt(minutes + gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Minutes)

                                        minutes = CalcAstroForMonth(gulfstreamcl.DeviceList(deviceid), k, x, _
                                                            gulfstreamcl.DeviceList(deviceid).eventlist(i).Sunrise, _
                                                            gulfstreamcl.DeviceList(deviceid).eventlist(i).BeforeAstro, _
                                                            minutes, bDLSav)

                                        ' tDate is rebuilt as midnight of day x, and the returned
                                        ' minutes are then added to give the appointment time.
                                        tDate = sDate.AddDays(x - 1)
                                        tDate = tDate.AddMinutes(minutes)
                                        ' Start and end are the same instant, so each appointment
                                        ' marks a single moment named after the event.
                                        Appt = remoraForm.UltraCalendarInfo1.Appointments.Add(tDate, tDate, name)
                                        ' The tag joins the event's list index, padded by
                                        ' AddZeroes to 2, with the device index, padded to 3. Code
                                        ' that reads an appointment can use it to find the event
                                        ' and device again.
                                        Appt.Tag = AddZeroes(CStr(i), 2) & AddZeroes(CStr(deviceid), 3)
                                        ' Locking the appointment keeps the user from moving or
                                        ' editing it directly on the calendar.
                                        Appt.Locked = True
                                    End If
                                Next
                            End If
                        Next
                    Else
                        ' Fixed-time events walk the same selected months and days but make no
                        ' daylight saving adjustment.
                        For k = 1 To 12 'CHECK YEAR LOOP
                            If moarray(k - 1) = 1 Then
                                Select Case k
                                    Case 1
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 1, 1).ToOADate
                                    Case 2
                                        days_in_month = DateTime.DaysInMonth(DateTime.Now.Year, 2)
                                        DateDouble = New Date(DateTime.Now.Year, 2, 1).ToOADate
                                    Case 3
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 3, 1).ToOADate
                                    Case 4
                                        days_in_month = 30
                                        DateDouble = New Date(DateTime.Now.Year, 4, 1).ToOADate
                                    Case 5
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 5, 1).ToOADate
                                    Case 6
                                        days_in_month = 30
                                        DateDouble = New Date(DateTime.Now.Year, 6, 1).ToOADate
                                    Case 7
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 7, 1).ToOADate
                                    Case 8
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 8, 1).ToOADate
                                    Case 9
                                        days_in_month = 30
                                        DateDouble = New Date(DateTime.Now.Year, 9, 1).ToOADate
                                    Case 10
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 10, 1).ToOADate
                                    Case 11
                                        days_in_month = 30
                                        DateDouble = New Date(DateTime.Now.Year, 11, 1).ToOADate
                                    Case 12
                                        days_in_month = 31
                                        DateDouble = New Date(DateTime.Now.Year, 12, 1).ToOADate
                                End Select
                                sDate = DateTime.FromOADate(DateDouble)
                                For x = 1 To days_in_month
                                    tDate = sDate.AddDays(x - 1)
                                    If dowarray(tDate.DayOfWeek) = 1 Then
                                        ' Converts the 12-hour time to minutes after midnight. 7
                                        ' AM gives 420, 7 PM gives (7 + 12) × 60 = 1140, 12 PM
                                        ' stays at 720, and 12 AM falls to the last branch and
                                        ' gives 0.
                                        If gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).AM = True And gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Hour <> 12 Then
                                            minutes = CInt(gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Hour * 60)
                                        ElseIf gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).AM = False And gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Hour <> 12 Then
                                            minutes = CInt((gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Hour + 12) * 60)
                                        ElseIf gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).AM = False And gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Hour = 12 Then
                                            minutes = CInt(gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Hour * 60)
                                        Else
                                            minutes = 0
                                        End If
                                        ' The event's minutes are added after the hour conversion,
                                        ' so 7:15 PM becomes 1155.
                                        minutes = CInt(minutes + gulfstreamcl.DeviceList(deviceid).eventlist.Item(i).Minutes)
                                        tDate = sDate.AddDays(x - 1)
                                        tDate = tDate.AddMinutes(minutes)
                                        Appt = remoraForm.UltraCalendarInfo1.Appointments.Add(tDate, tDate, name)
                                        Appt.Tag = AddZeroes(CStr(i), 2) & AddZeroes(CStr(deviceid), 3)
                                        Appt.Locked = True
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            ' Errors are reported only in debug mode; otherwise the calendar silently keeps
            ' whatever was built before the failure.
            If DebugMode Then MsgBox("An error occurred while attempting to build events: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

#Region " SHOW FORMS "
    ''' <summary>
    ''' Shows the provided scene
    ''' </summary>
    ''' <param name="id">Scene ID to show</param>
    Public Sub ShowScene(ByVal id As Integer)
        ' A new scene form is built when the panel shows another form, or when no form is current.
        ' The second test matters when sceneForm is also Nothing, because then the IsNot test
        ' alone would be False.
        Try
            If (CurrentForm IsNot sceneForm) Or _
                CurrentForm Is Nothing Then

                ' A failure while clearing the panel is ignored, and the Finally block still
                ' builds and embeds the new form.
                Try
                    mainForm.PnlFrm.Controls.Clear()
                Catch

                Finally

                    ' A fresh ScenesFrm replaces any earlier instance, and CurrentForm is pointed
                    ' at it so a later call for a scene takes the cheaper refill branch.
                    sceneForm = New ScenesFrm
                    CurrentForm = sceneForm
                    With sceneForm
                        ' TopLevel must be False before Parent is set, because WinForms does not
                        ' allow a top-level form to be placed inside another control.
                        .TopLevel = False
                        .Parent = mainForm.PnlFrm
                        .Dock = DockStyle.Fill
                        .Height = mainForm.PnlFrm.Height
                        .Width = mainForm.PnlFrm.Width
                        .Visible = True
                    End With
                    ' Scenes are filled only after the form is docked and visible in the panel.
                    FillScenes()
                End Try

            Else
                ' The scene form is already showing, so only its contents are refreshed.
                FillScenes()
            End If

            ' Scene nodes are keyed as "SCENE" followed by the ID passed through AddZeroes at
            ' width 3, and the same key is built here to find the node for id.
            CurrentNode = _
                mainForm.SceneTree.GetNodeByKey("SCENE" & AddZeroes(CStr(id), 3))
            ' Activating and selecting the node highlights the shown scene in the main form's
            ' tree.
            mainForm.SceneTree.ActiveNode = CurrentNode
            mainForm.SceneTree.ActiveNode.Selected = True
        Catch ex As Exception
            ' In debug mode, the full exception text is shown, including failures from the node
            ' lookup and selection.
            If DebugMode Then MsgBox(ex.ToString)
        End Try
    End Sub
#End Region

End Module
