' Fills the scene editor from the current scene's loads, buttons and events, builds a year of
' sunrise and sunset notes in the calendar, and rebuilds and handles the serial port menu.
' FillScenes reads gulfstreamcl's scene, device, floor and room lists at index CurrentScene and
' writes into sceneForm, first moving itself onto the form's UI thread if needed. AddRiseSetToCAl
' takes one device's monthly sunrise/sunset table and spreads it across every day of the current
' year, shifting times by an hour while daylight saving applies. Picking a port clears all project
' data in gulfstreamcl, redraws the trees through delegates, connects, and after a short
' background wait refreshes devices.
Imports System.Resources
Imports System.Reflection
Imports System.IO.Ports
Imports System.Windows.Forms
Imports System.Threading
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinListView
Imports Infragistics.Win.UltraWinSchedule

Imports System.Drawing

Partial Module GlobalSubs

    ''' <summary>
    ''' Runs when scene form opens and fills in the ui with the information on the tap.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FillScenes()
        ' Controls may only be touched on the thread that owns sceneForm, so a call from another
        ' thread re-enters this same method through the SceneFormFill delegate and the rest runs
        ' on the UI thread.
        If sceneForm.InvokeRequired Then
            Dim mi As New SceneFormFill(AddressOf FillScenes)
            sceneForm.Invoke(mi)
        Else : Dim deviceID, floorID, prvFloorID, prvRoomID, columnOffset, rowOffset, j, k, i, z, countvar, locationnum As Integer, locationname As String

            ' Every scene control is hidden first so that controls left over from a scene with
            ' more loads do not stay on screen. The empty Catch skips any entry that cannot be
            ' set.
            For z = 0 To arrSceneControl.Length - 1
                Try
                    arrSceneControl(z).Visible = False
                Catch
                End Try
            Next
            sceneForm.devlb.Items.Clear()
            sceneForm.eventslb.Items.Clear()
            sceneForm.inputslb.Items.Clear()

            ' The lists and controls are cleared before this check, so a CurrentScene past the end
            ' of SceneList leaves the form empty instead of raising an error.
            If gulfstreamcl.SceneList.Count < (CurrentScene + 1) Then
                Exit Sub
            End If
            ' Load j is always drawn with scene control j, so arrSceneControl must have at least
            ' as many entries as the scene has loads. Null loads and loads on inactive devices are
            ' skipped and use no layout slot.
            For j = 0 To gulfstreamcl.SceneList(CurrentScene).loads.Count - 1 'sort
                If gulfstreamcl.SceneList(CurrentScene).loads(j) IsNot Nothing Then
                    deviceID = gulfstreamcl.SceneList(CurrentScene).loads(j).DeviceID
                    If gulfstreamcl.DeviceList(deviceID).Active Then
                        arrSceneControl(j).Parent = sceneForm.controlPnl
                        arrSceneControl(j).devNameLbl.Text = gulfstreamcl.DeviceList(deviceID).Name
                        ' Controls are laid out left to right and wrap by panel width. Example: a
                        ' 600 wide panel and a 190 wide control give 3 per row, so the 5th shown
                        ' control (countvar 4) goes to column 1, row 1, at (190, Height). A panel
                        ' narrower than one control still takes one per row.
                        HorizontalThreshold = Math.Max(1, sceneForm.controlPnl.Width \ arrSceneControl(j).Width)
                        columnOffset = (countvar Mod HorizontalThreshold) * arrSceneControl(j).Width
                        ' countvar counts only the controls shown so far, so the grid packs them
                        ' without gaps left by skipped loads.
                        rowOffset = Math.Floor(countvar / HorizontalThreshold)
                        rowOffset = rowOffset * arrSceneControl(j).Height
                        arrSceneControl(j).Location = New Point(columnOffset, rowOffset)
                        arrSceneControl(j).Visible = True
                        arrSceneControl(j).SceneNum = CurrentScene
                        arrSceneControl(j).SceneLoadID = j
                        'Load Location
                        floorID = gulfstreamcl.DeviceList(deviceID).FloorID
                        ' A FloorID or RoomID of -1 means none, and that part is left out.
                        ' Example: floor "Main", room "Kitchen" and device "Lamp" give
                        ' "Main-Kitchen-Lamp"; with no floor, "Kitchen-Lamp".
                        locationnum = gulfstreamcl.DeviceList(deviceID).RoomID
                        locationname = ""

                        If floorID <> -1 Then
                            locationname = gulfstreamcl.FloorList(floorID).Name & "-"
                        End If
                        If locationnum <> -1 Then
                            locationname = locationname & gulfstreamcl.RoomList(locationnum).Name & "-"
                        End If
                        arrSceneControl(j).devNameLbl.Text = locationname & gulfstreamcl.DeviceList(deviceID).Name


                        ' Dimmers get a 0 to 100 slider, so Level must lie in that range for the
                        ' Value assignment to be accepted.
                        If gulfstreamcl.DeviceList(deviceID).Dimmer Then

                            arrSceneControl(j).presetBar.Maximum = 100
                            arrSceneControl(j).presetBar.Value = gulfstreamcl.SceneList(CurrentScene).loads(j).Level
                            arrSceneControl(j).presetLbl.Text = gulfstreamcl.SceneList(CurrentScene).loads(j).Level & "%"
                            ' Level times 2.55 scales a percentage onto the 0 to 255 colour range.
                            ' The background runs from black to yellow and the text from magenta
                            ' to black; at 40% the background is roughly (102,102,0) and the text
                            ' roughly (153,0,153).
                            arrSceneControl(j).presetLbl.BackColor = Color.FromArgb(gulfstreamcl.SceneList(CurrentScene).loads(j).Level * 2.55, gulfstreamcl.SceneList(CurrentScene).loads(j).Level * 2.55, 0)
                            arrSceneControl(j).presetLbl.ForeColor = Color.FromArgb(255 - gulfstreamcl.SceneList(CurrentScene).loads(j).Level * 2.55, 0, 255 - gulfstreamcl.SceneList(CurrentScene).loads(j).Level * 2.55)

                            arrSceneControl(j).FadeRateBox.Enabled = True
                        Else
                            ' A non-dimmer is on or off, so its slider has only the positions 0
                            ' and 1.
                            arrSceneControl(j).presetBar.Maximum = 1
                            If gulfstreamcl.SceneList(CurrentScene).loads(j).Level = 0 Then
                                arrSceneControl(j).presetBar.Value = gulfstreamcl.SceneList(CurrentScene).loads(j).Level
                            Else
                                arrSceneControl(j).presetBar.Value = 1
                                ' Any nonzero level on an on/off load is rewritten to 100 in the
                                ' scene data itself, not just in the display, so the label below
                                ' shows 100%.
                                gulfstreamcl.SceneList(CurrentScene).loads(j).Level = 100
                            End If

                            arrSceneControl(j).presetLbl.Text = gulfstreamcl.SceneList(CurrentScene).loads(j).Level & "%"
                            arrSceneControl(j).presetLbl.BackColor = Color.FromArgb(gulfstreamcl.SceneList(CurrentScene).loads(j).Level * 2.55, gulfstreamcl.SceneList(CurrentScene).loads(j).Level * 2.55, 0)
                            arrSceneControl(j).presetLbl.ForeColor = Color.FromArgb(255 - gulfstreamcl.SceneList(CurrentScene).loads(j).Level * 2.55, 0, 255 - gulfstreamcl.SceneList(CurrentScene).loads(j).Level * 2.55)

                            arrSceneControl(j).FadeRateBox.Enabled = False
                            ' Fade does not apply to on/off loads, so the box is fixed on its
                            ' first entry.
                            arrSceneControl(j).FadeRateBox.SelectedIndex = 0
                        End If
                        arrSceneControl(j).LoadRates()
                        ' After LoadRates runs, each list entry's text is parsed as a Double and
                        ' compared with the stored fade rate; the first equal entry is selected.
                        ' With no match the previous selection stays.
                        For k = 0 To arrSceneControl(j).FadeRateBox.Items.Count - 1
                            If CDbl(arrSceneControl(j).FadeRateBox.Items(k).ToString) = gulfstreamcl.SceneList(CurrentScene).loads(j).FadeRate Then
                                arrSceneControl(j).FadeRateBox.SelectedIndex = k
                                Exit For
                            End If
                        Next
                        ' The delay box is matched against the load's Delay the same way.
                        For k = 0 To arrSceneControl(j).DelayRateBox.Items.Count - 1
                            If CDbl(arrSceneControl(j).DelayRateBox.Items(k).ToString) = gulfstreamcl.SceneList(CurrentScene).loads(j).Delay Then
                                arrSceneControl(j).DelayRateBox.SelectedIndex = k
                                Exit For
                            End If
                        Next

                        ' Scene index 1 is shown read-only: slider, fade and delay are all
                        ' disabled. For other scenes fade is enabled again only for dimmers,
                        ' keeping on/off loads locked.
                        If CurrentScene = 1 Then
                            arrSceneControl(j).presetBar.Enabled = False
                            arrSceneControl(j).FadeRateBox.Enabled = False
                            arrSceneControl(j).DelayRateBox.Enabled = False
                        Else
                            arrSceneControl(j).presetBar.Enabled = True
                            arrSceneControl(j).DelayRateBox.Enabled = True
                            If gulfstreamcl.DeviceList(deviceID).Dimmer Then
                                arrSceneControl(j).FadeRateBox.Enabled = True
                            End If

                        End If
                        ' Devices with KeypadEmulation are shown but their whole control is
                        ' disabled, whatever the scene.
                        If gulfstreamcl.DeviceList(deviceID).KeypadEmulation Then
                            arrSceneControl(j).Enabled = False
                        Else
                            arrSceneControl(j).Enabled = True
                        End If
                        countvar += 1
                    End If
                End If
            Next
            sceneForm.devlb.ViewSettingsList.ImageSize = Size.Empty 'switched image size empty
            For j = 0 To gulfstreamcl.DeviceList.Count - 1
                If gulfstreamcl.DeviceList(j) IsNot Nothing Then
                    For i = 0 To gulfstreamcl.DeviceList(j).buttonList.Count - 1
                        ' A button is listed when its tap is not a load and its RemoteID equals
                        ' this scene's ID. The label uses the 1-based button number k, for example
                        ' "Hall - Button 3" for i = 2.
                        If gulfstreamcl.DeviceList(j).buttonList(i).tap.Load = False Then
                            If (gulfstreamcl.DeviceList(j).buttonList(i).tap.RemoteID) = gulfstreamcl.SceneList(CurrentScene).ID Then
                                k = i + 1
                                countvar = j + 1
                                sceneForm.devlb.Items.Add(gulfstreamcl.DeviceList(j).Name & k)
                                ' The Tag joins the button index padded to 2 digits with the
                                ' device index padded to 3, so other code can recover both
                                ' positions from one string.
                                sceneForm.devlb.Items((sceneForm.devlb.Items.Count - 1)).Tag = AddZeroes(i, 2) & AddZeroes(j, 3)
                                sceneForm.devlb.Items((sceneForm.devlb.Items.Count - 1)).Value = gulfstreamcl.DeviceList(j).Name & " - Button " & k.ToString
                            End If
                        End If
                    Next i
                End If
            Next j
            sceneForm.eventslb.ViewSettingsList.ImageSize = Size.Empty 'switched image size empty
            For j = 0 To gulfstreamcl.DeviceList.Count - 1
                If gulfstreamcl.DeviceList(j) IsNot Nothing Then
                    For i = 0 To gulfstreamcl.DeviceList(j).eventlist.Count - 1
                        ' Only active events whose SceneID matches the current scene are listed,
                        ' each labelled with the event and device names.
                        If gulfstreamcl.DeviceList(j).eventlist(i).SceneID = gulfstreamcl.SceneList(CurrentScene).ID And gulfstreamcl.DeviceList(j).eventlist(i).Active = True Then
                            k = i + 1
                            sceneForm.eventslb.Items.Add(gulfstreamcl.DeviceList(j).eventlist(i).Name)
                            sceneForm.eventslb.Items((sceneForm.eventslb.Items.Count - 1)).Tag = AddZeroes(i, 2) & AddZeroes(j, 3)
                            sceneForm.eventslb.Items((sceneForm.eventslb.Items.Count - 1)).Value = gulfstreamcl.DeviceList(j).eventlist(i).Name & " - " & gulfstreamcl.DeviceList(j).Name
                        End If
                    Next i
                End If
            Next j
            ' The events list and its group box are enabled only when at least one event was
            ' found.
            If sceneForm.eventslb.Items.Count > 0 Then
                sceneForm.eventslb.Enabled = True
                sceneForm.eventsGB.Enabled = True
            Else
                sceneForm.eventslb.Enabled = False
                sceneForm.eventsGB.Enabled = False
            End If

            sceneForm.inputslb.ViewSettingsList.ImageSize = Size.Empty 'switched image size empty
            ' Toolbar tool 5 is shown only when RemoraExists reports true; tool 7 is hidden in
            ' both cases.
            If RemoraExists() Then 'check for inputs on the remora
                sceneForm.UltraToolbarsManager1.Toolbars(0).Tools(5).SharedProps.Visible = True
                sceneForm.UltraToolbarsManager1.Toolbars(0).Tools(7).SharedProps.Visible = False
            Else
                sceneForm.UltraToolbarsManager1.Toolbars(0).Tools(5).SharedProps.Visible = False
                sceneForm.UltraToolbarsManager1.Toolbars(0).Tools(7).SharedProps.Visible = False
            End If
            ' The name "@$PS" is treated as unnamed, and the box shows "Scene" followed by the
            ' scene ID instead.
            If gulfstreamcl.SceneList(CurrentScene).Name <> "@$PS" Then
                sceneForm.nameBox.Text = gulfstreamcl.SceneList(CurrentScene).Name
            Else
                sceneForm.nameBox.Text = "Scene " & gulfstreamcl.SceneList(CurrentScene).ID
            End If

            sceneForm.idBox.Text = gulfstreamcl.SceneList(CurrentScene).ID
            If CurrentScene = 2 Then 'lock the vacation scene because it CAN'T be programmed unless there's a third party device on the network
                If RemoraExists() Then
                    sceneForm.Enabled = True
                Else
                    sceneForm.Enabled = False
                    MsgBox("A third party bridge must be present in the network to program the Vacation Scene")
                End If
            Else
                sceneForm.Enabled = True
            End If
        End If
    End Sub

