' Keeps the main window's two navigator trees in step with the floor, room, device, event and
' scene lists held by gulfstreamcl, and turns clicks, label edits and drags in those trees into
' panel changes and updates sent through gulfstreamcl. devTreeUpdate and sceneTreeUpdate rebuild
' their trees from scratch on the UI thread, re-posting themselves there with BeginInvoke when
' called from another thread. Each node key is a fixed prefix (FLOOR, ROOM, DEVICE, EVENT, SCENE)
' followed by a list index, and the click, edit and menu handlers read that index back with
' fixed-offset Substring calls. pnlView and CurrentNode carry the selected item across rebuilds
' and menu switches, and closing is held back while sends are outstanding, otherwise tearing
' things down in a fixed order.
Imports Infragistics.Win.UltraWinTree
Imports System.Threading
Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Left Nothing unless assigned elsewhere; killthreads tests it for Nothing before calling
    ''' Abort.
    ''' </summary>
    Private FadeOutThread As Thread

#Region " Update Treeview Subroutines "

    ''' <summary>
    ''' Rebuilds the device tree in three passes: floors with their rooms, then floorless rooms,
    ''' then devices, and finally each device's events. Any exception during the first three passes
    ''' is swallowed by the empty Catch, so the tree keeps whatever nodes were added up to that
    ''' point.
    ''' </summary>
    Private Sub devTreeUpdate()
        'updates the deviceTree treeview
        If Me.InvokeRequired Then
            ' Off the UI thread the call is queued with BeginInvoke and returns at once, so the
            ' rebuild runs later on the form's own thread and callers cannot rely on the tree
            ' being updated when this returns.
            Dim x As New refreshDevTree(AddressOf devTreeUpdate)
            Me.BeginInvoke(x, New Object() {})
            Exit Sub
        End If
        Dim DeviceChildNode As UltraTreeNode 'device node
        Dim EventChildNode As UltraTreeNode 'device event node
        Dim FloorChildNode As UltraTreeNode 'floor node
        Dim RoomChildNode As UltraTreeNode 'room node
        ' These counters are shared across the passes below; d is reused for both the device pass
        ' and the event pass.
        Dim d, rm, ev As Integer
        Try
            ' Clearing detaches every old node, including the one CurrentNode points at. Each pass
            ' below compares the old node's key string with each new key and re-points CurrentNode
            ' at the matching new node, so the selection survives the rebuild.
            mainForm.DeviceTree.Nodes.Clear() 'instead of DeviceTree.Nodes(0).Nodes.Clear
            If gulfstreamcl.DeviceList Is Nothing Then
                RootNode = mainForm.DeviceTree.Nodes.Add("ROOT", "JetStream(0)")
            Else
                ' The root label shows the count from returnDeviceCount in brackets, or 0 when
                ' there is no device list.
                RootNode = mainForm.DeviceTree.Nodes.Add("ROOT", "JetStream(" & returnDeviceCount().ToString & ")")
            End If

            ' Floors are keyed by their list index, so floor 4 becomes the node under key FLOOR
            ' plus the two-character AddZeroes form of 4. Inactive floors get no node, and neither
            ' do the rooms assigned to them.
            For r As Integer = 0 To gulfstreamcl.FloorList.Count - 1
                If gulfstreamcl.FloorList(r).Active Then
                    FloorChildNode = RootNode.Nodes.Add("FLOOR" & AddZeroes(r, 2), gulfstreamcl.FloorList(r).Name)
                    If CurrentNode IsNot Nothing Then
                        If FloorChildNode.Key = CurrentNode.Key Then
                            CurrentNode = FloorChildNode
                        End If
                    End If
                    For rm = 0 To gulfstreamcl.RoomList.Count - 1
                        ' A room is placed here only when its FloorID equals this floor's index. A
                        ' room whose FloorID is 0 or above but names an inactive floor, or a floor
                        ' index past the end of FloorList, gets no node anywhere.
                        If gulfstreamcl.RoomList(rm).FloorID >= 0 And gulfstreamcl.RoomList(rm).Active Then
                            If gulfstreamcl.RoomList(rm).FloorID = r Then
                                RoomChildNode = FloorChildNode.Nodes.Add("ROOM" & AddZeroes(rm, 2), gulfstreamcl.RoomList(rm).Name)
                                If CurrentNode IsNot Nothing Then
                                    If RoomChildNode.Key = CurrentNode.Key Then
                                        CurrentNode = RoomChildNode
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If 'gulfstreamcl.FloorList(r).Active Then
            Next
            ' Only rooms with FloorID exactly -1 hang directly off the root; other negative
            ' FloorIDs are never placed.
            For rm = 0 To gulfstreamcl.RoomList.Count - 1
                If gulfstreamcl.RoomList(rm).Active Then
                    If gulfstreamcl.RoomList(rm).FloorID = -1 Then
                        RoomChildNode = RootNode.Nodes.Add("ROOM" & AddZeroes(rm, 2), gulfstreamcl.RoomList(rm).Name)
                        If CurrentNode IsNot Nothing Then
                            If RoomChildNode.Key = CurrentNode.Key Then
                                CurrentNode = RoomChildNode
                            End If
                        End If
                    End If
                End If
            Next
            ' Each active device goes under its room node if RoomID is 0 or above and that room
            ' has a node. Otherwise it goes under its floor node if FloorID is 0 or above and that
            ' floor has a node, and otherwise under the root. Inactive and Nothing entries get no
            ' node.
            For d = 0 To gulfstreamcl.DeviceList.Count - 1
                If gulfstreamcl.DeviceList(d) IsNot Nothing Then
                    If gulfstreamcl.DeviceList(d).RoomID >= 0 And gulfstreamcl.DeviceList(d).Active Then
                        ' GetNodeByKey searches the whole tree, so it finds a room whether it sits
                        ' under a floor or under the root. It returns Nothing when the room was
                        ' skipped above, which sends the device on to the floor or root branches.
                        RoomChildNode = mainForm.DeviceTree.GetNodeByKey("ROOM" & AddZeroes(gulfstreamcl.DeviceList(d).RoomID, 2))
                        If RoomChildNode IsNot Nothing Then
                            ' Device keys use three characters for the index where floors and
                            ' rooms use two. DeviceTree_MouseDown, DeviceTree_AfterLabelEdit and
                            ' ExpMenu_GroupClick read it back with Substring(6, 3), so this width
                            ' must stay in step with those offsets.
                            DeviceChildNode = RoomChildNode.Nodes.Add("DEVICE" & AddZeroes(d, 3), gulfstreamcl.DeviceList(d).Name)
                            If CurrentNode IsNot Nothing Then
                                If (DeviceChildNode.Key = CurrentNode.Key) Then
                                    CurrentNode = DeviceChildNode
                                End If
                            End If
                            ' The icon is set only after the node exists, using the device index
                            ' d.
                            ChangeDevIcon(DeviceChildNode, d)
                        ElseIf gulfstreamcl.DeviceList(d).FloorID >= 0 Then 'device has a floor id
                            FloorChildNode = mainForm.DeviceTree.GetNodeByKey("FLOOR" & AddZeroes(gulfstreamcl.DeviceList(d).FloorID, 2))
                            If FloorChildNode IsNot Nothing Then
                                DeviceChildNode = FloorChildNode.Nodes.Add("DEVICE" & AddZeroes(d, 3), gulfstreamcl.DeviceList(d).Name)
                                If CurrentNode IsNot Nothing Then
                                    If (DeviceChildNode.Key = CurrentNode.Key) Then
                                        CurrentNode = DeviceChildNode
                                    End If
                                End If
                                ChangeDevIcon(DeviceChildNode, d)
                            Else
                                DeviceChildNode = RootNode.Nodes.Add("DEVICE" & AddZeroes(d, 3), gulfstreamcl.DeviceList(d).Name)                   'add device off root
                                If CurrentNode IsNot Nothing Then
                                    If (DeviceChildNode.Key = CurrentNode.Key) Then
                                        CurrentNode = DeviceChildNode
                                    End If
                                End If
                                ChangeDevIcon(DeviceChildNode, d)
                            End If
                        Else
                            DeviceChildNode = RootNode.Nodes.Add("DEVICE" & AddZeroes(d, 3), gulfstreamcl.DeviceList(d).Name)
                            If CurrentNode IsNot Nothing Then
                                If (DeviceChildNode.Key = CurrentNode.Key) Then
                                    CurrentNode = DeviceChildNode
                                End If
                            End If
                            ChangeDevIcon(DeviceChildNode, d)
                        End If
                    ElseIf gulfstreamcl.DeviceList(d).FloorID >= 0 And gulfstreamcl.DeviceList(d).Active Then
                        FloorChildNode = mainForm.DeviceTree.GetNodeByKey("FLOOR" & AddZeroes(gulfstreamcl.DeviceList(d).FloorID, 2))
                        If FloorChildNode IsNot Nothing Then
                            DeviceChildNode = FloorChildNode.Nodes.Add("DEVICE" & AddZeroes(d, 3), gulfstreamcl.DeviceList(d).Name)
                            If CurrentNode IsNot Nothing Then
                                If (DeviceChildNode.Key = CurrentNode.Key) Then
                                    CurrentNode = DeviceChildNode
                                End If
                            End If
                            ChangeDevIcon(DeviceChildNode, d)
                        Else
                            DeviceChildNode = RootNode.Nodes.Add("DEVICE" & AddZeroes(d, 3), gulfstreamcl.DeviceList(d).Name)
                            If CurrentNode IsNot Nothing Then
                                If (DeviceChildNode.Key = CurrentNode.Key) Then
                                    CurrentNode = DeviceChildNode
                                End If
                            End If
                            ChangeDevIcon(DeviceChildNode, d)
                        End If
                    ElseIf gulfstreamcl.DeviceList(d).Active Then
                        DeviceChildNode = RootNode.Nodes.Add("DEVICE" & AddZeroes(d, 3), gulfstreamcl.DeviceList(d).Name)
                        If CurrentNode IsNot Nothing Then
                            If (DeviceChildNode.Key = CurrentNode.Key) Then
                                CurrentNode = DeviceChildNode
                            End If
                        End If
                        ChangeDevIcon(DeviceChildNode, d)
                    End If
                End If
            Next
        Catch
        End Try
        ' The expand step runs even when the build above failed part way.
        If ExpandAll = True Then
            DeviceTree.ExpandAll()
        Else
            RootNode.Expanded = True 'expand the root node
        End If
        If gulfstreamcl.DeviceList IsNot Nothing Then
        ' Events are added only under device nodes that were actually built, so inactive devices
        ' and devices that failed to place get none.
        For d = 0 To gulfstreamcl.DeviceList.Count - 1 'finally, populate events
            If gulfstreamcl.DeviceList(d) IsNot Nothing Then
                DeviceChildNode = mainForm.DeviceTree.GetNodeByKey("DEVICE" & AddZeroes(d, 3))
                If DeviceChildNode IsNot Nothing Then
                For ev = 0 To gulfstreamcl.DeviceList(d).eventlist.Count - 1
                    ' An event key puts the two-character event index before the three-character
                    ' device index, so the same event position under different devices still gets
                    ' a distinct key.
                    EventChildNode = DeviceChildNode.Nodes.Add("EVENT" & AddZeroes(ev, 2) & AddZeroes(d, 3), gulfstreamcl.DeviceList(d).eventlist(ev).Name)
                    If CurrentNode IsNot Nothing Then
                        If (EventChildNode.Key = CurrentNode.Key) Then
                            CurrentNode = EventChildNode
                        End If
                    End If
                    ' Active events show image 4 from ImageList1; inactive ones show no image.
                    If gulfstreamcl.DeviceList(d).eventlist(ev).Active Then
                        EventChildNode.Override.NodeAppearance.Image = ImageList1.Images(4)
                    Else
                        EventChildNode.Override.NodeAppearance.Image = Nothing
                    End If
                Next
                End If
            End If
        Next d
        End If
        ' This restores pnlView from the current node (the root's view is "ROOTVIEW") and expands
        ' its parent and grandparent so the node is visible after the rebuild.
        If ReportIn = False And CurrentNode IsNot Nothing Then
            RootNode.Expanded = True 'expand the root node
            ' pnlView takes the node key as is, for example a ROOM key with its two-character
            ' index, so the Substring parsing in ExpMenu_GroupClick can later reopen the same
            ' view.
            pnlView = CurrentNode.Key
            If pnlView = "ROOT" Then pnlView = "ROOTVIEW"
            ' Only the parent and grandparent are opened, which covers a device inside a room
            ' inside a floor, the deepest layout the build produces below the root.
            If Not CurrentNode.Parent Is Nothing Then
                If CurrentNode.Parent IsNot RootNode Then
                    CurrentNode.Parent.Expanded = True
                    If Not CurrentNode.Parent.Parent Is Nothing Then
                        If CurrentNode.Parent IsNot RootNode Then
                            CurrentNode.Parent.Parent.Expanded = True
                        End If
                    End If
                End If
            End If
            ' The root is never handed to ActiveNode here, and any error that call raises is
            ' ignored.
            If CurrentNode IsNot RootNode Then
                CurrentNode.ExpandAll()
                Try
                    ActiveNode(CurrentNode)
                Catch
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the scene tree from gulfstreamcl.SceneList, marshalling to the UI thread the same
    ''' way devTreeUpdate does.
    ''' </summary>
    Private Sub sceneTreeUpdate()
        'populates the scene navigator tree
        If Me.InvokeRequired Then
            Dim d As New refreshSceneTree(AddressOf sceneTreeUpdate)
            Me.BeginInvoke(d, New Object() {})
            Exit Sub
        End If
        Try
            mainForm.SceneTree.Nodes.Clear()
            Dim SceneChildNode As UltraTreeNode
            Dim SceneRootNode As UltraTreeNode
            SceneRootNode = mainForm.SceneTree.Nodes.Add("ROOT", "Scenes")
            ' The sort rearranges SceneList itself, so the three-character index in each SCENE key
            ' is the scene's position after sorting by CompareListID, not its earlier position.
            gulfstreamcl.SceneList.Sort(AddressOf CompareListID)
            For s As Integer = 0 To gulfstreamcl.SceneList.Count - 1
                ' A scene whose name is exactly this marker string is labelled with the word Scene
                ' and its ID instead of its name.
                If gulfstreamcl.SceneList(s).Name = "@$PS" Then
                    SceneChildNode = SceneRootNode.Nodes.Add("SCENE" & AddZeroes(s, 3), "Scene " & gulfstreamcl.SceneList(s).ID)
                Else
                    SceneChildNode = SceneRootNode.Nodes.Add("SCENE" & AddZeroes(s, 3), gulfstreamcl.SceneList(s).Name)
                End If
            Next
            mainForm.SceneTree.Refresh()
            mainForm.SceneTree.ExpandAll()
        Catch
        End Try
    End Sub

