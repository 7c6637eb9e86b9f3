' Shows every active floor, room and device of the project as a check-box tree, and turns each
' check or uncheck into adding devices to, or removing them from, the current scene. On load,
' GenerateSceneDevTree builds the tree and marks the devices already in GlobalData.CurrentScene.
' FixCheckBoxes then checks each parent whose descendants are all checked, with the
' boolalreadychecking flag set so that no scene change is sent. After that, each user check raises
' AfterCheck, which calls SelectAllNodes to apply the change to the clicked node and up to three
' levels below it. For each affected device SelectAllNodes calls AddDevice or RemoveDevice, then
' SendScene and UpdateSceneMask, and finally VerifyParentNodeCheckState realigns the ancestors.
' The flag stays set through these cascades because every CheckedState change raises AfterCheck
' again, and when anything changed ShowScene runs once at the end.
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win


''' <summary>
''' GenerateSceneDevTree fills the tree through the instance held in GlobalData.addDeviceForm, while
''' the scene data lives in GlobalData.gulfstreamcl and is changed directly as boxes are checked.
''' </summary>
Public Class AddDeviceFrm
    'this form manages adding and removing devices from the current scene.

    Dim boolalreadychecking As Boolean 'this boolean prevents the scenedevtree aftercheck subroutine from given a stack overflow error
    ''' <summary>
    ''' The flag is set around the build so the checks placed on in-scene devices and their parents
    ''' never reach SelectAllNodes and resend the scene. GenerateSceneDevTree must run first because
    ''' FixCheckBoxes starts from the ROOT node it creates.
    ''' </summary>
    Private Sub AddDeviceFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        boolalreadychecking = True
        GenerateSceneDevTree()
        FixCheckBoxes()
        boolalreadychecking = False
    End Sub

    Private Sub cancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each check is applied to the scene as soon as it happens, so submitting has nothing left to
    ''' save and only closes the form.
    ''' </summary>
    Private Sub submitBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles submitBtn.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Derives the container boxes from the device boxes once the tree is built, down to three
    ''' levels under ROOT. Every container starts checked and is unchecked as soon as any node below
    ''' it is unchecked, and nothing sets it back. Example: a floor holds room A with both devices
    ''' checked and room B with one device unchecked; A ends checked while B, the floor and ROOT end
    ''' unchecked.
    ''' </summary>
    Private Sub FixCheckBoxes()
        Dim childhas As Boolean
        Dim treenode1, treenode2, treenode3 As UltraTreeNode

        'ROOT
        Dim rootnode As UltraTreeNode = SceneDevTree.GetNodeByKey("ROOT")
        ' ROOT starts checked and is cleared by any unchecked descendant. GetNodeByKey must find
        ' the ROOT node, which GenerateSceneDevTree adds before anything else.
        rootnode.CheckedState = CheckState.Checked

        'FLOOR, ROOM, DEVICE
        For Each treenode1 In rootnode.Nodes
            ' A top-level node with children is a floor or a floorless room; a childless one is a
            ' device or an empty floor or room, and only its own box counts.
            If treenode1.HasNodes Then
                treenode1.CheckedState = CheckState.Checked
                For Each treenode2 In treenode1.Nodes
                    ' A second-level node with children is a room under a floor, and its devices
                    ' decide whether the room, the floor and ROOT stay checked.
                    If treenode2.HasNodes Then
                        treenode2.CheckedState = CheckState.Checked
                        childhas = True
                        For Each treenode3 In treenode2.Nodes
                            ' One unchecked device is enough to clear the room and its ancestors;
                            ' the loop runs on over the remaining devices without restoring
                            ' anything.
                            If treenode3.CheckedState = CheckState.Unchecked Then
                                treenode2.CheckedState = CheckState.Unchecked
                                treenode1.CheckedState = CheckState.Unchecked
                                rootnode.CheckedState = CheckState.Unchecked
                            End If
                        Next
                    Else
                        ' A childless second-level node is a device, or an empty room, under a
                        ' floor or a root-level room; if it is unchecked, its parent and ROOT are
                        ' too.
                        If treenode2.CheckedState = CheckState.Unchecked Then
                            treenode1.CheckedState = CheckState.Unchecked
                            rootnode.CheckedState = CheckState.Unchecked
                        End If
                    End If
                Next
            Else
                ' Childless top-level nodes are unchecked unless GenerateSceneDevTree checked them
                ' as in-scene devices, so an empty floor or room here also leaves ROOT unchecked.
                If treenode1.CheckedState = CheckState.Unchecked Then
                    treenode1.CheckedState = CheckState.Unchecked
                    rootnode.CheckedState = CheckState.Unchecked
                End If
            End If
        Next
    End Sub
    'this sub handles when a user checks on the sceneDevTree
    Private Sub SceneDevTree_AfterCheck(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles SceneDevTree.AfterCheck
        ' The CheckState is passed into a Boolean parameter, so Unchecked arrives as False, and
        ' Checked or Indeterminate as True.
        If Not boolalreadychecking Then SelectAllNodes(e.TreeNode.CheckedState, e.TreeNode) ' runs recursive sub starting at the newly checked node
    End Sub
    Private Sub SceneDevTree_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles SceneDevTree.AfterSelect

    End Sub

    'this sub runs from the destination check node checking the parents to see if they need to be checked. runs recursivley untill root node.
    Private Sub VerifyParentNodeCheckState(ByVal descendantNode As UltraTreeNode)
        Dim parentnode As UltraTreeNode

        ' Parent is Nothing only for top-level nodes, which is where the upward recursion stops; a
        ' change under ROOT therefore updates ROOT last.
        parentnode = descendantNode.Parent

        If Not parentnode Is Nothing Then
            Dim numberOfCheckedNodes As Integer = 0
            Dim descendantNodesCollection As Infragistics.Win.UltraWinTree.TreeNodesCollection
            ' ParentNodesCollection is the collection that holds descendantNode itself, so the
            ' count covers the node and all its siblings.
            descendantNodesCollection = descendantNode.ParentNodesCollection
            Dim index As Integer
            Dim nodeObj As UltraWinTree.UltraTreeNode
            For index = 0 To descendantNodesCollection.Count - 1

                ' Get the node from the sibling nodes collection
                nodeObj = descendantNodesCollection(index)

                ' Check for the checked state
                If nodeObj.CheckedState = CheckState.Checked Then
                    ' Maintain the checked nodes count
                    numberOfCheckedNodes = numberOfCheckedNodes + 1
                End If
            Next

            ' A parent is checked only when every sibling is checked. With three rooms on a floor
            ' and two of them checked, 2 differs from 3 and the floor becomes unchecked.
            ' Indeterminate siblings count as not checked.
            If numberOfCheckedNodes = descendantNodesCollection.Count Then
                ' Cascading the checked state of the child node to its parent
                parentnode.CheckedState = CheckState.Checked
            Else
                ' The only caller, SelectAllNodes, keeps boolalreadychecking set, so any
                ' AfterCheck raised by this change does not start a new cascade into the parent's
                ' children.
                parentnode.CheckedState = CheckState.Unchecked
            End If

            ' Recursing repeats the sibling count one level up. A change to a device in a room on
            ' a floor sets the room, then the floor, then ROOT, and stops when ROOT's parent is
            ' Nothing.
            VerifyParentNodeCheckState(parentnode)

        End If

    End Sub

    'Description: This function cascades the set the checked state of the tree node to every node that is the parent of the tree node being clicked.
    'It also adds or removes the device to the scene for the node being checked. checks to see if already in the scene or if the device is
    'already in 30 scenes.
    Public Sub SelectAllNodes(ByVal checkedState As Boolean, ByVal treeNode As UltraTreeNode)

        ' userclicked is always True, so comparing checkedState with it makes the second branch of
        ' the child loop the checking path.
        Dim userclicked As Boolean = True
        ' The flag stays set for the whole method, including when a device that cannot be added is
        ' unchecked, so SceneDevTree_AfterCheck ignores every CheckedState change made below. It
        ' is cleared just before ShowScene.
        boolalreadychecking = True

        'first find the device node and make the changes
        Dim deviceID, presetLevel, fadeRate, delay, sceneitem As Integer
        Dim makoid As String
        ' Set whenever a device is added or removed; it decides whether ShowScene runs at the end.
        Dim boolneedtorefresh As Boolean

        ' Find every node with DEVICE AND CHECKED
        If treeNode.Key.StartsWith("DEVICE") And treeNode.CheckedState = CheckState.Checked Then
            ' Substring(6, 3) takes the three characters after the six-letter DEVICE prefix, so a
            ' key DEVICE012 gives 12, the index into DeviceList. The rest of the method treats a
            ' deviceInScene result of -1 as not in the scene.
            deviceID = CInt(treeNode.Key.Substring(6, 3))
            'force a presetlevel if devicea are not having their presetlevel overwritten
            'the fade would have been picked in showscene.
            If GlobalData.gulfstreamcl.deviceInScene(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID).EmberID, GlobalData.CurrentScene, True) = -1 And GlobalData.gulfstreamcl.DeviceList(deviceID).SceneCount < 30 Then
                'not in scene, send it
                If GlobalData.UseDevicePreset Then
                    ' With UseDevicePreset the device's own PresetLevel is used, otherwise
                    ' SceneLevelDefault. The fade rate follows the same rule through
                    ' UseDeviceRate, and the delay always comes from SceneDelayDefault.
                    presetLevel = GlobalData.gulfstreamcl.DeviceList(deviceID).PresetLevel
                Else
                    presetLevel = GlobalData.SceneLevelDefault
                End If

                If GlobalData.UseDeviceRate Then
                    fadeRate = GlobalData.gulfstreamcl.DeviceList(deviceID).DimRate
                Else
                    fadeRate = GlobalData.SceneFadeDefault
                End If

                delay = GlobalData.SceneDelayDefault

                ' AddDevice returns the new scene item, which is converted with CInt and passed to
                ' SendScene with 22. The removal paths instead pass the device ID with 23.
                sceneitem = CInt(GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).AddDevice(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID), presetLevel, fadeRate, delay))
                'send command to mako
                GlobalData.gulfstreamcl.SendScene(sceneitem, GlobalData.CurrentScene, 22)
                boolneedtorefresh = 1
                ' The scene mask is updated after each single change, not once per click, so
                ' checking a whole floor updates it once for every device added.
                GlobalSubs.UpdateSceneMask(GlobalData.CurrentScene)
            Else
                ' Reached when the device is already in the scene or its SceneCount is not below
                ' 30. Only the case of exactly 30 warns the user and unchecks the node; an already
                ' present device needs nothing.
                If GlobalData.gulfstreamcl.deviceInScene(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID).EmberID, GlobalData.CurrentScene, True) = -1 And GlobalData.gulfstreamcl.DeviceList(deviceID).SceneCount = 30 Then
                    MsgBox("The device cannot be added to this scene. Remove the device from another scene and try again", MsgBoxStyle.Exclamation)
                    ' This raises AfterCheck, but with the flag set nothing cascades and the
                    ' device stays out of the scene.
                    treeNode.CheckedState = CheckState.Unchecked
                End If
            End If
        ElseIf treeNode.Key.StartsWith("DEVICE") And treeNode.CheckedState = CheckState.Unchecked Then
            'if the device is unchecked and has get it 
            deviceID = CInt(treeNode.Key.Substring(6, 3))
            makoid = GlobalData.gulfstreamcl.DeviceList(deviceID).MakoID
            ' A result above -1 means the device is in the current scene. Only then is the command
            ' sent and the device removed, so unchecking a device that was never added changes
            ' nothing.
            If GlobalData.gulfstreamcl.deviceInScene(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID).EmberID, GlobalData.CurrentScene, True) > -1 Then
                ' The command goes out while the device is still in SceneList, and RemoveDevice
                ' follows it.
                GlobalData.gulfstreamcl.SendScene(deviceID, GlobalData.CurrentScene, 23)   'send to mako
                GlobalData.gulfstreamcl.SceneList(CInt(GlobalData.CurrentScene)).RemoveDevice(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID))
                boolneedtorefresh = 1
                GlobalSubs.UpdateSceneMask(GlobalData.CurrentScene)
            End If
        End If



        ' Loop through each children node and in each children make sure that the 
        ' check state is set to same checked state as its parent
        For Each childNode As UltraTreeNode In treeNode.Nodes
            ' Unchecking cascades to children, grandchildren and great-grandchildren, which covers
            ' the deepest nesting GenerateSceneDevTree builds: ROOT, floor, room, device. Every
            ' DEVICE node reached is removed from the scene if deviceInScene finds it there,
            ' whatever its keypad setting.
            If checkedState = False Then

                ' When the user clicks on unchecking the parent node the nodes which are immediate children
                ' will be unchecked and all the devices under those respective immediate children
                ' nodes will get removed from the scene.
                childNode.CheckedState = CheckState.Unchecked

                ' Check if the child node has further more child nodes then those child nodes should also be unchecked
                If childNode.HasNodes = True Then

                    ' Loop thru the nodes which are children of all the immediate children nodes under parent node
                    For Each NestedChildNode As UltraTreeNode In childNode.Nodes

                        ' Set the check state of those nested child nodes to uncheck state
                        NestedChildNode.CheckedState = CheckState.Unchecked
                        ' Third-level nodes below the clicked node exist only when ROOT is
                        ' clicked, as devices inside rooms on a floor.
                        If NestedChildNode.HasNodes = True Then
                            ' Loop through nested nodes
                            For Each NestedGrandChildNode As UltraTreeNode In NestedChildNode.Nodes

                                ' Set the check state of the nested node to uncheck state
                                NestedGrandChildNode.CheckedState = CheckState.Unchecked
                                ' Only keys starting with DEVICE touch the scene; FLOOR and ROOM
                                ' nodes just have their boxes cleared.
                                If NestedGrandChildNode.Key.StartsWith("DEVICE") Then
                                    deviceID = CInt(NestedGrandChildNode.Key.Substring(6, 3))
                                    makoid = GlobalData.gulfstreamcl.DeviceList(deviceID).MakoID
                                    If GlobalData.gulfstreamcl.deviceInScene(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID).EmberID, GlobalData.CurrentScene, True) > -1 Then
                                        GlobalData.gulfstreamcl.SendScene(deviceID, GlobalData.CurrentScene, 23)    'send to mako
                                        GlobalData.gulfstreamcl.SceneList(CInt(GlobalData.CurrentScene)).RemoveDevice(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID))
                                        boolneedtorefresh = 1
                                        GlobalSubs.UpdateSceneMask(GlobalData.CurrentScene)

                                    End If
                                End If
                            Next
                        Else
                            'if no more children then just do as below.
                            If NestedChildNode.Key.StartsWith("DEVICE") Then
                                deviceID = CInt(NestedChildNode.Key.Substring(6, 3))
                                makoid = GlobalData.gulfstreamcl.DeviceList(deviceID).MakoID
                                If GlobalData.gulfstreamcl.deviceInScene(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID).EmberID, GlobalData.CurrentScene, True) > -1 Then
                                    GlobalData.gulfstreamcl.SendScene(deviceID, GlobalData.CurrentScene, 23)    'send to mako
                                    GlobalData.gulfstreamcl.SceneList(CInt(GlobalData.CurrentScene)).RemoveDevice(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID))
                                    boolneedtorefresh = 1
                                    GlobalSubs.UpdateSceneMask(GlobalData.CurrentScene)

                                End If
                            End If
                        End If
                    Next
                Else
                    ' A childless child is either a device directly under the clicked node, which
                    ' is removed if present, or an empty floor or room, whose box is only cleared.
                    If childNode.Key.StartsWith("DEVICE") Then
                        deviceID = CInt(childNode.Key.Substring(6, 3))
                        makoid = GlobalData.gulfstreamcl.DeviceList(deviceID).MakoID
                        If GlobalData.gulfstreamcl.deviceInScene(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID).EmberID, GlobalData.CurrentScene, True) > -1 Then
                            GlobalData.gulfstreamcl.SendScene(deviceID, GlobalData.CurrentScene, 23)    'send to mako
                            GlobalData.gulfstreamcl.SceneList(CInt(GlobalData.CurrentScene)).RemoveDevice(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID))
                            boolneedtorefresh = 1
                            GlobalSubs.UpdateSceneMask(GlobalData.CurrentScene)

                        End If
                    End If

                End If
            ElseIf checkedState = userclicked Then

                ' Checking mirrors the unchecking cascade, adding each DEVICE node not yet in the
                ' scene with the same preset, rate and delay choice as a clicked device.
                ' Containers are marked checked here even if some devices under them end up
                ' unchecked below.
                childNode.CheckedState = CheckState.Checked

                ' Check if the child node has further more child nodes then 
                ' those child nodes should also be checked
                If childNode.HasNodes Then
                    For Each NestedChildNode As UltraTreeNode In childNode.Nodes
                        NestedChildNode.CheckedState = CheckState.Checked


                        If NestedChildNode.HasNodes Then
                            For Each NestedGrandChildNode As UltraTreeNode In NestedChildNode.Nodes
                                NestedGrandChildNode.CheckedState = CheckState.Checked

                                If NestedGrandChildNode.Key.StartsWith("DEVICE") Then
                                    ' Keypad-emulation devices are shown disabled by
                                    ' GenerateSceneDevTree. When an ancestor is checked they are
                                    ' unchecked again instead of being added.
                                    deviceID = CInt(NestedGrandChildNode.Key.Substring(6, 3))
                                    'check if device is enabled
                                    If Not GlobalData.gulfstreamcl.DeviceList(deviceID).KeypadEmulation Then
                                        ' A device is added only if deviceInScene returns -1 and
                                        ' it is in fewer than 30 scenes. At exactly 30 the user is
                                        ' warned and the box is unchecked, so one click on ROOT
                                        ' can show the message once for each full device.
                                        If GlobalData.gulfstreamcl.deviceInScene(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID).EmberID, GlobalData.CurrentScene, True) = -1 And GlobalData.gulfstreamcl.DeviceList(deviceID).SceneCount < 30 Then
                                            'not in scene, send it
                                            If GlobalData.UseDevicePreset Then
                                                presetLevel = GlobalData.gulfstreamcl.DeviceList(deviceID).PresetLevel
                                            Else
                                                presetLevel = GlobalData.SceneLevelDefault
                                            End If

                                            If GlobalData.UseDeviceRate Then
                                                fadeRate = GlobalData.gulfstreamcl.DeviceList(deviceID).DimRate
                                            Else
                                                fadeRate = GlobalData.SceneFadeDefault
                                            End If

                                            delay = GlobalData.SceneDelayDefault


                                            sceneitem = CInt(GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).AddDevice(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID), presetLevel, fadeRate, delay))
                                            'send command to mako
                                            GlobalData.gulfstreamcl.SendScene(sceneitem, GlobalData.CurrentScene, 22)
                                            boolneedtorefresh = 1
                                            GlobalSubs.UpdateSceneMask(GlobalData.CurrentScene)
                                        Else
                                            If GlobalData.gulfstreamcl.deviceInScene(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID).EmberID, GlobalData.CurrentScene, True) = -1 And GlobalData.gulfstreamcl.DeviceList(deviceID).SceneCount = 30 Then
                                                MsgBox("The device cannot be added to this scene. Remove the device from another scene and try again", MsgBoxStyle.Exclamation)
                                                NestedGrandChildNode.CheckedState = CheckState.Unchecked
                                            End If
                                        End If

                                    Else
                                        ' This leaves the keypad-emulation device out of the scene
                                        ' even though its room and floor were just marked checked.
                                        NestedGrandChildNode.CheckedState = CheckState.Unchecked
                                    End If
                                End If
                            Next
                        Else
                            ' Find every node with DEVICE AND CHECKED
                            If NestedChildNode.Key.StartsWith("DEVICE") Then
                                deviceID = CInt(NestedChildNode.Key.Substring(6, 3))
                                'check if device is enabled
                                If Not GlobalData.gulfstreamcl.DeviceList(deviceID).KeypadEmulation Then
                                    ' Same add rule for a device two levels below the clicked
                                    ' node, such as a device in a room when a floor is clicked, or
                                    ' a floor-attached device when ROOT is clicked.
                                    If GlobalData.gulfstreamcl.deviceInScene(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID).EmberID, GlobalData.CurrentScene, True) = -1 And GlobalData.gulfstreamcl.DeviceList(deviceID).SceneCount < 30 Then
                                        'not in scene, send it
                                        If GlobalData.UseDevicePreset Then
                                            presetLevel = GlobalData.gulfstreamcl.DeviceList(deviceID).PresetLevel
                                        Else
                                            presetLevel = GlobalData.SceneLevelDefault
                                        End If

                                        If GlobalData.UseDeviceRate Then
                                            fadeRate = GlobalData.gulfstreamcl.DeviceList(deviceID).DimRate
                                        Else
                                            fadeRate = GlobalData.SceneFadeDefault
                                        End If

                                        delay = GlobalData.SceneDelayDefault


                                        sceneitem = CInt(GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).AddDevice(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID), presetLevel, fadeRate, delay))
                                        'send command to mako
                                        GlobalData.gulfstreamcl.SendScene(sceneitem, GlobalData.CurrentScene, 22)
                                        boolneedtorefresh = 1
                                        GlobalSubs.UpdateSceneMask(GlobalData.CurrentScene)
                                    Else
                                        If GlobalData.gulfstreamcl.deviceInScene(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID).EmberID, GlobalData.CurrentScene, True) = -1 And GlobalData.gulfstreamcl.DeviceList(deviceID).SceneCount = 30 Then
                                            MsgBox("The device cannot be added to this scene. Remove the device from another scene and try again", MsgBoxStyle.Exclamation)
                                            NestedChildNode.CheckedState = CheckState.Unchecked
                                        End If
                                    End If
                                Else
                                    NestedChildNode.CheckedState = CheckState.Unchecked
                                End If

                            End If

                        End If
                    Next
                Else
                    ' Find every node with DEVICE AND CHECKED
                    If childNode.Key.StartsWith("DEVICE") Then
                        ' A device directly under the clicked node, such as one in a clicked room,
                        ' follows the same keypad test and 30-scene limit.
                        deviceID = CInt(childNode.Key.Substring(6, 3))
                        'check if device is enabled
                        If Not GlobalData.gulfstreamcl.DeviceList(deviceID).KeypadEmulation Then
                            If GlobalData.gulfstreamcl.deviceInScene(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID).EmberID, GlobalData.CurrentScene, True) = -1 And GlobalData.gulfstreamcl.DeviceList(deviceID).SceneCount < 30 Then
                                'not in scene, send it
                                If GlobalData.UseDevicePreset Then
                                    presetLevel = GlobalData.gulfstreamcl.DeviceList(deviceID).PresetLevel
                                Else
                                    presetLevel = GlobalData.SceneLevelDefault
                                End If

                                If GlobalData.UseDeviceRate Then
                                    fadeRate = GlobalData.gulfstreamcl.DeviceList(deviceID).DimRate
                                Else
                                    fadeRate = GlobalData.SceneFadeDefault
                                End If

                                delay = GlobalData.SceneDelayDefault


                                sceneitem = CInt(GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).AddDevice(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID), presetLevel, fadeRate, delay))
                                'send command to mako
                                GlobalData.gulfstreamcl.SendScene(sceneitem, GlobalData.CurrentScene, 22)
                                boolneedtorefresh = 1
                                GlobalSubs.UpdateSceneMask(GlobalData.CurrentScene)
                            Else
                                If GlobalData.gulfstreamcl.deviceInScene(deviceID, GlobalData.gulfstreamcl.DeviceList(deviceID).EmberID, GlobalData.CurrentScene, True) = -1 And GlobalData.gulfstreamcl.DeviceList(deviceID).SceneCount = 30 Then
                                    MsgBox("The device cannot be added to this scene. Remove the device from another scene and try again", MsgBoxStyle.Exclamation)
                                    childNode.CheckedState = CheckState.Unchecked
                                End If
                            End If
                        Else
                            childNode.CheckedState = CheckState.Unchecked
                        End If
                    End If
                End If
            End If
        Next

        ' Verify checked state of parent node and repeat the procedure for each parent node 
        ' till root node is reached 
        VerifyParentNodeCheckState(treeNode)

        ' By now VerifyParentNodeCheckState has re-evaluated only the clicked node's ancestors,
        ' and the descendants keep the states set above. Clearing the flag before ShowScene lets
        ' later user clicks run SelectAllNodes again.
        boolalreadychecking = False

        ' Finally if the tree has already been loaded and command needs to send to mako
        If boolneedtorefresh = True Then GlobalSubs.ShowScene(GlobalData.CurrentScene)

    End Sub

    'Description: This procedure loads up all devices of type equal to device and which are active into an UltraTree object.
    Public Sub GenerateSceneDevTree()

        ' Any exception ends the build at that point and is ignored, so the tree keeps whatever
        ' nodes were added before it, and FixCheckBoxes then works on that partial tree.
        Try
            ' The tree is cleared on the form held in GlobalData.addDeviceForm, so repeated calls
            ' rebuild it rather than append to it.
            GlobalData.addDeviceForm.SceneDevTree.Nodes.Clear()
            Dim newnode2 As UltraTreeNode
            ' FixCheckBoxes looks up the root by its key ROOT; the displayed text carries the
            ' count returned by GlobalFunctions.returnDeviceCount.
            Dim root As UltraTreeNode = GlobalData.addDeviceForm.SceneDevTree.Nodes.Add("ROOT", "JetStream(" & GlobalFunctions.returnDeviceCount.ToString & ")")

            Dim index As Integer
            Dim roomindex As Integer
            Dim newnode As UltraTreeNode

            For index = 0 To GlobalData.gulfstreamcl.FloorList.Count - 1
                If GlobalData.gulfstreamcl.FloorList(index).Active = True Then
                    ' Floor keys use the FloorList index, and rooms are attached to the floor
                    ' whose index equals their FloorID, so every later lookup depends on list
                    ' positions, not names. Inactive floors get no node, and rooms assigned to
                    ' them are not added anywhere.
                    newnode = root.Nodes.Add("FLOOR" & GlobalFunctions.AddZeroes(index, 2), GlobalData.gulfstreamcl.FloorList(index).Name)
                    'add rooms for each floor
                    For roomindex = 0 To GlobalData.gulfstreamcl.RoomList.Count - 1
                        If GlobalData.gulfstreamcl.RoomList(roomindex).FloorID >= 0 And GlobalData.gulfstreamcl.RoomList(roomindex).Active = True Then
                            If GlobalData.gulfstreamcl.RoomList(roomindex).FloorID = index Then
                                newnode2 = newnode.Nodes.Add("ROOM" & GlobalFunctions.AddZeroes(roomindex, 2), GlobalData.gulfstreamcl.RoomList(roomindex).Name)
                            End If
                        End If
                    Next

                End If
            Next
            'finally add any room with no floorid
            For index = 0 To GlobalData.gulfstreamcl.RoomList.Count - 1
                ' Only active rooms whose FloorID is -1 are placed directly under the root.
                If GlobalData.gulfstreamcl.RoomList(index).Active = True Then
                    If GlobalData.gulfstreamcl.RoomList(index).FloorID = -1 Then
                        newnode2 = root.Nodes.Add("ROOM" & GlobalFunctions.AddZeroes(index, 2), GlobalData.gulfstreamcl.RoomList(index).Name)
                    End If
                End If
            Next
            'finally add any devices not attached to a room but assigned to a floor
            For index = 0 To GlobalData.gulfstreamcl.DeviceList.Count - 1
                'check if item is nothing
                If Not GlobalData.gulfstreamcl.DeviceList(index) Is Nothing Then
                    'check if roomID is not assigned
                    If GlobalData.gulfstreamcl.DeviceList(index).RoomID >= 0 And GlobalData.gulfstreamcl.DeviceList(index).Active And (GlobalData.gulfstreamcl.DeviceList(index).Type < 2 Or GlobalData.gulfstreamcl.DeviceList(index).Type = 6) Then
