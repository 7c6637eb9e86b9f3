Partial Public Class EventFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents activeCB As System.Windows.Forms.CheckBox
    Friend WithEvents pmRB As System.Windows.Forms.RadioButton
    Friend WithEvents amRB As System.Windows.Forms.RadioButton
    Friend WithEvents SunsetRB As System.Windows.Forms.RadioButton
    Friend WithEvents sunriseRB As System.Windows.Forms.RadioButton
    Friend WithEvents afterRB As System.Windows.Forms.RadioButton
    Friend WithEvents beforeRB As System.Windows.Forms.RadioButton
    Friend WithEvents astroCB As System.Windows.Forms.CheckBox
    Friend WithEvents DecemberCB As System.Windows.Forms.CheckBox
    Friend WithEvents NovemberCB As System.Windows.Forms.CheckBox
    Friend WithEvents OctoberCB As System.Windows.Forms.CheckBox
    Friend WithEvents SeptemberCB As System.Windows.Forms.CheckBox
    Friend WithEvents AugustCB As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAll2CB As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAllCB As System.Windows.Forms.CheckBox
    Friend WithEvents actDayCB As System.Windows.Forms.CheckBox
    Friend WithEvents actNightCB As System.Windows.Forms.CheckBox
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TestBtn1 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents Cancelbtn As Infragistics.Win.Misc.UltraButton
    Friend WithEvents submitBtn As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblStatus As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents OffRB As System.Windows.Forms.RadioButton
    Friend WithEvents OnRB As System.Windows.Forms.RadioButton
    Friend WithEvents sceneBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents SceneLbl As System.Windows.Forms.Label
    Friend WithEvents NameTB As System.Windows.Forms.TextBox
    Friend WithEvents lblSeparator1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents nameLbl As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Minutebox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents HourBox As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents monthGB As System.Windows.Forms.GroupBox
    Friend WithEvents JulyCB As System.Windows.Forms.CheckBox
    Friend WithEvents JuneCB As System.Windows.Forms.CheckBox
    Friend WithEvents MayCB As System.Windows.Forms.CheckBox
    Friend WithEvents AprilCB As System.Windows.Forms.CheckBox
    Friend WithEvents MarchCB As System.Windows.Forms.CheckBox
    Friend WithEvents FebruaryCB As System.Windows.Forms.CheckBox
    Friend WithEvents janCB As System.Windows.Forms.CheckBox
    Friend WithEvents DaysGB As System.Windows.Forms.GroupBox
    Friend WithEvents SundayCB As System.Windows.Forms.CheckBox
    Friend WithEvents SaturdayCB As System.Windows.Forms.CheckBox
    Friend WithEvents FridayCB As System.Windows.Forms.CheckBox
    Friend WithEvents ThursdayCB As System.Windows.Forms.CheckBox
    Friend WithEvents WednesdayCB As System.Windows.Forms.CheckBox
    Friend WithEvents TuesdayCB As System.Windows.Forms.CheckBox
    Friend WithEvents MondayCB As System.Windows.Forms.CheckBox
    Friend WithEvents TestBtn2 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CancelBtn2 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents submitBtn2 As Infragistics.Win.Misc.UltraButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents TimeLbl As System.Windows.Forms.Label
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage

