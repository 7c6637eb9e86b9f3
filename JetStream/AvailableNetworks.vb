' Shows the ZigBee network state on a form and lets the user scan for, join, create or leave a
' network through the shared gulfstreamcl object. An empty netSettObj.PANID means "not connected",
' and every handler branches on it. A scan clears gulfstreamcl.PanList and starts the scan, then
' timerActiveScan polls the shared ActiveScan flag until it turns False and lists one item per
' PanList entry. Each item's Tag holds its PanList index, and activating an item copies that index
' into id for the join handlers. UpdateNetworkStatus rebuilds the display from netSettObj and may
' be called from any thread through NetUpdate.
Imports Infragistics.Win

Public Class AvailableNetworks
    ''' <summary>
    ''' id is the PanList index of the last activated list item and starts at 0 before any
    ''' selection; timercount counts timer ticks while a scan is pending and is reset whenever a
    ''' scan ends or times out.
    ''' </summary>
    Dim id, channel, timercount As Integer
    ''' <summary>
    ''' Holds a delegate to UpdateNetworkStatus, set on load, so other code can trigger a
    ''' thread-safe refresh of this form.
    ''' </summary>
    Public NetUpdate As System.Delegate
    ''' <summary>
    ''' Set only when the user chooses the create-network path; while True, neither
    ''' UpdateNetworkStatus nor closing the form calls RefreshDevices.
    ''' </summary>
    Dim boolcreatednetwork As Boolean
    Private Sub AvailableNetworks_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim networkdelegate As networkUpdate = AddressOf UpdateNetworkStatus
        NetUpdate = networkdelegate
        If gulfstreamcl.netSettObj.PANID = "" Then
            timercount = 0
            ' Scans on open only if the shared ActiveScan flag was already set before the form
            ' loaded.
            If ActiveScan = True Then
                scan()
            End If
        Else
            Dim port As Integer
            Dim networklist As New UltraWinListView.UltraListViewItem
            ' Skips the first two characters and parses the rest as hex, so a channel string such
            ' as "0x0F" becomes 15; a string shorter than two characters would throw here.
            port = CInt("&H" & gulfstreamcl.netSettObj.NetworkChannel.Substring(2))
            UltraButton1.Text = "Disconnect"
            progressLbl.Text = "Net ID: " + gulfstreamcl.netSettObj.PANID + " - Channel: " + port.ToString
            progressLbl.Text = progressLbl.Text + Chr(13) + Chr(10) + "Extended Net ID: " + gulfstreamcl.netSettObj.extPANID
            progressLbl.BackColor = Color.LightGreen
            progressLbl.Visible = True
            networklist.Value = "Connected: Channel " + port.ToString + ": network ID " + gulfstreamcl.netSettObj.PANID
            networklist.Value += " Extended ID " + gulfstreamcl.netSettObj.extPANID
            networklist.Appearance.ForeColor = Color.Green
            networklist.Appearance.Image = 5
            ' The single "Connected" item gets Tag 0, so activating it sets id to 0.
            networklist.Tag = 0
            UltraListView1.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List
            UltraListView1.Items.Add(networklist)
        End If
    End Sub

    Private Sub UltraExplorerBar1_ItemClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.ItemEventArgs) Handles expBar.ItemClick
        ' Explorer bar items by position: 0 scans, 1 creates a network via the progress dialog, 2
        ' requests network info, and 3 leaves the network.
        Select Case e.Item.Index
            Case 0
                If gulfstreamcl.netSettObj.PANID = "" Then
                    ActiveScan = True
                    ' Clears old results before the new scan, because the timer tick only appends
                    ' items.
                    UltraListView1.Items.Clear()
                    scan()
                Else
                    MsgBox("You must leave the current network before starting scan")
                End If
            Case 1
                If gulfstreamcl.netSettObj.PANID = "" Then
                    ' Marks this session as the network creator before the modal ProgressFrm runs,
                    ' which turns off the automatic device refresh later.
                    boolcreatednetwork = True
                    EnergyScan = True
                    If EnergyScan = True Then
                        ProgressForm = New ProgressFrm
                        ProgressForm.ShowDialog()
                    End If
                Else
                    MsgBox("You must leave the current network before starting scan")
                End If
            Case 2
                gulfstreamcl.GetNetworkInfo()
            Case 3
                If gulfstreamcl.netSettObj.PANID = "" Then
                    MsgBox("Not part of a zigbee network")
                Else
                    If MsgBox("Are you sure you want to leave the current network", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        gulfstreamcl.LeaveNetwork()
                    End If
                End If
        End Select
    End Sub

    Private Sub UltraButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UltraButton1.Click
        If gulfstreamcl.netSettObj.PANID = "" Then
            ' Rejects an id beyond the current PanList, for example one left over from an earlier,
            ' larger scan, and a Nothing entry.
            If id >= gulfstreamcl.PanList.Count OrElse gulfstreamcl.PanList(id) Is Nothing Then
                MsgBox("Please select a network to join")
            Else
                UltraButton1.Enabled = False
                ' The local settings are filled in straight after the JoinNetwork call. The button
                ' stays disabled until UpdateNetworkStatus re-enables it in either branch.
                gulfstreamcl.JoinNetwork(2, id, 3, True)
                gulfstreamcl.netSettObj.PANID = gulfstreamcl.PanList(id).ID
                gulfstreamcl.netSettObj.extPANID = gulfstreamcl.PanList(id).extPanID
                gulfstreamcl.netSettObj.NetworkChannel = gulfstreamcl.PanList(id).Channel
            End If
        Else
            If MsgBox("Are you sure you want to leave the current network", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                gulfstreamcl.LeaveNetwork()
            End If
        End If
    End Sub
    Private Sub scan()
        ' Clearing PanList first makes each Count check in the tick reflect only this scan.
        gulfstreamcl.PanList.Clear()
        progressLbl.Text = "Scanning for networks"
        progressLbl.Visible = True
        networkScanProg.Visible = True
        networkScanProg.Enabled = True
        gulfstreamcl.ActiveScan(True)
        ' From here the tick handler polls the scan result, so the label and progress bar stay
        ' visible until it ends the scan.
        timerActiveScan.Enabled = True
    End Sub

    Private Sub timerActiveScan_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerActiveScan.Tick
        If ActiveScan = True Then
            ' timercount climbs from 0 to 201 while ActiveScan stays True, so the timeout fires on
            ' the 202nd tick; the real time depends on the timer's interval.
            If timercount > 200 Then
                timercount = 0
                timerActiveScan.Enabled = False
                progressLbl.Text = ""
                progressLbl.Visible = False
                networkScanProg.Visible = False
                networkScanProg.Enabled = False
                ActiveScan = False
                MsgBox("An error occured while trying to scan for networks")
            Else
                timercount += 1
            End If
        Else
            timercount = 0
            timerActiveScan.Enabled = False
            progressLbl.Text = ""
            progressLbl.Visible = False
            networkScanProg.Visible = False
            networkScanProg.Enabled = False
            If gulfstreamcl.PanList.Count > 0 Then
                For i As Integer = 0 To gulfstreamcl.PanList.Count - 1
                    Dim perm As String
                    Dim port As Integer
                    Dim networklist As New UltraWinListView.UltraListViewItem
                    ' Networks that permit joining are green and prefixed "Connect:"; the rest are
                    ' red with a "joins not allowed" suffix, and ItemActivated uses the red colour
                    ' to show a tooltip.
                    If gulfstreamcl.PanList(i).permitJoin Then
                        perm = "joins allowed"
                        port = gulfstreamcl.PanList(i).Channel
                        networklist.Value = "Connect: Channel " + port.ToString + ": network ID " + gulfstreamcl.PanList(i).ID
                        networklist.Value += " Extended ID " + gulfstreamcl.PanList(i).extPanID.Trim
                        networklist.Appearance.ForeColor = Color.Green
                    Else
                        perm = "joins not allowed"
                        port = gulfstreamcl.PanList(i).Channel
                        networklist.Value = "Channel " + port.ToString + ": network ID " + gulfstreamcl.PanList(i).ID
                        networklist.Value += " Extended ID " + gulfstreamcl.PanList(i).extPanID.Trim + " - " + perm
                        networklist.Appearance.ForeColor = Color.Red
                    End If
                    ' Storing the loop index lets ItemActivated map the item back to PanList(i)
                    ' without searching.
                    networklist.Tag = i
                    UltraListView1.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List
                    networklist.Appearance.Image = 5
                    UltraListView1.Items.Add(networklist)
                Next
            Else
                MsgBox("No Zigbee networks found.")
            End If
        End If
    End Sub
    Public Sub UpdateNetworkStatus()

        ' When called from a non-UI thread, the same method is queued with BeginInvoke and returns
        ' at once; the else branch then runs later on the form's thread.
        If Me.InvokeRequired Then
            Dim MyUpdate As New networkUpdate(AddressOf UpdateNetworkStatus)
            Me.BeginInvoke(MyUpdate)
        Else
            Dim port As Integer
            If gulfstreamcl.netSettObj.PANID = "" Then
                UltraButton1.Enabled = True
                UltraButton1.Text = "Connect"
                progressLbl.Text = ""
                progressLbl.BackColor = Color.Transparent
                progressLbl.Visible = False
                ' Leaving the network empties the list, so a new scan is needed before joining
                ' again.
                UltraListView1.Items.Clear()
            Else
                Dim networklist As New UltraWinListView.UltraListViewItem
                UltraListView1.Items.Clear()
                UltraButton1.Enabled = True
                port = CInt("&H" & gulfstreamcl.netSettObj.NetworkChannel.Substring(2))
                UltraButton1.Text = "Disconnect"
                progressLbl.Text = "Net ID: " + gulfstreamcl.netSettObj.PANID + " - Chnl: " + port.ToString
                progressLbl.Text += Chr(13) + Chr(10) + "Extended Net ID: " + gulfstreamcl.netSettObj.extPANID
                progressLbl.BackColor = Color.LightGreen
                progressLbl.Visible = True
                networklist.Value = "Connected: Channel " + port.ToString + ": network ID " + gulfstreamcl.netSettObj.PANID
                networklist.Value += " Extended ID " + gulfstreamcl.netSettObj.extPANID
                networklist.Appearance.ForeColor = Color.Green
                networklist.Tag = 0
                networklist.Appearance.Image = 5
                UltraListView1.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.List
                UltraListView1.Items.Add(networklist)
                ' Refreshes devices automatically only when mainForm exists, this form did not
                ' create the network, and AutoDownload is on.
                If (mainForm Is Nothing) = False And boolcreatednetwork = False And AutoDownload Then
                    RefreshDevices()
                End If
            End If
        End If
    End Sub

    Private Sub UltraButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UltraButton2.Click
        ' On close, the refresh runs in the opposite case, when mainForm is Nothing, and only if
        ' connected to a network that this form did not create.
        If mainForm Is Nothing And (gulfstreamcl.netSettObj.PANID = "") = False And boolcreatednetwork = False Then
            RefreshDevices()
        End If
        Me.Close()
    End Sub
    Private Sub UltraListView1_ItemActivated(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemActivatedEventArgs) Handles UltraListView1.ItemActivated
        If e.Item Is Nothing = False Then
            ' Red marks a network that does not permit joining, so only those items show the
            ' tooltip; the index is still recorded either way.
            If e.Item.Appearance.ForeColor = Color.Red Then
                UltraToolTipManager1.ShowToolTip(UltraListView1)
            Else
                UltraToolTipManager1.HideToolTip()
            End If
            ' The Tag set when the item was built becomes the index the join handlers use.
            id = CInt(e.Item.Tag)
        Else
            UltraToolTipManager1.HideToolTip()
        End If
    End Sub

    Private Sub UltraListView1_ItemDoubleClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemDoubleClickEventArgs) Handles UltraListView1.ItemDoubleClick
        If gulfstreamcl.netSettObj.PANID = "" Then
            ' Same join sequence as UltraButton1_Click, using the id recorded by the preceding
            ' activation; it does nothing while already connected.
            If gulfstreamcl.PanList(id) Is Nothing Then
                MsgBox("Please select a network to join")
            Else
                UltraButton1.Enabled = False
                gulfstreamcl.JoinNetwork(2, id, 3, True)
                gulfstreamcl.netSettObj.PANID = gulfstreamcl.PanList(id).ID
                gulfstreamcl.netSettObj.extPANID = gulfstreamcl.PanList(id).extPanID
                gulfstreamcl.netSettObj.NetworkChannel = gulfstreamcl.PanList(id).Channel
            End If
        End If
    End Sub
End Class
