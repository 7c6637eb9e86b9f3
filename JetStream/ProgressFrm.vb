''' <summary>
''' Drives and displays one long-running radio-network operation, picked on load from global mode
''' flags that are checked in a fixed order: energy scan, active scan, device replacement, condo
''' mode, discovery, report-in or firmware transfer. Load publishes thread-marshalling progress and
''' close delegates through GlobalData so other code can update or close the dialog from any thread,
''' and disables the main menu until FormClosing restores it. The two scan timers poll until their
''' shared flag turns False. They then chain energy results into an active scan, choose a channel,
''' build coordinator settings with a random PAN ID and hand off to NetworkNameFrm. Report-in and
''' transfer progress are mirrored from the main form's status bar, and a transfer first runs a
''' neighbor query on a background worker.
''' </summary>
Public Class ProgressFrm
    Delegate Sub ProgressUpdate(ByVal val As Integer)
    Delegate Sub ProgressTextUpdate(ByVal val As String)
    Delegate Sub ProgressLabelUpdate(ByVal val As String)
    Public Delegate Sub CloseMe()

    Public boolsentdevices As Boolean
    Public boolsendingdevices As Boolean
    Public boolsendingscene As Boolean
    Public boolsentscene As Boolean
    Public boolreset As Boolean
    Public boolsentrepeaters As Boolean
    Public boolsendingrepeaters As Boolean
    Public DevicesToSend As Integer
    Public RepeatersToSend As Integer
    Public tick As Integer
    Dim cougarreadtimeout As Integer
    Dim intCougarWait As Integer
    Dim intCougarWriteSequence As Integer
    Dim boolFWCougarFinished As Boolean
    Dim boolresend As Boolean
    Dim strLastSend As String
    ''' <summary>
    ''' When False, an active scan that finds no networks on its chosen channel closes without
    ''' opening NetworkNameFrm; the ScannedAll path opens it regardless of this flag.
    ''' </summary>
    Public boolcreatingnetwork As Boolean = True

    Private Sub ProgressFrm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        mainForm.MenuStrip1.Enabled = True
    End Sub

    Private Sub progressFrmClose()
        If Me.InvokeRequired Then
            Dim d As New CloseMe(AddressOf progressFrmClose)
            Me.BeginInvoke(d)
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' optimalChannel carries the channel picked by the energy scan into the active-scan tick,
    ''' which may re-pick it. timeout is one countdown shared by both scan timers and is reset to
    ''' 10000 whenever a scan starts.
    ''' </summary>
    Dim optimalChannel As Integer
    Dim altChannel As Integer
    Dim timeout As Integer
    Private Sub ProgressFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Publishing these delegates lets code outside the form, possibly on other threads, move
        ' the bar or close the dialog, because both targets marshal themselves onto the UI thread.
        Dim updateProgressBar As ProgressUpdate
        updateProgressBar = AddressOf UpdateProgBar
        GlobalData.ProgUpdate = updateProgressBar

        Dim closeme As CloseMe
        closeme = AddressOf progressFrmClose
        GlobalData.ProgClose = closeme

        mainForm.MenuStrip1.Enabled = False
        ' Only the first flag that is True is handled, so if several are set, this order decides
        ' the mode; Button1_Click checks them in the same order.
        If EnergyScan Then
            progressLbl.Text = "Scanning for optimal channel"
            ProgressBar1.Style = ProgressBarStyle.Continuous
            ProgressBar1.Value = 0
            ' The maximum equals the highest channel index, so a bar value can stand for the
            ' channel reached.
            ProgressBar1.Maximum = gulfstreamcl.MaximumChannel

            ' The initial scan passes True; the retry and follow-up scans started from the tick
            ' handlers pass False.
            gulfstreamcl.EnergyScan(True)
            timerEnergyScan.Enabled = True
            ' Each timer tick subtracts 50, so 10000 allows 200 ticks before "Scan timed out".
            timeout = 10000
            Button1.Text = "Cancel"
            Label1.Visible = False
        ElseIf ActiveScan Then
            progressLbl.Text = "Scanning for networks"
            ProgressBar1.Style = ProgressBarStyle.Continuous
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = gulfstreamcl.MaximumChannel

            ActiveScan = True
            gulfstreamcl.ActiveScan(True)
            timerActiveScan.Enabled = True
            timeout = 10000
            Button1.Text = "Cancel"
            Label1.Visible = False
        ElseIf ReplaceDevice Then
            ' CurrentDevice must already be a valid index into DeviceList or this line throws.
            progressLbl.Text = "Capture the device that will replace " & gulfstreamcl.DeviceList.Item(CurrentDevice).Name
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Button1.Text = "Cancel"
            Label1.Visible = False
        ElseIf condomode Then
            Dim bIsDeviceFound As Boolean = False
            ' The first device that is both Captured and Active becomes CondoModeDevNum. If there
            ' is none, the bar stays continuous and empty, and only Cancel is left.
            For i As Integer = 0 To gulfstreamcl.DeviceList.Count - 1
                If gulfstreamcl.DeviceList.Item(i).Captured = True And gulfstreamcl.DeviceList.Item(i).Active = True Then
                    progressLbl.Text = "Capture the device that will replace " & gulfstreamcl.DeviceList.Item(i).Name
                    bIsDeviceFound = True
                    CondoModeDevNum = i
                    Exit For
                End If
            Next
            If bIsDeviceFound = False Then
                progressLbl.Text = "There are no devices to be replaced"
                ProgressBar1.Style = ProgressBarStyle.Continuous
                ProgressBar1.Value = 0
                Button1.Text = "Cancel"
            Else
                ProgressBar1.Style = ProgressBarStyle.Marquee
                Button1.Text = "Cancel"
            End If
            Label1.Visible = False
        ElseIf DiscoveryMode Then
            progressLbl.Text = "Discover Devices" & Chr(13) + Chr(10) & "Press and hold the top button of any device with" & Chr(13) + Chr(10) & "fast flashing LEDs to capture the device"
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Button1.Text = "End Discovery"
            Label1.Visible = False
        ElseIf ReportIn Then
            reportinTimer.Enabled = True
            progressLbl.Text = "Receiving Devices"
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Button1.Text = "Cancel"
            Label1.Visible = False

        ElseIf filetransfer Then
            progressLbl.Text = "Searching for device"
            ProgressBar1.Style = ProgressBarStyle.Marquee
            Button1.Text = "Cancel"
            Label1.Visible = False
            ' DoWork sends the neighbor query and blocks its worker thread for 10 seconds;
            ' RunWorkerCompleted decides whether the transfer starts.
            BackgroundWorker1.RunWorkerAsync()

        End If

    End Sub

    Private Sub UpdateProgBar(ByVal value As Integer)
        If Me.InvokeRequired Then
            Dim d As New ProgressUpdate(AddressOf UpdateProgBar)
            Me.BeginInvoke(d, value)
        Else
            ' Values above Maximum are dropped, because assigning them to ProgressBar.Value would
            ' throw.
            If value <= ProgressBar1.Maximum Then
                ProgressBar1.Value = value
            End If

        End If
    End Sub
    Public Sub UpdateProgText(ByVal value As String)
        If Me.InvokeRequired Then
            Dim d As New ProgressTextUpdate(AddressOf UpdateProgText)
            Me.BeginInvoke(d, value)
        Else
            progressLbl.Text = value
        End If
    End Sub

    Public Sub UpdateProgLabel(ByVal value As String)
        If Me.InvokeRequired Then
            Dim d As New ProgressLabelUpdate(AddressOf UpdateProgLabel)
            Me.BeginInvoke(d, value)
        Else
            Label1.Text = value
            ' Every mode in Load hides Label1, so posting text is what makes it visible.
            Label1.Visible = True
        End If
    End Sub
    Private Sub timerEnergyScan_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timerEnergyScan.Tick
        ' 10000 is a multiple of 50, so the countdown lands exactly on 0.
        If timeout = 0 Then
            timerEnergyScan.Enabled = False
            MsgBox("Scan timed out")
            Me.Close()
        Else
            timeout = timeout - 50
        End If
        ' While the flag is still True the energy pass is unfinished, and the tick only counts
        ' down.
        If EnergyScan = True Then
            Exit Sub
        Else
            timerEnergyScan.Enabled = False
            Dim minenergy As Integer
            ' Channels 0 through MaximumChannel are walked inclusively, skipping index 2, to keep
            ' the completed channel with the lowest Energy. minenergy = 0 means "nothing chosen
            ' yet", so a later channel replaces a zero reading. For example, energies 5, 0, 3 on
            ' channels 0, 1, 3 end on channel 3.
            For i As Integer = 0 To gulfstreamcl.MaximumChannel
                If i <> 2 Then

                    If gulfstreamcl.Channel(i).energyScanComplete Then
                        If minenergy = 0 Then
                            minenergy = gulfstreamcl.Channel(i).Energy
                            optimalChannel = i
                        ElseIf minenergy > gulfstreamcl.Channel(i).Energy Then
                            minenergy = gulfstreamcl.Channel(i).Energy
                            optimalChannel = i
                        End If
                    Else
                        ' A channel whose energy scan did not complete gets one retry. It is
                        ' flagged, its counter is raised to 1 and another energy pass is started.
                        ' The handler then returns, so the minimum is recomputed on a later pass.
                        ' A second failure skips the channel.
                        If gulfstreamcl.Channel(i).energyScanTries < 1 Then
                            gulfstreamcl.Channel(i).ScanForEnergy = True
                            gulfstreamcl.Channel(i).energyScanTries += 1
                            EnergyScan = True
                            gulfstreamcl.EnergyScan(False)
                            timerEnergyScan.Enabled = True
                            Exit Sub

                        End If

                    End If

                End If
            Next

            ' The lowest-energy channel is now active-scanned on its own, reusing the shared
            ' countdown, and timerActiveScan takes over.
            progressLbl.Text = "Scanning for networks"
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = gulfstreamcl.MaximumChannel

            ActiveScan = True
            gulfstreamcl.Channel(optimalChannel).ScanForActive = True
            gulfstreamcl.ActiveScan(False)
            timeout = 10000
            timerActiveScan.Enabled = True
        End If
    End Sub

    Private Sub timerActiveScan_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timerActiveScan.Tick
        If timeout = 0 Then
            timerActiveScan.Enabled = False
            MsgBox("Scan timed out")
            Me.Close()
        Else
            timeout = timeout - 50
        End If

        If ActiveScan = True Then
            Exit Sub
        Else
            timerActiveScan.Enabled = False

            ' Nodes on the chosen channel mean another network already uses it, so a different
            ' channel is looked for; with no nodes the channel is adopted in the Else branch.
            If gulfstreamcl.Channel(optimalChannel).nodearr.Count > 0 Then
                Dim maxnodes As Integer
                If gulfstreamcl.ScannedAll Then
                    ' Each channel is scored as Energy + NodeCount × 100, and the lowest score
                    ' wins, so one existing node weighs like 100 energy units. For example, energy
                    ' 40 with 1 node scores 140 and loses to energy 90 with 0 nodes, which scores
                    ' 90. Channel 0 seeds the score without the energyScanComplete check.
                    maxnodes = gulfstreamcl.Channel(0).Energy + (gulfstreamcl.Channel(0).NodeCount * 100)
                    optimalChannel = 0
                    For i As Integer = 1 To gulfstreamcl.MaximumChannel
                        If i <> 2 Then
                            If gulfstreamcl.Channel(i).energyScanComplete Then
                                If maxnodes = 0 Then
                                    maxnodes = gulfstreamcl.Channel(i).Energy + (gulfstreamcl.Channel(i).NodeCount * 100)
                                    optimalChannel = i
                                ElseIf maxnodes > gulfstreamcl.Channel(i).Energy + (gulfstreamcl.Channel(i).NodeCount * 100) Then

                                    maxnodes = gulfstreamcl.Channel(i).Energy + (gulfstreamcl.Channel(i).NodeCount * 100)
                                    optimalChannel = i

                                End If
                            End If
                        End If
                    Next
                    ProgressBar1.Value = ProgressBar1.Maximum
                    Dim converted As String
                    ' The channel is stored as "0x" plus uppercase hex without padding, so
                    ' ChannelID 15 becomes "0xF".
                    converted = Hex(gulfstreamcl.Channel(optimalChannel).ChannelID)
                    converted = "0x" & converted
                    ' The previous settings are kept as found and passed to NetworkNameFrm before
                    ' being replaced by fresh coordinator settings ("COO", power 3, a new PAN ID).
                    Dim found As JetStream_Lib.NetworkSettings = gulfstreamcl.netSettObj
                    gulfstreamcl.netSettObj = New JetStream_Lib.NetworkSettings
                    gulfstreamcl.netSettObj.PANID = getpanid()
                    gulfstreamcl.netSettObj.JoinedNetwork = True
                    gulfstreamcl.netSettObj.NetworkChannel = converted
                    gulfstreamcl.netSettObj.NodeFunction = "COO"

                    gulfstreamcl.netSettObj.RadioPower = 3
                    ' The dialog is hidden while NetworkNameFrm runs modally and closes once
                    ' ShowDialog returns.
                    Me.Hide()
                    networkNameForm = New NetworkNameFrm
                    networkNameForm.found = found
                    networkNameForm.channel = gulfstreamcl.Channel(optimalChannel).ChannelID
                    networkNameForm.hexchannel = converted
                    networkNameForm.ShowDialog()
                    Me.Close()
                    Exit Sub
                Else
                    ' Not every channel has been active-scanned yet, so the lowest-energy channel
                    ' among those with a completed energy scan and no active scan is picked.
                    ' maxnodes starts at 0 here and holds that energy. The active scan below then
                    ' repeats this tick's logic.
                    For i As Integer = 0 To gulfstreamcl.MaximumChannel
                        If i <> 2 Then
                            If gulfstreamcl.Channel(i).ScanForActive = False And gulfstreamcl.Channel(i).energyScanComplete = True Then
                                If maxnodes = 0 Then
                                    maxnodes = gulfstreamcl.Channel(i).Energy
                                    optimalChannel = i
                                ElseIf maxnodes > gulfstreamcl.Channel(i).Energy Then
                                    maxnodes = gulfstreamcl.Channel(i).Energy
                                    optimalChannel = i
                                End If
                            End If
                        End If

                    Next
                End If
                ActiveScan = True
                gulfstreamcl.Channel(optimalChannel).ScanForActive = True
                gulfstreamcl.ActiveScan(False)
                timerActiveScan.Enabled = True
            Else
                ' An empty channel is adopted as is, with the same coordinator settings as the
                ' ScannedAll path.
                ProgressBar1.Value = ProgressBar1.Maximum
                Dim converted As String
                converted = Hex(gulfstreamcl.Channel(optimalChannel).ChannelID)
                converted = "0x" & converted
                Dim found As JetStream_Lib.NetworkSettings = gulfstreamcl.netSettObj
                gulfstreamcl.netSettObj = New JetStream_Lib.NetworkSettings
                gulfstreamcl.netSettObj.PANID = getpanid()
                gulfstreamcl.netSettObj.JoinedNetwork = True
                gulfstreamcl.netSettObj.NetworkChannel = converted
                gulfstreamcl.netSettObj.NodeFunction = "COO"
                gulfstreamcl.netSettObj.RadioPower = 3
                If boolcreatingnetwork = True Then
                    Me.Hide()
                    networkNameForm = New NetworkNameFrm
                    networkNameForm.found = found
                    networkNameForm.channel = gulfstreamcl.Channel(optimalChannel).ChannelID
                    networkNameForm.hexchannel = converted
                    networkNameForm.ShowDialog()
                    Me.Close()
                Else
                    Me.Close()
                End If
            End If

        End If
    End Sub

    Private Function getpanid()
        ' Randomize reseeds from the clock, and Rnd returns a value in [0, 1), so the scaled value
        ' falls in 0..16382.
        Randomize()
        Dim value As Integer = CInt(Rnd(System.DateTime.Now.Ticks()) * 16382)
        Dim haxidecimal As String
        Dim haxidecimalid As String
        haxidecimal = Hex(value)
        ' The candidate is built in the "0x" plus AddZeroes-width-4 form so it can be compared
        ' with the PanList ID strings.
        haxidecimalid = "0x" & AddZeroes(haxidecimal, 4)

        For i As Integer = 0 To gulfstreamcl.PanList.Count - 1
            If haxidecimalid = gulfstreamcl.PanList.Item(i).ID Then
                ' A clash with a known PAN ID restarts generation by recursion until a free value
                ' is drawn.
                Return getpanid()
            End If
        Next
        If value > 16382 Then
            haxidecimal = Hex(16382)

        End If
        haxidecimal = AddZeroes(haxidecimal, 4)
        haxidecimal = "0x" & haxidecimal
        Return haxidecimal

    End Function
    Private Sub DiscoveryTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiscoveryTimer.Tick

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Cancel stops whichever mode Load started, using the same flag order, then falls through
        ' to Close.
        If ActiveScan = True Then
            gulfstreamcl.StopScan()
            timerActiveScan.Enabled = False
            ActiveScan = False
        ElseIf EnergyScan = True Then
            gulfstreamcl.StopScan()
            timerEnergyScan.Enabled = False
            EnergyScan = False
        ElseIf ReplaceDevice Then
            gulfstreamcl.EndDiscovery()
        ElseIf condomode Then
            ' Answering No returns before Close, so the dialog stays open and discovery keeps
            ' running.
            If MsgBox("You have not captured all devices onto the current file. In order to complete this process all devices must be captured. Continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                'End the discovery stuff
                gulfstreamcl.EndDiscovery()
            Else
                Exit Sub
            End If
        ElseIf DiscoveryMode Then
            gulfstreamcl.EndDiscovery()
            DiscoveryMode = False
        ElseIf ReportIn Then
            ' Clearing the flag stops the poll, and the bar is reset to 0 of 100 for the next user
            ' of the shared panel values.
            reportinTimer.Enabled = False
            ReportIn = False
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = 100
        ElseIf filetransfer Then
            filetransfer = False
            transferTimer.Enabled = False
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = 100
        End If
        Me.Close()

    End Sub

    Private Sub reportinTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles reportinTimer.Tick
        If ReportIn Then
            If mainForm IsNot Nothing Then
                ' The bar copies panel 1 of the main status bar only while that panel is visible,
                ' switching from marquee to continuous the first time.
                If mainForm.StatusBar1.Panels.Item(1).Visible Then
                    ProgressBar1.Style = ProgressBarStyle.Continuous
                    ProgressBar1.Maximum = mainForm.StatusBar1.Panels.Item(1).ProgressBarInfo.Maximum
                    ProgressBar1.Value = mainForm.StatusBar1.Panels.Item(1).ProgressBarInfo.Value
                End If

            End If

        Else
            ' ReportIn was cleared elsewhere, so the poll resets the bar and closes the dialog
            ' itself.
            reportinTimer.Enabled = False
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = 100
            Me.Close()
        End If

    End Sub

    Private Sub transferTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles transferTimer.Tick
        If filetransfer Then
            If mainForm IsNot Nothing Then
                ' Same mirroring as report-in. The continuous style was already set when the
                ' bootload started.
                If mainForm.StatusBar1.Panels.Item(1).Visible Then
                    ProgressBar1.Maximum = mainForm.StatusBar1.Panels.Item(1).ProgressBarInfo.Maximum
                    ProgressBar1.Value = mainForm.StatusBar1.Panels.Item(1).ProgressBarInfo.Value
                End If
            End If
        Else
            transferTimer.Enabled = False
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = 100
            Me.Close()
        End If

    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' This runs on the worker thread. The query is terminated by a carriage return, and the
        ' fixed 10-second sleep gives replies time to collect in the global neighbors string
        ' before completion is raised.
        gulfstreamcl.SendMessage("QUERYNEIGHBORS" & Chr(13))
        System.Threading.Thread.Sleep(10000)

    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' InStr matches the device's EmberID anywhere inside the neighbors text, so a substring of
        ' another ID also counts as found.
        If InStr(neighbors, gulfstreamcl.DeviceList.Item(CurrentDevice).EmberID) > 0 Then

            progressLbl.Text = "Updating device"
            ProgressBar1.Style = ProgressBarStyle.Continuous
            gulfstreamcl.BeginDeviceBootload(updatefilename, CurrentDevice)
            'start transfertimer
            transferTimer.Enabled = True
            ' The transfer cannot be cancelled once the bootload has started. transferTimer closes
            ' the dialog when filetransfer turns False.
            Button1.Enabled = False
        Else
            ' The dialog is hidden before the message box and then closed, with the transfer flag
            ' and bar reset.
            Me.Hide()
            MsgBox("Device could not be found. Please move closer to the device and try again.")
            filetransfer = False
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = 100
            Me.Close()

        End If
    End Sub
End Class