#End Region

#Region " Navigator Subroutines "

    ''' <summary>
    ''' Switches the left panel between the project view (group 0) and the scene view (group 1),
    ''' reopening whatever item pnlView or CurrentScene last recorded.
    ''' </summary>
    Private Sub ExpMenu_GroupClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.GroupEventArgs) Handles ExpMenu.GroupClick
        'load proper menu
        Select Case (e.Group.Index)
            Case 0 'projects
                ' The panel is cleared and CurrentForm released only when the mode actually
                ' changes, so clicking the open group again keeps the current form and just
                ' re-shows the item.
                If DisplayMode <> 0 Then 'not projects
                    PnlFrm.Controls.Clear() 'clear old form
                    DisplayMode = 0
                    If CurrentForm IsNot Nothing Then
                        CurrentForm = Nothing
                    End If
                End If
                Try
                    DeviceTree.Focus()
                    Dim d, r As Integer
                    If pnlView.StartsWith("ROOM") Then
                        ' The index is cut out of pnlView at the same fixed offsets used to build
                        ' the keys and converted implicitly to Integer. For example, a pnlView of
                        ' ROOM03 reopens room 3.
                        r = pnlView.Substring(4, 2)
                        showRoom(r)
                        CurrentNode = DeviceTree.GetNodeByKey("ROOM" & AddZeroes(r, 2))
                        ' If no node has that key, ActiveNode becomes Nothing and the next line
                        ' throws; the Catch then leaves the panel as showRoom, showFloor or
                        ' ShowDevice left it.
                        DeviceTree.ActiveNode = CurrentNode
                        DeviceTree.ActiveNode.Selected = True
                    ElseIf pnlView.StartsWith("FLOOR") Then
                        d = pnlView.Substring(5, 2)
                        showFloor(d)
                        CurrentNode = DeviceTree.GetNodeByKey("FLOOR" & AddZeroes(d, 2))
                        DeviceTree.ActiveNode = CurrentNode
                        DeviceTree.ActiveNode.Selected = True
                    ElseIf pnlView.StartsWith("DEVICE") Then
                        d = pnlView.Substring(6, 3)
                        ShowDevice(d, 0)
                        CurrentNode = DeviceTree.GetNodeByKey("DEVICE" & AddZeroes(d, 3))
                        DeviceTree.ActiveNode = CurrentNode
                        DeviceTree.ActiveNode.Selected = True
                    Else
                        ' Any pnlView that is not a room, floor or device key, including ROOTVIEW
                        ' itself, falls back to the root view.
                        pnlView = "ROOTVIEW"
                        DeviceTree.ActiveNode = RootNode
                        DeviceTree.ActiveNode.Selected = True
                        showMCS()
                    End If
                Catch ex As Exception
                End Try
            Case 1 ' Scenes
                If DisplayMode <> 1 Then 'not scenes
                    PnlFrm.Controls.Clear() 'clear old form
                    DisplayMode = 1
                    If CurrentForm IsNot Nothing Then
                        CurrentForm = Nothing
                    End If
                End If
                Try
                    SceneTree.Focus()
                    ' A CurrentScene of -1 means no scene is open, so only the Scenes root node is
                    ' selected and no scene panel is shown.
                    If CurrentScene <> -1 Then
                        ShowScene(CurrentScene)
                    Else
                        CurrentNode = SceneTree.GetNodeByKey("ROOT")
                        SceneTree.ActiveNode = CurrentNode
                        SceneTree.ActiveNode.Selected = True
                    End If
                Catch
                End Try
        End Select
    End Sub

