Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinListView

''' <summary>
''' Scene editor, shown in the main form's panel for the scene CurrentScene (a SceneList index).
''' FillScenes fills it: a SceneCtrl tile per load on controlPnl, the device buttons (devlb) and
''' bridge events (eventslb) that trigger the scene. Add Devices adds or removes loads
''' (AddDeviceFrm); a double-click on a button or an event opens it.
''' </summary>
Public Class ScenesFrm

    Private devItem As UltraListViewItem
    Private eventItem As UltraListViewItem

    Private Sub UltraToolbarsManager1_ToolClick(ByVal sender As Object, ByVal e As ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Dim i, j As Integer
        Try
            Select Case e.Tool.Key
                Case "Send All"
                    For i = 0 To gulfstreamcl.SceneList.Count - 1
                        For j = 0 To gulfstreamcl.SceneList(i).loads.Count - 1
                            If gulfstreamcl.SceneList(i).loads(j) IsNot Nothing Then gulfstreamcl.SendScene(j, i, 22)
                        Next
                    Next
                Case "Send Scene"
                    For j = 0 To gulfstreamcl.SceneList(CurrentScene).loads.Count - 1
                        If gulfstreamcl.SceneList(CurrentScene).loads(j) IsNot Nothing Then gulfstreamcl.SendScene(j, CurrentScene, 22)
                    Next
                Case "Activate Scene"
                    gulfstreamcl.ActivateScene(CurrentScene)
                Case "Deactivate Scene"
                    gulfstreamcl.DeactivateScene(CurrentScene)
                Case "Add Devices"
                    addDeviceForm = New AddDeviceFrm
                    addDeviceForm.ShowDialog()
            End Select
        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting " & e.Tool.Key & ": " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub nameBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nameBox.KeyPress
        nameBox.Tag = "TRUE"
        If e.KeyChar = Chr(13) Then RenameScene()
    End Sub

    Private Sub nameBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nameBox.Leave
        If nameBox.Tag = "TRUE" Then RenameScene()
    End Sub

    ''' <summary>
    ''' Renames the scene as the scene tree's label edit does: at most 20 characters, and the name
    ''' is sent to every load (cluster 26).
    ''' </summary>
    Private Sub RenameScene()
        nameBox.Tag = ""
        gulfstreamcl.SceneList(CurrentScene).Name = nameBox.Text
        mainForm.ChangeNodeName(mainForm.SceneTree.GetNodeByKey("SCENE" & AddZeroes(CurrentScene, 3)), nameBox.Text)
        For i As Integer = 0 To gulfstreamcl.SceneList(CurrentScene).loads.Count - 1
            If gulfstreamcl.SceneList(CurrentScene).loads(i) IsNot Nothing Then gulfstreamcl.SendScene(i, CurrentScene, 26)
        Next
    End Sub

    Private Sub devlb_ItemActivated(ByVal sender As Object, ByVal e As ItemActivatedEventArgs) Handles devlb.ItemActivated
        devItem = e.Item
    End Sub

    ''' <summary>Opens the device at the button; the tag is the button (2 digits) then the device (3).</summary>
    Private Sub devlb_ItemDoubleClick(ByVal sender As Object, ByVal e As ItemDoubleClickEventArgs) Handles devlb.ItemDoubleClick
        If devItem Is Nothing Then Exit Sub
        CurrentDevice = CInt(CStr(devItem.Tag).Substring(2, 3))
        pnlView = "DEVICE" & AddZeroes(CurrentDevice, 3)
        ShowDevice(CurrentDevice, CInt(CStr(devItem.Tag).Substring(0, 2)))
    End Sub

    Private Sub eventslb_ItemActivated(ByVal sender As Object, ByVal e As ItemActivatedEventArgs) Handles eventslb.ItemActivated
        eventItem = e.Item
    End Sub

    ''' <summary>Opens the event; the tag is the event (2 digits) then the bridge (3).</summary>
    Private Sub eventslb_ItemDoubleClick(ByVal sender As Object, ByVal e As ItemDoubleClickEventArgs) Handles eventslb.ItemDoubleClick
        If eventItem Is Nothing Then Exit Sub
        CurrentDevice = CInt(CStr(eventItem.Tag).Substring(2, 3))
        showevent(CInt(CStr(eventItem.Tag).Substring(0, 2)), CStr(CurrentDevice))
        FillScenes()
    End Sub

End Class
