' Handles drag-and-drop in the device tree, the device tree's context-menu actions, and the scene
' tree's selection, renaming and toolbar buttons on the main form. Tree node keys carry a type
' prefix and a fixed-width number, such as "ROOM07", "DEVICE012" or "SCENE004". The handlers read
' that number at a fixed Substring offset and use it as an index into gulfstreamcl's room, floor,
' device and scene lists. A drag runs DragOver to refuse or highlight each target through the draw
' filter. DragDrop then rewrites FloorID and RoomID in the lists, sends each moved device its
' location through SendLocation and rebuilds the tree with GenerateDevTree. TVPoint, recorded on
' mouse-down, is what the context-menu handlers use to find the clicked node again.
Imports JetStream.GlobalData
Imports System.Net.Sockets
Imports JetStream.GlobalSubs
Imports System.Runtime.InteropServices
Imports JetStream_Lib.JetStreamClass
Imports System.IO.Ports
Imports xmodem
Imports System.Math
Imports System.IO
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports JetStream_Lib
Imports JetStream.GlobalData.DayOfWeek
Imports JetStream.Week_Of_Month

Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below can catch its Invalidate and
    ''' QueryStateAllowedForNode events. The drag handlers call it without checking for Nothing, so
    ''' it must be assigned before any drag reaches the tree.
    ''' </summary>
    Private WithEvents UltraTree_DropHightLight_DrawFilter As UltraTree_DropHightLight_DrawFilter_Class


    ''' <summary>
    ''' Runs repeatedly while the cursor moves over the tree during a drag. Every refusing branch
    ''' sets Effect to None and clears the highlight, so a target that was valid a moment ago leaves
    ''' no marker behind. Only a target that passes every check is highlighted and given Move, and
    ''' DragDrop relies on these checks having already passed.
    ''' </summary>
    Private Sub DeviceTree_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DeviceTree.DragOver
        'Get target node from drop location:
        Dim NodeAtDropPoint As UltraTreeNode = DeviceTree.GetNodeFromPoint(DeviceTree.PointToClient(New Point(e.X, e.Y)))

        'Prevent drop if:
        '1. No node at drop point.
        '2. Attempting to drop node onto itself.
        '3. Attempting to drop node onto any of it's descendents.
        'Also, highlight the closest valid node as the drop node.

        If NodeAtDropPoint Is Nothing Then
            ' e.X and e.Y are screen coordinates, so the lookup above converts them to tree client
            ' coordinates first. Empty space under the cursor gives Nothing.
            e.Effect = DragDropEffects.None
            UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()
            Exit Sub
        End If


        ' Floors and events cannot be dragged. If either kind is anywhere in the selection, the
        ' whole drag is refused, even when other selected nodes could move.
        If IsFloorNodeSelected(DeviceTree) Or IsEventNodeSelected(DeviceTree) Then
            e.Effect = DragDropEffects.None
            UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()
            Exit Sub
        End If

        ' A selected room may land only on a floor or on the root. Rooms, devices and events are
        ' refused as targets.
        If IsRoomNodeSelected(DeviceTree) And (IsRoomNode(NodeAtDropPoint) Or IsDeviceNode(NodeAtDropPoint) Or IsEventNode(NodeAtDropPoint)) Then
            e.Effect = DragDropEffects.None
            UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()
            Exit Sub
        End If

        ' A selected device may land on a room, a floor or the root, but not on another device or
        ' an event.
        If IsDeviceNodeSelected(DeviceTree) And (IsDeviceNode(NodeAtDropPoint) Or IsEventNode(NodeAtDropPoint)) Then
            e.Effect = DragDropEffects.None
            UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()
            Exit Sub
        End If

        ' Refuses a target that lies inside the subtree of a selected node. For example, dragging
        ' a floor's room onto a device in that same room would otherwise pass the checks above.
        If IsAnyParentSelected(NodeAtDropPoint) Then
            e.Effect = DragDropEffects.None
            UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()
            Exit Sub
        End If

        ' The drop point is passed as well as the node, so the filter can place the highlight
        ' relative to where the cursor sits on that node.
        UltraTree_DropHightLight_DrawFilter.SetDropHighlightNode(NodeAtDropPoint, DeviceTree.PointToClient(New Point(e.X, e.Y)))
        e.Effect = DragDropEffects.Move
    End Sub

    Private Function IsFloorNode(ByVal Node As UltraTreeNode) As Boolean
        ' Tests only the key prefix. When the test fails, the function reaches End Function and
        ' returns the default False.
        Dim key As String = Node.Key
        If key.StartsWith("FLOOR") Then Return True

    End Function

    Private Function IsEventNode(ByVal Node As UltraTreeNode) As Boolean
        ' Same prefix test as the other Is...Node helpers. A key that does not start with "EVENT"
        ' returns the default False.
        Dim key As String = Node.Key
        If key.StartsWith("EVENT") Then Return True

    End Function

    ''' <summary>Returns true if node is an Room node.</summary>
    Private Function IsRoomNode(ByVal Node As UltraTreeNode) As Boolean
        ' Reads Node.Key without a Nothing check, so callers must pass an existing node. DragOver
        ' exits earlier when there is no node.
        Dim key As String = Node.Key
        If key.StartsWith("ROOM") Then Return True

    End Function

    ''' <summary>Returns true if node is a device node.</summary>
    Private Function IsDeviceNode(ByVal Node As UltraTreeNode) As Boolean
        ' Device keys hold a three-digit index after the prefix, which DragDrop and the remove
        ' handler read with Substring(6, 3).
        Dim key As String = Node.Key
        If key.StartsWith("DEVICE") Then Return True

    End Function

    Private Function IsFloorNodeSelected(ByVal tree As Infragistics.Win.UltraWinTree.UltraTree) As Boolean

        ' Returns on the first floor node found, so the result is True if even one selected node
        ' is a floor.
        For Each node In tree.SelectedNodes
            If IsFloorNode(node) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Function IsEventNodeSelected(ByVal tree As Infragistics.Win.UltraWinTree.UltraTree) As Boolean

        ' Returns True as soon as one selected node is an event node. An empty selection gives
        ' False.
        For Each node In tree.SelectedNodes
            If IsEventNode(node) Then
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>Returns true if any room node in tree is selected.</summary>
    Private Function IsRoomNodeSelected(ByVal tree As Infragistics.Win.UltraWinTree.UltraTree) As Boolean

        ' One selected room is enough to apply the room-only drop rules in DragOver, even in a
        ' mixed selection.
        For Each node In tree.SelectedNodes
            If IsRoomNode(node) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>Returns true if any device node in tree is selected.</summary>
    Private Function IsDeviceNodeSelected(ByVal tree As Infragistics.Win.UltraWinTree.UltraTree) As Boolean

        ' As with rooms, the device drop rules in DragOver apply as soon as one selected node is a
        ' device.
        For Each node In tree.SelectedNodes
            If IsDeviceNode(node) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Only reacts to Escape. In every other case the Action value is left as it arrives, so the
    ''' drag continues or drops normally.
    ''' </summary>
    Private Sub DeviceTree_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles DeviceTree.QueryContinueDrag
        'Cancel drop if escape key is pressed while dragging.
        If e.EscapePressed Then
            e.Action = DragAction.Cancel
            ' Cancelling does not raise DragDrop, so the highlight is cleared here instead.
            UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Without this repaint, the highlight the filter draws or clears would not show until the tree
    ''' next redrew for some other reason.
    ''' </summary>
    Private Sub UltraTree_DropHightLight_DrawFilter_Invalidate(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraTree_DropHightLight_DrawFilter.Invalidate
        'UltraTree_DropHightLight_DrawFilter raises this event when the ultratree needs to be refreshed.
        DeviceTree.Invalidate()
    End Sub

    ''' <summary>
    ''' Left empty, so the event arguments go back to the filter unchanged.
    ''' </summary>
    Private Sub UltraTree_DropHightLight_DrawFilter_QueryStateAllowedForNode(ByVal sender As Object, ByVal e As UltraTree_DropHightLight_DrawFilter_Class.QueryStateAllowedForNodeEventArgs) Handles UltraTree_DropHightLight_DrawFilter.QueryStateAllowedForNode

    End Sub

    ''' <summary>Returns true if any parent node is selected.</summary>
    Private Function IsAnyParentSelected(ByVal Node As UltraTreeNode) As Boolean
        ' Starts at the node's parent, not the node itself, and walks up to the root. For example,
        ' for a device under ROOM02 under FLOOR01, it returns True if ROOM02 or FLOOR01 is
        ' selected.
        Dim parent As UltraTreeNode
        Dim bRes As Boolean
        bRes = False
        parent = Node.Parent
        Do Until parent Is Nothing
            If parent.Selected = True Then
                bRes = True
                Exit Do
            End If
            parent = parent.Parent
        Loop
        Return bRes

    End Function

    ''' <summary>
    ''' Clears the highlight when the cursor leaves the tree mid-drag, because DragOver is not
    ''' raised again until the cursor comes back.
    ''' </summary>
    Private Sub UltraTree1_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeviceTree.DragLeave
        UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()

    End Sub

    ''' <summary>
    ''' Does the move that DragOver allowed: the selected rooms go onto the floor (or the root)
    ''' dropped on, and the selected devices into the room, onto the floor or to the root. Each
    ''' moved device is sent its new location as the device name form sends it, and the tree is
    ''' rebuilt.
    ''' </summary>
    Private Sub DeviceTree_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DeviceTree.DragDrop
        ' The drop point is read again here rather than taken from DragOver. It is converted from
        ' screen to client coordinates in the same way.
        Dim NodeAtDropPoint As UltraTreeNode = DeviceTree.GetNodeFromPoint(DeviceTree.PointToClient(New Point(e.X, e.Y)))
        UltraTree_DropHightLight_DrawFilter.ClearDropHighlight()
        If NodeAtDropPoint Is Nothing Then Exit Sub
        ' The default of -1 on both means unassigned. A drop on the root, which is neither a floor
        ' nor a room, leaves both at -1, so moved rooms and devices lose their floor or room.
        Dim floor As Integer = -1
        Dim room As Integer = -1
        If IsFloorNode(NodeAtDropPoint) Then
            ' The floor number is the two digits after "FLOOR". For example, "FLOOR03" gives 3.
            floor = CInt(NodeAtDropPoint.Key.Substring(5, 2))
        ElseIf IsRoomNode(NodeAtDropPoint) Then
            room = CInt(NodeAtDropPoint.Key.Substring(4, 2))
        End If
        Try
            ' Rooms and devices are handled in selection order. An exception stops the remaining
            ' nodes, but GenerateDevTree below still runs because it sits outside the Try.
            For Each node As UltraTreeNode In DeviceTree.SelectedNodes
                If IsRoomNode(node) Then
                    Dim r As Integer = CInt(node.Key.Substring(4, 2))
                    ' The room takes the target floor, and each device recorded in that room is
                    ' moved to the same floor so device and room stay consistent. Null slots in
                    ' DeviceList are skipped.
                    gulfstreamcl.RoomList(r).FloorID = floor
                    For d As Integer = 0 To gulfstreamcl.DeviceList.Count - 1
                        If gulfstreamcl.DeviceList(d) IsNot Nothing AndAlso gulfstreamcl.DeviceList(d).RoomID = r Then
                            gulfstreamcl.DeviceList(d).FloorID = floor
                            ' Only the floor record (when there is one) and the configuration are
                            ' sent. The room record is not sent, because the device's room did not
                            ' change.
                            SendLocation(d, floor >= 0, False)
                        End If
                    Next
                ElseIf IsDeviceNode(node) Then
                    ' For example, "DEVICE012" gives index 12. The device then takes the target
                    ' room, or -1 when the drop was on a floor or the root.
                    Dim d As Integer = CInt(node.Key.Substring(6, 3))
                    gulfstreamcl.DeviceList(d).RoomID = room
                    If room >= 0 Then
                        ' A room passes on its floor; in a room without a floor the device keeps its own.
                        If gulfstreamcl.RoomList(room).FloorID <> -1 Then
                            gulfstreamcl.DeviceList(d).FloorID = gulfstreamcl.RoomList(room).FloorID
                        End If
                        ' The room record is always sent. The floor record is sent only when the
                        ' room has a floor.
                        SendLocation(d, gulfstreamcl.RoomList(room).FloorID <> -1, True)
                    Else
                        ' Worked case: device 12 dropped on "FLOOR01" gets RoomID -1 and FloorID
                        ' 1. SendLocation(12, True, False) then sends cluster 9 and then cluster
                        ' 5.
                        gulfstreamcl.DeviceList(d).FloorID = floor
                        SendLocation(d, floor >= 0, False)
                    End If
                End If
            Next
        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting to move nodes: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
        ' The tree is rebuilt from the lists rather than by moving nodes, so it reflects whatever
        ' changes were made before any exception.
        GenerateDevTree()
    End Sub

    ''' <summary>
    ''' Sends a device the configuration (cluster 5) that carries its floor and room, and the floor
    ''' (9) and room (11) records when it has them; bridges through their third-party form.
    ''' </summary>
    Private Sub SendLocation(ByVal d As Integer, ByVal floor As Boolean, ByVal room As Boolean)
        ' While disconnected, nothing is sent, but the list changes made by the caller stay in
        ' place.
        If Not gulfstreamcl.Connected Then Exit Sub
        Dim clusters As New List(Of Integer)
        If floor Then clusters.Add(9)
        If room Then clusters.Add(11)
        ' Cluster 5 is added last, so the floor and room records go out before the configuration
        ' that refers to them.
        clusters.Add(5)
        For Each cluster As Integer In clusters
            ' Types below 9 go through SendDevice, and types 42 and 43 go through SendThirdParty.
            ' Any other type sends nothing here.
            If gulfstreamcl.DeviceList(d).Type < 9 Then
                gulfstreamcl.SendDevice(d, cluster, False)
            ElseIf gulfstreamcl.DeviceList(d).Type = 42 Or gulfstreamcl.DeviceList(d).Type = 43 Then
                gulfstreamcl.SendThirdParty(d, cluster)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The scene index is taken from the first selected node, not from e.TreeNode. If nothing is
    ''' selected, SelectedNodes(0) throws, and the exception is caught below.
    ''' </summary>
    Private Sub SceneTree_AfterLabelEdit(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles SceneTree.AfterLabelEdit
        'rename scene node
        Try
            If SceneTree.SelectedNodes(0).Key.StartsWith("SCENE") Then
                ' For example, "SCENE004" gives scene 4. CurrentScene is updated here as a side
                ' effect of the rename.
                CurrentScene = CInt(SceneTree.SelectedNodes(0).Key.Substring(5, 3))
                ' The stored name is cut to its first 20 characters. The scene form's name box on
                ' the next line gets the full edited text.
                If e.TreeNode.Text.Length > 20 Then
                    gulfstreamcl.SceneList(CurrentScene).Name = e.TreeNode.Text.Substring(0, 20)
                Else
                    gulfstreamcl.SceneList(CurrentScene).Name = e.TreeNode.Text
                End If
                sceneForm.nameBox.Text = e.TreeNode.Text
                'refresh scene name on controllers
                For i As Integer = 0 To gulfstreamcl.SceneList(CurrentScene).loads.Count - 1
                    If Not (gulfstreamcl.SceneList(CurrentScene).loads(i) Is Nothing) Then
                        gulfstreamcl.SendScene(i, CurrentScene, 26)
                    End If
                Next
            End If
        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting to edit scene node name: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Only Up and Down keys are handled, so arrow navigation opens the newly active scene the same
    ''' way a click does.
    ''' </summary>
    Private Sub SceneTree_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SceneTree.KeyUp
        'Scene Tree
        If e.KeyCode <> Keys.Up And e.KeyCode <> Keys.Down Then Exit Sub
        Dim key As String
        Try
            ' ActiveNode may be Nothing. Reading its Key would then throw, and the empty string
            ' used instead matches neither test below.
            key = SceneTree.ActiveNode.Key
        Catch
            key = ""
        End Try

        Dim index As Integer
        Try
            ' InStr returns a 1-based position or 0, so "> 0" means the key contains "ROOT".
            ' Selecting the root empties the panel and clears the current scene.
            If InStr(key, "ROOT") > 0 Then
                PnlFrm.Controls.Clear()
                CurrentScene = -1
                CurrentForm = Nothing
            End If
            If InStr(key, "SCENE") > 0 Then
                index = CInt(key.Substring(5, 3))
                ' The scene is shown again only when the index changes, which avoids rebuilding
                ' the panel for the same scene.
                If index <> CurrentScene Then
                    CurrentScene = index
                    ShowScene(index)
                End If
            End If
        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting to access tv scene nodes: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

    Private Sub SceneTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SceneTree.MouseDown
        Dim clickedNode As UltraTreeNode
        Dim key As String
        Dim index As Integer
        ' TVPoint is stored for both buttons. The context-menu handlers below find the clicked
        ' node again from this point.
        TVPoint = New Point(e.X, e.Y)
        If e.Button = MouseButtons.Left Then

            ' Left-click follows the same ROOT and SCENE logic as the KeyUp handler, but finds the
            ' node from the click point instead of the active node.
            clickedNode = SceneTree.GetNodeFromPoint(TVPoint)
            Try
                key = clickedNode.Key
            Catch
                key = ""
            End Try

            Try
                If InStr(key, "ROOT") > 0 Then
                    PnlFrm.Controls.Clear()
                    CurrentScene = -1
                    CurrentForm = Nothing
                End If
                If InStr(key, "SCENE") > 0 Then
                    index = CInt(key.Substring(5, 3))
                    If index <> CurrentScene Then
                        CurrentScene = index
                        ShowScene(index)
                    End If
                End If
            Catch ex As Exception
                If DebugMode Then
                    MsgBox("An error occurred while attempting to access tv scene nodes: " & ex.Message, MsgBoxStyle.Critical)
                End If
            End Try
        ElseIf e.Button = MouseButtons.Right Then
            ' On right-click, the context menu is disabled over empty space or the root node, so
            ' menu actions only run for a real scene node.
            clickedNode = SceneTree.GetNodeFromPoint(TVPoint)
            Try
                key = clickedNode.Key
            Catch
                key = ""
            End Try

            Try

                If clickedNode Is Nothing Then
                    SceneTree.ContextMenuStrip.Enabled = False
                    Return
                End If

                If clickedNode.Key.StartsWith("ROOT") Then
                    SceneTree.ContextMenuStrip.Enabled = False
                    Return
                Else
                    SceneTree.ContextMenuStrip.Enabled = True
                End If
            Catch
            End Try
        End If
    End Sub

    Private Sub AddScnBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddScnBtn.Click

        Dim index As Integer
        ' A negative return means no scene was added, in which case nothing else happens.
        index = CInt(gulfstreamcl.AddScene(True, -1))
        If index > -1 Then
            AddSceneToTree(index)
            CurrentScene = index
            ShowScene(CurrentScene)

            ' Opens the rename form for scene type 3 with send False. A new form is created if
            ' none exists or the old one is no longer created, for example after it was closed.
            ' Otherwise the open form is pointed at the new scene, prefilled with its name and
            ' focused.
            If nodeRenameForm Is Nothing Then
                nodeRenameForm = New TreeNameFrm
                nodeRenameForm.type = 3
                nodeRenameForm.id = index
                nodeRenameForm.send = False
                nodeRenameForm.Show()
            ElseIf nodeRenameForm.Created = False Then
                nodeRenameForm = New TreeNameFrm
                nodeRenameForm.type = 3
                nodeRenameForm.id = index
                nodeRenameForm.send = False

                nodeRenameForm.Show()
            Else
                nodeRenameForm.type = 3
                nodeRenameForm.id = index
                nodeRenameForm.TextBox1.Text = gulfstreamcl.SceneList(index).Name
                nodeRenameForm.send = False

                nodeRenameForm.TextBox1.Focus()
            End If
        End If
    End Sub

    Private Sub SendScnBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendAllScenesBtn.Click

        ' Sends every scene to every filled load slot with code 22, one call per pair. For
        ' example, 3 scenes with 2 filled slots each make 6 sends.
        For i = 0 To gulfstreamcl.SceneList.Count - 1
            For j = 0 To gulfstreamcl.SceneList(i).loads.Count - 1
                If Not (gulfstreamcl.SceneList(i).loads(j) Is Nothing) Then
                    gulfstreamcl.SendScene(j, i, 22)
                End If
            Next
        Next

    End Sub

    Private Sub discoverybtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles discoveryBtn.Click
        ' The button toggles discovery. While discovery runs, it ends it, asking first when
        ' condomode is on. Either way that ends it, ReplaceDevice is reset.
        If DiscoveryMode = True Then
            If condomode = True Then
                If MsgBox("You have not captured all devices onto the current file. In order to complete this process all devices must be captured. Continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    gulfstreamcl.EndDiscovery()
                    ReplaceDevice = False
                End If
            Else
                gulfstreamcl.EndDiscovery()
                ReplaceDevice = False
            End If
        Else
            ' A new discovery starts only when ReportIn is off and the link is connected and has
            ' joined a network. When ReportIn is on, the click does nothing.
            If ReportIn = False Then
                If gulfstreamcl.Connected = True And gulfstreamcl.netSettObj.JoinedNetwork Then
                    gulfstreamcl.DiscoverSwitches()
                Else
                    MsgBox("Must be connected to a network to start the Discovery process")
                End If
            End If
        End If
    End Sub

    Private Sub openbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles openbtn.Click
        ' An empty path is passed, so the choice of file is left to OpenFile.
        OpenFile("")
    End Sub

    Private Sub saveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saveBtn.Click
        SaveFile(False)
    End Sub

    Private Sub allonBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles allonBtn.Click
        ' Both buttons act on scene 0. allon activates it and alloff deactivates it.
        gulfstreamcl.ActivateScene(0)
    End Sub

    Private Sub alloffbtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles alloffbtn.Click
        gulfstreamcl.DeactivateScene(0)
    End Sub

    Protected Sub menuRemoveDevice_Click(ByVal sender As Object, ByVal e As EventArgs)

        Try
            Dim index, remIndex As Integer
            Dim nd As UltraTreeNode
            Dim result As Boolean
            nd = Nothing

            ' The node is found again from TVPoint, the last mouse-down position. If there is no
            ' node there, reading its key throws and the outer Catch handles it.
            CurrentNode = DeviceTree.GetNodeFromPoint(TVPoint)
            nd = CurrentNode.Parent
            Dim mresult As MsgBoxResult
            mresult = MsgBox("Are you sure you want to delete Device?", MsgBoxStyle.YesNo)
            If mresult = MsgBoxResult.Yes Then
                ' For example, "DEVICE012" gives device 12. Nothing is changed unless the user
                ' confirms.
                index = CInt(CurrentNode.Key.Substring(6, 3))
                If (gulfstreamcl.DeviceList(index).SceneCount > 0) Then
                    ' In each scene, the first load slot that points at this device is set to
                    ' Nothing. Exit For leaves only the inner loop, so every scene is still
                    ' checked.
                    For i As Integer = 0 To gulfstreamcl.SceneList.Count - 1
                        For j As Integer = 0 To gulfstreamcl.SceneList(i).loads.Count - 1
                            If (Not gulfstreamcl.SceneList(i).loads(j) Is Nothing) Then
                                If (gulfstreamcl.SceneList(i).loads(j).DeviceID = index) Then
                                    gulfstreamcl.SceneList(i).loads(j) = Nothing
                                    Exit For
                                End If
                            End If
                        Next
                    Next
                End If

                ' For each button bound to a remote-scene action, the device behind RemoteID is
                ' looked up with getDeviceID and that remote link is removed from this device.
                For i = 0 To gulfstreamcl.DeviceList(index).buttonList.Count - 1
                    If gulfstreamcl.DeviceList(index).buttonList(i).tap.BtnAction = JetStream_Lib.SwitchAction.REMOTESCENE_RECALL Or gulfstreamcl.DeviceList(index).buttonList(i).tap.BtnAction = JetStream_Lib.SwitchAction.REMOTESCENE_ON Or gulfstreamcl.DeviceList(index).buttonList(i).tap.BtnAction = JetStream_Lib.SwitchAction.REMOTESCENE_OFF Then
                        remIndex = gulfstreamcl.getDeviceID(gulfstreamcl.DeviceList(index).buttonList(i).tap.RemoteID, 1)
                        If remIndex > -1 Then
                            gulfstreamcl.RemoveRemoteDevice(gulfstreamcl.DeviceList(index).EmberID, remIndex)
                        End If
                    End If
                Next
                ' DeleteDevice's result decides whether the list slot and the tree node are
                ' cleared. When it returns False, the scene and button changes above stay in
                ' place.
                result = gulfstreamcl.DeleteDevice(index)

                If result Then
                    Dim temproom, tempfloor As Integer
                    ' If the panel is showing the deleted device, it is emptied and the view
                    ' returns to the root summary.
                    If (CurrentDevice = index And InStr(pnlView, "DEVICE") > 0) Then
                        PnlFrm.Controls.Clear()
                        If Not CurrentForm Is Nothing Then
                            CurrentForm = Nothing
                        End If
                        gulfstreamcl.DeviceList(index) = Nothing
                        CurrentNode.Remove()
                        pnlView = "ROOTVIEW"
                        showMCS()
                    Else
                        ' RoomID and FloorID are copied before the slot is set to Nothing, because
                        ' the panel refresh below needs them after the device is gone.
                        temproom = gulfstreamcl.DeviceList(index).RoomID
                        tempfloor = gulfstreamcl.DeviceList(index).FloorID

                        gulfstreamcl.DeviceList(index) = Nothing
                        CurrentNode.Remove()
                        Try
                            ' A room or floor view is redrawn only if the device belonged to it. A
                            ' pnlView shorter than the Substring length throws, and the empty
                            ' Catch ignores that.
                            If pnlView.Substring(0, 4) = "ROOM" Then
                                Dim rmID As Integer = CInt(pnlView.Substring(4, 2))
                                If temproom = rmID Then
                                    showRoom(rmID)
                                Else
                                    Exit Try
                                End If
                            ElseIf pnlView.Substring(0, 5) = "FLOOR" Then
                                Dim fIndex As Integer = CInt(pnlView.Substring(5, 2))
                                If tempfloor = fIndex Then
                                    showFloor(fIndex)
                                Else
                                    Exit Try
                                End If

                            Else
                                pnlView = "ROOTVIEW"
                                showMCS()
                            End If
                        Catch ex As Exception

                        End Try
                    End If

                    ' The root label shows the device count, so it is refreshed after every
                    ' successful delete.
                    mainForm.ChangeNodeName(mainForm.DeviceTree.GetNodeByKey("ROOT"), "JetStream(" & returnDeviceCount().ToString() & ")")
                End If
            End If
        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting to remove device: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

    Protected Sub menuAddRoom_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try

            Dim nd As UltraTreeNode

            Dim floor As Integer
            Dim room As Integer

            Try
                ' The floor comes from CurrentNode as it is on entry. If CurrentNode is Nothing,
                ' the Catch below still adds the room, without a floor.
                If CurrentNode.Key.StartsWith("FLOOR") Then
                    floor = CInt(CurrentNode.Key.Substring(5, 2))
                    room = gulfstreamcl.AddRoom(-1, floor, "", 0)

                Else
                    room = gulfstreamcl.AddRoom(-1, -1, "", 0)
                End If
            Catch ex As Exception
                room = gulfstreamcl.AddRoom(-1, -1, "", 0)
            End Try
            ' A negative room index means AddRoom failed, so no node is added and no rename form
            ' opens.
            If room >= 0 Then
                Try
                    ' The clicked node is found again from TVPoint. The new room goes under it
                    ' only if it is a floor or the root. Otherwise, or if the lookup throws, it
                    ' goes under RootNode.
                    CurrentNode = DeviceTree.GetNodeFromPoint(TVPoint)
                    If CurrentNode.Key.StartsWith("FLOOR") Or CurrentNode.Key.StartsWith("ROOT") Then
                        ' The key "ROOM" plus the padded index must match the Substring(4, 2)
                        ' parsing used by the other handlers.
                        nd = CurrentNode.Nodes.Add("ROOM" & AddZeroes(CStr(room), 2), gulfstreamcl.RoomList(room).Name)
                        nd.Override.NodeAppearance.Image = 19
                        nd.Override.ActiveNodeAppearance.BackColor = Color.FromArgb(124, 128, 255)
                        nd.Override.ActiveNodeAppearance.BackColor2 = Color.FromArgb(0, 0, 192)
                        nd.Override.ActiveNodeAppearance.BackGradientStyle = GradientStyle.Vertical
                        CurrentNode.Expanded = True
                    Else
                        nd = RootNode.Nodes.Add("ROOM" & AddZeroes(CStr(room), 2), gulfstreamcl.RoomList(room).Name)
                        nd.Override.NodeAppearance.Image = 19
                        nd.Override.ActiveNodeAppearance.BackColor = Color.FromArgb(124, 128, 255)
                        nd.Override.ActiveNodeAppearance.BackColor2 = Color.FromArgb(0, 0, 192)
                        nd.Override.ActiveNodeAppearance.BackGradientStyle = GradientStyle.Vertical
                        RootNode.Expanded = True
                    End If

                Catch
                    nd = RootNode.Nodes.Add("ROOM" & AddZeroes(CStr(room), 2), gulfstreamcl.RoomList(room).Name)
                    nd.Override.NodeAppearance.Image = 19
                    nd.Override.ActiveNodeAppearance.BackColor = Color.FromArgb(124, 128, 255)
                    nd.Override.ActiveNodeAppearance.BackColor2 = Color.FromArgb(0, 0, 192)
                    nd.Override.ActiveNodeAppearance.BackGradientStyle = GradientStyle.Vertical
                    RootNode.Expanded = True
                End Try

                ' Opens the rename form for type 2, which is a room, with the same three cases as
                ' ShowRenameForm: new when none exists, new when the old form is no longer
                ' created, or reuse of the open form prefilled with the room's name.
                If nodeRenameForm Is Nothing Then
                    nodeRenameForm = New TreeNameFrm
                    nodeRenameForm.type = 2
                    nodeRenameForm.id = room
                    nodeRenameForm.send = False

                    nodeRenameForm.Show()
                ElseIf nodeRenameForm.Created = False Then
                    nodeRenameForm = New TreeNameFrm
                    nodeRenameForm.type = 2
                    nodeRenameForm.id = room
                    nodeRenameForm.send = False

                    nodeRenameForm.Show()
                Else
                    nodeRenameForm.type = 2
                    nodeRenameForm.id = room
                    nodeRenameForm.TextBox1.Text = gulfstreamcl.RoomList(room).Name
                    nodeRenameForm.send = False

                    nodeRenameForm.TextBox1.Focus()
                End If
            End If
        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting to add room: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

    Protected Sub menuAddFloor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' A negative floor index means AddFloor failed, so the tree and rename form are left
            ' untouched.
            Dim floor As Integer = gulfstreamcl.AddFloor(-1, "", 0)
            If floor >= 0 Then
                AddFloorToTree(floor)
                RootNode.Expanded = True
                ShowRenameForm(1, floor, False)
            End If
        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting to add floor: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the rename form for a device, floor, room or scene (type 0 to 3), or points the open
    ''' one at it; send makes it send the name when it closes.
    ''' </summary>
    Private Sub ShowRenameForm(ByVal type As Integer, ByVal id As Integer, ByVal send As Boolean)
        ' Created is False once the previous form has been closed and disposed, so a new form is
        ' made instead of reusing it.
        If nodeRenameForm Is Nothing OrElse nodeRenameForm.Created = False Then
            nodeRenameForm = New TreeNameFrm
            nodeRenameForm.type = type
            nodeRenameForm.id = id
            nodeRenameForm.send = send
            nodeRenameForm.Show()
        Else
            nodeRenameForm.type = type
            nodeRenameForm.id = id
            nodeRenameForm.send = send
            ' A reused form is prefilled only for floors and scenes. For other types, the text box
            ' keeps whatever it last held.
            If type = 1 Then
                nodeRenameForm.TextBox1.Text = gulfstreamcl.FloorList(id).Name
            ElseIf type = 3 Then
                nodeRenameForm.TextBox1.Text = gulfstreamcl.SceneList(id).Name
            End If
            nodeRenameForm.TextBox1.Focus()
        End If
    End Sub

    Protected Sub menuRemoveFloor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            CurrentNode = DeviceTree.GetNodeFromPoint(TVPoint)
            If MsgBox("Are you sure you want to delete Floor?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' For example, "FLOOR02" gives 2. The panel is reset only when pnlView is that
                ' same floor's view key.
                Dim floor As Integer = CInt(CurrentNode.Key.Substring(5, 2))
                If gulfstreamcl.DeleteFloor(floor) Then
                    If pnlView = "FLOOR" & AddZeroes(floor, 2) Then
                        PnlFrm.Controls.Clear()
                        CurrentForm = Nothing
                        pnlView = "ROOTVIEW"
                        CurrentFloor = -1
                    End If
                    ' CurrentNode is cleared before the rebuild, so later handlers do not use a
                    ' node from the old tree.
                    CurrentNode = Nothing
                    GenerateDevTree()
                End If
            End If
        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting to remove floor: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

    ''' <summary>Opens the scene under the last mouse-down and the form that adds or removes its devices.</summary>
    Protected Sub menuSceneDevices_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Depends on TVPoint from the scene tree's mouse-down. A missing node or a non-scene
            ' key throws and is caught below.
            CurrentScene = CInt(SceneTree.GetNodeFromPoint(TVPoint).Key.Substring(5, 3))
            ShowScene(CurrentScene)
            addDeviceForm = New AddDeviceFrm
            ' ShowDialog is modal, so this handler waits until the add-device form closes.
            addDeviceForm.ShowDialog()
        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting to add devices: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

    Protected Sub menuRenameScene_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Send is True here, unlike after adding a scene, so the new name is sent when the
            ' form finishes.
            ShowRenameForm(3, CInt(SceneTree.GetNodeFromPoint(TVPoint).Key.Substring(5, 3)), True)
        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting to rename scene: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

    Protected Sub menuRemoveRoom_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            CurrentNode = DeviceTree.GetNodeFromPoint(TVPoint)
            Dim room As Integer
            Dim nd As UltraTreeNode
            Dim mresult As MsgBoxResult
            ' The parent is captured before the delete, so it can be expanded or collapsed after
            ' the tree is rebuilt.
            nd = CurrentNode.Parent
            mresult = MsgBox("Are you sure you want to delete Room?", MsgBoxStyle.YesNo)
            If mresult = MsgBoxResult.Yes Then
                ' For example, "ROOM07" gives 7. This index is compared with the two digits after
                ' "ROOM" in pnlView.
                room = CInt(CurrentNode.Key.Substring(4, 2))
                Dim result As Boolean
                result = gulfstreamcl.DeleteRoom(room)

                If result = True Then
                    ' The AndAlso chain checks for an empty pnlView before taking Substring and
                    ' tests the prefix before parsing digits.
                    If (pnlView <> "") AndAlso pnlView.Substring(0, 4) = "ROOM" AndAlso room = CInt(pnlView.Substring(4, 2)) Then
                        ' The room's FloorID is still read after DeleteRoom. Both branches clear
                        ' the panel and reset the view to the root.
                        If gulfstreamcl.RoomList(room).FloorID > -1 Then
                            Dim floor As Integer = gulfstreamcl.RoomList(room).FloorID
                            Dim isroom As Boolean = True
                            PnlFrm.Controls.Clear()
                            CurrentForm = Nothing
                            pnlView = "ROOTVIEW"
                            CurrentRoom = -1
                        Else
                            PnlFrm.Controls.Clear()
                            CurrentForm = Nothing
                            pnlView = "ROOTVIEW"
                            CurrentRoom = -1

                        End If
                    End If

                    ' The tree is rebuilt from the lists, so devices that were in the deleted room
                    ' appear wherever the library left them.
                    GenerateDevTree()

                    ' The captured parent is expanded if it still has child nodes and collapsed
                    ' otherwise.
                    If nd.HasNodes = True Then
                        nd.Expanded = True
                    Else
                        nd.Expanded = False
                    End If

                End If
            End If
        Catch ex As Exception
            If DebugMode Then
                MsgBox("An error occurred while attempting to remove room: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub

End Class
