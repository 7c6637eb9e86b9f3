''' <summary>
''' Runs a firmware update window: the user picks an .ebl file whose path must contain one of
''' several keywords, and Start either calls gulfstreamcl.InitiateSystemBootload or sends a "b 0"
''' command naming the device ID in deviceTB. Other threads then push device fields, progress,
''' retries and status in through the public Update methods, StartTimer and StopTimer, each of which
''' re-posts itself to the UI thread with BeginInvoke when called off it. StartTimer locks the
''' buttons and starts the elapsed-time count; StopTimer unlocks them and resets the bar. The flags
''' marlinxfer and filetransfer decide which mode the form shows and whether closing or field
''' refreshes are allowed.
''' </summary>
Public Class XmodemFrm
    ''' <summary>
    ''' Elapsed time kept as a DateTime counted up from tick zero, so formatting it with "HH:mm:ss"
    ''' shows hours, minutes and seconds since StartTimer.
    ''' </summary>
    Private timerdate As DateTime

    Private Sub OpenFileBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenFileBtn.Click
        ' Declared as Object, so filter and filename are resolved late-bound at run time.
        Dim openfiledialog As Object = New OpenFileDialog
        openfiledialog.filter = "*.EBL |*.ebl"
        openfiledialog.ShowDialog()
        ' If the dialog is canceled the filename comes back empty, so updatefilename becomes empty
        ' and neither branch below runs.
        updatefilename = openfiledialog.filename
        ' Case-insensitive substring test over the whole path, directories included; e.g.
        ' "C:\fw\Remora_v2.ebl" lowercases to contain "remora" and is accepted.
        If updatefilename <> "" And (InStr(updatefilename.ToLower, "mako") > 0 Or InStr(updatefilename.ToLower, "remora") > 0 Or InStr(updatefilename.ToLower, "tabletop") > 0 Or InStr(updatefilename.ToLower, "marlin") > 0) Then
            FileTB.Text = updatefilename
        ElseIf updatefilename <> "" Then
            MsgBox("The file specified is not a valid file")
        End If
    End Sub

    Private Sub XmodemFrm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Asks only while filetransfer is set; answering No sets e.Cancel so the form stays open.
        If filetransfer Then
            If MsgBox("The file transfer has not completed. Closing the window could cause the update to fail. Continue?", MsgBoxStyle.YesNo) = vbNo Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub
    Private Sub XmodemFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Resets the chosen file on every load, so Start refuses the update until a file is picked
        ' again.
        updatefilename = ""
        ' In marlinxfer mode the gateway itself is the target: its ID and firmware fill the
        ' fields, deviceTB is locked, and the name, type and search controls are hidden.
        If marlinxfer Then
            deviceTB.ReadOnly = True
            deviceTB.Text = gulfstreamcl.JalrelixGateway
            devtypetb.Text = "USB Bridge"
            versionTB.Text = gulfstreamcl.Firmware
            devtypetb.Visible = False
            devname.Visible = False
            Label10.Visible = False
            FindDevBtn.Visible = False
        ElseIf CurrentDevice >= 0 Then
            If gulfstreamcl.DeviceList(CurrentDevice) Is Nothing Then
                MsgBox("There are no devices to update")
                Me.Close()
            Else
                deviceTB.Text = gulfstreamcl.DeviceList(CurrentDevice).EmberID
                devname.Text = gulfstreamcl.DeviceList(CurrentDevice).Name
                versionTB.Text = gulfstreamcl.DeviceList(CurrentDevice).Firmware
                devtypetb.Text = DevType(gulfstreamcl.DeviceList(CurrentDevice).Type)
            End If
        ElseIf gulfstreamcl.DeviceList.Count = 0 Then
            MsgBox("There are no devices to update")
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Delegates used to re-post each public update method onto the UI thread; each signature
    ''' matches the method it wraps.
    ''' </summary>
    Private Delegate Sub DeviceUpdate(ByVal devmac As String)
    Private Delegate Sub TimerStart()
    Private Delegate Sub TimerStop()
    Private Delegate Sub deviceMacUpdate(ByVal id As Integer)
    Private Delegate Sub deviceVersionUpdate(ByVal id As Integer)
    Private Delegate Sub deviceProgressUpdate(ByVal packet As Integer, ByVal totalpackets As Integer)
    Private Delegate Sub deviceRetryUpdate(ByVal packetretry As Integer, ByVal totalretries As Integer)
    Private Delegate Sub StatusUpdate(ByVal status As String)

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closebtn.Click
        ' Stops the timer first so no further tick writes to the closing form.
        ElapsedTime.Enabled = False
        Me.Close()
    End Sub


    Private Sub StartBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartBtn.Click
        Dim devicetype As Integer
        Dim devcount As Integer
        RetriesTB.Text = ""
        TotalRetriesTB.Text = ""
        PacketTB.Text = ""
        elapsedtimetb.Text = ""
        ' Clears the previous run's readouts before a new attempt.
        ProgressBar1.Value = 0
        If marlinxfer Then
            ' Marlin mode accepts only a path containing "marlin"; the buttons are disabled here
            ' and re-enabled by StopTimer.
            If updatefilename <> "" And InStr(updatefilename.ToLower, "marlin") > 0 Then
                StatusTB.Text = "Attempting update"
                StartBtn.Enabled = False
                closebtn.Enabled = False
                OpenFileBtn.Enabled = False
                FindDevBtn.Enabled = False
                gulfstreamcl.InitiateSystemBootload(updatefilename)
            Else
                StatusTB.Text = "Update canceled"
                MsgBox("Please specify a valid file")
            End If
        Else
            ' Values above -1 are used as an index into DeviceList below; -1 means the typed ID
            ' was not found.
            devcount = gulfstreamcl.getDeviceID(deviceTB.Text, 1)
            If devcount > -1 Then
                If updatefilename <> "" And (InStr(updatefilename.ToLower, "mako") > 0 Or InStr(updatefilename.ToLower, "remora") > 0 Or InStr(updatefilename.ToLower, "tabletop") > 0) Then
                    ' InStr returns a position that is read as True when nonzero; the first
                    ' keyword found wins, in this order, so "mako_lamp.ebl" gives 6, and a path
                    ' matching none keeps devicetype at 0.
                    If InStr(updatefilename.ToLower, "onebuttondimmer") Then
                        devicetype = 0
                    ElseIf InStr(updatefilename.ToLower, "threebuttondimmer") Then
                        devicetype = 1
                    ElseIf InStr(updatefilename.ToLower, "lamp") Then
                        devicetype = 6
                    ElseIf InStr(updatefilename.ToLower, "tabletop") Then
                        devicetype = 8
                    ElseIf InStr(updatefilename.ToLower, "remora") Then
                        devicetype = 42
                    End If
                    ' A type mismatch only asks for confirmation; Yes sends the same command as
                    ' the matching case.
                    If gulfstreamcl.DeviceList(devcount).Type <> devicetype Then
                        If MsgBox("The device type is different from the file. Do you wish to change the device type?", MsgBoxStyle.YesNo) = vbYes Then
                            StatusTB.Text = "Attempting update"
                            StartBtn.Enabled = False
                            closebtn.Enabled = False
                            OpenFileBtn.Enabled = False
                            FindDevBtn.Enabled = False
                            ' Builds b 0, the device ID in double quotes, and a carriage return;
                            ' e.g. ID ABC gives b 0 "ABC" followed by CR.
                            gulfstreamcl.SendMessage("b 0 """ & deviceTB.Text & """" & Chr(&HD))
                        Else
                            StatusTB.Text = "Update canceled"
                        End If
                    Else
                        StatusTB.Text = "Attempting update"
                        StartBtn.Enabled = False
                        closebtn.Enabled = False
                        OpenFileBtn.Enabled = False
                        FindDevBtn.Enabled = False
                        gulfstreamcl.SendMessage("b 0 """ & deviceTB.Text & """" & Chr(&HD))
                    End If
                Else
                    StatusTB.Text = "Update canceled"
                    MsgBox("Please specify a valid file")
                End If
            Else
                StatusTB.Text = "Update canceled"
                MsgBox("The Device does not exist")
            End If
        End If
    End Sub
    Public Sub UpdateDeviceMac(ByVal id As Integer)
        ' Called from other threads; BeginInvoke queues the call on the UI thread without blocking
        ' the caller.
        If Me.InvokeRequired Then
            Dim d As New deviceMacUpdate(AddressOf UpdateDeviceMac)
            Me.BeginInvoke(d, New Object() {id})
        Else
            Try
                ' Skipped during a transfer or in marlin mode so the target ID cannot change
                ' mid-update; any exception, for instance from an id outside DeviceList, is
                ' discarded.
                If Not marlinxfer And Not filetransfer Then deviceTB.Text = gulfstreamcl.DeviceList(id).EmberID
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub UpdateDeviceVersion(ByVal id As Integer)
        If Me.InvokeRequired Then
            Dim d As New deviceVersionUpdate(AddressOf UpdateDeviceVersion)
            Me.BeginInvoke(d, New Object() {id})
        Else
            Try
                ' Same guard as UpdateDeviceMac, so the displayed firmware, type and name stay
                ' fixed during an update.
                If Not marlinxfer And Not filetransfer Then
                    versionTB.Text = gulfstreamcl.DeviceList(id).Firmware
                    devtypetb.Text = DevType(gulfstreamcl.DeviceList(id).Type)
                    devname.Text = gulfstreamcl.DeviceList(id).Name
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub UpdateProgress(ByVal packet As Integer, ByVal totalpackets As Integer)
        If Me.InvokeRequired Then
            Dim d As New deviceProgressUpdate(AddressOf UpdateProgress)
            Me.BeginInvoke(d, New Object() {packet, totalpackets})
        Else
            Try
                PacketTB.Text = packet & " Of " & totalpackets
                ' Maximum is set before Value, since setting Value above the old Maximum would
                ' throw; e.g. packet 120 of 300 sets Maximum 300, then Value 120.
                ProgressBar1.Maximum = totalpackets
                ProgressBar1.Value = packet
            Catch ex As Exception
            End Try
        End If
    End Sub
    Public Sub UpdateRetries(ByVal packetretry As Integer, ByVal totalretries As Integer)
        If Me.InvokeRequired Then
            Dim d As New deviceRetryUpdate(AddressOf UpdateRetries)
            Me.BeginInvoke(d, New Object() {packetretry, totalretries})
        Else
            Try
                ' The integers are converted to text implicitly on assignment.
                RetriesTB.Text = packetretry
                TotalRetriesTB.Text = totalretries
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub UpdateStatus(ByVal status As String)
        If Me.InvokeRequired Then
            Dim d As New StatusUpdate(AddressOf UpdateStatus)
            Me.BeginInvoke(d, New Object() {status})
        Else
            Try
                StatusTB.Text = status
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub StartTimer()
        If Me.InvokeRequired Then
            Dim d As New TimerStart(AddressOf StartTimer)
            ' An empty argument array matches the parameterless delegate.
            Me.BeginInvoke(d, New Object() {})
        Else
            StartBtn.Enabled = False
            closebtn.Enabled = False
            OpenFileBtn.Enabled = False
            FindDevBtn.Enabled = False
            ' Keeps the window in front for the length of the transfer.
            Me.TopMost = True
            ' Tick zero formats as 00:00:00, so the display starts from zero on each run.
            timerdate = New DateTime(0)
            elapsedtimetb.Text = timerdate.ToString("HH:mm:ss")
            ElapsedTime.Enabled = True
        End If
    End Sub
    Public Sub StopTimer()
        If Me.InvokeRequired Then
            Dim d As New TimerStop(AddressOf StopTimer)
            Me.BeginInvoke(d, New Object() {})
        Else
            Me.TopMost = False
            ElapsedTime.Enabled = False
            closebtn.Enabled = True
            StartBtn.Enabled = True
            OpenFileBtn.Enabled = True
            FindDevBtn.Enabled = True
            ' The elapsed-time text is left showing the final duration; only the bar is reset.
            ProgressBar1.Value = 0
        End If
    End Sub

    Private Sub ElapsedTime_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElapsedTime.Tick
        ' Adds one second per tick regardless of the timer's actual interval; past 24 hours the HH
        ' field wraps back to 00.
        timerdate = timerdate.AddSeconds(1)
        elapsedtimetb.Text = timerdate.ToString("HH:mm:ss")
    End Sub

    Private Sub FindDevBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindDevBtn.Click
        RetriesTB.Text = ""
        TotalRetriesTB.Text = ""
        PacketTB.Text = ""
        elapsedtimetb.Text = ""
        ProgressBar1.Value = 0
        ' The flag is raised before the broadcast so it is already set when any reply arrives.
        deviceupdatecapture = True
        gulfstreamcl.SendBroadCast(38)
    End Sub
End Class