#Region "Trees"

#Region "Generate Trees"
    ''' <summary>
    ''' Builds locked calendar notes for every day of the current year from the device's
    ''' location.arrSunriseTable. Row i holds month i, column 1 sunrise and column 2 sunset, both in
    ''' minutes after midnight. Each day's time moves in a straight line from this month's value
    ''' toward next month's, plus 60 minutes while daylight saving is on.
    ''' </summary>
    Public Sub AddRiseSetToCAl(ByVal deviceid As Integer)
        ' Loop Variables
        Dim i, j, k As Integer
        'Temp holders
        Dim dateHolder As Date
        Dim tempHolder As Double
        Dim cal As Infragistics.Win.UltraWinSchedule.Note
        Dim DaysInMonth As Integer
        '* Which day is sunrise/set ___ad/pd on?
        Dim Dow As Date
        '* Rise Set
        Dim RiseMonthBeginMin, RiseMonthEndMin As Integer
        Dim SetMonthBeginMin, SetMonthEndMin As Integer
        'Minute Change
        Dim RiseChangeInMin As Integer
        Dim SetChangeInMin As Integer
        'Hour and Minutes
        Dim RiseHour, SetHour As Integer
        'Stringform of Date
        Dim strCalDate As Date
        'Enhanced DLS
        Dim DLSSundayOccurrence As Integer
        Dim DLSON As Boolean
        Try

            ' Existing notes are cleared first, so calling this again replaces the calendar
            ' instead of adding a second set.
            remoraForm.UltraCalendarInfo1.Notes.Clear()
            '* We will build the calendar one month at a time.
            For i = 1 To 12
                'These are static numbers which wouldn't change except for leap years.
                Select Case i
                    Case 1
                        DaysInMonth = 31
                        dateHolder = New Date(DateTime.Now.Year, 1, 1)
                        tempHolder = dateHolder.ToOADate
                    Case 2
                        ' February uses DaysInMonth so leap years get 29 days. Each case yields
                        ' the first of month i in the current year as an OLE date.
                        DaysInMonth = DateTime.DaysInMonth(DateTime.Now.Year, 2)
                        dateHolder = New Date(DateTime.Now.Year, 2, 1)
                        tempHolder = dateHolder.ToOADate
                    Case 3
                        DaysInMonth = 31
                        dateHolder = New Date(DateTime.Now.Year, 3, 1)
                        tempHolder = dateHolder.ToOADate
                    Case 4
                        DaysInMonth = 30
                        dateHolder = New Date(DateTime.Now.Year, 4, 1)
                        tempHolder = dateHolder.ToOADate
                    Case 5
                        DaysInMonth = 31
                        dateHolder = New Date(DateTime.Now.Year, 5, 1)
                        tempHolder = dateHolder.ToOADate
                    Case 6
                        DaysInMonth = 30
                        dateHolder = New Date(DateTime.Now.Year, 6, 1)
                        tempHolder = dateHolder.ToOADate
                    Case 7
                        DaysInMonth = 31
                        dateHolder = New Date(DateTime.Now.Year, 7, 1)
                        tempHolder = dateHolder.ToOADate
                    Case 8
                        DaysInMonth = 31
                        dateHolder = New Date(DateTime.Now.Year, 8, 1)
                        tempHolder = dateHolder.ToOADate
                    Case 9
                        DaysInMonth = 30
                        dateHolder = New Date(DateTime.Now.Year, 9, 1)
                        tempHolder = dateHolder.ToOADate
                    Case 10
                        DaysInMonth = 31
                        dateHolder = New Date(DateTime.Now.Year, 10, 1)
                        tempHolder = dateHolder.ToOADate
                    Case 11
                        DaysInMonth = 30
                        dateHolder = New Date(DateTime.Now.Year, 11, 1)
                        tempHolder = dateHolder.ToOADate
                    Case 12
                        DaysInMonth = 31
                        dateHolder = New Date(DateTime.Now.Year, 12, 1)
                        tempHolder = dateHolder.ToOADate
                End Select
                '* WildCard Moved here for organization
                If gulfstreamcl.DeviceList(deviceid).location.UseDLSavings Then
                    ' With daylight saving enabled, a month strictly after the begin month and up
                    ' to the end month starts with DLSON set. Example: begin 3 and end 11 give
                    ' months 4 through 11 starting in saving time, while month 3 switches on
                    ' partway through below.
                    If (i > gulfstreamcl.DeviceList(deviceid).DLSavingsBeginMonth) And (i <= gulfstreamcl.DeviceList(deviceid).DLSavingsEndMonth) Then
                        DLSON = True
                    End If
                Else
                    DLSON = False
                End If
                ' sets which sunrise/set to use (first or last of 4 of month)
                RiseMonthBeginMin = gulfstreamcl.DeviceList(deviceid).location.arrSunriseTable(i, 1)
                ' December has no next row, so it interpolates toward January's row 1.
                If i < 12 Then
                    RiseMonthEndMin = gulfstreamcl.DeviceList(deviceid).location.arrSunriseTable(i + 1, 1)
                Else
                    RiseMonthEndMin = gulfstreamcl.DeviceList(deviceid).location.arrSunriseTable(1, 1)
                End If
                ' this is the total amount of minute change per month for sunrise
                RiseChangeInMin = RiseMonthEndMin - RiseMonthBeginMin
                ' same above for sunset
                SetMonthBeginMin = gulfstreamcl.DeviceList(deviceid).location.arrSunriseTable(i, 2)
                If i < 12 Then
                    RiseMonthEndMin = gulfstreamcl.DeviceList(deviceid).location.arrSunriseTable(i + 1, 2)
                Else
                    RiseMonthEndMin = gulfstreamcl.DeviceList(deviceid).location.arrSunriseTable(1, 2)
                End If
                ' The sunset change is the next month's sunset column, read into RiseMonthEndMin
                ' above, minus this month's sunset.
                SetChangeInMin = RiseMonthEndMin - SetMonthBeginMin
                ' set a double to the current date selected.
                '* Populate one month of information
                strCalDate = DateTime.FromOADate(tempHolder)  ' Set variable
                ' repeat below for each day in month j = day
                For j = 1 To DaysInMonth
                    'Set daily change
                    RiseHour = gulfstreamcl.DeviceList(deviceid).location.arrSunriseTable(i, 1)
                    SetHour = gulfstreamcl.DeviceList(deviceid).location.arrSunriseTable(i, 2)

                    ' Dow is the calendar day being built, used to test whether it is the
                    ' switching Sunday.
                    Dow = strCalDate.AddDays(j - 1)
                    '* Change based on Enhanced Daylight Savings Time
                    If DLSON = True Then
                        'To Bring back into sync with the TDU hack for Jetstream
                        DLSSundayOccurrence = gulfstreamcl.DeviceList(deviceid).DLSavingsEndSunday
                        ' A configured occurrence of 0 turns the end-of-saving switch off, and
                        ' DLSON is cleared.
                        If DLSSundayOccurrence = 0 Then
                            DLSON = False
                        Else
                            ' In the end month, on the day that IsNthOfMonth matches for the
                            ' configured occurrence, saving ends and that day and the rest of the
                            ' month get no added hour. Earlier days get the hour.
                            If (strCalDate.Month = gulfstreamcl.DeviceList(deviceid).DLSavingsEndMonth) And (IsNthOfMonth(DLSSundayOccurrence, 0, Dow.Month, Dow.Year, Dow)) Then
                                DLSON = False
                            Else
                                RiseHour = RiseHour + 60
                                SetHour = SetHour + 60
                            End If
                        End If
                    Else
                        '* If time is between set start and set end, COMM will handle that.
                        '* Turn DLS on here if needed
                        If gulfstreamcl.DeviceList(deviceid).location.UseDLSavings Then
                            'To Bring back into sync with the TDU hack for Jetstream
                            DLSSundayOccurrence = gulfstreamcl.DeviceList(deviceid).DLSavingsBeginSunday
                            ' A begin occurrence of 0 means saving never starts partway through a
                            ' month.
                            If DLSSundayOccurrence = 0 Then
                                DLSON = False
                            Else
                                ' In the begin month, on the matching day, the hour is added and
                                ' DLSON stays set, so every later day in the month also gets the
                                ' hour.
                                If (strCalDate.Month = gulfstreamcl.DeviceList(deviceid).DLSavingsBeginMonth) And (IsNthOfMonth(DLSSundayOccurrence, 0, Dow.Month, Dow.Year, Dow)) Then
                                    RiseHour = RiseHour + 60
                                    SetHour = SetHour + 60
                                    DLSON = True
                                End If
                            End If
                        Else
                            DLSON = False
                        End If
                    End If
                    ' Day 1 uses the plain table value with no drift.
                    If j = 1 Then
                        ' Sunrise is always labelled "am" with the 24-hour hour as is.
                        cal = remoraForm.UltraCalendarInfo1.Notes.Add(strCalDate.AddMinutes(RiseHour), "Sunrise " & strCalDate.AddMinutes(RiseHour).Hour.ToString & ":" & AddZeroes(strCalDate.AddMinutes(RiseHour).Minute, 2) & " am")
                        cal.Locked = True
                        cal = remoraForm.UltraCalendarInfo1.Notes.Add(strCalDate.AddMinutes(SetHour), "Sunset " & (strCalDate.AddMinutes(SetHour).Hour - 12).ToString & ":" & AddZeroes(strCalDate.AddMinutes(SetHour).Minute, 2) & " pm")
                        cal.Locked = True
                    Else
                        ' The drift is (change × day) \ DaysInMonth, truncated toward zero.
                        ' Example: sunrise 420 (7:00) in March and 390 in April gives -30; on day
                        ' 16, -480 \ 31 = -15, so 405, shown as "Sunrise 6:45 am" before any DLS
                        ' hour.
                        cal = remoraForm.UltraCalendarInfo1.Notes.Add(strCalDate.AddDays(j - 1).AddMinutes(RiseHour + ((RiseChangeInMin * j) \ DaysInMonth)), "Sunrise " & strCalDate.AddDays(j - 1).AddMinutes(RiseHour + ((RiseChangeInMin * j) \ DaysInMonth)).Hour.ToString & ":" & AddZeroes(strCalDate.AddDays(j - 1).AddMinutes(RiseHour + ((RiseChangeInMin * j) \ DaysInMonth)).Minute, 2) & " am")
                        cal.Locked = True
                        ' Sunset labels take 12 from the 24-hour hour, so 1145 minutes (19:05)
                        ' shows "Sunset 7:05 pm".
                        cal = remoraForm.UltraCalendarInfo1.Notes.Add(strCalDate.AddDays(j - 1).AddMinutes(SetHour + ((SetChangeInMin * j) \ DaysInMonth)), "Sunset " & (strCalDate.AddDays(j - 1).AddMinutes(SetHour + ((SetChangeInMin * j) \ DaysInMonth)).Hour - 12).ToString & ":" & AddZeroes(strCalDate.AddDays(j - 1).AddMinutes(SetHour + ((SetChangeInMin * j) \ DaysInMonth)).Minute, 2) & " pm")
                        cal.Locked = True
                    End If
                Next j


            Next i


        Catch ex As Exception
            ' Any failure ends the build with the notes made so far left in place; the message
            ' appears only in DebugMode.
            If DebugMode Then MsgBox("An error occurred while attempting addrisesettocal: " & ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try


    End Sub


#Region "Device Tree"


    ''' <summary>
    ''' The tree is built by whatever DevTreeRef points at, called with no arguments, and only once
    ''' mainForm exists.
    ''' </summary>
    Public Sub GenerateDevTree()
        If mainForm IsNot Nothing Then
            DevTreeRef.DynamicInvoke()
        End If
    End Sub


#End Region

#Region "Scene Tree"
    ''' <summary>
    ''' Same as GenerateDevTree, but through SceneTreeRef.
    ''' </summary>
    Public Sub GenerateSceneTree()
        If mainForm IsNot Nothing Then
            SceneTreeRef.DynamicInvoke()
        End If
    End Sub
#End Region

#End Region

#End Region

#Region "Ports"
    ''' <summary>
    ''' Rebuilds the Ports menu from the serial ports currently present, so ports that were removed
    ''' disappear and new ones appear.
    ''' </summary>
    Public Sub GetPorts()
        Dim i, PortCount As Integer
        Dim portNames() As String

        portNames = SerialPort.GetPortNames()

        ' remove all ports from the menu
        mainForm.PortsToolStripMenuItem.DropDownItems.Clear()

        For i = 0 To portNames.Length - 1
            PortCount = mainForm.PortsToolStripMenuItem.DropDownItems.Count
            ' Every entry is wired to PortToolMenu_Click and shows the port name, which that
            ' handler later uses as the port to open.
            Dim toolItem As ToolStripMenuItem = CType(mainForm.PortsToolStripMenuItem.DropDownItems.Add(portNames(i), Nothing, AddressOf PortToolMenu_Click), ToolStripMenuItem)
            ' Only the port that gulfstreamcl both reports and is connected on is marked green and
            ' checked.
            If gulfstreamcl.GetPortName = portNames(i) And gulfstreamcl.Connected Then
                toolItem.ForeColor = Color.Green
                toolItem.Checked = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Switching ports starts a new session: the UI and all project data are reset before the new
    ''' port is opened.
    ''' </summary>
    Private Sub PortToolMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim portToolItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim i As Integer
        ' if we're connected and clicking on the same port, ignore it
        If gulfstreamcl.Connected And gulfstreamcl.GetPortName = portToolItem.Text Then Exit Sub

        ' Form state is reset before the data lists are cleared, so nothing on screen still refers
        ' to removed devices.
        mainForm.SetText("Not Connected", False)
        mainForm.DisconnectToolStripMenuItem.Text = "Disconnect"
        CurrentForm = Nothing
        CurrentFileName = ""
        ReplaceMode = False
        condomode = False
        mainForm.ClearPanel()
        mainForm.SendFileToolStripMenuItem.Enabled = False
        ' Devices, floors, rooms and scenes are emptied; initScenes then runs on the empty scene
        ' list, and the error report array keeps its length with every entry reset.
        gulfstreamcl.DeviceList.Clear()
        gulfstreamcl.prjSettObj.numDevices = 0
        gulfstreamcl.FloorList.Clear()
        gulfstreamcl.RoomList.Clear()
        gulfstreamcl.SceneList.Clear()
        gulfstreamcl.initScenes()
        Array.Clear(arrErrorReport, 0, arrErrorReport.Length)

        ' The trees are redrawn after the clear so they show the empty project.
        GenerateDevTree()
        GenerateSceneTree()

        ' The old port is closed and the network state reset before the new port name is stored
        ' and SystemConnect runs.
        gulfstreamcl.ClosePort()
        gulfstreamcl.netSettObj.PANID = ""
        gulfstreamcl.Connected = False
        gulfstreamcl.netSettObj.JoinedNetwork = False

        ' All other entries are unchecked and set to black; the clicked entry's own look is left
        ' unchanged here.
        For i = 0 To mainForm.PortsToolStripMenuItem.DropDownItems.Count - 1
            Dim toolItem As ToolStripMenuItem = CType(mainForm.PortsToolStripMenuItem.DropDownItems(i), ToolStripMenuItem)
            If Not toolItem.Text = portToolItem.Text Then
                toolItem.Checked = False
                toolItem.ForeColor = Color.Black
            End If
        Next

        gulfstreamcl.prjSettObj.Port = portToolItem.Text

        Call gulfstreamcl.SystemConnect()
        mainForm.ShowConnection()

        ' Assigning a new worker to WaitBackgroundWorker, which the Handles clauses below depend
        ' on, hooks its events before RunWorkerAsync starts it.
        WaitBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        WaitBackgroundWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Waits 200 ms off the UI thread so the connection can settle without freezing the form.
    ''' </summary>
    Private Sub WaitBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles WaitBackgroundWorker.DoWork
        Thread.Sleep(200)
    End Sub

    ''' <summary>
    ''' Devices are refreshed only when the connection succeeded, a PAN ID was obtained and ReportIn
    ''' is not set; otherwise the session stays empty.
    ''' </summary>
    Private Sub WaitBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles WaitBackgroundWorker.RunWorkerCompleted
        If gulfstreamcl.Connected And Not gulfstreamcl.netSettObj.PANID = "" And Not ReportIn Then
            RefreshDevices()
        End If
    End Sub

#End Region

End Module