#End Region

#Region " Form Closing Routine "

    ''' <summary>
    ''' Shuts the application down in a fixed order: flag, optional deferral, current form, registry
    ''' settings, discovery, gulfstreamcl, worker threads, then every other open form.
    ''' </summary>
    Private Sub MainFrm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.InvokeRequired Then
            Dim x As New CloseMe(AddressOf MainFrm_FormClosing)
            Me.BeginInvoke(x, New Object() {sender, e})
            Exit Sub
        End If
        ' AppClosing is set before the deferral check, so it is already True while the close is
        ' being held back.
        AppClosing = True 'set the app closing flag
        ' While connected with both SendCount and AckArrCount above zero, the close is cancelled
        ' and ExitTimer is enabled instead, and none of the teardown below runs on this pass.
        If gulfstreamcl.Connected = True And gulfstreamcl.SendCount > 0 And gulfstreamcl.AckArrCount > 0 Then
            e.Cancel = True
            ExitTimer.Enabled = True
            Exit Sub
        End If
        If CurrentForm IsNot Nothing Then
            CurrentForm.Dispose()
        End If
        ' Settings are saved before gulfstreamcl is disposed and its threads are stopped.
        SaveRegSettings()
        If DiscoveryMode Then
            gulfstreamcl.EndDiscovery()
        End If
        gulfstreamcl.Dispose()
        killthreads()
        ExitTimer.Enabled = False
        Dim i As Integer
        Try
            ' The loop runs from the last index down to 0 because closing a form removes it from
            ' OpenForms, so counting down keeps the remaining indexes valid. This form is skipped
            ' because it is already closing.
            For i = (My.Application.OpenForms.Count - 1) To 0 Step -1
                If My.Application.OpenForms.Item(i) IsNot Me Then
                    My.Application.OpenForms.Item(i).Close()
                End If
            Next
        Catch ex As Exception
            ' If closing another form throws, Application.Exit ends the message loop and the
            ' remaining forms close with it.
            Application.Exit()
        End Try
    End Sub

    ''' <summary>
    ''' The Parser thread fields are created with the module; FadeOutThread is aborted only when
    ''' it has been set.
    ''' </summary>
    Private Sub killthreads()
        If FadeOutThread IsNot Nothing Then FadeOutThread.Abort()
        ' The two Parser threads are aborted with no Nothing check, unlike FadeOutThread.
        Parser.nameDeviceThread.Abort()
        Parser.displayMsgThread.Abort()
    End Sub

