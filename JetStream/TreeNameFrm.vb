' Provides a small rename dialog for a device, floor, room or scene, chosen by type and located by
' id in gulfstreamcl's lists. Load copies the current name into the text box. Each user edit is
' written straight back into the list entry and into the matching tree node on mainForm. When the
' form closes and send is set, the new names go out over the connection for the affected devices,
' loads or scene.
Option Strict Off
Option Explicit On
Public Class TreeNameFrm
    ''' <summary>
    ''' Index into DeviceList, FloorList, RoomList or SceneList, depending on type. The caller must
    ''' set it before the form loads.
    ''' </summary>
    Public id As Integer
    ''' <summary>
    ''' Selects the list: 0 is device, 1 is floor, 2 is room and 3 is scene. Any other value leaves
    ''' the dialog inert.
    ''' </summary>
    Public type As Integer
    ''' <summary>
    ''' When False, closing only keeps the local renames and sends nothing.
    ''' </summary>
    Public send As Boolean


    ''' <summary>
    ''' Both conditions joined by And are evaluated, so send is read even when disconnected.
    ''' </summary>
    Private Sub TreeNameFrm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Integer
        Select Case type
            Case 0
                If gulfstreamcl.Connected And send = True Then
                    gulfstreamcl.SendDevice(id, 7, False)
                End If
            Case 1
                If gulfstreamcl.Connected And send = True Then
                    ' A floor has no single send call. Instead, every device whose FloorID matches
                    ' is resent: Type below 9 through SendDevice, and Type 42 or 43 through
                    ' SendThirdParty. Other types are skipped.
                    For i = 0 To gulfstreamcl.DeviceList.Count - 1
                        If Not gulfstreamcl.DeviceList(i) Is Nothing Then
                            If gulfstreamcl.DeviceList(i).FloorID = id Then
                                If gulfstreamcl.DeviceList(i).Type < 9 Then
                                    ' Connected is read again before each send, so the loop stops
                                    ' sending once it turns False part way through.
                                    If gulfstreamcl.Connected Then
                                        gulfstreamcl.SendDevice(i, 9, False)
                                    End If
                                Else
                                    If gulfstreamcl.DeviceList(i).Type = 42 Or gulfstreamcl.DeviceList(i).Type = 43 Then
                                        If gulfstreamcl.Connected Then
                                            gulfstreamcl.SendThirdParty(i, 9)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Case 2
                If gulfstreamcl.Connected And send = True Then
                    ' Same walk as the floor case, but it matches RoomID and passes 11 instead of
                    ' 9.
                    For i = 0 To gulfstreamcl.DeviceList.Count - 1
                        If Not gulfstreamcl.DeviceList(i) Is Nothing Then
                            If gulfstreamcl.DeviceList(i).RoomID = id Then
                                If gulfstreamcl.DeviceList(i).Type < 9 Then
                                    If gulfstreamcl.Connected Then
                                        gulfstreamcl.SendDevice(i, 11, False)
                                    End If
                                Else
                                    If gulfstreamcl.DeviceList(i).Type = 42 Or gulfstreamcl.DeviceList(i).Type = 43 Then
                                        If gulfstreamcl.Connected Then
                                            gulfstreamcl.SendThirdParty(i, 11)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            Case 3
                If gulfstreamcl.Connected And send = True Then
                    ' One SendScene call goes out for each non-empty slot in the scene's loads.
                    ' The slot index i is passed with the scene id.
                    For i = 0 To gulfstreamcl.SceneList(id).loads.Count - 1
                        If Not gulfstreamcl.SceneList(id).loads(i) Is Nothing Then
                            gulfstreamcl.SendScene(i, id, 26)
                        End If
                    Next
                End If
        End Select
    End Sub

    Private Sub TreeNameFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Select Case type
            Case 0
                ' Text is assigned before MaxLength. The preset name is written back only if Tag
                ' already reads TRUE.
                TextBox1.Text = gulfstreamcl.DeviceList(id).Name
                TextBox1.MaxLength = 32
            Case 1
                TextBox1.Text = gulfstreamcl.FloorList(id).Name
                TextBox1.MaxLength = 32
            Case 2
                TextBox1.Text = gulfstreamcl.RoomList(id).Name
                TextBox1.MaxLength = 32
            Case 3
                TextBox1.Text = gulfstreamcl.SceneList(id).Name
                ' Scene names get a shorter limit, 20 against 32 for the other kinds.
                TextBox1.MaxLength = 20
        End Select
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Marks the next TextChanged as user-driven. Enter also closes the form, which triggers
        ' the sends above.
        TextBox1.Tag = "TRUE"
        If e.KeyChar = Chr(13) Then
            Me.Close()
        End If
    End Sub

    Private Sub TextBox1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Leave

    End Sub

    Private Sub TextBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseDown
        ' Mouse input such as a paste also counts as a user edit.
        TextBox1.Tag = "TRUE"
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' The Tag flag keeps text set from code, as in Load, from being copied back.
        If TextBox1.Tag = "TRUE" Then
            Select Case type
                Case 0
                    gulfstreamcl.DeviceList(id).Name = TextBox1.Text
                    ' Tree keys are a kind prefix plus the id passed through AddZeroes. Devices
                    ' and scenes use width 3, floors and rooms width 2. Scenes live in SceneTree,
                    ' the others in DeviceTree.
                    mainForm.ChangeNodeName(mainForm.DeviceTree.GetNodeByKey("DEVICE" + AddZeroes(id, 3)), TextBox1.Text)
                Case 1
                    gulfstreamcl.FloorList(id).Name = TextBox1.Text
                    mainForm.ChangeNodeName(mainForm.DeviceTree.GetNodeByKey("FLOOR" + AddZeroes(id, 2)), TextBox1.Text)
                Case 2
                    gulfstreamcl.RoomList(id).Name = TextBox1.Text
                    mainForm.ChangeNodeName(mainForm.DeviceTree.GetNodeByKey("ROOM" + AddZeroes(id, 2)), TextBox1.Text)
                Case 3
                    gulfstreamcl.SceneList(id).Name = TextBox1.Text
                    mainForm.ChangeNodeName(mainForm.SceneTree.GetNodeByKey("SCENE" + AddZeroes(id, 3)), TextBox1.Text)
            End Select
            ' The flag is cleared after each change, so the next edit must again pass through
            ' KeyPress or MouseDown.
            TextBox1.Tag = "FALSE"
        End If
    End Sub
End Class