#Region "Add Device to its assigned Room"

                        ' Devices are included only when Active and Type is below 2 or equal to 6.
                        ' A device with a RoomID goes to that room's node; if no node was created
                        ' for the room, for example because it is inactive or on an inactive
                        ' floor, it falls back to its floor and then to the root.
                        newnode = GlobalData.addDeviceForm.SceneDevTree.GetNodeByKey("ROOM" & GlobalFunctions.AddZeroes(GlobalData.gulfstreamcl.DeviceList(index).RoomID, 2))
                        If Not newnode Is Nothing Then
                            newnode2 = newnode.Nodes.Add("DEVICE" & GlobalFunctions.AddZeroes(index, 3), GlobalData.gulfstreamcl.DeviceList(index).Name)
                            ' Keypad-emulation devices are disabled so the user cannot toggle them
                            ' directly; SelectAllNodes also refuses to add them through a parent.
                            If GlobalData.gulfstreamcl.DeviceList(index).KeypadEmulation Then newnode2.Enabled = False
                            'check if device is in the current scene
                            For roomindex = 0 To GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads.Count - 1
                                If Not GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads(roomindex) Is Nothing Then
                                    ' A device is checked when any non-Nothing load of the current
                                    ' scene has its DeviceID. During Load these checks are made
                                    ' with boolalreadychecking set, so nothing is sent.
                                    If GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads(roomindex).DeviceID = index Then
                                        'mark as in scene
                                        newnode2.CheckedState = CheckState.Checked
                                    End If
                                End If
                            Next
                        Else
                            ' The floor fallback uses the device's own FloorID, not the FloorID of
                            ' its missing room.
                            newnode = GlobalData.addDeviceForm.SceneDevTree.GetNodeByKey("FLOOR" & GlobalFunctions.AddZeroes(GlobalData.gulfstreamcl.DeviceList(index).FloorID, 2))
                            If Not newnode Is Nothing Then
                                newnode2 = newnode.Nodes.Add("DEVICE" & GlobalFunctions.AddZeroes(index, 3), GlobalData.gulfstreamcl.DeviceList(index).Name)
                                If GlobalData.gulfstreamcl.DeviceList(index).KeypadEmulation Then newnode2.Enabled = False
                                'check if device is in the current scene
                                For roomindex = 0 To GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads.Count - 1
                                    If Not GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads(roomindex) Is Nothing Then
                                        If GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads(roomindex).DeviceID = index Then
                                            'mark as in scene
                                            newnode2.CheckedState = CheckState.Checked
                                        End If
                                    End If
                                Next
                            Else
                                newnode2 = root.Nodes.Add("DEVICE" & GlobalFunctions.AddZeroes(index, 3), GlobalData.gulfstreamcl.DeviceList(index).Name)
                                If GlobalData.gulfstreamcl.DeviceList(index).KeypadEmulation Then newnode2.Enabled = False

                                'check if device is in the current scene
                                For roomindex = 0 To GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads.Count - 1
                                    If Not GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads(roomindex) Is Nothing Then
                                        If GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads(roomindex).DeviceID = index Then
                                            'mark as in scene
                                            newnode2.CheckedState = CheckState.Checked
                                        End If
                                    End If
                                Next
                            End If

                        End If