#End Region

#Region " Device Tree Subroutines "

    ''' <summary>
    ''' The kind of node comes from the key of the first selected node, while the new text comes
    ''' from e.TreeNode. A ROOT key falls into the empty first branch, so renaming the root is not
    ''' stored.
    ''' </summary>
    Private Sub DeviceTree_AfterLabelEdit(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles DeviceTree.AfterLabelEdit
        'save new label
        Try
            If DeviceTree.SelectedNodes(0).Key.StartsWith("ROOT") Then
            ElseIf DeviceTree.SelectedNodes(0).Key.StartsWith("FLOOR") Then
                ' The floor index is read back from the key, for example FLOOR02 gives floor 2,
                ' and used straight into FloorList.
                CurrentFloor = CInt(DeviceTree.SelectedNodes(0).Key.Substring(5, 2))
                gulfstreamcl.FloorList(CurrentFloor).Name = e.TreeNode.Text 'set new floor name in processor
                If gulfstreamcl.Connected = True Then 'update floor id for all devices associated with this floor ID
                    For d As Integer = 0 To gulfstreamcl.DeviceList.Count - 1
                        If gulfstreamcl.DeviceList(d) IsNot Nothing Then
                            If gulfstreamcl.DeviceList(d).FloorID = CurrentFloor Then
                                ' Device types below 9 are resent with SendDevice and types 42 and
                                ' 43 with SendThirdParty; other types are not resent. Code 9 is
                                ' passed for a floor rename, 11 for a room rename and 7 for a
                                ' device rename.
                                If gulfstreamcl.DeviceList(d).Type < &H9 Then
                                    If gulfstreamcl.Connected Then
                                        gulfstreamcl.SendDevice(d, 9, False)
                                    End If
                                ElseIf (gulfstreamcl.DeviceList(d).Type = 42 Or gulfstreamcl.DeviceList(d).Type = 43) AndAlso gulfstreamcl.Connected Then 'volt regulator or scenemaster
                                    gulfstreamcl.SendThirdParty(d, 9)
                                End If
                            End If
                        End If
                    Next
                End If
            ElseIf DeviceTree.SelectedNodes(0).Key.StartsWith("ROOM") Then
                CurrentRoom = CInt(DeviceTree.SelectedNodes(0).Key.Substring(4, 2))
                gulfstreamcl.RoomList(CurrentRoom).Name = e.TreeNode.Text
                If gulfstreamcl.Connected Then
                    For d As Integer = 0 To gulfstreamcl.DeviceList.Count - 1
                        If gulfstreamcl.DeviceList(d) IsNot Nothing Then
                            If gulfstreamcl.DeviceList(d).RoomID = CurrentRoom Then
                                If gulfstreamcl.DeviceList(d).Type < &H9 Then
                                    If gulfstreamcl.Connected Then
                                        gulfstreamcl.SendDevice(d, 11, False)
                                    End If
                                ElseIf (gulfstreamcl.DeviceList(d).Type = 42 Or gulfstreamcl.DeviceList(d).Type = 43) AndAlso gulfstreamcl.Connected Then 'volt regulator or scenemaster
                                    gulfstreamcl.SendThirdParty(d, 11)
                                End If
                            End If
                        End If
                    Next d
                End If
            ElseIf DeviceTree.SelectedNodes(0).Key.StartsWith("DEVICE") Then 'save device label
                CurrentDevice = CInt(DeviceTree.SelectedNodes(0).Key.Substring(6, 3))
                ' Names are capped at 32 characters. A 40-character label keeps its first 32, and
                ' the node text is overwritten so the tree matches what was stored.
                If e.TreeNode.Text.Length > 32 Then
                    gulfstreamcl.DeviceList(CurrentDevice).Name = e.TreeNode.Text.Substring(0, 32)
                    e.TreeNode.Text = gulfstreamcl.DeviceList(CurrentDevice).Name
                Else
                    gulfstreamcl.DeviceList(CurrentDevice).Name = e.TreeNode.Text
                End If
                If gulfstreamcl.DeviceList(CurrentDevice).Type < &H9 Then 'different code for third party devices
                    ' The open device panel's name box is updated as well, using deviceForm for
                    ' types below 9 and remoraForm for types 42 and 43.
                    deviceForm.DevNameTB.Text = e.TreeNode.Text
                    If gulfstreamcl.Connected Then
                        gulfstreamcl.SendDevice(CurrentDevice, 7, False)
                    End If
                ElseIf gulfstreamcl.DeviceList(CurrentDevice).Type = 42 Or gulfstreamcl.DeviceList(CurrentDevice).Type = 43 Then 'volt regulator/scenemaster
                    remoraForm.DevNameTB.Text = e.TreeNode.Text
                    If gulfstreamcl.Connected Then
                        gulfstreamcl.SendThirdParty(CurrentDevice, 7)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors, such as an index outside the lists or an empty selection, are shown only
            ' when DebugMode is on; otherwise the edit ends silently.
            If DebugMode = True Then
                MsgBox("An error occurred while attempting to edit device node name: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

    Private Sub DeviceTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DeviceTree.MouseDown
        Dim pt As New Point(e.X, e.Y)
        ' The click point is kept in TVPoint so later handlers can look up the node under the
        ' cursor.
        TVPoint = pt
        Dim r, f As Integer
        If e.Button = MouseButtons.Left Then
            Dim n As UltraTreeNode = DeviceTree.GetNodeFromPoint(TVPoint)
            Dim s As String
            ' Clicking empty space gives n = Nothing, and the resulting exception turns into an
            ' empty key, so none of the branches below match.
            Try
                s = n.Key
            Catch
                s = ""
            End Try
            'services treeview
            Try
                ' The branches test with InStr rather than an exact prefix. ROOT, DEVICE, FLOOR
                ' and ROOM keys never contain one another's text, and EVENT and SCENE keys match
                ' none of them, so clicking an event does nothing.
                If InStr(s, "ROOT") > 0 Then
                    ' The root view is redrawn only when it is not already showing or when the
                    ' panel has been emptied.
                    If pnlView <> "ROOTVIEW" Or PnlFrm.Controls.Count = 0 Then
                        pnlView = "ROOTVIEW"
                        showMCS()
                    End If
                End If
                ' Unlike floors and rooms, a device is reshown on every click, even when pnlView
                ' already names it.
                If InStr(s, "DEVICE") > 0 Then
                    CurrentDevice = s.Substring(6, 3)
                    pnlView = "DEVICE" & s.Substring(6, 3)
                    r = s.Substring(6, 3)
                    ShowDevice(r, 0)
                End If
                If InStr(s, "FLOOR") > 0 Then
                    If pnlView <> "FLOOR" & s.Substring(5, 2) Then
                        pnlView = "FLOOR" & s.Substring(5, 2)
                        f = s.Substring(5, 2)
                        showFloor(f)
                    End If
                End If
                If InStr(s, "ROOM") > 0 Then
                    If pnlView <> "ROOM" & s.Substring(4, 2) Then
                        pnlView = "ROOM" & s.Substring(4, 2)
                        r = s.Substring(4, 2)
                        showRoom(r)
                    End If
                End If
            Catch ex As Exception
            End Try
        ElseIf e.Button = MouseButtons.Right Then 'change shortcut menu image just before shortcut menu activates
            Dim n As UltraTreeNode = DeviceTree.GetNodeFromPoint(TVPoint)
            Dim s As String
            Try
                s = n.Key
            Catch
                s = ""
            End Try
            Try
                ' The right-click branch only re-enables the context menu; the node and key it
                ' looks up are not used afterwards.
                DeviceTree.ContextMenuStrip.Enabled = True
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Drag data is the live SelectedNodes collection with a Move effect, so the drop target
    ''' receives the nodes themselves rather than their keys.
    ''' </summary>
    Private Sub DeviceTree_SelectionDragStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeviceTree.SelectionDragStart
        'initialize drag and drop
        DeviceTree.DoDragDrop(DeviceTree.SelectedNodes, DragDropEffects.Move)
    End Sub

#End Region

End Class
