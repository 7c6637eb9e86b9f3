' Loads, saves and displays the project held in GlobalData.gulfstreamcl. OpenFile deserializes an
' XML project file into a new GulfStreamCL, copyData moves its device, room, floor and scene lists
' into the live object, and the trees are rebuilt before selection state is reset and any embedded
' editor form is disposed. SaveFile serializes the live object back to XML, and saving or opening
' through the dialog also updates the recent-files list kept by UpdatePreviousFiles. AddDevToTree
' and AddSceneToTree insert single nodes into the device and scene trees. ShowDevice embeds the
' editor form that matches a device's type in the main form's panel and selects the device's tree
' node.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.drawing
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports System.Xml.XPath
Imports System.data.OleDb

Partial Module GlobalSubs


    ''' <summary>
    ''' Has the same signature as AddDevToTree, so a worker thread can hand the call to the UI
    ''' thread through Control.Invoke.
    ''' </summary>
    Delegate Sub AddDeviceToTree(ByVal devid As Integer, ByVal Floorid As Integer, ByVal Roomid As Integer, ByVal manualadd As Boolean)
    ''' <summary>
    ''' Adds one device node to DeviceTree. The node goes under the tree node at the stored point,
    ''' under a floor or room node, or under the root. Afterwards the method brings
    ''' GlobalData.pnlView into line with the new device.
    ''' </summary>
    Public Sub AddDevToTree(ByVal devid As Integer, ByVal Floorid As Integer, ByVal Roomid As Integer, ByVal manualadd As Boolean)

        ' Invoke blocks until the UI thread runs this same method with the same arguments. On that
        ' thread InvokeRequired is False, so the Else branch does the work exactly once.
        If GlobalData.mainForm.InvokeRequired Then
            Dim d As New AddDeviceToTree(AddressOf AddDevToTree)
            GlobalData.mainForm.Invoke(d, New Object() {devid, Floorid, Roomid, manualadd})
        Else


            Dim tempnode As UltraTreeNode
            ' A failure anywhere in the placement, such as GetNodeFromPoint or GetNodeByKey
            ' returning Nothing, is caught below, and the device is then added under the root
            ' node.
            Try
                ' Refreshes the root caption with the current device count, e.g. a returned count
                ' of 4 gives "JetStream(4)".
                GlobalData.mainForm.ChangeNodeName(GlobalData.mainForm.DeviceTree.GetNodeByKey("ROOT"), "JetStream(" & returnDeviceCount().ToString & ")")
                ' In a manual add, the passed ids are written into the device first. The parent is
                ' then the node under GlobalData.TVPoint rather than the node those ids name.
                If manualadd Then
                    GlobalData.gulfstreamcl.DeviceList.Item(devid).FloorID = Floorid
                    GlobalData.gulfstreamcl.DeviceList.Item(devid).RoomID = Roomid
                    GlobalData.CurrentNode = GlobalData.mainForm.DeviceTree.GetNodeFromPoint(GlobalData.TVPoint)
                    ' Only floor, room and root nodes can hold devices. If the point lands on a
                    ' device node or on any other key, the new node falls back to the root.
                    If GlobalData.CurrentNode.Key.StartsWith("FLOOR") Or GlobalData.CurrentNode.Key.StartsWith("ROOM") Or GlobalData.CurrentNode.Key.StartsWith("ROOT") Then
                        ' The key is "DEVICE" followed by AddZeroes(devid, 3), and ShowDevice
                        ' looks up the same format, so the two must stay in step.
                        tempnode = GlobalData.CurrentNode.Nodes.Add("DEVICE" & AddZeroes(devid, 3), GlobalData.gulfstreamcl.DeviceList.Item(devid).Name)
                        ' The three-argument FromArgb takes red, green and blue, so the active
                        ' node is drawn with a vertical gradient from light blue to dark blue.
                        ' Image 3 of ImageList1 marks a device node, and every branch below
                        ' repeats this styling.
                        tempnode.Override.ActiveNodeAppearance.BackColor = Color.fromarGB(124, 128, 255)
                        tempnode.Override.ActiveNodeAppearance.BackColor2 = Color.fromarGB(0, 0, 192)
                        tempnode.Override.NodeAppearance.Image = GlobalData.mainForm.ImageList1.Images.Item(3)
                        tempnode.Override.ActiveNodeAppearance.BackGradientStyle = GradientStyle.Vertical
                        GlobalData.CurrentNode.Expanded = True
                    Else
                        tempnode = GlobalData.RootNode.Nodes.Add("DEVICE" & AddZeroes(devid, 3), GlobalData.gulfstreamcl.DeviceList.Item(devid).Name)
                        tempnode.Override.ActiveNodeAppearance.BackColor = Color.fromarGB(124, 128, 255)
                        tempnode.Override.ActiveNodeAppearance.BackColor2 = Color.fromarGB(0, 0, 192)
                        tempnode.Override.NodeAppearance.Image = GlobalData.mainForm.ImageList1.Images.Item(3)
                        tempnode.Override.ActiveNodeAppearance.BackGradientStyle = GradientStyle.Vertical
                        GlobalData.RootNode.Expanded = True
                    End If
                Else
                    ' A floor id takes precedence over a room id. For example, Floorid 2 with
                    ' Roomid 5 places the node under the floor, Floorid -1 with Roomid 5 places it
                    ' under the room, and both at -1 place it under the root.
                    If Floorid >= 0 Then

                        ' Floor keys carry a two-digit id from AddZeroes(Floorid, 2). The pnlView
                        ' parsing further down reads exactly two characters after the prefix,
                        ' which relies on this width.
                        Dim myfnode As UltraTreeNode = GlobalData.mainForm.DeviceTree.GetNodeByKey("FLOOR" & AddZeroes(Floorid, 2))
                        tempnode = myfnode.Nodes.Add("DEVICE" & AddZeroes(devid, 3), GlobalData.gulfstreamcl.DeviceList.Item(devid).Name)
                        tempnode.Override.ActiveNodeAppearance.BackColor = Color.fromarGB(124, 128, 255)
                        tempnode.Override.ActiveNodeAppearance.BackColor2 = Color.fromarGB(0, 0, 192)
                        tempnode.Override.NodeAppearance.Image = GlobalData.mainForm.ImageList1.Images.Item(3)
                        tempnode.Override.ActiveNodeAppearance.BackGradientStyle = GradientStyle.Vertical
                        myfnode.Expanded = True
                        GlobalData.RootNode.Expanded = True

                    ElseIf Roomid >= 0 Then

                        Dim myrnode As UltraTreeNode = GlobalData.mainForm.DeviceTree.GetNodeByKey("ROOM" & AddZeroes(Roomid, 2))
                        tempnode = myrnode.Nodes.Add("DEVICE" & AddZeroes(devid, 3), GlobalData.gulfstreamcl.DeviceList.Item(devid).Name)
                        tempnode.Override.ActiveNodeAppearance.BackColor = Color.fromarGB(124, 128, 255)
                        tempnode.Override.ActiveNodeAppearance.BackColor2 = Color.fromarGB(0, 0, 192)
                        tempnode.Override.NodeAppearance.Image = GlobalData.mainForm.ImageList1.Images.Item(3)
                        tempnode.Override.ActiveNodeAppearance.BackGradientStyle = GradientStyle.Vertical
                        myrnode.Expanded = True
                        GlobalData.RootNode.Expanded = True

                    Else

                        tempnode = GlobalData.RootNode.Nodes.Add("DEVICE" & AddZeroes(devid, 3), GlobalData.gulfstreamcl.DeviceList.Item(devid).Name)
                        tempnode.Override.ActiveNodeAppearance.BackColor = Color.fromarGB(124, 128, 255)
                        tempnode.Override.ActiveNodeAppearance.BackColor2 = Color.fromarGB(0, 0, 192)
                        tempnode.Override.NodeAppearance.Image = GlobalData.mainForm.ImageList1.Images.Item(3)
                        tempnode.Override.ActiveNodeAppearance.BackGradientStyle = GradientStyle.Vertical
                        GlobalData.RootNode.Expanded = True

                    End If
                End If

            Catch
                ' This is the fallback for any placement error: the same node key and styling,
                ' directly under the root.
                tempnode = GlobalData.RootNode.Nodes.Add("DEVICE" & AddZeroes(devid, 3), GlobalData.gulfstreamcl.DeviceList.Item(devid).Name)
                tempnode.Override.ActiveNodeAppearance.BackColor = Color.fromarGB(124, 128, 255)
                tempnode.Override.ActiveNodeAppearance.BackColor2 = Color.fromarGB(0, 0, 192)
                tempnode.Override.NodeAppearance.Image = GlobalData.mainForm.ImageList1.Images.Item(3)
                tempnode.Override.ActiveNodeAppearance.BackGradientStyle = GradientStyle.Vertical
                GlobalData.RootNode.Expanded = True
            End Try
            ' Runs after the node exists and outside the Try. It decides which key the right-hand
            ' panel view holds after the add.
            If GlobalData.pnlView = "" Then
                GlobalData.pnlView = "DEVICE" & AddZeroes(devid, 3)
            ElseIf GlobalData.pnlView.Substring(0, 5) = "FLOOR" Then
                ' Reads the two digits after "FLOOR", e.g. "FLOOR03" gives 3. Floorid is ByVal, so
                ' overwriting it does not affect the caller.
                Floorid = CInt(GlobalData.pnlView.Substring(5, 2))
                If GlobalData.gulfstreamcl.DeviceList.Item(devid).FloorID = Floorid Then

                Else

                End If
            ElseIf GlobalData.pnlView.Substring(0, 6) = "DEVICE" Then
                ' A panel that was showing a device now shows the newly added one.
                GlobalData.pnlView = "DEVICE" & AddZeroes(devid, 3)
            ElseIf GlobalData.pnlView.Substring(0, 4) = "ROOM" Then
                ' Reads the two digits after "ROOM", e.g. "ROOM12" gives 12.
                Roomid = CInt(pnlView.Substring(4, 2))
                If GlobalData.gulfstreamcl.DeviceList.Item(devid).RoomID = Roomid Then

                Else

                End If
            ElseIf GlobalData.pnlView.Substring(0, 4) = "ROOT" Then
                ' Any key starting with "ROOT" is normalised to "ROOTVIEW", the same value
                ' OpenFile sets.
                GlobalData.pnlView = "ROOTVIEW"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Adds one scene node under the first top-level node of SceneTree, keyed "SCENE" plus
    ''' AddZeroes(id, 3). Unlike device nodes, scene nodes get no image.
    ''' </summary>
    Public Sub AddSceneToTree(ByVal id As Integer)
        Try
            Dim tempnode As UltraTreeNode
            ' If SceneTree has no top-level node, Item(0) throws. The Catch then swallows the
            ' error and reports it only in debug mode.
            Dim tnode As UltraTreeNode = GlobalData.mainForm.SceneTree.Nodes.Item(0)
            tempnode = tnode.Nodes.Add("SCENE" & AddZeroes(id, 3), GlobalData.gulfstreamcl.SceneList(id).Name)
            tempnode.Override.ActiveNodeAppearance.BackColor = Color.fromarGB(124, 128, 255)
            tempnode.Override.ActiveNodeAppearance.BackColor2 = Color.fromarGB(0, 0, 192)
            tempnode.Override.ActiveNodeAppearance.BackGradientStyle = GradientStyle.Vertical
            tnode.Expanded = True
        Catch ex As Exception
            If GlobalData.DebugMode Then MsgBox("An error occurred while attempting add scene: " & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the live project with one read from disk. With no path, the user picks a file in a
    ''' dialog. With a path, that file is loaded directly, with no extension check and no
    ''' recent-files update.
    ''' </summary>
    Public Sub OpenFile(Optional ByVal openfl As String = "")
        Try
            If openfl = "" Then
                ' Declared As Object, so the dialog members below are resolved by late binding,
                ' which Option Strict Off allows.
                Dim openfdlg As Object = New OpenFileDialog()
                openfdlg.filter = "Jetstream(*.JTS)|*.jts;*.gs"
                openfdlg.ShowDialog()
                ' A cancelled dialog leaves FileName empty, so nothing is loaded and no state
                ' changes.
                If openfdlg.filename <> "" Then
                    ' The extension is matched with InStr anywhere in the full path, and only in
                    ' all-upper or all-lower case.
                    If InStr(openfdlg.filename, ".JTS") > 0 Or InStr(openfdlg.filename, ".jts") > 0 Or InStr(openfdlg.filename, ".GS") > 0 Or InStr(openfdlg.filename, ".gs") > 0 Then
                        Dim serializer As New XmlSerializer(GetType(JetStream_Lib.GulfStreamCL))
                        Dim file As Object = New System.IO.FileStream(openfdlg.filename, FileMode.Open)
                        Dim newGulf As JetStream_Lib.GulfStreamCL
                        Try
                            ' Deserialization finishes before any global state is touched. A
                            ' malformed file therefore jumps to the outer Catch and leaves the
                            ' loaded project as it was, and Finally still closes the stream.
                            newGulf = CType(serializer.Deserialize(file), JetStream_Lib.GulfStreamCL)
                        Finally
                            file.close()
                        End Try
                        GlobalData.CurrentFileName = openfdlg.FileName
                        ' UpdatePreviousFiles reads GlobalData.CurrentFileName, so it must run
                        ' after the assignment above.
                        UpdatePreviousFiles()
                        GlobalData.CondoModeDevNum = 0
                        copyData(newGulf)
                        GenerateDevTree()
                        GenerateSceneTree()
                        ' Both selections are cleared to -1 and the panel view is set to the root,
                        ' so nothing from the old project stays selected.
                        GlobalData.CurrentDevice = -1
                        GlobalData.CurrentScene = -1
                        GlobalData.pnlView = "ROOTVIEW"
                        GlobalData.ReplaceMode = True
                        ' An existing device form only gets Button5 made visible. No form is
                        ' created here.
                        If GlobalData.deviceForm Is Nothing Then

                        Else
                            GlobalData.deviceForm.Button5.Visible = True
                        End If
                        GlobalData.mainForm.SendFileToolStripMenuItem.Enabled = True
                        Dim phrase As String
                        ' Connected, JalrelixGateway and Firmware belong to the live object, which
                        ' copyData does not replace. The status therefore reflects the current
                        ' session, not the file.
                        If GlobalData.gulfstreamcl.Connected Then
                            phrase = "Connected to " & GlobalData.gulfstreamcl.JalrelixGateway & " v" & GlobalData.gulfstreamcl.Firmware
                            GlobalData.mainForm.SetText(phrase, GlobalData.gulfstreamcl.Connected)
                        Else
                            GlobalData.mainForm.SetText("Not Connected", GlobalData.gulfstreamcl.Connected)
                        End If
                        ' Removing the panel's controls and disposing CurrentForm keeps an editor
                        ' bound to the previous project from staying on screen.
                        GlobalData.mainForm.PnlFrm.Controls.Clear()

                        If Not GlobalData.CurrentForm Is Nothing Then
                            GlobalData.CurrentForm.Dispose()
                            GlobalData.CurrentForm = Nothing
                        End If
                    Else
                        MsgBox("Invalid File Type")
                    End If
                End If
            Else
                ' The same load sequence without a dialog. Here CurrentFileName is set only after
                ' the trees are rebuilt, and the recent-files list is left alone.
                Dim serializer As New XmlSerializer(GetType(JetStream_Lib.GulfStreamCL))
                Dim file As Object = New System.IO.FileStream(openfl, FileMode.Open)
                Dim newGulf As JetStream_Lib.GulfStreamCL
                Try
                    newGulf = CType(serializer.Deserialize(file), JetStream_Lib.GulfStreamCL)
                Finally
                    file.close()
                End Try
                GlobalData.CondoModeDevNum = 0
                GlobalData.CurrentDevice = -1
                GlobalData.pnlView = "ROOTVIEW"
                GlobalData.CurrentScene = -1
                copyData(newGulf)
                GenerateDevTree()
                GenerateSceneTree()
                GlobalData.CurrentFileName = openfl
                GlobalData.ReplaceMode = True
                Dim phrase As String
                If GlobalData.gulfstreamcl.Connected Then
                    phrase = "Connected to " & GlobalData.gulfstreamcl.JalrelixGateway & " v" & GlobalData.gulfstreamcl.Firmware
                    GlobalData.mainForm.SetText(phrase, GlobalData.gulfstreamcl.Connected)
                Else
                    GlobalData.mainForm.SetText("Not Connected", GlobalData.gulfstreamcl.Connected)
                End If

                If GlobalData.deviceForm Is Nothing Then

                Else
                    GlobalData.deviceForm.Button5.Visible = True
                End If
                GlobalData.mainForm.SendFileToolStripMenuItem.Enabled = True
                GlobalData.mainForm.PnlFrm.Controls.Clear()

                If Not GlobalData.CurrentForm Is Nothing Then
                    GlobalData.CurrentForm.Dispose()
                    GlobalData.CurrentForm = Nothing
                End If
            End If
        Catch ex As Exception
            If GlobalData.DebugMode Then MsgBox("An error occurred while attempting open file: " & ex.ToString, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' Keeps the live GulfStreamCL object and assigns only its four lists from the loaded one.
    ''' Settings such as prjSettObj and the connection fields stay as they were.
    ''' </summary>
    Public Sub copyData(ByVal tempgulf As JetStream_Lib.GulfStreamCL)
        GlobalData.gulfstreamcl.DeviceList = tempgulf.DeviceList
        GlobalData.gulfstreamcl.RoomList = tempgulf.RoomList
        GlobalData.gulfstreamcl.FloorList = tempgulf.FloorList
        GlobalData.gulfstreamcl.SceneList = tempgulf.SceneList
        ' Raises prjSettObj.numDevices to the highest DeviceID found and never lowers it. For
        ' example, with numDevices 5 and devices 3 and 12, it becomes 12. Empty slots in the list
        ' are skipped.
        For i As Integer = 0 To tempgulf.DeviceList.Count - 1
            If GlobalData.gulfstreamcl.DeviceList.Item(i) Is Nothing Then
            Else
                If tempgulf.DeviceList.Item(i).DeviceID > GlobalData.gulfstreamcl.prjSettObj.numDevices Then
                    GlobalData.gulfstreamcl.prjSettObj.numDevices = tempgulf.DeviceList.Item(i).DeviceID
                End If
            End If
        Next


    End Sub
    ''' <summary>
    ''' Keeps a most-recent-first list in GlobalData.PreviousFiles, with PreviousFilesCount as the
    ''' highest occupied index, capped at 3.
    ''' </summary>
    Public Sub UpdatePreviousFiles()
        Try

            Dim foundmatch As Boolean
            Dim i As Integer
            ' The match is exact, case-sensitive string equality. A file already in the list is
            ' left where it is, not moved to the front.
            For i = 0 To GlobalData.PreviousFiles.Length - 1
                If GlobalData.CurrentFileName = PreviousFiles(i) Then
                    foundmatch = True
                End If
            Next
            If foundmatch = False Then
                ' If slot 0 is empty, the name simply goes there and the count stays unchanged.
                ' Otherwise the count grows (to at most 3) before the entries shift.
                If PreviousFiles(0) <> "" Then
                    If GlobalData.PreviousFilesCount < 3 Then
                        GlobalData.PreviousFilesCount += 1
                    End If
                    ' Shifts entries down one slot from the end, so index 0 is free. At count 3
                    ' the entry at index 3 is overwritten and dropped. The array needs at least
                    ' count+1 slots.
                    For i = GlobalData.PreviousFilesCount To 1 Step -1
                        GlobalData.PreviousFiles(i) = GlobalData.PreviousFiles(i - 1)
                    Next
                End If
                GlobalData.PreviousFiles(0) = GlobalData.CurrentFileName
            End If
        Catch ex As Exception
            If GlobalData.DebugMode Then MsgBox("An error occurred while updating previous files: " & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the live project as XML. A dialog is shown when no file name is known yet or when
    ''' saveas is True; otherwise the current file is overwritten directly.
    ''' </summary>
    Public Sub SaveFile(Optional ByVal saveas As Boolean = False)
        Try
            ' Or evaluates both operands, which is harmless here because both are plain
            ' comparisons.
            If GlobalData.CurrentFileName = "" Or saveas = True Then
                Dim svfdlg As Object = New SaveFileDialog()
                ' The dialog is pre-filled with the current name, so Save As starts from the
                ' existing file.
                If GlobalData.CurrentFileName <> "" Then svfdlg.filename = GlobalData.CurrentFileName
                svfdlg.Filter = "JTS |*.jts"
                svfdlg.ShowDialog()
                ' A cancelled dialog leaves FileName empty, so nothing is written and the current
                ' name is kept.
                If svfdlg.filename <> "" Then
                    GlobalData.CurrentFileName = svfdlg.FileName
                    UpdatePreviousFiles()
                    Dim serializer As New XmlSerializer(GetType(JetStream_Lib.GulfStreamCL))
                    ' This StreamWriter constructor creates or overwrites the file at that path.
                    Dim file As New System.IO.StreamWriter(GlobalData.CurrentFileName)
                    Try
                        serializer.Serialize(file, GlobalData.gulfstreamcl)
                    Finally
                        file.close()
                    End Try
                End If
            Else
                Dim serializer As New XmlSerializer(GetType(JetStream_Lib.GulfStreamCL))
                ' The writer opens, and so truncates, the file before the Try. An open failure
                ' goes straight to the outer Catch.
                Dim file As New System.IO.StreamWriter(GlobalData.CurrentFileName)
                Try
                    UpdatePreviousFiles()
                    serializer.Serialize(file, GlobalData.gulfstreamcl)
                Finally
                    file.close()
                End Try
            End If
        Catch ex As Exception
            ' Outside debug mode a failed save gives a short message without the details.
            If GlobalData.DebugMode Then
                MsgBox("An error occurred while attempting save file: " & ex.ToString, MsgBoxStyle.Critical)
            Else
                MsgBox("The file could not be saved: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Shows the editor for one device in the main panel and selects its node in DeviceTree. It
    ''' also resets DisplayMode to 0 and, when no transfer is running, passes the device to the
    ''' transfer form.
    ''' </summary>
    Public Sub ShowDevice(ByVal intDeviceNum As Integer, Optional ByVal button As Integer = 0)
        GlobalData.DisplayMode = 0
        Try
            ' The form is chosen by device Type. For example, Type 3 opens the device form, 8 the
            ' table-top form, and 42 or 43 the Remora form. Any other type, such as 20, changes no
            ' form, but the steps after the Ifs still run.
            If GlobalData.gulfstreamcl.DeviceList.Item(intDeviceNum).Type < 8 Then 'Normal Device

                ' When the matching form is already shown, it is refilled in place. Is returns
                ' True when both sides are Nothing, so the Nothing test prevents refilling a form
                ' that does not exist.
                If GlobalData.CurrentForm Is GlobalData.deviceForm And Not GlobalData.CurrentForm Is Nothing Then

                    FillDeviceForm(intDeviceNum, button)

                Else

                    ' The Finally guarantees the new form is built and shown even if clearing the
                    ' panel or disposing the old form throws. The empty Catch discards that error.
                    Try
                        GlobalData.mainForm.PnlFrm.Controls.Clear()
                        If Not GlobalData.CurrentForm Is Nothing Then GlobalData.CurrentForm.Dispose()
                        GlobalData.CurrentForm = Nothing
                    Catch ex As Exception
                    Finally
                        GlobalData.deviceForm = New DeviceFrm
                        ' Only the device form gets LoadBoxes and RefForm before it is filled. The
                        ' table-top and Remora branches skip both.
                        GlobalData.deviceForm.LoadBoxes()
                        GlobalData.deviceForm.RefForm = GlobalData.mainForm
                        GlobalData.CurrentForm = GlobalData.deviceForm
                        ' A form can only be placed inside another control once TopLevel is False.
                        ' Docking it to PnlFrm makes it fill the panel.
                        GlobalData.deviceForm.TopLevel = False
                        GlobalData.deviceForm.Parent = GlobalData.mainForm.PnlFrm
                        GlobalData.deviceForm.Dock = DockStyle.Fill
                        GlobalData.deviceForm.Height = GlobalData.mainForm.PnlFrm.Height
                        GlobalData.deviceForm.Width = GlobalData.mainForm.PnlFrm.Width
                        ' The form is filled before it becomes visible, so it first appears with
                        ' the device's data.
                        FillDeviceForm(intDeviceNum, button)
                        GlobalData.deviceForm.Visible = True
                    End Try

                End If
            ElseIf GlobalData.gulfstreamcl.DeviceList.Item(intDeviceNum).Type = 8 Then 'TableTop
                If GlobalData.CurrentForm Is GlobalData.tableTopForm And Not GlobalData.CurrentForm Is Nothing Then

                    FillTableTopForm(intDeviceNum, button)

                Else

                    Try
                        GlobalData.mainForm.PnlFrm.Controls.Clear()
                        If Not GlobalData.CurrentForm Is Nothing Then GlobalData.CurrentForm.Dispose()
                        GlobalData.CurrentForm = Nothing
                    Catch ex As Exception
                    Finally
                        GlobalData.tableTopForm = New TableTopFrm
                        GlobalData.CurrentForm = GlobalData.tableTopForm
                        GlobalData.tableTopForm.TopLevel = False
                        GlobalData.tableTopForm.Parent = GlobalData.mainForm.PnlFrm
                        GlobalData.tableTopForm.Dock = DockStyle.Fill
                        GlobalData.tableTopForm.Height = GlobalData.mainForm.PnlFrm.Height
                        GlobalData.tableTopForm.Width = GlobalData.mainForm.PnlFrm.Width
                        FillTableTopForm(intDeviceNum, button)
                        GlobalData.tableTopForm.Visible = True
                    End Try

                End If
            ElseIf GlobalData.gulfstreamcl.DeviceList.Item(intDeviceNum).Type = 42 Or GlobalData.gulfstreamcl.DeviceList.Item(intDeviceNum).Type = 43 Then 'Remora
                If GlobalData.CurrentForm Is GlobalData.remoraForm And Not GlobalData.CurrentForm Is Nothing Then

                    ' The Remora form is filled from the device number alone, and the button
                    ' argument is not used in this branch.
                    FillRemoraForm(intDeviceNum)

                Else

                    Try
                        GlobalData.mainForm.PnlFrm.Controls.Clear()
                        If Not GlobalData.CurrentForm Is Nothing Then GlobalData.CurrentForm.Dispose()
                        GlobalData.CurrentForm = Nothing
                    Catch ex As Exception
                    Finally
                        GlobalData.remoraForm = New RemoraFrm
                        GlobalData.CurrentForm = GlobalData.remoraForm
                        GlobalData.remoraForm.TopLevel = False
                        GlobalData.remoraForm.Parent = GlobalData.mainForm.PnlFrm
                        GlobalData.remoraForm.Dock = DockStyle.Fill
                        GlobalData.remoraForm.Height = GlobalData.mainForm.PnlFrm.Height
                        GlobalData.remoraForm.Width = GlobalData.mainForm.PnlFrm.Width
                        FillRemoraForm(intDeviceNum)
                        GlobalData.remoraForm.Visible = True
                    End Try

                End If
            End If
            Try
                ' The transfer form's MAC is updated only when marlinxfer and filetransfer are
                ' both False. Any error here is ignored, so node selection still runs.
                If GlobalData.marlinxfer = False And GlobalData.filetransfer = False Then
                    If Not GlobalData.xmodemform Is Nothing Then
                        GlobalData.xmodemform.UpdateDeviceMac(intDeviceNum)
                    End If
                End If

            Catch Xe As Exception
            End Try

            ' Moves the selection from the previous node to this device's node. If CurrentNode or
            ' the lookup is Nothing, the outer Catch silently skips the rest.
            GlobalData.CurrentNode.Selected = False
            GlobalData.CurrentNode = GlobalData.mainForm.DeviceTree.GetNodeByKey("DEVICE" & AddZeroes(intDeviceNum, 3))

            GlobalData.mainForm.DeviceTree.ActiveNode = GlobalData.CurrentNode

            GlobalData.mainForm.DeviceTree.ActiveNode.Selected = True
        Catch ex As Exception
        End Try
    End Sub

End Module