#Region "Public Procedures"


    ''' <summary>
    ''' Each KeyUp handler stores the string "TRUE" in its own control's Tag to mark that control as
    ''' changed from the keyboard. Any key released while the control has focus sets the mark,
    ''' whatever e.KeyCode is. Nothing in this class clears it.
    ''' </summary>
    Private Sub AugustCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles AugustCB.KeyUp
        AugustCB.Tag = "TRUE"
    End Sub
    Private Sub SeptemberCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SeptemberCB.KeyUp
        SeptemberCB.Tag = "TRUE"
    End Sub
    Private Sub OctoberCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles OctoberCB.KeyUp
        OctoberCB.Tag = "TRUE"
    End Sub
    Private Sub NovemberCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles NovemberCB.KeyUp
        NovemberCB.Tag = "TRUE"
    End Sub
    Private Sub DecemberCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DecemberCB.KeyUp
        DecemberCB.Tag = "TRUE"
    End Sub
    Private Sub activeCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles activeCB.KeyUp
        activeCB.Tag = "TRUE"
    End Sub
    Private Sub astroCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles astroCB.KeyUp
        astroCB.Tag = "TRUE"
    End Sub
    Private Sub CheckAllCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles CheckAllCB.KeyUp
        CheckAllCB.Tag = "TRUE"
    End Sub
    Private Sub CheckAll2CB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles CheckAll2CB.KeyUp
        CheckAll2CB.Tag = "TRUE"
    End Sub
    Private Sub amRB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles amRB.KeyUp
        amRB.Tag = "TRUE"
    End Sub
    Private Sub pmRB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles pmRB.KeyUp
        pmRB.Tag = "TRUE"
    End Sub
    Private Sub beforeRB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles beforeRB.KeyUp
        beforeRB.Tag = "TRUE"
    End Sub
    Private Sub afterRB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles afterRB.KeyUp
        afterRB.Tag = "TRUE"
    End Sub
    Private Sub sunriseRB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles sunriseRB.KeyUp
        sunriseRB.Tag = "TRUE"
    End Sub
    Private Sub SunsetRB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SunsetRB.KeyUp
        SunsetRB.Tag = "TRUE"
    End Sub
    ''' <summary>
    ''' Checking night clears day. That raises actDayCB_CheckedChanged, which does nothing because
    ''' day is now unchecked, so the pair cannot loop. Both may still be unchecked at once.
    ''' </summary>
    Private Sub actNightCB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles actNightCB.CheckedChanged
        If actNightCB.Checked Then
            actDayCB.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' This mirrors the night handler, so after either box changes, at most one of day and night is
    ''' checked.
    ''' </summary>
    Private Sub actDayCB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles actDayCB.CheckedChanged
        If actDayCB.Checked Then
            actNightCB.Checked = False
        End If
    End Sub
    Private Sub OnRB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OnRB.CheckedChanged

    End Sub

#End Region

#Region "Event"

    ''' <summary>The event edited: eventlist index eventid of the bridge at DeviceList index deviceid.</summary>
    Public eventid As Integer
    ''' <summary>
    ''' The form reads both fields in its Load handler, so the caller must set deviceid and eventid
    ''' before the form is shown; nothing here checks that they are in range.
    ''' </summary>
    Public deviceid As Integer

    ''' <summary>
    ''' InitializeComponent lives in the other part of this partial class and creates the controls
    ''' declared above, so it must run before any handler touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The order is the contract with the Days string: index 0 is Sunday and index 6 is Saturday. A
    ''' new array is built on each call, so DayBoxes(i) in a loop rebuilds it every pass.
    ''' </summary>
    Private Function DayBoxes() As CheckBox()
        Return New CheckBox() {SundayCB, MondayCB, TuesdayCB, WednesdayCB, ThursdayCB, FridayCB, SaturdayCB}
    End Function

    ''' <summary>
    ''' Index 0 is January and index 11 is December, matching the character positions of the Months
    ''' string read in Load and written in SaveEvent.
    ''' </summary>
    Private Function MonthBoxes() As CheckBox()
        Return New CheckBox() {janCB, FebruaryCB, MarchCB, AprilCB, MayCB, JuneCB, JulyCB, AugustCB, SeptemberCB, OctoberCB, NovemberCB, DecemberCB}
    End Function

    ''' <summary>
    ''' Shows the event. Days start with Sunday and months with January, one "0" or "1" each, as
    ''' LoadEvents reads them. Hours run 0 to 12: a clock time with AM or PM, or the hours before
    ''' or after sunrise or sunset.
    ''' </summary>
    Private Sub EventFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ev As JetStream_Lib.Events = gulfstreamcl.DeviceList(deviceid).eventlist(eventid)
        Dim i As Integer
        Me.Text = ev.Name & " - Event"
        NameTB.Text = ev.Name
        activeCB.Checked = ev.Active
        ' OffRB is set from the negation so that exactly one of the On and Off pair starts
        ' checked; the same pattern is used for AM/PM, sunrise/sunset and before/after below.
        OnRB.Checked = ev.SceneOn
        OffRB.Checked = Not ev.SceneOn
        actDayCB.Checked = ev.ActivateDayMode
        actNightCB.Checked = ev.ActivateNightMode
        ' Items are added in SceneList order into what is taken to be an empty combo, so list
        ' index i is also item index i. If no scene's ID equals ev.SceneID, nothing is selected,
        ' and SaveEvent then keeps the old SceneID.
        For i = 0 To gulfstreamcl.SceneList.Count - 1
            sceneBox.Items.Add(gulfstreamcl.SceneList(i).Name)
            sceneBox.Items(sceneBox.Items.Count - 1).DataValue = gulfstreamcl.SceneList(i).ID
            ' Each item carries the scene ID in DataValue, so saving goes by ID and not by the
            ' shown name.
            If gulfstreamcl.SceneList(i).ID = ev.SceneID Then sceneBox.SelectedIndex = i
        Next
        ' Item index equals the hour value, so a stored Hour of "7" or "07" both give CInt 7 and
        ' select index 7. An empty Hour, or one above 12, leaves no hour selected.
        For i = 0 To 12
            HourBox.Items.Add(i.ToString)
            If ev.Hour <> "" AndAlso CInt(ev.Hour) = i Then HourBox.SelectedIndex = i
        Next
        ' The minute list runs 0 to 59 by the same index-equals-value rule. Each entry's text is
        ' whatever AddZeroes returns for i and width 2, and that text is what SaveEvent later
        ' stores in ev.Minutes.
        For i = 0 To 59
            Minutebox.Items.Add(AddZeroes(i, 2))
            If ev.Minutes <> "" AndAlso CInt(ev.Minutes) = i Then Minutebox.SelectedIndex = i
        Next
        amRB.Checked = ev.AM
        pmRB.Checked = Not ev.AM
        astroCB.Checked = ev.UseAstro
        sunriseRB.Checked = ev.Sunrise
        SunsetRB.Checked = Not ev.Sunrise
        beforeRB.Checked = ev.BeforeAstro
        afterRB.Checked = Not ev.BeforeAstro
        For i = 0 To 6
            ' A Days string shorter than seven characters leaves the missing days unchecked, and
            ' any character other than "1" counts as unchecked. For example, "0100010" checks
            ' positions 1 and 5, which are Monday and Friday.
            DayBoxes(i).Checked = (ev.Days.Length > i AndAlso ev.Days.Substring(i, 1) = "1")
        Next
        For i = 0 To 11
            ' With the same rule, "110000000001" checks January, February and December. A short or
            ' empty Months string simply leaves the later months unchecked.
            MonthBoxes(i).Checked = (ev.Months.Length > i AndAlso ev.Months.Substring(i, 1) = "1")
        Next
        ' This explicit call is needed because astroCB_CheckedChanged runs only when the value
        ' actually changes. An event loaded with UseAstro False raises no change, so without this
        ' call the enable states would keep their designer defaults.
        ShowTimeMode()
        ' The status label is built from the controls after they are all filled. Within this class
        ' it is refreshed only here and at the end of SaveEvent, so it shows the state as of load
        ' or the last save.
        ShowStatus()
    End Sub

    Private Sub astroCB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles astroCB.CheckedChanged
        ShowTimeMode()
    End Sub

    ''' <summary>Sunrise or sunset events take an offset before or after it instead of AM or PM.</summary>
    Private Sub ShowTimeMode()
        ' The two group boxes are enabled only in sunrise/sunset mode, and AM/PM only outside it.
        ' The disabled controls keep their values, and SaveEvent stores all of them whichever mode
        ' is active.
        GroupBox1.Enabled = astroCB.Checked
        GroupBox2.Enabled = astroCB.Checked
        amRB.Enabled = Not astroCB.Checked
        pmRB.Enabled = Not astroCB.Checked
    End Sub

    Private Sub ShowStatus()
        ' Non-astro example: HourBox "7", Minutebox "30" and PM checked give "7:30 PM". In astro
        ' mode the line is rebuilt, so with before and sunset the same values give "7 h 30 min
        ' before sunset".
        Dim status As String = HourBox.Text & ":" & Minutebox.Text
        Dim active As String = "Inactive"
        Dim onoff As String = " Off"
        If astroCB.Checked Then
            status = HourBox.Text & " h " & Minutebox.Text & " min "
            If beforeRB.Checked Then
                status &= "before "
            Else
                status &= "after "
            End If
            If sunriseRB.Checked Then
                status &= "sunrise"
            Else
                status &= "sunset"
            End If
        ElseIf amRB.Checked Then
            status &= " AM"
        Else
            status &= " PM"
        End If
        If activeCB.Checked Then active = "Active"
        If OnRB.Checked Then onoff = " On"
        ' The label is assembled as "Event Status: " followed by Active or Inactive, the time
        ' text, "Scene " plus the combo's shown text, and On or Off. If no scene is selected, the
        ' scene part is empty.
        lblStatus.Text = "Event Status: " & active & " - " & status & " - Scene " & sceneBox.Text & onoff
    End Sub

    Private Sub CheckAllCB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAllCB.CheckedChanged
        ' When the Tag is still Nothing, VB compares it as an empty string, so the handler exits.
        ' The guard blocks any cascade to the day boxes until the user has clicked or keyed this
        ' box. The Tag is never reset, so after that every change cascades.
        If CheckAllCB.Tag <> "TRUE" Then Exit Sub
        For Each box As CheckBox In DayBoxes()
            box.Checked = CheckAllCB.Checked
        Next
    End Sub

    Private Sub CheckAll2CB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAll2CB.CheckedChanged
        ' This is the same guard as for the day boxes, applied here to the twelve month boxes.
        If CheckAll2CB.Tag <> "TRUE" Then Exit Sub
        For Each box As CheckBox In MonthBoxes()
            box.Checked = CheckAll2CB.Checked
        Next
    End Sub

    Private Sub CheckAll_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckAllCB.MouseDown, CheckAll2CB.MouseDown
        ' sender is typed Object, so the Tag assignment is late-bound. MouseDown arrives before
        ' the click toggles the box, so the mark is already set when the CheckedChanged handlers
        ' test it.
        sender.Tag = "TRUE"
    End Sub

    ''' <summary>
    ''' Copies the form into the event and sends it to the bridge: an active event (cluster 262),
    ''' an inactive one removed (cluster 263), since the bridge keeps no inactive events. The tree
    ''' shows the new name and state.
    ''' </summary>
    Private Sub SaveEvent()
        ' Nothing is written to ev until this method runs. Closing through Cancel therefore leaves
        ' the event as it was loaded, unless Test has already saved it.
        Dim ev As JetStream_Lib.Events = gulfstreamcl.DeviceList(deviceid).eventlist(eventid)
        Dim i As Integer
        ev.Name = NameTB.Text
        ev.Active = activeCB.Checked
        ev.SceneOn = OnRB.Checked
        ev.ActivateDayMode = actDayCB.Checked
        ev.ActivateNightMode = actNightCB.Checked
        ' Each selection guard keeps the previous stored value when its combo has no selection.
        ' For example, an event loaded with an empty Hour keeps "" unless an hour is picked.
        If sceneBox.SelectedIndex >= 0 Then ev.SceneID = CInt(sceneBox.SelectedItem.DataValue)
        If HourBox.SelectedIndex >= 0 Then ev.Hour = HourBox.SelectedItem.ToString
        If Minutebox.SelectedIndex >= 0 Then ev.Minutes = Minutebox.SelectedItem.ToString
        ev.AM = amRB.Checked
        ev.UseAstro = astroCB.Checked
        ev.Sunrise = sunriseRB.Checked
        ev.BeforeAstro = beforeRB.Checked
        ' Days and Months are rebuilt from scratch at fixed lengths of 7 and 12. A shorter string
        ' that came in at load is therefore saved back at full length, with "0" in the missing
        ' positions.
        ev.Days = ""
        For i = 0 To 6
            If DayBoxes(i).Checked Then
                ev.Days &= "1"
            Else
                ev.Days &= "0"
            End If
        Next
        ev.Months = ""
        For i = 0 To 11
            If MonthBoxes(i).Checked Then
                ev.Months &= "1"
            Else
                ev.Months &= "0"
            End If
        Next
        ' The key has to match the one used when the device tree was built. If no node is found,
        ' the tree is left unchanged but the save still goes on to the bridge step.
        Dim node As Infragistics.Win.UltraWinTree.UltraTreeNode = mainForm.DeviceTree.GetNodeByKey("EVENT" & AddZeroes(eventid, 2) & AddZeroes(deviceid, 3))
        If node IsNot Nothing Then
            mainForm.ChangeNodeName(node, ev.Name)
            mainForm.ChangeEventIcon(node, ev.Active)
        End If
        ' This uses And rather than AndAlso, so DeviceList(deviceid) is evaluated even when not
        ' connected. When either condition is False, the changes stay only in the local event
        ' list.
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(deviceid).Captured Then
            If ev.Active Then
                gulfstreamcl.SendEvent(deviceid, eventid)
            Else
                gulfstreamcl.RemoveEvent(deviceid, eventid)
            End If
        End If
        ' The title is refreshed because NameTB may have renamed the event.
        Me.Text = ev.Name & " - Event"
        ShowStatus()
    End Sub

    Private Sub submitBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles submitBtn.Click, submitBtn2.Click
        ' Both tab pages' submit buttons share this handler. It saves unconditionally, with no
        ' validation of the fields, then closes the form.
        SaveEvent()
        Me.Close()
    End Sub

    ''' <summary>Sends the event as it stands and runs it on the bridge's clock (TestEventFrm).</summary>
    Private Sub TestBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestBtn1.Click, TestBtn2.Click
        ' The event is saved only when a send is possible. Otherwise nothing is written and only
        ' the message box appears.
        If gulfstreamcl.Connected And gulfstreamcl.DeviceList(deviceid).Captured Then
            ' Saving first means the bridge and the test dialog both work from the event exactly
            ' as the form now shows it. This save is not undone if the user later presses Cancel.
            SaveEvent()
            Dim testForm As New TestEventFrm
            ' CurrentDevice is shared state set just before the modal dialog opens, so
            ' TestEventFrm can read the device from it during its run.
            CurrentDevice = deviceid
            testForm.eventid = eventid
            testForm.testevent = gulfstreamcl.DeviceList(deviceid).eventlist(eventid)
            testForm.ShowDialog()
        Else
            MsgBox("Could not test event. Not connected to Base Station", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub Cancelbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancelbtn.Click, CancelBtn2.Click
        ' Both cancel buttons share this handler, which only closes the form, discarding any edits
        ' not yet saved.
        Me.Close()
    End Sub

#End Region

End Class