#End Region
                    ElseIf GlobalData.gulfstreamcl.DeviceList(index).FloorID >= 0 And GlobalData.gulfstreamcl.DeviceList(index).Active And (GlobalData.gulfstreamcl.DeviceList(index).Type < 2 Or GlobalData.gulfstreamcl.DeviceList(index).Type = 6) Then

#Region "Add Devices attached to FloorID"
                        'find the floor

                        newnode = GlobalData.addDeviceForm.SceneDevTree.GetNodeByKey("FLOOR" & GlobalFunctions.AddZeroes(GlobalData.gulfstreamcl.DeviceList(index).FloorID, 2))

                        ' A device with no room but with a FloorID is placed on that floor, or at
                        ' the root when the floor is inactive and has no node.
                        If Not newnode Is Nothing Then
                            newnode2 = newnode.Nodes.Add("DEVICE" & GlobalFunctions.AddZeroes(index, 3), GlobalData.gulfstreamcl.DeviceList(index).Name)
                            If GlobalData.gulfstreamcl.DeviceList(index).KeypadEmulation Then newnode2.Enabled = False
                            'check if device is in the current scene
                            For roomindex = 0 To GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads.Count - 1
                                If Not GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads(roomindex) Is Nothing Then
                                    If GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads(roomindex).DeviceID = index Then
                                        'mark as in scene
                                        newnode2.CheckedState = CheckState.Checked
                                    End If
                                End If
                            Next
                        Else
                            newnode2 = root.Nodes.Add("DEVICE" & GlobalFunctions.AddZeroes(index, 3), GlobalData.gulfstreamcl.DeviceList(index).Name)
                            If GlobalData.gulfstreamcl.DeviceList(index).KeypadEmulation Then newnode2.Enabled = False
                            'check if device is in the current scene
                            For roomindex = 0 To GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads.Count - 1
                                If Not GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads(roomindex) Is Nothing Then
                                    If GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads(roomindex).DeviceID = index Then
                                        'mark as in scene
                                        newnode2.CheckedState = CheckState.Checked
                                    End If
                                End If
                            Next
                        End If

