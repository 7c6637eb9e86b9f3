''' <summary>
''' Edits one device record in gulfstreamcl.DeviceList: its name, its dimmer and soft on/off flags,
''' three rate values, and its floor or room location. The caller sets makoid before the form loads.
''' Load turns makoid into the list index dev, fills every control from that record, and stores
''' refreshMe in DeviceFormReload so the form can later be pointed at another device, or closed,
''' from any thread. Each editable control follows one pattern: MouseDown, KeyUp or KeyPress sets
''' its Tag to "TRUE", and its change handler acts only when it sees that mark, so values set by
''' Load and refreshMe are not written back. A user change is written straight into the shared
''' DeviceList entry and then sent with SendDevice for lower type numbers, or with SendThirdParty
''' for types 42 and 43, using codes that depend on which property changed.
''' </summary>
Public Class DeviceNameFrm

   ''' <summary>
   ''' Short id of the device to edit; it must be set before the form is shown, because Load passes
   ''' it to getDeviceID.
   ''' </summary>
   Public makoid As String
   ''' <summary>
   ''' Index into gulfstreamcl.DeviceList of the device being edited; every handler reads and writes
   ''' that entry, and refreshMe replaces it when it switches device.
   ''' </summary>
   Public dev As Integer
   ''' <summary>
   ''' Holds refreshMe as a Reload delegate from Load onward, and is Nothing until the form has
   ''' loaded.
   ''' </summary>
   Public DeviceFormReload As System.Delegate
   Private Sub DeviceNameFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      Dim temp As Reload = AddressOf refreshMe
      DeviceFormReload = temp
      dev = gulfstreamcl.getDeviceID(makoid, 0)
      deviceIDTB.Text = makoid

      DevTypeBox.Text = DevType(gulfstreamcl.DeviceList(dev).Type)

      DeviceNametb.Text = gulfstreamcl.DeviceList(dev).Name
      ' The soft on/off and rate controls are enabled only for a dimmer, matching what
      ' DimmerCB_CheckedChanged does when the user toggles it.
      If gulfstreamcl.DeviceList(dev).Dimmer Then
         DimmerCB.Checked = True
         SoftonCB.Enabled = True
         SoftOffCB.Enabled = True
         SoftRateOnBox.Enabled = True
         SoftRateOffBox.Enabled = True
         dimRateBox.Enabled = True
      Else
         DimmerCB.Checked = False
         SoftonCB.Enabled = False
         SoftOffCB.Enabled = False
         SoftRateOnBox.Enabled = False
         SoftRateOffBox.Enabled = False
         dimRateBox.Enabled = False
      End If
      If gulfstreamcl.DeviceList(dev).SoftOn Then
         SoftonCB.Checked = True
      Else
         SoftonCB.Checked = False
      End If
      If gulfstreamcl.DeviceList(dev).SoftOff Then
         SoftOffCB.Checked = True
      Else
         SoftOffCB.Checked = False
      End If
      Dim count As Integer
      ' Each rate box is selected by comparing its item text, as a number, with the stored rate;
      ' the first equal item wins, and if none is equal the selection stays as it was. Setting
      ' SelectedIndex here fires SelectedIndexChanged, but the Tag mark is not set, so nothing is
      ' saved or sent.
      For count = 0 To dimRateBox.Items.Count - 1
         If CDbl(dimRateBox.Items(count).ToString) = gulfstreamcl.DeviceList(dev).DimRate Then
            dimRateBox.SelectedIndex = count
            Exit For
         End If
      Next
      For count = 0 To SoftRateOnBox.Items.Count - 1
         If CDbl(SoftRateOnBox.Items(count).ToString) = gulfstreamcl.DeviceList(dev).SoftRateOn Then
            SoftRateOnBox.SelectedIndex = count
            Exit For
         End If
      Next
      For count = 0 To SoftRateOffBox.Items.Count - 1
         If CDbl(SoftRateOffBox.Items(count).ToString) = gulfstreamcl.DeviceList(dev).SoftRateOff Then
            SoftRateOffBox.SelectedIndex = count
            Exit For
         End If
      Next
      ' The list is rebuilt on each load: "None" at index 0, then active floors, then active
      ' rooms. Each entry's DataValue is a prefix followed by AddZeroes of its index in FloorList
      ' or RoomList, and locationbox_ValueChanged reads back exactly the two characters after that
      ' prefix.
      locationbox.Items.Clear()
      locationbox.Items.Add("None")
      For count = 0 To gulfstreamcl.FloorList.Count - 1
         If gulfstreamcl.FloorList(count).Active = True Then
            locationbox.Items.Add(gulfstreamcl.FloorList(count).Name)
            locationbox.Items(locationbox.Items.Count - 1).DataValue = "FLOOR" & (AddZeroes(count, 2))
         End If
      Next
      For count = 0 To gulfstreamcl.RoomList.Count - 1
         If gulfstreamcl.RoomList(count).Active = True Then

            locationbox.Items.Add(gulfstreamcl.RoomList(count).Name)
            locationbox.Items(locationbox.Items.Count - 1).DataValue = "ROOM" & (AddZeroes(count, 2))
         End If
      Next
      ' Only active floors and rooms are listed, so the entry is found by its DataValue. "None"
      ' at index 0 is selected when no listed entry matches.
      If gulfstreamcl.DeviceList(dev).RoomID <> -1 Then
         locationbox.SelectedIndex = FindLocationIndex("ROOM" & (AddZeroes(gulfstreamcl.DeviceList(dev).RoomID, 2)))
      Else
         If gulfstreamcl.DeviceList(dev).FloorID <> -1 Then
            locationbox.SelectedIndex = FindLocationIndex("FLOOR" & (AddZeroes(gulfstreamcl.DeviceList(dev).FloorID, 2)))
         Else
            locationbox.SelectedIndex = 0
         End If
      End If

      DeviceNametb.Focus()
      ' Types 8, 42 and 43 get both group boxes hidden.
      If gulfstreamcl.DeviceList(dev).Type = 8 Or gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
         GroupBox1.Visible = False
         GroupBox2.Visible = False
      Else
         GroupBox1.Visible = True
         GroupBox2.Visible = True
      End If

   End Sub
   ''' <summary>
   ''' Returns the position of the entry whose DataValue equals key, searching from 1 so "None" is
   ''' skipped. It returns 0, which selects "None", when nothing matches, for example when the
   ''' device's room is not active and so is not listed.
   ''' </summary>
   Private Function FindLocationIndex(ByVal key As String) As Integer
      Dim i As Integer
      For i = 1 To locationbox.Items.Count - 1
         If CStr(locationbox.Items(i).DataValue) = key Then
            Return i
         End If
      Next
      Return 0
   End Function
   ''' <summary>
   ''' Reload target that either closes the form or retargets it at the device with short id
   ''' shortid. A call from another thread is posted to the form's thread with BeginInvoke and
   ''' returns at once; the posted call then takes the Else branch.
   ''' </summary>
   Public Sub refreshMe(ByVal shortid As String, ByVal close As Boolean)

      If InvokeRequired Then
         Dim temp As Reload = AddressOf refreshMe
         BeginInvoke(temp, shortid, close)
      Else
         If close Then
            Me.Close()
         Else
            ' Code 7 is sent for the previous device before dev is reassigned, using the same type
            ' split as DeviceNametb_Leave.
            If gulfstreamcl.DeviceList(dev).Type < 9 Then
               gulfstreamcl.SendDevice(dev, 7, False)
            ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
               gulfstreamcl.SendThirdParty(dev, 7)
            End If
            ' From here on dev refers to the new device, and all later handlers act on it.
            dev = gulfstreamcl.getDeviceID(shortid, 0)

            deviceIDTB.Text = shortid

            DevTypeBox.Text = DevType(gulfstreamcl.DeviceList(dev).Type)

            DeviceNametb.Text = gulfstreamcl.DeviceList(dev).Name
            If gulfstreamcl.DeviceList(dev).Dimmer Then
               DimmerCB.Checked = True
               SoftonCB.Enabled = True
               SoftOffCB.Enabled = True
               SoftRateOffBox.Enabled = True
               SoftRateOnBox.Enabled = True
               dimRateBox.Enabled = True
            Else
               DimmerCB.Checked = False
               SoftonCB.Enabled = False
               SoftOffCB.Enabled = False
               SoftRateOnBox.Enabled = False
               SoftRateOffBox.Enabled = False
               dimRateBox.Enabled = False
            End If
            If gulfstreamcl.DeviceList(dev).SoftOn Then
               SoftonCB.Checked = True
            Else
               SoftonCB.Checked = False
            End If
            If gulfstreamcl.DeviceList(dev).SoftOff Then
               SoftOffCB.Checked = True
            Else
               SoftOffCB.Checked = False
            End If
            Dim count As Integer
            For count = 0 To dimRateBox.Items.Count - 1
               If CDbl(dimRateBox.Items(count).ToString) = gulfstreamcl.DeviceList(dev).DimRate Then
                  dimRateBox.SelectedIndex = count
                  Exit For
               End If
            Next
            For count = 0 To SoftRateOnBox.Items.Count - 1
               If CDbl(SoftRateOnBox.Items(count).ToString) = gulfstreamcl.DeviceList(dev).SoftRateOn Then
                  SoftRateOnBox.SelectedIndex = count
                  Exit For
               End If
            Next
            For count = 0 To SoftRateOffBox.Items.Count - 1
               If CDbl(SoftRateOffBox.Items(count).ToString) = gulfstreamcl.DeviceList(dev).SoftRateOff Then
                  SoftRateOffBox.SelectedIndex = count
                  Exit For
               End If
            Next
            locationbox.Items.Clear()
            locationbox.Items.Add("None")
            ' Unlike Load, this lists every floor and room whatever its Active flag, so list
            ' positions line up with list indices and the selection below is computed rather than
            ' searched.
            For count = 0 To gulfstreamcl.FloorList.Count - 1

               locationbox.Items.Add(gulfstreamcl.FloorList(count).Name)
               locationbox.Items(locationbox.Items.Count - 1).DataValue = "FLOOR" & (AddZeroes(count, 2))

            Next
            For count = 0 To gulfstreamcl.RoomList.Count - 1

               locationbox.Items.Add(gulfstreamcl.RoomList(count).Name)
               locationbox.Items(locationbox.Items.Count - 1).DataValue = "ROOM" & (AddZeroes(count, 2))

            Next

            If gulfstreamcl.DeviceList(dev).RoomID <> -1 Then
               ' Rooms follow "None" and all floors: with 3 floors and RoomID 2 the index is 3 + 2
               ' + 1 = 6, while FloorID 1 gives 1 + 1 = 2.
               locationbox.SelectedIndex = gulfstreamcl.FloorList.Count + gulfstreamcl.DeviceList(dev).RoomID + 1
            Else
               If gulfstreamcl.DeviceList(dev).FloorID <> -1 Then
                  locationbox.SelectedIndex = gulfstreamcl.DeviceList(dev).FloorID + 1
               Else
                  locationbox.SelectedIndex = 0
               End If
            End If

            If gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
               GroupBox1.Visible = False
               GroupBox2.Visible = False
            Else
               GroupBox1.Visible = True
               GroupBox2.Visible = True
            End If
            ' The name text is selected so typing replaces it.
            DeviceNametb.SelectAll()
            DeviceNametb.Focus()

         End If
      End If
   End Sub


   Private Sub cancelbtn2_Click(ByVal sender As Object, ByVal e As System.EventArgs)

      Me.Close()

   End Sub

   ''' <summary>
   ''' Marks the next CheckedChanged as user-made; KeyUp sets the same mark.
   ''' </summary>
   Private Sub DimmerCB_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DimmerCB.MouseDown
      DimmerCB.Tag = "TRUE"


   End Sub
   Private Sub DimmerCB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DimmerCB.CheckedChanged


      ' Tag is cleared first, so later programmatic changes, such as those in refreshMe, are
      ' ignored until the user clicks or presses a key again.
      If DimmerCB.Tag = "TRUE" Then
         DimmerCB.Tag = ""
         gulfstreamcl.DeviceList(dev).Dimmer = DimmerCB.Checked
         If DimmerCB.Checked Then
            SoftonCB.Enabled = True
            SoftOffCB.Enabled = True
            SoftRateOnBox.Enabled = True
            SoftRateOffBox.Enabled = True
            dimRateBox.Enabled = True
         Else
            SoftonCB.Enabled = False
            SoftOffCB.Enabled = False
            SoftRateOnBox.Enabled = False
            SoftRateOffBox.Enabled = False
            dimRateBox.Enabled = False
            ' Turning dimming off also clears both soft flags, in the controls and in the record.
            ' These Checked changes fire the soft checkboxes' own handlers, which do nothing
            ' unless their Tag was marked.
            SoftonCB.Checked = False
            SoftOffCB.Checked = False
            gulfstreamcl.DeviceList(dev).SoftOn = False
            gulfstreamcl.DeviceList(dev).SoftOff = False
         End If
         ' Only types below 7 go through SendDevice here, and types 42 and 43 use SendThirdParty;
         ' other types are updated in the record without a send.
         If gulfstreamcl.DeviceList(dev).Type < 7 Then
            gulfstreamcl.SendDevice(dev, 5, False)
         ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
            gulfstreamcl.SendThirdParty(dev, 5)
         End If
      End If
   End Sub

   Private Sub SoftonCB_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SoftonCB.MouseDown
      SoftonCB.Tag = "TRUE"
   End Sub

   Private Sub SoftonCB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftonCB.CheckedChanged
      If SoftonCB.Tag = "TRUE" Then
         SoftonCB.Tag = ""
         ' The flag is stored straight from the checkbox, then the record is sent with code 5
         ' under the same type split as the dimmer handler.
         gulfstreamcl.DeviceList(dev).SoftOn = SoftonCB.Checked
         If gulfstreamcl.DeviceList(dev).Type < 7 Then
            gulfstreamcl.SendDevice(dev, 5, False)
         ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
            gulfstreamcl.SendThirdParty(dev, 5)
         End If
      End If
   End Sub
   Private Sub SoftOffCB_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SoftOffCB.MouseDown
      SoftOffCB.Tag = "TRUE"
   End Sub

   Private Sub SoftOffCB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftOffCB.CheckedChanged
      If SoftOffCB.Tag = "TRUE" Then
         SoftOffCB.Tag = ""
         gulfstreamcl.DeviceList(dev).SoftOff = SoftOffCB.Checked
         If gulfstreamcl.DeviceList(dev).Type < 7 Then
            gulfstreamcl.SendDevice(dev, 5, False)
         ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
            gulfstreamcl.SendThirdParty(dev, 5)
         End If
      End If
   End Sub

   Private Sub SoftRateOnBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SoftRateOnBox.KeyUp
      SoftRateOnBox.Tag = "TRUE"
   End Sub

   Private Sub SoftRateBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SoftRateOnBox.MouseDown
      SoftRateOnBox.Tag = "TRUE"
   End Sub

   Private Sub SoftRateBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftRateOnBox.SelectedIndexChanged
      If SoftRateOnBox.Tag = "TRUE" Then
         SoftRateOnBox.Tag = ""
         ' The selected item text becomes the new rate; CInt throws on text that is not numeric,
         ' so the rate boxes must hold numeric items only.
         gulfstreamcl.DeviceList(dev).SoftRateOn = CInt(SoftRateOnBox.SelectedItem.ToString)
         If gulfstreamcl.DeviceList(dev).Type < 7 Then
            gulfstreamcl.SendDevice(dev, 5, False)
         ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
            gulfstreamcl.SendThirdParty(dev, 5)
         End If
      End If
   End Sub

   Private Sub dimRateBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dimRateBox.KeyUp
      dimRateBox.Tag = "TRUE"
   End Sub

   Private Sub dimRateBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dimRateBox.MouseDown
      dimRateBox.Tag = "TRUE"
   End Sub

   Private Sub dimRateBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dimRateBox.SelectedIndexChanged
      ' Unlike the other rate boxes, this one clears its mark only after the send.
      If dimRateBox.Tag = "TRUE" Then
         gulfstreamcl.DeviceList(dev).DimRate = CInt(dimRateBox.SelectedItem.ToString)
         If gulfstreamcl.DeviceList(dev).Type < 7 Then
            gulfstreamcl.SendDevice(dev, 5, False)
         ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
            gulfstreamcl.SendThirdParty(dev, 5)
         End If
         dimRateBox.Tag = ""
      End If
   End Sub

   Private Sub DeviceNametb_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeviceNametb.GotFocus
   End Sub

   ''' <summary>
   ''' KeyPress marks every keystroke and is raised before the character is inserted, so the
   ''' TextChanged that follows saves the name and renames the tree node as the user types.
   ''' </summary>
   Private Sub DeviceNametb_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DeviceNametb.KeyPress
      DeviceNametb.Tag = "TRUE"
      ' Enter commits the edit: the name is saved again, the tree node is renamed, the codes for
      ' the device's type are sent and the form closes.
      If e.KeyChar = Chr(13) Then
         DeviceNametb.Tag = ""
         gulfstreamcl.DeviceList(dev).Name = _
            DeviceNametb.Text
         mainForm.ChangeNodeName(mainForm.DeviceTree.GetNodeByKey("DEVICE" & _
            (AddZeroes(dev, 3))), DeviceNametb.Text)
         If gulfstreamcl.DeviceList(dev).Type < 7 Then
            gulfstreamcl.SendDevice(dev, 7, False)
            gulfstreamcl.SendDevice(dev, 5, False)
         ElseIf gulfstreamcl.DeviceList(dev).Type = 8 Then
            gulfstreamcl.SendDevice(dev, 7, False)
         ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
            gulfstreamcl.SendThirdParty(dev, 7)
            gulfstreamcl.SendThirdParty(dev, 5)
         End If
         Me.Close()
      End If

   End Sub

   ''' <summary>
   ''' Sends code 7 whenever focus leaves the name box, for types below 9 and for types 42 and 43.
   ''' </summary>
   Private Sub DeviceNametb_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeviceNametb.Leave
      If gulfstreamcl.DeviceList(dev).Type < 9 Then
         gulfstreamcl.SendDevice(dev, 7, False)
      ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
         gulfstreamcl.SendThirdParty(dev, 7)
      End If
   End Sub

   Private Sub DeviceNametb_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DeviceNametb.MouseDown
      DeviceNametb.Tag = "TRUE"
   End Sub

   Private Sub DeviceNametb_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeviceNametb.TextChanged
      ' Text set by Load and refreshMe carries no mark, so it is not saved.
      If DeviceNametb.Tag = "TRUE" Then
         DeviceNametb.Tag = ""
         gulfstreamcl.DeviceList(dev).Name = _
            DeviceNametb.Text
         ' The tree node is found by key "DEVICE" followed by AddZeroes(dev, 3), so the key
         ' follows the device's list index.
         mainForm.ChangeNodeName(mainForm.DeviceTree.GetNodeByKey("DEVICE" & _
            (AddZeroes(dev, 3))), DeviceNametb.Text)
      End If
   End Sub

   Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
      Me.Close()
   End Sub

   Private Sub locationbox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles locationbox.KeyUp
      locationbox.Tag = "TRUE"
   End Sub

   Private Sub locationbox_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles locationbox.MouseDown
      locationbox.Tag = "TRUE"
   End Sub

   Private Sub locationbox_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles locationbox.ValueChanged
      If locationbox.Tag = "TRUE" Then
         ' The Tag is set to "FALSE" rather than cleared; any value other than "TRUE" blocks later
         ' changes until the user marks the box again.
         locationbox.Tag = "FALSE"
         Dim floorid As Integer
         Dim roomid As Integer
         ' Index 0 is "None": both IDs become -1, code 5 is sent, the tree is regenerated, and the
         ' method returns before the DataValue parsing below.
         If locationbox.SelectedIndex = 0 Then
            gulfstreamcl.DeviceList(dev).FloorID = -1
            gulfstreamcl.DeviceList(dev).RoomID = -1
            If gulfstreamcl.DeviceList(dev).Type < 9 Then
               gulfstreamcl.SendDevice(dev, 5, False)
            ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
               gulfstreamcl.SendThirdParty(dev, 5)
            End If
            GenerateDevTree()
            Return
         End If
         ' The floor index is the two characters after "FLOOR", converted to Integer on
         ' assignment. Choosing a floor drops any room, and codes 5 then 9 are sent.
         If InStr(locationbox.SelectedItem.DataValue, "FLOOR") > 0 Then
            floorid = locationbox.SelectedItem.DataValue.Substring(5, 2)
            gulfstreamcl.DeviceList(dev).FloorID = floorid
            gulfstreamcl.DeviceList(dev).RoomID = -1
            If gulfstreamcl.DeviceList(dev).Type < 9 Then
               gulfstreamcl.SendDevice(dev, 5, False)
               gulfstreamcl.SendDevice(dev, 9, False)
            ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
               gulfstreamcl.SendThirdParty(dev, 5)
               gulfstreamcl.SendThirdParty(dev, 9)
            End If
            GenerateDevTree()
         ElseIf InStr(locationbox.SelectedItem.DataValue, "ROOM") > 0 Then
            ' For a DataValue of "ROOM07", Substring(4, 2) gives "07", so RoomID becomes 7 and
            ' RoomList(7) supplies the floor.
            roomid = locationbox.SelectedItem.DataValue.Substring(4, 2)
            gulfstreamcl.DeviceList(dev).RoomID = roomid
            floorid = gulfstreamcl.RoomList(roomid).FloorID
            ' The device takes the room's floor only when the room has one (FloorID not -1), and
            ' code 9 is sent only then; otherwise the device keeps its existing FloorID. Codes 11
            ' and 5 follow in either case.
            If Not floorid = -1 Then
               gulfstreamcl.DeviceList(dev).FloorID = floorid
               If gulfstreamcl.DeviceList(dev).Type < 9 Then
                  gulfstreamcl.SendDevice(dev, 9, False)
               ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
                  gulfstreamcl.SendThirdParty(dev, 9)
               End If
            End If
            If gulfstreamcl.DeviceList(dev).Type < 9 Then
               gulfstreamcl.SendDevice(dev, 11, False)
               gulfstreamcl.SendDevice(dev, 5, False)
            ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
               gulfstreamcl.SendThirdParty(dev, 11)
               gulfstreamcl.SendThirdParty(dev, 5)
            End If
            GenerateDevTree()

         End If
      End If
   End Sub

   ''' <summary>
   ''' Keyboard and mouse both mark the box, so a selection made either way is saved.
   ''' </summary>
   Private Sub SoftRateOffBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SoftRateOffBox.KeyUp
      SoftRateOffBox.Tag = "TRUE"
   End Sub
   Private Sub SoftRateOffBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SoftRateOffBox.MouseDown
      SoftRateOffBox.Tag = "TRUE"
   End Sub
   ''' <summary>
   ''' Same flow as the soft-on rate box, but it writes SoftRateOff.
   ''' </summary>
   Private Sub SoftRateOffBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SoftRateOffBox.SelectedIndexChanged
      If SoftRateOffBox.Tag = "TRUE" Then
         SoftRateOffBox.Tag = ""
         gulfstreamcl.DeviceList(dev).SoftRateOff = CInt(SoftRateOffBox.SelectedItem.ToString)
         If gulfstreamcl.DeviceList(dev).Type < 7 Then
            gulfstreamcl.SendDevice(dev, 5, False)
         ElseIf gulfstreamcl.DeviceList(dev).Type = 42 Or gulfstreamcl.DeviceList(dev).Type = 43 Then
            gulfstreamcl.SendThirdParty(dev, 5)
         End If
      End If
   End Sub
   ''' <summary>
   ''' Keyboard changes mark the checkbox the same way a mouse press does, as the KeyUp handlers of
   ''' the two soft checkboxes do.
   ''' </summary>
   Private Sub DimmerCB_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DimmerCB.KeyUp
      DimmerCB.Tag = "TRUE"
   End Sub

   Private Sub SoftonCB_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SoftonCB.KeyUp
      SoftonCB.Tag = "TRUE"
   End Sub

   Private Sub SoftOffCB_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SoftOffCB.KeyUp
      SoftOffCB.Tag = "TRUE"
   End Sub
End Class
