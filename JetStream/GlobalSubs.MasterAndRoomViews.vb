' Builds the device panel views on the main form's PnlFrm, either for every device (showMCS) or
' only for the devices of one room (showRoom). Both methods first dispose the keypad panels of the
' previous view, clear PnlFrm and dispose CurrentForm. They then select a node in DeviceTree and
' stop there when displaymultipledevices is False. Dimmer-type devices reuse the prebuilt control
' at the same index in arrDeviceControl, filled from the device record, while keypads, remotes and
' keypad-emulating devices get a new KeypadCtrl on every call, which is why DisposeKeypadPanels
' must run before the next view. Panels fill PnlFrm in rows from the top left, and Option Strict
' Off lets the Double results of Math.Floor and of the colour scaling pass into Integer values
' without explicit conversion.
Option Strict Off
Option Explicit On

Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinSchedule

Partial Module GlobalSubs

    'Purpose : Show the screen "Master Control Screen"
    'Inputs  : None

    Sub showMCS()
        ' Lays out every dimmer, GRAFIK Eye QS, keypad and remote as panels in a grid on PnlFrm.
        ' Any exception after the clean-up step ends the layout with a message, leaving the
        ' panels placed so far.
        GlobalData.DisplayMode = GlobaldataDisplayMode.showmcs
        Dim counter As Integer
        Dim k As Integer
        Dim X As Integer
        Dim RowCounter As Integer
        Dim RowPosition As Integer
        ' DeviceCount counts the panels placed so far and starts at 0 on every call, so the first
        ' panel lands at (0,0). Devices that are skipped do not advance it, so the grid has no
        ' holes.
        Dim DeviceCount As Integer
        Try
            ' Errors while tearing down the previous view are ignored here so that the new view is
            ' still built.
            Try
                ' Keypad panels are disposed before Controls.Clear because the clear only detaches
                ' controls from PnlFrm, and once detached they could no longer be found through
                ' PnlFrm.Controls.
                DisposeKeypadPanels()
                GlobalData.mainForm.PnlFrm.Controls.Clear()
                If GlobalData.CurrentForm IsNot Nothing Then
                    GlobalData.CurrentForm.Dispose()
                    GlobalData.CurrentForm = Nothing
                End If
            Catch e As Exception
            End Try
            ' showMCS always points the tree at the root node, whatever node was active before.
            GlobalData.CurrentNode = GlobalData.RootNode

            'Deselect the current node - needed so as to trigger a click
            GlobalData.CurrentNode.Selected = False

            ' The root is made active and then selected again after the deselect above, so its
            ' selection state changes even when it was already selected.
            GlobalData.mainForm.DeviceTree.ActiveNode = GlobalData.CurrentNode
            GlobalData.mainForm.DeviceTree.ActiveNode.Selected = True

            ' When only one device is to be shown, the method ends with PnlFrm empty and the root
            ' node selected; DisplayMode has already been set by then.
            If GlobalData.displaymultipledevices = False Then
                Exit Sub
            End If

            ' counter indexes DeviceList and arrDeviceControl alike, so both must line up entry
            ' for entry. Nothing entries in DeviceList are skipped but still use up their index.
            For counter = 0 To GlobalData.gulfstreamcl.DeviceList.Count - 1
                If GlobalData.gulfstreamcl.DeviceList(counter) IsNot Nothing Then
                    ' Three device types share the dimmer-style path. Keypads and remotes are
                    ' handled in the ElseIf below, and any other type gets no panel at all.
                    If GlobalData.gulfstreamcl.DeviceList(counter).Type = GulfStreamClass.DeviceTypes.device1 Or GlobalData.gulfstreamcl.DeviceList(counter).Type = GulfStreamClass.DeviceTypes.device2 _
 Or GlobalData.gulfstreamcl.DeviceList(counter).Type = GulfStreamClass.DeviceTypes.GRAFIK_Eye_QS Then

                        ' A dimmer-type device with KeypadEmulation set is shown as a keypad, in
                        ' the Else branch, instead of with its prebuilt control.
                        If GlobalData.gulfstreamcl.DeviceList(counter).KeypadEmulation = False Then
                            ' Setting Parent places the prebuilt control on PnlFrm. The control is
                            ' not created here, so the fields below overwrite whatever state an
                            ' earlier view left in it.
                            GlobalData.arrDeviceControl(counter).Parent = GlobalData.mainForm.PnlFrm
                            GlobalData.arrDeviceControl(counter).Visible = True
                            ' Tag holds the DeviceList index of the device this panel shows.
                            GlobalData.arrDeviceControl(counter).Tag = counter
                            ' The label joins floor, room and device name with hyphens: floor
                            ' "Ground", room "Hall" and device "Lamp" give "Ground-Hall-Lamp". A
                            ' FloorID or RoomID of -1 drops that part, giving "Hall-Lamp" or just
                            ' "Lamp". Any other ID is used directly as an index into FloorList or
                            ' RoomList and must be in range.
                            Dim DeviceName As String
                            DeviceName = ""
                            If GlobalData.gulfstreamcl.DeviceList(counter).FloorID <> -1 Then
                                DeviceName = DeviceName & GlobalData.gulfstreamcl.FloorList(GlobalData.gulfstreamcl.DeviceList(counter).FloorID).Name & "-"
                            End If
                            If GlobalData.gulfstreamcl.DeviceList(counter).RoomID <> -1 Then
                                DeviceName = DeviceName & GlobalData.gulfstreamcl.RoomList(GlobalData.gulfstreamcl.DeviceList(counter).RoomID).Name & "-"
                            End If
                            GlobalData.arrDeviceControl(counter).devNameLbl.Text = DeviceName & GlobalData.gulfstreamcl.DeviceList(counter).Name
                            ' The three check boxes mirror the stored Dimmer, SoftOn and SoftOff
                            ' flags. Their states decide below which rate controls are enabled.
                            GlobalData.arrDeviceControl(counter).dimmerCB.Checked = GlobalData.gulfstreamcl.DeviceList(counter).Dimmer
                            GlobalData.arrDeviceControl(counter).softoncb.Checked = GlobalData.gulfstreamcl.DeviceList(counter).SoftOn
                            GlobalData.arrDeviceControl(counter).SoftOffcb.Checked = GlobalData.gulfstreamcl.DeviceList(counter).SoftOff

                            ' PresetLevel must stay within the bar's range and within 0-100. Above
                            ' 100 the scaled colour passes 255 and FromArgb throws, which the
                            ' outer Catch turns into a reported stop for every device after this
                            ' one.
                            GlobalData.arrDeviceControl(counter).presetBar.Value = GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel

                            ' Label text, back colour and fore colour all follow the stored level
                            ' here whether or not the device dims; the non-dimmer branch below
                            ' overwrites them.
                            GlobalData.arrDeviceControl(counter).presetLbl.Text = GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel & "%"
                            ' The level 0-100 is scaled by 2.55 into a 0-255 channel, and the
                            ' Double is rounded into FromArgb's Integer arguments. Level 50 gives
                            ' 127.5, rounded to 128, so the back colour is (128,128,0), a dark
                            ' yellow. Level 100 gives yellow (255,255,0) and level 0 gives black.
                            GlobalData.arrDeviceControl(counter).presetLbl.BackColor = Color.FromArgb(GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55, GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55, 0)

                            'change foreground color of preset level label value
                            GlobalData.arrDeviceControl(counter).presetLbl.ForeColor = Color.FromArgb(255 - (GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55), 0, 255 - (GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55))

                            '---------------------------------------------------------------

                            GlobalData.HorizontalThreshold = Math.Max(1, GlobalData.mainForm.PnlFrm.Width \ GlobalData.arrDeviceControl(counter).Width)

                            ' Columns per row come from integer division of PnlFrm's width by the
                            ' panel's width, with a floor of 1 so Mod never divides by zero when
                            ' the panel is wider than PnlFrm. For example, a PnlFrm 1000 wide and
                            ' panels 300 wide give 3 columns. The fifth panel (DeviceCount 4) then
                            ' goes to column 4 Mod 3 = 1, at x = 300, and to row Floor(4/3) = 1,
                            ' one panel height down. X holds that vertical offset.
                            RowPosition = (DeviceCount Mod GlobalData.HorizontalThreshold) * GlobalData.arrDeviceControl(counter).Width
                            RowCounter = Math.Floor(DeviceCount / GlobalData.HorizontalThreshold)
                            X = RowCounter * GlobalData.arrDeviceControl(counter).Height
                            GlobalData.arrDeviceControl(counter).Location = (New Point(RowPosition, X))
                            DeviceCount += 1
                            ' With the dimmer box checked, the rate box and both soft check boxes
                            ' are enabled. Each soft rate box is enabled only when its own check
                            ' box is checked.
                            If GlobalData.arrDeviceControl(counter).dimmerCB.Checked = True Then
                                GlobalData.arrDeviceControl(counter).DimRateBox.Enabled = True
                                GlobalData.arrDeviceControl(counter).softoncb.Enabled = True
                                GlobalData.arrDeviceControl(counter).SoftOffcb.Enabled = True
                                If GlobalData.arrDeviceControl(counter).softoncb.Checked = True Then
                                    GlobalData.arrDeviceControl(counter).SoftRateOnBox.Enabled = True
                                Else
                                    GlobalData.arrDeviceControl(counter).SoftRateOnBox.Enabled = False
                                End If
                                If GlobalData.arrDeviceControl(counter).SoftOffcb.Checked = True Then
                                    GlobalData.arrDeviceControl(counter).SoftRateOffBox.Enabled = True
                                Else
                                    GlobalData.arrDeviceControl(counter).SoftRateOffBox.Enabled = False
                                End If
                                ' The preset bar is enabled only for dimmers. The bar, the label
                                ' and its colours are set again from the stored level.
                                GlobalData.arrDeviceControl(counter).presetBar.Enabled = True
                                GlobalData.arrDeviceControl(counter).presetBar.Value = GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel
                                GlobalData.arrDeviceControl(counter).presetLbl.Text = GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel & "%"
                                GlobalData.arrDeviceControl(counter).presetLbl.BackColor = Color.FromArgb(GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55, GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55, 0)
                                'change foreground color of preset level label value
                                GlobalData.arrDeviceControl(counter).presetLbl.ForeColor = Color.FromArgb(255 - (GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55), 0, 255 - (GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55))
                            Else
                                ' For a non-dimmer every rate control is disabled. The preset
                                ' shows a fixed 100% whatever PresetLevel holds, in the same
                                ' yellow-on-black that the colour formula gives at level 100.
                                GlobalData.arrDeviceControl(counter).DimRateBox.Enabled = False
                                GlobalData.arrDeviceControl(counter).softoncb.Enabled = False
                                GlobalData.arrDeviceControl(counter).SoftOffcb.Enabled = False
                                GlobalData.arrDeviceControl(counter).SoftRateOnBox.Enabled = False
                                GlobalData.arrDeviceControl(counter).SoftRateOffBox.Enabled = False
                                GlobalData.arrDeviceControl(counter).presetBar.Enabled = False
                                GlobalData.arrDeviceControl(counter).presetBar.Value = 100
                                GlobalData.arrDeviceControl(counter).presetLbl.Text = "100%"
                                GlobalData.arrDeviceControl(counter).presetLbl.BackColor = Color.FromArgb(255, 255, 0)
                                GlobalData.arrDeviceControl(counter).presetLbl.ForeColor = Color.FromArgb(0, 0, 0)
                            End If
                            ' Each of the three boxes selects the first item whose text equals the
                            ' stored rate, compared under Option Strict Off rules. If no item
                            ' matches, SelectedIndex keeps whatever the reused control held
                            ' before.
                            For k = 0 To GlobalData.arrDeviceControl(counter).DimRateBox.Items.Count - 1
                                If GlobalData.arrDeviceControl(counter).DimRateBox.Items.Item(k).ToString = GlobalData.gulfstreamcl.DeviceList(counter).DimRate Then
                                    GlobalData.arrDeviceControl(counter).DimRateBox.SelectedIndex = k
                                    Exit For
                                End If
                            Next

                            ' The soft-on rate box is matched the same way, even when it has just
                            ' been disabled.
                            For k = 0 To GlobalData.arrDeviceControl(counter).SoftRateOnBox.Items.Count - 1
                                If GlobalData.arrDeviceControl(counter).SoftRateOnBox.Items.Item(k).ToString = GlobalData.gulfstreamcl.DeviceList(counter).SoftRateOn Then
                                    GlobalData.arrDeviceControl(counter).SoftRateOnBox.SelectedIndex = k
                                    Exit For
                                End If
                            Next

                            ' The soft-off rate box is matched likewise, and Exit For keeps the
                            ' earliest of any duplicate items.
                            For k = 0 To GlobalData.arrDeviceControl(counter).SoftRateOffBox.Items.Count - 1
                                If GlobalData.arrDeviceControl(counter).SoftRateOffBox.Items.Item(k).ToString = GlobalData.gulfstreamcl.DeviceList(counter).SoftRateOff Then
                                    GlobalData.arrDeviceControl(counter).SoftRateOffBox.SelectedIndex = k
                                    Exit For
                                End If
                            Next


                        Else
                            ' A keypad-emulating device gets a new KeypadCtrl rather than its
                            ' arrDeviceControl entry. Setting Parent already puts it on PnlFrm,
                            ' and DisposeKeypadPanels disposes it when the next view is built.
                            Dim Device As New KeypadCtrl
                            Device.Parent = GlobalData.mainForm.PnlFrm
                            Device.Tag = counter
                            Dim DeviceName As String
                            DeviceName = ""
                            If GlobalData.gulfstreamcl.DeviceList(counter).FloorID <> -1 Then
                                DeviceName = DeviceName & GlobalData.gulfstreamcl.FloorList(GlobalData.gulfstreamcl.DeviceList(counter).FloorID).Name & "-"
                            End If
                            If GlobalData.gulfstreamcl.DeviceList(counter).RoomID <> -1 Then
                                DeviceName = DeviceName & GlobalData.gulfstreamcl.RoomList(GlobalData.gulfstreamcl.DeviceList(counter).RoomID).Name & "-"
                            End If
                            Device.devNameLbl.Text = DeviceName & GlobalData.gulfstreamcl.DeviceList(counter).Name

                            ' Placement uses the same shared count and formula as the dimmer
                            ' panels, but with the KeypadCtrl's own width and height.
                            GlobalData.HorizontalThreshold = Math.Max(1, GlobalData.mainForm.PnlFrm.Width \ Device.Width)

                            RowPosition = (DeviceCount Mod GlobalData.HorizontalThreshold) * Device.Width
                            RowCounter = Math.Floor(DeviceCount / GlobalData.HorizontalThreshold)
                            X = RowCounter * Device.Height
                            Device.Location = (New Point(RowPosition, X))
                            DeviceCount += 1

                            GlobalData.mainForm.PnlFrm.Controls.Add(Device)

                            ' Only the first button's tap.Load decides the mode, so buttonList
                            ' must hold at least one entry. With Load set, the load radio is
                            ' checked, toggleGB is hidden and the device list is filled. Otherwise
                            ' the scene radio is checked, toggleGB is shown and the scene list is
                            ' filled.
                            If GlobalData.gulfstreamcl.DeviceList(counter).buttonList(0).tap.Load Then
                                Device.loadRadio.Checked = True
                                Device.toggleGB.Visible = False
                                Device.FillDeviceCombo()
                            Else
                                Device.sceneRadio.Checked = True
                                Device.toggleGB.Visible = True
                                Device.FillSceneCombo()
                            End If
                        End If

                    ElseIf GlobalData.gulfstreamcl.DeviceList(counter).Type = JetStream.GulfStreamClass.DeviceTypes.Keypad Or GlobalData.gulfstreamcl.DeviceList(counter).Type = JetStream.GulfStreamClass.DeviceTypes.remote Then
                        ' Keypads and remotes always get a new KeypadCtrl, named and placed just
                        ' as for keypad emulation above.
                        Dim Device As New KeypadCtrl
                        Device.Parent = GlobalData.mainForm.PnlFrm
                        Device.Tag = counter
                        Dim DeviceName As String
                        DeviceName = ""
                        If GlobalData.gulfstreamcl.DeviceList(counter).FloorID <> -1 Then
                            DeviceName = DeviceName & GlobalData.gulfstreamcl.FloorList(GlobalData.gulfstreamcl.DeviceList(counter).FloorID).Name & "-"
                        End If
                        If GlobalData.gulfstreamcl.DeviceList(counter).RoomID <> -1 Then
                            DeviceName = DeviceName & GlobalData.gulfstreamcl.RoomList(GlobalData.gulfstreamcl.DeviceList(counter).RoomID).Name & "-"
                        End If

                        Device.devNameLbl.Text = DeviceName & GlobalData.gulfstreamcl.DeviceList(counter).Name

                        GlobalData.HorizontalThreshold = Math.Max(1, GlobalData.mainForm.PnlFrm.Width \ Device.Width)

                        RowPosition = (DeviceCount Mod GlobalData.HorizontalThreshold) * Device.Width
                        RowCounter = Math.Floor(DeviceCount / GlobalData.HorizontalThreshold)
                        X = RowCounter * Device.Height
                        Device.Location = (New Point(RowPosition, X))
                        DeviceCount += 1
                        GlobalData.mainForm.PnlFrm.Controls.Add(Device)

                        ' The mode is set from the first button as above, but neither
                        ' FillDeviceCombo nor FillSceneCombo is called on this path.
                        If GlobalData.gulfstreamcl.DeviceList(counter).buttonList(0).tap.Load Then
                            Device.loadRadio.Checked = True
                            Device.toggleGB.Visible = False
                        Else
                            Device.sceneRadio.Checked = True
                            Device.toggleGB.Visible = True
                        End If

                    End If


                End If
            Next
        Catch ex As Exception
            ' The message box names neither the device nor its index, though counter still holds
            ' the index being processed when the exception was raised.
            MsgBox(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Keypad panels are built anew for every view, so the ones on PnlFrm are disposed before the
    ''' panel is cleared.
    ''' </summary>
    Sub DisposeKeypadPanels()
        ' The loop runs from the last index down because disposing a control removes it from
        ' PnlFrm.Controls and shifts every later entry down by one; counting up would skip the
        ' control after each disposed one. Controls of other types are left for the Controls.Clear
        ' that follows.
        For i As Integer = GlobalData.mainForm.PnlFrm.Controls.Count - 1 To 0 Step -1
            If TypeOf GlobalData.mainForm.PnlFrm.Controls(i) Is KeypadCtrl Then
                GlobalData.mainForm.PnlFrm.Controls(i).Dispose()
            End If
        Next
    End Sub
    'Purpose : Display the device panels of the given room
    'Inputs  : id - ID of the room to be displayed

    Sub showRoom(ByVal id As Integer)
        ' Same layout as showMCS, but limited to the devices whose RoomID equals id. Any exception
        ' after the clean-up step ends the layout with a message.
        GlobalData.DisplayMode = GlobaldataDisplayMode.showmcs
        Dim counter As Integer
        Dim k As Integer
        Dim X As Integer
        Dim RowCounter As Integer
        Dim RowPosition As Integer
        ' DeviceCount again starts at 0, so the room's first panel sits at the top left even when
        ' other devices come earlier in DeviceList.
        Dim DeviceCount As Integer
        Try
            ' As in showMCS, clean-up errors are swallowed, and the keypad panels are disposed
            ' before the clear while they can still be found on PnlFrm.
            Try
                DisposeKeypadPanels()
                GlobalData.mainForm.PnlFrm.Controls.Clear()
                If GlobalData.CurrentForm IsNot Nothing Then
                    GlobalData.CurrentForm.Dispose()
                    GlobalData.CurrentForm = Nothing
                End If
            Catch e As Exception
            End Try
            ' The tree node is found by key: "ROOM" followed by AddZeroes applied to the id with 2
            ' as its second argument. A node with that key must exist, since the next two lines
            ' use ActiveNode directly. Unlike showMCS, no node is deselected first.
            GlobalData.CurrentNode = GlobalData.mainForm.DeviceTree.GetNodeByKey("ROOM" & GlobalFunctions.AddZeroes(CStr(id), 2))
            GlobalData.mainForm.DeviceTree.ActiveNode = GlobalData.CurrentNode
            GlobalData.mainForm.DeviceTree.ActiveNode.Selected = True

            ' As in showMCS, the method ends here with the room node selected and no panels on
            ' PnlFrm.
            If GlobalData.displaymultipledevices = False Then
                Exit Sub
            End If

            ' Each call walks the whole DeviceList and filters by room, so the work grows with the
            ' total number of devices, not with the size of the room.
            For counter = 0 To GlobalData.gulfstreamcl.DeviceList.Count - 1
                If GlobalData.gulfstreamcl.DeviceList(counter) IsNot Nothing Then
                    ' Only devices whose RoomID equals id are placed; an id of -1 would select the
                    ' devices that have no room.
                    If GlobalData.gulfstreamcl.DeviceList(counter).RoomID = id Then
                        If GlobalData.gulfstreamcl.DeviceList(counter).Type = GulfStreamClass.DeviceTypes.device1 Or GlobalData.gulfstreamcl.DeviceList(counter).Type = GulfStreamClass.DeviceTypes.device2 _
     Or GlobalData.gulfstreamcl.DeviceList(counter).Type = GulfStreamClass.DeviceTypes.GRAFIK_Eye_QS Then

                            ' From here each branch repeats the showMCS code for the device, with
                            ' the same naming, colour and layout rules.
                            If GlobalData.gulfstreamcl.DeviceList(counter).KeypadEmulation = False Then
                                GlobalData.arrDeviceControl(counter).Parent = GlobalData.mainForm.PnlFrm
                                GlobalData.arrDeviceControl(counter).Visible = True
                                GlobalData.arrDeviceControl(counter).Tag = counter
                                Dim DeviceName As String
                                DeviceName = ""
                                If GlobalData.gulfstreamcl.DeviceList(counter).FloorID <> -1 Then
                                    DeviceName = DeviceName & GlobalData.gulfstreamcl.FloorList(GlobalData.gulfstreamcl.DeviceList(counter).FloorID).Name & "-"
                                End If
                                ' Because RoomID equals id on this path, the room part of the
                                ' label is present whenever id is not -1.
                                If GlobalData.gulfstreamcl.DeviceList(counter).RoomID <> -1 Then
                                    DeviceName = DeviceName & GlobalData.gulfstreamcl.RoomList(GlobalData.gulfstreamcl.DeviceList(counter).RoomID).Name & "-"
                                End If
                                GlobalData.arrDeviceControl(counter).devNameLbl.Text = DeviceName & GlobalData.gulfstreamcl.DeviceList(counter).Name
                                GlobalData.arrDeviceControl(counter).dimmerCB.Checked = GlobalData.gulfstreamcl.DeviceList(counter).Dimmer
                                GlobalData.arrDeviceControl(counter).softoncb.Checked = GlobalData.gulfstreamcl.DeviceList(counter).SoftOn
                                GlobalData.arrDeviceControl(counter).SoftOffcb.Checked = GlobalData.gulfstreamcl.DeviceList(counter).SoftOff

                                ' The preset bar takes PresetLevel directly, so here too the level
                                ' must lie within the bar's range and within 0-100 for the colour
                                ' lines below.
                                GlobalData.arrDeviceControl(counter).presetBar.Value = GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel

                                GlobalData.arrDeviceControl(counter).presetLbl.Text = GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel & "%"
                                GlobalData.arrDeviceControl(counter).presetLbl.BackColor = Color.FromArgb(GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55, GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55, 0)

                                'change foreground color of preset level label value
                                GlobalData.arrDeviceControl(counter).presetLbl.ForeColor = Color.FromArgb(255 - (GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55), 0, 255 - (GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55))

                                '---------------------------------------------------------------

                                GlobalData.HorizontalThreshold = Math.Max(1, GlobalData.mainForm.PnlFrm.Width \ GlobalData.arrDeviceControl(counter).Width)

                                ' Placement counts only this room's panels. For example, a room
                                ' with 4 devices on a 3-column PnlFrm gives one full row and one
                                ' panel at the start of the second row.
                                RowPosition = (DeviceCount Mod GlobalData.HorizontalThreshold) * GlobalData.arrDeviceControl(counter).Width
                                RowCounter = Math.Floor(DeviceCount / GlobalData.HorizontalThreshold)
                                X = RowCounter * GlobalData.arrDeviceControl(counter).Height
                                GlobalData.arrDeviceControl(counter).Location = (New Point(RowPosition, X))
                                DeviceCount += 1

                                ' Enabling follows the dimmer and soft check boxes exactly as in
                                ' showMCS.
                                If GlobalData.arrDeviceControl(counter).dimmerCB.Checked = True Then
                                    GlobalData.arrDeviceControl(counter).DimRateBox.Enabled = True
                                    GlobalData.arrDeviceControl(counter).softoncb.Enabled = True
                                    GlobalData.arrDeviceControl(counter).SoftOffcb.Enabled = True
                                    If GlobalData.arrDeviceControl(counter).softoncb.Checked = True Then
                                        GlobalData.arrDeviceControl(counter).SoftRateOnBox.Enabled = True
                                    Else
                                        GlobalData.arrDeviceControl(counter).SoftRateOnBox.Enabled = False
                                    End If
                                    If GlobalData.arrDeviceControl(counter).SoftOffcb.Checked = True Then
                                        GlobalData.arrDeviceControl(counter).SoftRateOffBox.Enabled = True
                                    Else
                                        GlobalData.arrDeviceControl(counter).SoftRateOffBox.Enabled = False
                                    End If
                                    GlobalData.arrDeviceControl(counter).presetBar.Enabled = True
                                    GlobalData.arrDeviceControl(counter).presetBar.Value = GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel
                                    GlobalData.arrDeviceControl(counter).presetLbl.Text = GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel & "%"
                                    GlobalData.arrDeviceControl(counter).presetLbl.BackColor = Color.FromArgb(GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55, GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55, 0)
                                    'change foreground color of preset level label value
                                    GlobalData.arrDeviceControl(counter).presetLbl.ForeColor = Color.FromArgb(255 - (GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55), 0, 255 - (GlobalData.gulfstreamcl.DeviceList(counter).PresetLevel * 2.55))
                                Else
                                    ' A non-dimmer again shows the fixed 100% preset with every
                                    ' rate control disabled.
                                    GlobalData.arrDeviceControl(counter).DimRateBox.Enabled = False
                                    GlobalData.arrDeviceControl(counter).softoncb.Enabled = False
                                    GlobalData.arrDeviceControl(counter).SoftOffcb.Enabled = False
                                    GlobalData.arrDeviceControl(counter).SoftRateOnBox.Enabled = False
                                    GlobalData.arrDeviceControl(counter).SoftRateOffBox.Enabled = False
                                    GlobalData.arrDeviceControl(counter).presetBar.Enabled = False
                                    GlobalData.arrDeviceControl(counter).presetBar.Value = 100
                                    GlobalData.arrDeviceControl(counter).presetLbl.Text = "100%"
                                    GlobalData.arrDeviceControl(counter).presetLbl.BackColor = Color.FromArgb(255, 255, 0)
                                    GlobalData.arrDeviceControl(counter).presetLbl.ForeColor = Color.FromArgb(0, 0, 0)
                                End If
                                ' Rate boxes are matched by item text as in showMCS, keeping the
                                ' prior selection when no item matches.
                                For k = 0 To GlobalData.arrDeviceControl(counter).DimRateBox.Items.Count - 1
                                    If GlobalData.arrDeviceControl(counter).DimRateBox.Items.Item(k).ToString = GlobalData.gulfstreamcl.DeviceList(counter).DimRate Then
                                        GlobalData.arrDeviceControl(counter).DimRateBox.SelectedIndex = k
                                        Exit For
                                    End If
                                Next

                                For k = 0 To GlobalData.arrDeviceControl(counter).SoftRateOnBox.Items.Count - 1
                                    If GlobalData.arrDeviceControl(counter).SoftRateOnBox.Items.Item(k).ToString = GlobalData.gulfstreamcl.DeviceList(counter).SoftRateOn Then
                                        GlobalData.arrDeviceControl(counter).SoftRateOnBox.SelectedIndex = k
                                        Exit For
                                    End If
                                Next

                                For k = 0 To GlobalData.arrDeviceControl(counter).SoftRateOffBox.Items.Count - 1
                                    If GlobalData.arrDeviceControl(counter).SoftRateOffBox.Items.Item(k).ToString = GlobalData.gulfstreamcl.DeviceList(counter).SoftRateOff Then
                                        GlobalData.arrDeviceControl(counter).SoftRateOffBox.SelectedIndex = k
                                        Exit For
                                    End If
                                Next


                            Else
                                ' Keypad-emulating devices in the room get a new KeypadCtrl, which
                                ' is disposed when the next view is built.
                                Dim Device As New KeypadCtrl
                                Device.Parent = GlobalData.mainForm.PnlFrm
                                Device.Tag = counter
                                Dim DeviceName As String
                                DeviceName = ""
                                If GlobalData.gulfstreamcl.DeviceList(counter).FloorID <> -1 Then
                                    DeviceName = DeviceName & GlobalData.gulfstreamcl.FloorList(GlobalData.gulfstreamcl.DeviceList(counter).FloorID).Name & "-"
                                End If
                                If GlobalData.gulfstreamcl.DeviceList(counter).RoomID <> -1 Then
                                    DeviceName = DeviceName & GlobalData.gulfstreamcl.RoomList(GlobalData.gulfstreamcl.DeviceList(counter).RoomID).Name & "-"
                                End If
                                Device.devNameLbl.Text = DeviceName & GlobalData.gulfstreamcl.DeviceList(counter).Name

                                GlobalData.HorizontalThreshold = Math.Max(1, GlobalData.mainForm.PnlFrm.Width \ Device.Width)

                                RowPosition = (DeviceCount Mod GlobalData.HorizontalThreshold) * Device.Width
                                RowCounter = Math.Floor(DeviceCount / GlobalData.HorizontalThreshold)
                                X = RowCounter * Device.Height
                                Device.Location = (New Point(RowPosition, X))
                                DeviceCount += 1

                                GlobalData.mainForm.PnlFrm.Controls.Add(Device)

                                ' The first button's tap.Load picks load or scene mode and fills
                                ' the matching list, as in showMCS.
                                If GlobalData.gulfstreamcl.DeviceList(counter).buttonList(0).tap.Load Then
                                    Device.loadRadio.Checked = True
                                    Device.toggleGB.Visible = False
                                    Device.FillDeviceCombo()
                                Else
                                    Device.sceneRadio.Checked = True
                                    Device.toggleGB.Visible = True
                                    Device.FillSceneCombo()
                                End If
                            End If

                        ElseIf GlobalData.gulfstreamcl.DeviceList(counter).Type = JetStream.GulfStreamClass.DeviceTypes.Keypad Or GlobalData.gulfstreamcl.DeviceList(counter).Type = JetStream.GulfStreamClass.DeviceTypes.remote Then
                            ' Keypads and remotes in the room also get a new KeypadCtrl, placed
                            ' with the shared count.
                            Dim Device As New KeypadCtrl
                            Device.Parent = GlobalData.mainForm.PnlFrm
                            Device.Tag = counter
                            Dim DeviceName As String
                            DeviceName = ""
                            If GlobalData.gulfstreamcl.DeviceList(counter).FloorID <> -1 Then
                                DeviceName = DeviceName & GlobalData.gulfstreamcl.FloorList(GlobalData.gulfstreamcl.DeviceList(counter).FloorID).Name & "-"
                            End If
                            If GlobalData.gulfstreamcl.DeviceList(counter).RoomID <> -1 Then
                                DeviceName = DeviceName & GlobalData.gulfstreamcl.RoomList(GlobalData.gulfstreamcl.DeviceList(counter).RoomID).Name & "-"
                            End If

                            Device.devNameLbl.Text = DeviceName & GlobalData.gulfstreamcl.DeviceList(counter).Name

                            GlobalData.HorizontalThreshold = Math.Max(1, GlobalData.mainForm.PnlFrm.Width \ Device.Width)

                            RowPosition = (DeviceCount Mod GlobalData.HorizontalThreshold) * Device.Width
                            RowCounter = Math.Floor(DeviceCount / GlobalData.HorizontalThreshold)
                            X = RowCounter * Device.Height
                            Device.Location = (New Point(RowPosition, X))
                            DeviceCount += 1
                            GlobalData.mainForm.PnlFrm.Controls.Add(Device)

                            ' As in showMCS, this path sets the radio and toggleGB but fills no
                            ' combo.
                            If GlobalData.gulfstreamcl.DeviceList(counter).buttonList(0).tap.Load Then
                                Device.loadRadio.Checked = True
                                Device.toggleGB.Visible = False
                            Else
                                Device.sceneRadio.Checked = True
                                Device.toggleGB.Visible = True
                            End If

                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' As in showMCS, only the exception's message is shown, and the panels placed for
            ' earlier devices of the room remain.
            MsgBox(ex.Message)
        End Try

    End Sub

End Module