#End Region
                    Else
                        ' A device with neither a room nor a floor goes straight to the root,
                        ' under the same Active and Type filter.
                        If GlobalData.gulfstreamcl.DeviceList(index).Active And (GlobalData.gulfstreamcl.DeviceList(index).Type < 2 Or GlobalData.gulfstreamcl.DeviceList(index).Type = 6) Then
#Region "Add Devices at the root level of the project"

                            newnode2 = root.Nodes.Add("DEVICE" & GlobalFunctions.AddZeroes(index, 3), GlobalData.gulfstreamcl.DeviceList(index).Name)
                            If GlobalData.gulfstreamcl.DeviceList(index).KeypadEmulation Then newnode2.Enabled = False
                            'check if device is in the current scene
                            For roomindex = 0 To GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads.Count - 1
                                If Not GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads(roomindex) Is Nothing Then
                                    If GlobalData.gulfstreamcl.SceneList(GlobalData.CurrentScene).loads(roomindex).DeviceID = index Then
                                        'mark as in scene
                                        newnode2.CheckedState = CheckState.Checked
                                    End If
                                End If
                            Next

#End Region
                        End If
                    End If
                End If
            Next
            ' ExpandAll opens every floor and room, so all devices are visible without expanding
            ' nodes by hand.
            GlobalData.addDeviceForm.SceneDevTree.Refresh()
            GlobalData.addDeviceForm.SceneDevTree.ExpandAll()
        Catch
        End Try
    End Sub

End Class
