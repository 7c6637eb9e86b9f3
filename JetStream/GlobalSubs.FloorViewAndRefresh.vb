' Lays out one floor's device controls in the main panel and runs a network refresh that clears
' the project data, announces on the network, broadcasts and then polls each device. showFloor
' reuses prebuilt controls from arrDeviceControl for relays, dimmers and bi-color LEDs, creates a
' new KeypadCtrl for keypad-style devices, and places both kinds in one shared grid.
' RefreshDevices resets state through refreshData, starts RefreshSetupBGWorker and enables
' timerDone. The worker's completion sets setupworkerdone, which the 100 ms tick waits for before
' it broadcasts, counts ticks, and then either stops or starts ReportInBGWorker. The module-level
' flags ReportIn, countdown, intDone, refreshonly and RouteError carry this sequence between the
' handlers.
Imports System.Threading
Imports System.xml
Imports System.ComponentModel
Imports System.IO.Ports
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports JetStream_Lib
Imports Com_Lib


Partial Module GlobalSubs


    ''' <summary>
    ''' Rebuilds the panel for floor id. The outer Try swallows every error, so an exception partway
    ''' through leaves the panel partly filled with no message.
    ''' </summary>
    Public Sub showFloor(ByVal id As Integer)
        Dim column As Integer
        Dim row As Integer
        Dim control_width As Integer
        Dim control_height As Integer
        Dim i As Integer
        Dim c As Integer


        DisplayMode = DisplayModes.Single
        Try
            ' Errors while clearing the old panel are ignored so that node selection and layout
            ' still run.
            Try
                DisposeKeypadPanels()
                mainForm.PnlFrm.Controls.Clear()
                If CurrentForm Is Nothing = False Then
                    CurrentForm.Dispose()
                    CurrentForm = Nothing
                End If
            Catch ex As Exception

            End Try
            ' The tree must hold a node with this key. Otherwise ActiveNode is Nothing, the next
            ' line throws, and the outer Catch ends the method before any control is placed.
            CurrentNode = mainForm.DeviceTree.GetNodeByKey("FLOOR" & AddZeroes(id, 2))
            mainForm.DeviceTree.ActiveNode = CurrentNode
            mainForm.DeviceTree.ActiveNode.Selected = True


            ' When displaymultipledevices is False, the panel is left empty after the clear above.
            If displaymultipledevices = True Then
                ' The device index i is also used to index arrDeviceControl and is stored in each
                ' control's Tag, so arrDeviceControl must be at least as long as DeviceList and
                ' parallel to it.
                For i = 0 To gulfstreamcl.DeviceList.Count - 1
                    If gulfstreamcl.DeviceList(i) Is Nothing = False Then
                        If gulfstreamcl.DeviceList(i).FloorID = id Then
                            If gulfstreamcl.DeviceList(i).Type = DeviceTypes.Relay Or gulfstreamcl.DeviceList(i).Type = DeviceTypes.Dimmer Or gulfstreamcl.DeviceList(i).Type = DeviceTypes.BiColorLED Then
                                ' A relay, dimmer or LED with KeypadEmulation set falls to the
                                ' Else branch and is shown as a keypad instead.
                                If Not gulfstreamcl.DeviceList(i).KeypadEmulation Then

                                    arrDeviceControl(i).Parent = mainForm.PnlFrm
                                    arrDeviceControl(i).Visible = True
                                    arrDeviceControl(i).Tag = i
                                    Dim label As String
                                    label = ""
                                    ' A FloorID or RoomID of -1 means unassigned and adds nothing.
                                    ' Otherwise the ID indexes FloorList or RoomList directly. For
                                    ' example, floor "Ground", room "Hall" and device "Lamp" give
                                    ' "Ground-Hall-Lamp".
                                    If gulfstreamcl.DeviceList(i).FloorID <> -1 Then
                                        label = label & gulfstreamcl.FloorList(gulfstreamcl.DeviceList(i).FloorID).Name & "-"
                                    End If
                                    If gulfstreamcl.DeviceList(i).RoomID <> -1 Then
                                        label = label & gulfstreamcl.RoomList(gulfstreamcl.DeviceList(i).RoomID).Name & "-"
                                    End If
                                    arrDeviceControl(i).devNameLbl.Text = label & gulfstreamcl.DeviceList(i).Name
                                    arrDeviceControl(i).dimmerCB.Checked = gulfstreamcl.DeviceList(i).Dimmer
                                    arrDeviceControl(i).softoncb.Checked = gulfstreamcl.DeviceList(i).SoftOn
                                    arrDeviceControl(i).SoftOffcb.Checked = gulfstreamcl.DeviceList(i).SoftOff

                                    arrDeviceControl(i).presetBar.Value = gulfstreamcl.DeviceList(i).PresetLevel
                                    arrDeviceControl(i).presetLbl.Text = gulfstreamcl.DeviceList(i).PresetLevel & "%"
                                    ' PresetLevel 0–100 is scaled by 2.55 to a 0–255 channel. For
                                    ' example, 40 gives a background of (102,102,0) and text of
                                    ' (153,0,153). A level above 100 pushes a channel past 255,
                                    ' FromArgb throws, and the outer Catch stops the layout.
                                    arrDeviceControl(i).presetLbl.BackColor = System.Drawing.Color.FromArgb(gulfstreamcl.DeviceList(i).PresetLevel * 2.55, gulfstreamcl.DeviceList(i).PresetLevel * 2.55, 0)
                                    arrDeviceControl(i).presetLbl.ForeColor = System.Drawing.Color.FromArgb(255 - gulfstreamcl.DeviceList(i).PresetLevel * 2.55, 0, 255 - gulfstreamcl.DeviceList(i).PresetLevel * 2.55)

                                    ' Gives the number of controls that fit in one row. It is kept
                                    ' at least 1 so the Mod and the division below never divide by
                                    ' zero when the panel is narrower than a control.
                                    HorizontalThreshold = Math.Max(1, mainForm.PnlFrm.Width \ arrDeviceControl(i).Width)

                                    ' The running column counter becomes a grid cell. For example,
                                    ' with a 700-wide panel and 200-wide controls the threshold is
                                    ' 3, so column 4 lands at x = (4 Mod 3)·200 = 200 in row
                                    ' Floor(4/3) = 1. column is shared by every device type on
                                    ' this floor.
                                    control_width = (column Mod (HorizontalThreshold)) * arrDeviceControl(i).Width
                                    row = Math.Floor(column / HorizontalThreshold)
                                    control_height = row * arrDeviceControl(i).Height
                                    arrDeviceControl(i).Location = New Point(control_width, control_height)
                                    column += 1
                                    ' A dimmer enables its rate, soft-on/off and preset editors.
                                    ' Each soft-rate box then follows its own checkbox.
                                    If arrDeviceControl(i).dimmerCB.Checked = True Then

                                        arrDeviceControl(i).DimRateBox.Enabled = True
                                        arrDeviceControl(i).softoncb.Enabled = True
                                        arrDeviceControl(i).SoftOffcb.Enabled = True

                                        arrDeviceControl(i).presetBar.Enabled = True


                                        arrDeviceControl(i).presetBar.Value = gulfstreamcl.DeviceList(i).PresetLevel
                                        arrDeviceControl(i).presetLbl.Text = gulfstreamcl.DeviceList(i).PresetLevel & "%"
                                        arrDeviceControl(i).presetLbl.BackColor = System.Drawing.Color.FromArgb(gulfstreamcl.DeviceList(i).PresetLevel * 2.55, gulfstreamcl.DeviceList(i).PresetLevel * 2.55, 0)
                                        arrDeviceControl(i).presetLbl.ForeColor = System.Drawing.Color.FromArgb(255 - gulfstreamcl.DeviceList(i).PresetLevel * 2.55, 0, 255 - gulfstreamcl.DeviceList(i).PresetLevel * 2.55)
                                        If arrDeviceControl(i).softoncb.Checked = True Then
                                            arrDeviceControl(i).SoftRateOnBox.Enabled = True
                                        Else
                                            arrDeviceControl(i).SoftRateOnBox.Enabled = False
                                        End If
                                        If arrDeviceControl(i).SoftOffcb.Checked = True Then
                                            arrDeviceControl(i).SoftRateOffBox.Enabled = True
                                        Else
                                            arrDeviceControl(i).SoftRateOffBox.Enabled = False
                                        End If
                                    Else
                                        arrDeviceControl(i).DimRateBox.Enabled = False
                                        arrDeviceControl(i).softoncb.Enabled = False
                                        arrDeviceControl(i).SoftOffcb.Enabled = False
                                        arrDeviceControl(i).SoftRateOnBox.Enabled = False
                                        arrDeviceControl(i).SoftRateOffBox.Enabled = False
                                        arrDeviceControl(i).presetBar.Enabled = False
                                        arrDeviceControl(i).presetBar.Value = 100
                                        arrDeviceControl(i).presetLbl.Text = 100 & "%"
                                        arrDeviceControl(i).presetLbl.BackColor = System.Drawing.Color.FromArgb(255, 255, 0)
                                        arrDeviceControl(i).presetLbl.ForeColor = System.Drawing.Color.FromArgb(0, 0, 0)
                                    End If
                                    ' Selects the first item whose numeric text equals the stored
                                    ' DimRate. If none matches, SelectedIndex stays as it was. An
                                    ' item that isn't numeric makes CDbl throw, which ends the
                                    ' layout through the outer Catch.
                                    For c = 0 To arrDeviceControl(i).DimRateBox.Items.Count - 1
                                        If (CDbl(arrDeviceControl(i).DimRateBox.Items(c).ToString)) = gulfstreamcl.DeviceList(i).DimRate Then
                                            arrDeviceControl(i).DimRateBox.SelectedIndex = c
                                            Exit For
                                        End If
                                    Next
                                    For c = 0 To arrDeviceControl(i).SoftRateOnBox.Items.Count - 1
                                        If CDbl(arrDeviceControl(i).SoftRateOnBox.Items(c).ToString) = gulfstreamcl.DeviceList(i).SoftRateOn Then
                                            arrDeviceControl(i).SoftRateOnBox.SelectedIndex = c
                                            Exit For
                                        End If
                                    Next
                                    For c = 0 To arrDeviceControl(i).SoftRateOffBox.Items.Count - 1
                                        If CDbl(arrDeviceControl(i).SoftRateOffBox.Items(c).ToString) = gulfstreamcl.DeviceList(i).SoftRateOff Then
                                            arrDeviceControl(i).SoftRateOffBox.SelectedIndex = c
                                            Exit For
                                        End If
                                    Next
                                Else
                                    ' A new KeypadCtrl is created on every call for each such
                                    ' device. It is placed with its own width and height but
                                    ' advances the same column counter.
                                    Dim Keypad As New KeypadCtrl
                                    Keypad.Parent = mainForm.PnlFrm
                                    Keypad.Tag = i
                                    Dim label As String
                                    label = ""
                                    If gulfstreamcl.DeviceList(i).FloorID <> -1 Then
                                        label = label & gulfstreamcl.FloorList(gulfstreamcl.DeviceList(i).FloorID).Name & "-"
                                    End If
                                    If gulfstreamcl.DeviceList(i).RoomID <> -1 Then
                                        label = label & gulfstreamcl.RoomList(gulfstreamcl.DeviceList(i).RoomID).Name & "-"
                                    End If
                                    Keypad.devNameLbl.Text = label & gulfstreamcl.DeviceList(i).Name

                                    HorizontalThreshold = Math.Max(1, mainForm.PnlFrm.Width \ Keypad.Width)
                                    control_width = (column Mod (HorizontalThreshold)) * Keypad.Width
                                    row = Math.Floor(column / HorizontalThreshold)
                                    control_height = row * Keypad.Height
                                    Keypad.Location = New Point(control_width, control_height)
                                    column += 1
                                    mainForm.PnlFrm.Controls.Add(Keypad)
                                    ' The first button's tap.Load picks the mode: load mode hides
                                    ' the toggle group and fills the device combo, while scene
                                    ' mode shows the toggle group and fills the scene combo.
                                    ' buttonList must hold at least one entry.
                                    If gulfstreamcl.DeviceList(i).buttonList(0).tap.Load Then
                                        Keypad.loadRadio.Checked = True
                                        Keypad.toggleGB.Visible = False
                                        Keypad.FillDeviceCombo()
                                    Else
                                        Keypad.sceneRadio.Checked = True
                                        Keypad.toggleGB.Visible = True
                                        Keypad.FillSceneCombo()
                                    End If
                                End If
                            ElseIf gulfstreamcl.DeviceList(i).Type = DeviceTypes.Keypad_8 Or gulfstreamcl.DeviceList(i).Type = DeviceTypes.TouchScreen Then
                                Dim Keypad As New KeypadCtrl
                                Keypad.Parent = mainForm.PnlFrm
                                Keypad.Tag = i
                                Dim label As String
                                label = ""
                                If gulfstreamcl.DeviceList(i).FloorID <> -1 Then
                                    label = label & gulfstreamcl.FloorList(gulfstreamcl.DeviceList(i).FloorID).Name & "-"
                                End If
                                If gulfstreamcl.DeviceList(i).RoomID <> -1 Then
                                    label = label & gulfstreamcl.RoomList(gulfstreamcl.DeviceList(i).RoomID).Name & "-"
                                End If
                                Keypad.devNameLbl.Text = label & gulfstreamcl.DeviceList(i).Name

                                HorizontalThreshold = Math.Max(1, mainForm.PnlFrm.Width \ Keypad.Width)
                                control_width = (column Mod (HorizontalThreshold)) * Keypad.Width
                                row = Math.Floor(column / HorizontalThreshold)
                                control_height = row * Keypad.Height
                                Keypad.Location = New Point(control_width, control_height)
                                column += 1
                                mainForm.PnlFrm.Controls.Add(Keypad)
                                If gulfstreamcl.DeviceList(i).buttonList(0).tap.Load Then
                                    Keypad.loadRadio.Checked = True
                                    Keypad.toggleGB.Visible = False
                                Else
                                    Keypad.sceneRadio.Checked = True
                                    Keypad.toggleGB.Visible = True
                                End If
                            End If
                        End If
                    End If
                Next

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens a new EventFrm for the given event and device as a modal dialog. The call returns only
    ''' after the dialog closes.
    ''' </summary>
    Public Sub showevent(ByVal eventid As Integer, ByVal devid As String)

        eventForm = New EventFrm
        eventForm.eventid = eventid
        eventForm.deviceid = devid
        eventForm.ShowDialog()


    End Sub


    ''' <summary>
    ''' Returns the program to an empty project. The device, floor, room and scene lists are
    ''' emptied, the device count is set to 0, and the default scenes are rebuilt. The trees are
    ''' regenerated last so they reflect the emptied lists.
    ''' </summary>
    Public Sub refreshData()

        CurrentForm = Nothing
        CurrentFileName = ""
        ReplaceMode = False
        condomode = False
        ' mainForm may not exist yet when this runs, so the panel is cleared only if it does.
        If Not mainForm Is Nothing Then
            mainForm.ClearPanel()
        End If
        gulfstreamcl.DeviceList.Clear()
        gulfstreamcl.prjSettObj.numDevices = 0
        gulfstreamcl.FloorList.Clear()
        gulfstreamcl.RoomList.Clear()
        gulfstreamcl.SceneList.Clear()
        gulfstreamcl.initScenes()
        ' Resets every entry of arrErrorReport while keeping the array's length.
        Array.Clear(arrErrorReport, 0, arrErrorReport.Length)

        GenerateDevTree()
        GenerateSceneTree()

    End Sub
    

    ''' <summary>
    ''' Starts a full refresh only if no report-in or discovery is running and the link is
    ''' connected. If it is connected but busy, the call does nothing and shows no message.
    ''' </summary>
    Sub RefreshDevices()

        If Not ReportIn And Not DiscoveryMode And gulfstreamcl.Connected Then
            If Not gulfstreamcl.netSettObj.PANID = "" Then
                ' Wipes all project data first, so the device list starts empty for the report-in.
                refreshData()
                If mainForm IsNot Nothing Then
                    mainForm.SendFileToolStripMenuItem.Enabled = False
                End If
                ' These flags are reset before the worker and timer start so the first tick does
                ' not act on values left from an earlier refresh.
                setupworkerdone = False
                ReportIn = True
                RouteError = False
                ProgressForm = New ProgressFrm
                ProgressForm.Show()
                countdown = False
                intDone = 0
                pnlView = "ROOTVIEW"
                CurrentDevice = -1
                CurrentScene = -1
                timerDone.Interval = 100
                ' A new worker is assigned to the field on each refresh. Because the handlers use
                ' Handles, assigning the WithEvents field attaches DoWork and RunWorkerCompleted
                ' to the new instance.
                RefreshSetupBGWorker = New BackgroundWorker
                RefreshSetupBGWorker.RunWorkerAsync()
                ' The timer polls every 100 ms and acts only once setupworkerdone is set by the
                ' worker's completion.
                timerDone.Enabled = True

            Else
                MsgBox("Please join or create a network first.")
            End If
        ElseIf Not gulfstreamcl.Connected Then
            MsgBox("Not connected to a zigbee network")
        End If

    End Sub


    ''' <summary>
    ''' When joined, sends an announce and then holds the worker for 7 seconds before the tick
    ''' sequence can begin. When not joined, it finishes at once.
    ''' </summary>
    Private Sub RefreshSetupBGWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles RefreshSetupBGWorker.DoWork
        If gulfstreamcl.Connected And gulfstreamcl.netSettObj.JoinedNetwork Then
            gulfstreamcl.Announce(False)
            Thread.Sleep(7000)
        End If
    End Sub

    Private Sub RefreshSetupBGWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles RefreshSetupBGWorker.RunWorkerCompleted


        ' This flag is the only signal the timer uses to leave its waiting state.
        setupworkerdone = True
    End Sub

   

    ''' <summary>
    ''' Moves the refresh through its stages. The first tick after setup sends a Signal broadcast,
    ''' or stops the timer if ReportIn was cleared. Each later tick adds 1 to intDone. At 40 ticks
    ''' (about 4 s) and at 60 ticks it decides whether to finish or start polling devices.
    ''' </summary>
    Private Sub timerDone_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerDone.Tick
        If setupworkerdone = True And countdown = False Then
            countdown = True
            If ReportIn Then
                gulfstreamcl.SendBroadCast(ZigBeeMessageTypes.Signal)
            Else

                timerDone.Enabled = False

            End If
            ' Returns here so the tick that starts the countdown is not counted.
            Exit Sub
        ElseIf countdown = True Then
            intDone += 1
            Select Case intDone
                Case 40
                    ' With RouteError set, a RouteError broadcast is sent and counting continues
                    ' to the decision at 60 ticks.
                    If RouteError = True Then

                        gulfstreamcl.SendBroadCast(ZigBeeMessageTypes.RouteError)

                    ElseIf refreshonly = True Then
                        ' A refresh-only run ends here: report-in is cleared, the progress form
                        ' closes and the timer stops without any devices being polled.
                        refreshonly = False

                        ReportIn = False
                        intDone = 0
                        ProgressForm.Close()
                        timerDone.Enabled = False

                    Else

                        ' The timer is stopped before device polling starts, so the tick sequence
                        ' does not run alongside ReportInBGWorker.
                        timerDone.Enabled = False
                        intDone = 0
                        ReportInBGWorker = New BackgroundWorker
                        ReportInBGWorker.RunWorkerAsync()
                    End If
                Case 60
                    If refreshonly = True Then
                        refreshonly = False

                        ReportIn = False
                        intDone = 0
                        ProgressForm.Close()
                        timerDone.Enabled = False
                    Else

                        timerDone.Enabled = False
                        intDone = 0
                        ReportInBGWorker = New BackgroundWorker
                        ReportInBGWorker.RunWorkerAsync()
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Polls each non-null device in turn, asking for its LED/load and level data. It then waits up
    ''' to 5 s on reportinwaithandle, or less if the handle is signalled, so ten devices can take up
    ''' to about 50 s. Clearing ReportIn stops the loop before the next request.
    ''' </summary>
    Private Sub ReportInBGWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ReportInBGWorker.DoWork
        Dim msgstring As String
        Dim i As Integer

        For i = 0 To gulfstreamcl.DeviceList.Count - 1

            If gulfstreamcl.DeviceList(i) Is Nothing = False Then

                ' The progress text numbers devices from 1, so index 0 shows as "Receiving Device
                ' 1...".
                msgstring = "Receiving Device " & (i + 1).ToString & "..."
                ProgressForm.UpdateProgLabel(msgstring)
                If ReportIn = False Then Exit For
                gulfstreamcl.GetDevice(i, ZigBeeMessageTypes.SetLED_Load)
                gulfstreamcl.GetDevice(i, ZigBeeMessageTypes.SetLevel)
                reportinwaithandle.WaitOne(5000, False)

                ' Reaching the last index clears ReportIn. If that entry is Nothing,
                ' RunWorkerCompleted clears it instead.
                If i = gulfstreamcl.DeviceList.Count - 1 Then
                    ReportIn = False
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Clears ReportIn however the loop ended, which lets RefreshDevices start again.
    ''' </summary>
    Private Sub ReportInBGWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ReportInBGWorker.RunWorkerCompleted
        ReportIn = False

    End Sub

End Module
