Imports System.IO
Imports System.Linq
Imports System.Threading
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree
Imports JetStream

''' <summary>
''' The main window's jobs, started as the program starts it (MainFrm's Load with the saved
''' settings) and driven through its menus, tool strips and trees, against the gateway stand-in.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' Because a port is given, the window starts auto-connected to the StandIn, whose two devices
    ''' join at the interval the option names. The test first waits up to 5 s for the joined-network
    ''' flag and only then starts discovery. Discover returns False when the count is not reached,
    ''' and the tree dump then becomes the failure message.
    ''' </summary>
    <Fact>
    Public Sub DiscoveryAddsTheJoiningDevicesToTheDeviceTree()
        Using gateway As New ConnectionTests.StandIn("--devices dimmer,keypad3 --join-interval 300")
            Using window As New Window(gateway.Port)
                Assert.True(window.WaitFor(Function() GlobalData.gulfstreamcl.netSettObj.JoinedNetwork, 5000), "not on the gateway's network")
                Assert.True(window.Discover(2), Tree(window.Form))
                ' The captions are read in tree order, and the root caption carries the device
                ' count in parentheses, so two discovered devices give "JetStream(2)".
                Assert.Equal({"Device 1", "Device 2"}, DeviceNodes(window.Form).ConvertAll(Function(node) node.Text).ToArray())
                Assert.Equal("JetStream(2)", window.Form.DeviceTree.GetNodeByKey("ROOT").Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SaveCloseAndOpenAgainGiveTheSameTree()
        ' The project file sits in a folder from ConnectionTests.NewFolder, and that whole folder
        ' is deleted recursively once the window is gone.
        Dim file As String = Path.Combine(ConnectionTests.NewFolder(), "project.jts")
        ' An empty port saves AutoConnect as False, so no gateway is involved and the whole
        ' project is built in the shared GlobalData model.
        Using window As New Window("")
            ' The indices returned by the Add calls link the records: the room is created on the
            ' floor, and the devices get types 0 and 3, the values the refresh test reads back for
            ' a dimmer and a 3-button keypad.
            Dim floor As Integer = GlobalData.gulfstreamcl.AddFloor(-1, "", 0)
            Dim room As Integer = GlobalData.gulfstreamcl.AddRoom(-1, floor, "", 0)
            Dim dimmer As Integer = GlobalData.gulfstreamcl.AddDevice("0x1001", "003BD374703D6B14", 0, True, "1.4", True)
            Dim keypad As Integer = GlobalData.gulfstreamcl.AddDevice("0x1002", "0088C340DFBF1137", 3, False, "1.4", True)
            ' The dimmer goes into the room, but the keypad is linked only to the floor, so the
            ' snapshot covers both a room child and a floor child. GenerateDevTree rebuilds the
            ' tree from the model before the snapshot is taken.
            GlobalData.gulfstreamcl.DeviceList(dimmer).RoomID = room
            GlobalData.gulfstreamcl.DeviceList(keypad).FloorID = floor
            GlobalSubs.GenerateDevTree()
            Dim before As String = Tree(window.Form)

            ' Setting CurrentFileName first directs Save at this file; the same field is what the
            ' later Close empties the tree around.
            GlobalData.CurrentFileName = file
            window.Form.SaveToolStripMenuItem.PerformClick()
            window.Form.CloseToolStripMenuItem.PerformClick()
            ' After Close only the root is left, with a count of 0. In Tree's format that is
            ' exactly one line: "ROOT=JetStream(0)" and a line feed.
            Assert.Equal("ROOT=JetStream(0)" & vbLf, Tree(window.Form))

            ' LoadPrevFiles refreshes the recent-file entries, and clicking the first one is
            ' expected to reopen the file just saved.
            GlobalSubs.LoadPrevFiles()
            window.Form.previousfile1.PerformClick()
            ' The reopened tree must match the snapshot line for line, with keys, captions and
            ' indentation. The Contains check shows the snapshot held a device, so the equality
            ' cannot pass with two empty trees.
            Assert.Equal(before, Tree(window.Form))
            Assert.Contains("DEVICE000=Device 1", before)
            ' The root draws the master view in the emptied panel.
            Dim root As UltraTreeNode = window.Form.DeviceTree.GetNodeByKey("ROOT")
            ' The press lands inside the root's row, 2 px in from its left edge and at half its
            ' height. For bounds (0, 0, w, 18), that point is (2, 9).
            DeviceEditorTests.MouseDown(window.Form.DeviceTree, root.Bounds.X + 2, root.Bounds.Y + root.Bounds.Height \ 2)
            ' PnlFrm is expected to hold two controls once the master view is drawn for the root.
            Assert.Equal(2, window.Form.PnlFrm.Controls.Count)
        End Using
        ' The folder is deleted only after the window's Dispose has closed the form and restored
        ' the settings.
        Directory.Delete(Path.GetDirectoryName(file), True)
    End Sub

    <Fact>
    Public Sub OpeningAFileThatHoldsNoProjectKeepsTheOpenProjectUnderItsOwnName()
        ' The second file holds plain text, so opening it must fail without changing the project's
        ' file name.
        Dim folder As String = ConnectionTests.NewFolder()
        Dim file As String = Path.Combine(folder, "project.jts")
        Dim other As String = Path.Combine(folder, "notes.jts")
        IO.File.WriteAllText(other, "not a project")
        Using window As New Window("")
            GlobalData.gulfstreamcl.AddDevice("0x1001", "003BD374703D6B14", 0, True, "1.4", True)
            GlobalData.CurrentFileName = file
            ' Saving first gives CurrentFileName the value that the failed open must leave
            ' unchanged.
            window.Form.SaveToolStripMenuItem.PerformClick()
            ' File > Open, the other file's name typed into the chooser and Open clicked.
            window.Dialog(Sub() window.Form.OpenToolStripMenuItem.PerformClick(),
                Sub()
                    ' Shown(Of Form) accepts only a form from the Windows Forms assembly itself,
                    ' so the chooser found here is the framework's file dialog, not one of the
                    ' program's forms.
                    Dim chooser As Form = window.Shown(Of Form)()
                    ' The chooser's controls belong to the window's thread, so they are changed
                    ' through Invoke rather than from this driver thread.
                    chooser.Invoke(New MethodInvoker(
                        Sub()
                            Dim controls As List(Of Control) = NetworkTests.Descendants(chooser).ToList()
                            ' The first combo box with DropDown style is taken as the editable
                            ' file-name field; setting its Text and clicking Open acts like typing
                            ' the path.
                            controls.OfType(Of ComboBox)().First(Function(combo) combo.DropDownStyle = ComboBoxStyle.DropDown).Text = other
                            controls.OfType(Of Button)().First(Function(button) button.Text = "Open").PerformClick()
                        End Sub))
                    ' The file is no project: the message that says so is closed.
                    Dim box As Form = window.Shown(Of Form)()
                    ' Right after Open, the chooser can still be the last modal form, so this loop
                    ' polls every 50 ms until a different form, the message box, is last.
                    While box Is chooser
                        Thread.Sleep(50)
                        box = window.Shown(Of Form)()
                    End While
                    ' Setting DialogResult on a modal form closes it and returns OK to its
                    ' ShowDialog call.
                    box.Invoke(New MethodInvoker(Sub() box.DialogResult = DialogResult.OK))
                End Sub)
            ' The failed open leaves the name of the project saved above in place.
            Assert.Equal(file, GlobalData.CurrentFileName)
        End Using
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub DropMovesADeviceIntoARoomAndSendsItsNewLocation()
        ' "--joined" starts the StandIn already on a network, so commands can be sent without
        ' running discovery first.
        Using gateway As New ConnectionTests.StandIn("--devices dimmer --joined")
            Using window As New Window(gateway.Port)
                ' The device's address, 0x1001, is the one every sendUnicast line checked below
                ' carries.
                Dim device As Integer = GlobalData.gulfstreamcl.AddDevice("0x1001", "003BD374703D6B14", 0, True, "1.4", True)
                Dim room As Integer = GlobalData.gulfstreamcl.AddRoom(-1, -1, "", 0)
                GlobalSubs.GenerateDevTree()

                ' Tree keys follow list indices: device 0 is DEVICE000 and room 0 is ROOM00.
                window.Drop({window.Form.DeviceTree.GetNodeByKey("DEVICE000")}, window.Form.DeviceTree.GetNodeByKey("ROOM00"))

                ' The drop is checked in three places: the model's RoomID, the node's new parent,
                ' and the records logged by the StandIn.
                Assert.Equal(room, GlobalData.gulfstreamcl.DeviceList(device).RoomID)
                Assert.Equal("ROOM00", window.Form.DeviceTree.GetNodeByKey("DEVICE000").Parent.Key)
                ' LogLine gives the matching log line or Nothing, so a missing record fails this
                ' check.
                Assert.True(gateway.LogLine("sendUnicast 0x1001 1 1 0x000B") IsNot Nothing, "no room record sent")
                ' The configuration's room byte (body bytes 12-13: floor, room) is the room's ID, 1.
                Dim configuration As String = gateway.LogLine("sendUnicast 0x1001 1 1 0x0005")
                Assert.NotNull(configuration)
                ' The body starts after "{". Skipping 24 hex digits passes 12 bytes at two digits
                ' each, so the next 4 digits are body bytes 12 and 13.
                Assert.Equal("0001", configuration.Substring(configuration.IndexOf("{") + 1 + 24, 4))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub RoomAddedOnAFloorFromTheContextMenuStaysOnItWhenTheTreeIsRebuilt()
        Using window As New Window("")
            ' Each menu item is found by its caption. "Add Floor" on the root makes FLOOR00, and
            ' "Add Room" on that floor must store the floor's index, 0, in the new room.
            window.ContextMenuClick(window.Form.DeviceTree.GetNodeByKey("ROOT"), "Add Floor")
            window.ContextMenuClick(window.Form.DeviceTree.GetNodeByKey("FLOOR00"), "Add Room")
            Assert.Equal(0, GlobalData.gulfstreamcl.RoomList(0).FloorID)
            ' Rebuilding the tree from the model shows that the floor link was stored in the
            ' model, not only in the tree.
            GlobalSubs.GenerateDevTree()
            Assert.Equal("FLOOR00", window.Form.DeviceTree.GetNodeByKey("ROOM00").Parent.Key)
        End Using
    End Sub

    <Fact>
    Public Sub RoomDroppedOnTheRootTakesItsDevicesOffTheirFloor()
        Using window As New Window("")
            Dim floor As Integer = GlobalData.gulfstreamcl.AddFloor(-1, "", 0)
            Dim room As Integer = GlobalData.gulfstreamcl.AddRoom(-1, floor, "", 0)
            Dim device As Integer = GlobalData.gulfstreamcl.AddDevice("0x1001", "003BD374703D6B14", 0, True, "1.4", True)
            ' The device is linked to both the floor and the room, so dropping the room can clear
            ' the device's floor while keeping its room.
            GlobalData.gulfstreamcl.DeviceList(device).FloorID = floor
            GlobalData.gulfstreamcl.DeviceList(device).RoomID = room
            GlobalSubs.GenerateDevTree()

            window.Drop({window.Form.DeviceTree.GetNodeByKey("ROOM00")}, window.Form.DeviceTree.GetNodeByKey("ROOT"))

            ' After the drop onto the root, the room and its device both hold -1 for the floor,
            ' while the device keeps its RoomID.
            Assert.Equal(-1, GlobalData.gulfstreamcl.RoomList(room).FloorID)
            Assert.Equal(-1, GlobalData.gulfstreamcl.DeviceList(device).FloorID)
            Assert.Equal(room, GlobalData.gulfstreamcl.DeviceList(device).RoomID)
            Assert.Equal("ROOT", window.Form.DeviceTree.GetNodeByKey("ROOM00").Parent.Key)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingWhileCommandsWaitDefersTheExitUntilTheyAreSent()
        Using gateway As New ConnectionTests.StandIn("--devices dimmer --joined")
            Using window As New Window(gateway.Port)
                Dim device As Integer = GlobalData.gulfstreamcl.AddDevice("0x1001", "003BD374703D6B14", 0, True, "1.4", True)
                ' Ten commands are queued for one device before the window is closed, so sends are
                ' still pending when Close runs.
                For i As Integer = 1 To 10
                    GlobalData.gulfstreamcl.SendDevice(device, 7)
                Next
                ' Close must not end the form while commands wait; right after the call the form
                ' is still undisposed.
                window.Form.Close()
                Assert.False(window.Form.IsDisposed, "closed with commands waiting")
                ' WaitFor pumps messages for up to 10 s, which lets the queue drain and the
                ' deferred close run.
                Assert.True(window.WaitFor(Function() window.Form.IsDisposed, 10000), "the deferred exit never came")
                ' All ten commands, each logged with 0x0007 (the 7 passed to SendDevice), must
                ' reach the StandIn within 3 more seconds.
                Assert.True(window.WaitFor(Function() gateway.LogLines("sendUnicast 0x1001 1 1 0x0007").Count = 10, 3000))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub BridgeFirmwareUpdateEndsWithTheTransferShownCompleteOnTheForm()
        Dim folder As String = ConnectionTests.NewFolder()
        Dim image As String = Path.Combine(folder, "marlin.ebl")
        ' The image is 1000 zero bytes. In blocks of 128, that needs 8 blocks (1024 bytes), the
        ' last filled out by 24 bytes, which matches the log line and "8 Of 8" checked below.
        File.WriteAllBytes(image, New Byte(999) {})
        Using gateway As New ConnectionTests.StandIn("")
            Using window As New Window(gateway.Port)
                ' The menu item opens the update form kept in GlobalData.xmodemform, and the image
                ' path is set through updatefilename rather than a file chooser.
                window.Form.UpdateFirmwareToolStripMenuItem1.PerformClick()
                Dim update As XmodemFrm = GlobalData.xmodemform
                GlobalData.updatefilename = image
                update.StartBtn.PerformClick()
                ' The status text doubles as the failure message, so a stalled transfer shows how
                ' far it got.
                Assert.True(window.WaitFor(Function() update.StatusTB.Text = "Transfer complete", 20000), update.StatusTB.Text)
                ' The close button can enable a little after the status changes. The wait's result
                ' is not checked because the assertion below checks the button itself.
                window.WaitFor(Function() update.closebtn.Enabled, 2000)
                Assert.Equal("8 Of 8", update.PacketTB.Text)
                Assert.True(update.closebtn.Enabled)
                Assert.NotNull(gateway.LogLine("image for the gateway received: 1024 bytes in 8 blocks"))
                ' The gateway's closing "BL >" ends the transfer; closing before it would ask first.
                Dim ended As Boolean = window.WaitFor(Function() Not GlobalData.filetransfer, 10000)
                ' The flag is cleared whether or not the prompt came, so Close does not ask first.
                ' The result is asserted only after closing, so the form is closed even when the
                ' check fails.
                GlobalData.filetransfer = False
                update.Close()
                Assert.True(ended, "the transfer was not ended by the gateway's prompt")
            End Using
        End Using
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub ConnectOpensThePortAndDisconnectClosesIt()
        ' On no network, so that no report-in follows the connect.
        Using gateway As New ConnectionTests.StandIn("--no-network")
            ' Auto Connect off: the program starts not connected, with the port it saved.
            Using window As New Window("")
                ' The window was started with an empty port, so the StandIn's port is put into the
                ' project settings before Connect is clicked.
                GlobalData.gulfstreamcl.prjSettObj.Port = gateway.Port
                ' One menu item both connects and disconnects; its caption shows which action it
                ' will take next.
                Assert.Equal("Connect", window.Form.DisconnectToolStripMenuItem.Text)
                window.Form.DisconnectToolStripMenuItem.PerformClick()
                Assert.True(window.WaitFor(Function() GlobalData.gulfstreamcl.Connected, 5000), "not connected")
                Assert.Equal("Disconnect", window.Form.DisconnectToolStripMenuItem.Text)
                window.Form.DisconnectToolStripMenuItem.PerformClick()
                ' The status and the port are checked right after the Disconnect click, with no
                ' waiting, so the disconnect must finish within the click.
                Assert.Equal("Not Connected", window.Form.StatusBar1.Panels(0).Text)
                Assert.False(PortOpen(gateway.Port), "the port is still open")
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingTheSavedPortUnderPortsWhileNotConnectedClearsTheProjectAndConnects()
        Using gateway As New ConnectionTests.StandIn("--no-network")
            ' Auto Connect off: not connected, though the user never disconnected.
            Using window As New Window("")
                GlobalData.gulfstreamcl.prjSettObj.Port = gateway.Port
                ' A device in the model and the tree makes the clearing of the project visible
                ' after connecting.
                GlobalData.gulfstreamcl.AddDevice("0x1001", "003BD374703D6B14", 0, True, "1.4", True)
                GlobalSubs.GenerateDevTree()

                window.Form.PortsToolStripMenuItem.ShowDropDown()
                ' The entry whose text is the StandIn's port is taken from the open drop-down,
                ' which is hidden again before the entry is clicked.
                Dim item As ToolStripItem = window.Form.PortsToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem)().First(Function(entry) entry.Text = gateway.Port)
                window.Form.PortsToolStripMenuItem.HideDropDown()
                item.PerformClick()
                ' The status text names the StandIn and its version once the hardware query is
                ' answered. The current text is the failure message.
                Assert.True(window.WaitFor(Function() window.Form.StatusBar1.Panels(0).Text = "Connected to STANDIN v01.04.02", 5000), window.Form.StatusBar1.Panels(0).Text)
                ' Exactly one hardware query shows that choosing the port connected once.
                Assert.Single(gateway.LogLines("<< getHardwareInfo"))
                Assert.True(PortOpen(gateway.Port), "the port is not open")
                ' The connection leaves both the model and the tree empty: no devices, and only
                ' the root line with a count of 0.
                Assert.Equal(0, GlobalData.gulfstreamcl.DeviceList.Count)
                Assert.Equal("ROOT=JetStream(0)" & vbLf, Tree(window.Form))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub RefreshFillsTheDeviceTreeWithTheDevicesThatReportIn()
        Using gateway As New ConnectionTests.StandIn("--devices dimmer,keypad3 --joined")
            Using window As New Window(gateway.Port)
                Assert.True(window.WaitFor(Function() GlobalData.gulfstreamcl.netSettObj.JoinedNetwork, 5000), "not on the gateway's network")
                ' Clicking this button sets ReportIn at once, and the flag clears when the
                ' report-in ends, which may take up to 25 s.
                window.Form.ToolStripButton1.PerformClick()
                Assert.True(GlobalData.ReportIn, "no report-in started")
                Assert.True(window.WaitFor(Function() Not GlobalData.ReportIn, 25000), "the report-in did not end")
                ' Captions come from the reported types and are numbered by position, and the
                ' model's types are 0 for the dimmer and 3 for the keypad.
                Assert.Equal({"Dimmer 1", "3-button keypad 2"}, DeviceNodes(window.Form).ConvertAll(Function(node) node.Text).ToArray())
                Assert.Equal({0, 3}, GlobalData.gulfstreamcl.DeviceList.ConvertAll(Function(device) device.Type).ToArray())
                Assert.Equal("JetStream(2)", window.Form.DeviceTree.GetNodeByKey("ROOT").Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DimmerTileSwitchesItsLoadOnAndKeypadTileProgramsItsButtonWithAScene()
        Using gateway As New ConnectionTests.StandIn("--devices dimmer,keypad3 --joined")
            Using window As New Window(gateway.Port)
                Assert.True(window.WaitFor(Function() GlobalData.gulfstreamcl.netSettObj.JoinedNetwork, 5000), "not on the gateway's network")
                GlobalData.gulfstreamcl.AddDevice("0x1001", "003BD374703D6B14", 0, True, "1.4", True)
                GlobalData.gulfstreamcl.AddDevice("0x1002", "0088C340DFBF1137", 3, False, "1.4", True)
                ' The dimmer's preset level is what its On button sends, and showMCS fills PnlFrm
                ' with one tile per device.
                GlobalData.gulfstreamcl.DeviceList(0).PresetLevel = 60
                GlobalSubs.showMCS()

                window.Form.PnlFrm.Controls.OfType(Of DeviceCtrl)().First().onBtn.PerformClick()
                ' Level 60 at the soft-on rate 2.
                Assert.True(window.Logged(gateway, "<< sendUnicast 0x1001 2 2 0x0002 {003C0002} 4"), gateway.ReadLog())
                Assert.True(window.Logged(gateway, "Dimmer 1 (0x1001) level 60"), gateway.ReadLog())

                ' The user picks Scene, then the scene Alarm Flash (ID 2) for the first button.
                Dim keypad As KeypadCtrl = window.Form.PnlFrm.Controls.OfType(Of KeypadCtrl)().First()
                ' Each control's Tag is set to "TRUE" before its value changes, and SelectedIndex
                ' 1 is the second entry, the scene named above.
                keypad.sceneRadio.Tag = "TRUE"
                keypad.sceneRadio.Checked = True
                keypad.inputBox.Tag = "TRUE"
                keypad.inputBox.SelectedIndex = 1
                ' Button 0 recalls (action 0x0A) scene 2.
                Assert.True(window.Logged(gateway, "<< sendUnicast 0x1002 1 1 0x000F {000A0200000200000000000000000000000000000000000000000000} 28"), gateway.ReadLog())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LogShowsEachChunkTheGatewaySendsOnALineOfItsOwn()
        Using gateway As New ConnectionTests.StandIn("--devices dimmer --joined")
            Using window As New Window(gateway.Port)
                Assert.True(window.WaitFor(Function() GlobalData.gulfstreamcl.netSettObj.JoinedNetwork, 5000), "not on the gateway's network")
                ' The log window is opened before reconnecting, so the entries checked below come
                ' only from the reconnect.
                window.Form.LogToolStripMenuItem.PerformClick()
                ' Disconnect, then Connect: the gateway answers the probe and the network query.
                window.Form.DisconnectToolStripMenuItem.PerformClick()
                ' The window started connected, so the first click disconnects and this second
                ' click connects again.
                window.Form.DisconnectToolStripMenuItem.PerformClick()
                ' Each entry is cut past its first 14 characters, the part ahead of the received
                ' text. The function reads the list again on each call.
                Dim lines As Func(Of String()) = Function() GlobalData.LogForm.LogListBox.Items.Cast(Of Object)().Select(Function(line) line.ToString().Substring(14)).ToArray()
                ' The wait's result is not checked because the next assertion compares the lines
                ' exactly.
                window.WaitFor(Function() lines().Length >= 2, 5000)
                ' Each chunk is expected as one entry ending in the braced codes 13 and 10, so two
                ' answers give exactly two entries.
                Assert.Equal({"^{2} 01.04.02 000D6F0000A1B2C3 STANDIN{13}{10}", "^{3} coordinator 0x0B 0x1A2B 3 0 4A45545354524D31{13}{10}"}, lines())
            End Using
        End Using
    End Sub

    ''' <summary>Whether this process holds port open (a descriptor on the same terminal).</summary>
    Private Shared Function PortOpen(ByVal port As String) As Boolean
        ' find follows this process's descriptor links under /proc and prints any link that
        ' resolves to the same file as the port device. This works only where /proc exists and
        ' find is on the path.
        Dim start As New Diagnostics.ProcessStartInfo("find", "-L /proc/" & Diagnostics.Process.GetCurrentProcess().Id & "/fd -samefile " & port)
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        start.RedirectStandardError = True
        Using find As Diagnostics.Process = Diagnostics.Process.Start(start)
            ' Both streams are read to the end before WaitForExit, so find cannot stall on a full
            ' pipe. Its error output is discarded.
            Dim found As String = find.StandardOutput.ReadToEnd()
            find.StandardError.ReadToEnd()
            find.WaitForExit()
            ' Any printed path means at least one open descriptor refers to the port.
            Return found <> ""
        End Using
    End Function

    ''' <summary>The device nodes of the device tree, in tree order.</summary>
    Private Shared Function DeviceNodes(ByVal form As MainFrm) As List(Of UltraTreeNode)
        Dim found As New List(Of UltraTreeNode)
        ' AllNodes walks the tree depth first, so the list follows the order in which the tree
        ' shows the nodes, not the order of DeviceList.
        For Each node As UltraTreeNode In AllNodes(form.DeviceTree.Nodes)
            If node.Key.StartsWith("DEVICE") Then found.Add(node)
        Next
        Return found
    End Function

    ''' <summary>
    ''' The iterator yields each node and then its whole subtree. For a root holding A, which holds
    ''' B, followed by C, the order is ROOT, A, B, C.
    ''' </summary>
    Private Shared Iterator Function AllNodes(ByVal nodes As TreeNodesCollection) As IEnumerable(Of UltraTreeNode)
        For Each node As UltraTreeNode In nodes
            Yield node
            For Each child As UltraTreeNode In AllNodes(node.Nodes)
                Yield child
            Next
        Next
    End Function

    ''' <summary>The device tree as text: a line per node, "key=caption", indented by depth.</summary>
    Private Shared Function Tree(ByVal form As MainFrm) As String
        Dim text As New Text.StringBuilder
        For Each node As UltraTreeNode In AllNodes(form.DeviceTree.Nodes)
            ' Indentation is two spaces per level. A device under a room on a floor sits at level
            ' 3, so its line is six spaces, then "DEVICE000=Dimmer 1".
            text.Append(New String(" "c, 2 * node.Level)).Append(node.Key).Append("=").Append(node.Text).Append(vbLf)
        Next
        Return text.ToString()
    End Function

    ''' <summary>
    ''' The main window as the program starts it: the saved settings name the port (Auto Connect
    ''' on) or, with no port, leave it unconnected. The settings the test found are put back when
    ''' it ends, since closing the window saves its own.
    ''' </summary>
    Friend NotInheritable Class Window
        Implements IDisposable

        Private Const App As String = "Suite_JetStream"
        Private Const Section As String = "Startup"
        Public ReadOnly Form As MainFrm
        ''' <summary>
        ''' This holds the name/value pairs of the Startup section from before the test, or Nothing
        ''' when the section had none.
        ''' </summary>
        Private ReadOnly saved(,) As String

        Public Sub New(ByVal port As String)
            ' The old settings are read before CommPort and AutoConnect are overwritten, so
            ' Dispose can put them back.
            saved = GetAllSettings(App, Section)
            SaveSetting(App, Section, "CommPort", port)
            SaveSetting(App, Section, "AutoConnect", (port <> "").ToString())
            ' Clearing the file name keeps a previous test's project from counting as open.
            GlobalData.CurrentFileName = ""
            Form = New MainFrm
            Form.Show()
            ' Show runs the form's Load. The False condition makes WaitFor simply pump messages
            ' for 300 ms, so the start and any auto-connect can begin.
            WaitFor(Function() False, 300)
        End Sub

        ''' <summary>Runs the window's messages until condition holds or timeout ms have passed.</summary>
        Public Function WaitFor(ByVal condition As Func(Of Boolean), ByVal timeout As Integer) As Boolean
            Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
            Do
                ' DoEvents comes first, so handlers queued on this thread run before each check.
                ' The final check after the loop still counts a condition met during the last
                ' sleep.
                Application.DoEvents()
                If condition() Then Return True
                Thread.Sleep(20)
            Loop While watch.ElapsedMilliseconds < timeout
            Return condition()
        End Function

        ''' <summary>
        ''' Clicks Discovery and ends it once count devices are captured, whether they were or not:
        ''' the naming dialog shows meanwhile, and the discovery's end closes it.
        ''' </summary>
        Public Function Discover(ByVal count As Integer) As Boolean
            Dim joined As Boolean
            Dialog(AddressOf Form.discoveryBtn.PerformClick,
                Sub()
                    ' The count is polled only after the naming dialog shows, so discovery has
                    ' started.
                    Shown(Of DeviceNameFrm)()
                    ' SpinUntil polls from the driver thread, reading DeviceList.Count on the
                    ' form's thread through Invoke, for up to 15 s, and returns False on timeout.
                    joined = SpinWait.SpinUntil(Function() OnItsThread(Form, Function() GlobalData.gulfstreamcl.DeviceList.Count = count), 15000)
                    ' Discovery is ended whether or not the count was reached, so the naming
                    ' dialog closes and the Dialog call can return.
                    Form.Invoke(New MethodInvoker(AddressOf GlobalData.gulfstreamcl.EndDiscovery))
                End Sub)
            ' After the dialog closes, messages are pumped until DiscoveryMode clears, for up to 5
            ' s.
            WaitFor(Function() Not GlobalData.DiscoveryMode, 5000)
            Return joined
        End Function

        ''' <summary>Opens the device tree's context menu on node, as a right click does, and clicks item.</summary>
        Public Sub ContextMenuClick(ByVal node As UltraTreeNode, ByVal item As String)
            Dim point As New Drawing.Point(node.Bounds.X + 2, node.Bounds.Y + node.Bounds.Height \ 2)
            ' TVPoint gets the same client point the menu is shown at, as a right click on that
            ' node would leave it.
            GlobalData.TVPoint = point
            Form.ContextMenuStrip1.Show(Form.DeviceTree, point)
            ' Only the first item whose text matches is clicked. When no item matches, nothing is
            ' clicked and the method does not fail.
            For Each entry As ToolStripItem In Form.ContextMenuStrip1.Items
                If entry.Text = item Then
                    entry.PerformClick()
                    Exit For
                End If
            Next
            Form.ContextMenuStrip1.Close()
            ' A rename form left in GlobalData is closed, so an Add item that opened one leaves
            ' nothing showing.
            If GlobalData.nodeRenameForm IsNot Nothing Then GlobalData.nodeRenameForm.Close()
            WaitFor(Function() False, 200)
        End Sub

        ''' <summary>Selects nodes and drops them on target, as the tree's DragDrop reports a drop.</summary>
        Public Sub Drop(ByVal nodes() As UltraTreeNode, ByVal target As UltraTreeNode)
            Dim tree As UltraTree = Form.DeviceTree
            For Each node As UltraTreeNode In nodes
                node.Selected = True
            Next
            ' The point is converted to screen coordinates because DragEventArgs carries X and Y
            ' on the screen.
            Dim point As Drawing.Point = tree.PointToScreen(New Drawing.Point(target.Bounds.X + 2, target.Bounds.Y + target.Bounds.Height \ 2))
            Dim drop As New DragEventArgs(New DataObject(tree.SelectedNodes), 0, point.X, point.Y, DragDropEffects.Move, DragDropEffects.Move)
            ' OnDragDrop is protected on Control, so it is called through reflection. It raises
            ' the tree's DragDrop handlers as a real drop would, without the system's drag loop.
            GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tree, New Object() {drop})
            WaitFor(Function() False, 200)
        End Sub

        ''' <summary>
        ''' Whether the stand-in's log holds text within 5 s. The window's messages run meanwhile, so
        ''' that no reply the parser hands to a form on the window's thread waits past the test.
        ''' </summary>
        Public Function Logged(ByVal gateway As ConnectionTests.StandIn, ByVal text As String) As Boolean
            Return WaitFor(Function() gateway.LogLines(text).Count > 0, 5000)
        End Function

        ''' <summary>Clicks the tool of the form's toolbars whose key is key, as its button on the tool strip does; it must be shown.</summary>
        Public Sub ClickTool(ByVal owner As Control, ByVal key As String)
            ' The search recurses into every child control and clicks every matching item, not
            ' just the first one. A matching item that is not available fails the test.
            For Each child As Control In owner.Controls
                If TypeOf child Is ToolStrip Then
                    For Each item As ToolStripItem In CType(child, ToolStrip).Items
                        If TypeOf item.Tag Is Infragistics.Win.UltraWinToolbars.ToolBase AndAlso CType(item.Tag, Infragistics.Win.UltraWinToolbars.ToolBase).Key = key Then
                            Assert.True(item.Available, key & " is not shown")
                            item.PerformClick()
                        End If
                    Next
                End If
                ClickTool(child, key)
            Next
        End Sub

        ''' <summary>
        ''' Does open on the window's thread, where it shows modal dialogs, while answer runs on a
        ''' thread of its own: it takes each dialog from Shown and ends it. Dialogs still open 20 s
        ''' after answer are closed, and the test fails.
        ''' </summary>
        Public Sub Dialog(ByVal open As Action, ByVal answer As Action)
            ' An exception on the driver thread would not fail the test by itself, so it is kept
            ' here and rethrown on the test thread.
            Dim failure As Exception = Nothing
            Dim driver As New Thread(
                Sub()
                    Try
                        answer()
                        Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
                        ' This waits up to 20 s for every modal form to close, checking on the
                        ' form's thread every 50 ms.
                        While OnItsThread(Form, Function() Modals().Length) > 0 And watch.ElapsedMilliseconds < 20000
                            Thread.Sleep(50)
                        End While
                        If OnItsThread(Form, Function() Modals().Length) > 0 Then Throw New Xunit.Sdk.XunitException("a dialog was left open")
                    Catch ex As Exception
                        failure = ex
                        Try
                            ' Modal forms left open are closed on the form's thread so open() can
                            ' return. Errors while closing are ignored, so the first failure is
                            ' the one rethrown.
                            Form.Invoke(New MethodInvoker(Sub() Array.ForEach(Modals(), Sub(left) left.Close())))
                        Catch
                        End Try
                    End Try
                End Sub)
            driver.Start()
            Try
                ' open() blocks in each modal dialog while the driver ends them. The Finally pumps
                ' messages for up to 60 s until the driver thread has finished.
                open()
            Finally
                WaitFor(Function() Not driver.IsAlive, 60000)
            End Try
            If failure IsNot Nothing Then Throw failure
        End Sub

        ''' <summary>
        ''' The dialog shown last, once it is a T (for T = Form: a message box, a form of Windows
        ''' Forms itself), waiting up to 20 s; called from Dialog's answer.
        ''' </summary>
        Public Function Shown(Of T As Form)() As T
            Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
            Do
                Dim last As Form = OnItsThread(Form, Function() Modals().LastOrDefault())
                ' For T = Form, only a form from the Windows Forms assembly matches. For a
                ' subclass, any form of that type matches. Until a match appears, polling repeats
                ' every 50 ms for up to 20 s.
                If TypeOf last Is T AndAlso (GetType(T) IsNot GetType(Form) OrElse last.GetType().Assembly Is GetType(Form).Assembly) Then Return CType(last, T)
                Thread.Sleep(50)
            Loop While watch.ElapsedMilliseconds < 20000
            ' The failure message lists every open modal form by type name, adding Label1's text
            ' for a DialogFrm.
            Throw New Xunit.Sdk.XunitException("no " & GetType(T).Name & " shown: " & String.Join(", ", OnItsThread(Form, Function() Modals().Select(Function(f) f.GetType().Name & " " & If(TypeOf f Is DialogFrm, CType(f, DialogFrm).Label1.Text, "")).ToArray())))
        End Function

        Private Shared Function Modals() As Form()
            ' Both conditions are required: a form must be modal and visible to count as an open
            ' dialog.
            Return Application.OpenForms.Cast(Of Form)().Where(Function(shown) shown.Modal And shown.Visible).ToArray()
        End Function

        ''' <summary>The value of value, read on form's thread.</summary>
        Public Shared Function OnItsThread(Of R)(ByVal form As Form, ByVal value As Func(Of R)) As R
            ' Invoke runs the delegate synchronously on the form's thread and returns its result
            ' as Object, which is then cast back to R.
            Return CType(form.Invoke(value), R)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                ' Close is skipped when the test already disposed the form, as the deferred-exit
                ' test does. Either way, messages are then pumped for up to 10 s until the form is
                ' disposed.
                If Not Form.IsDisposed Then Form.Close()
                WaitFor(Function() Form.IsDisposed, 10000)
                ' The closed forms' fonts are freed now, while no other thread draws: Mono's
                ' drawing library can fail when its finalizer frees a font during another thread's
                ' drawing.
                GC.Collect()
                GC.WaitForPendingFinalizers()
            Finally
                Try
                    ' An ArgumentException from DeleteSetting is ignored, so the restore below
                    ' still runs.
                    DeleteSetting(App, Section)
                Catch ex As ArgumentException
                End Try
                If saved IsNot Nothing Then
                    ' Each saved name/value pair is written back. When saved is Nothing, the
                    ' section stays deleted.
                    For i As Integer = 0 To saved.GetUpperBound(0)
                        SaveSetting(App, Section, saved(i, 0), saved(i, 1))
                    Next
                End If
            End Try
        End Sub
    End Class

End Class
