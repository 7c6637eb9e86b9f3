Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports JetStream

''' <summary>
''' The device editors (DeviceFrm, TableTopFrm) and the dialogs they open, driven as a user does
''' from the main window against the gateway stand-in.
''' </summary>
Public Class DeviceEditorTests

    <Fact>
    Public Sub RemoteDevicesReadsRemovesOneAndRemovesAll()
        Using gateway As New ConnectionTests.StandIn("--devices dimmer,keypad3 --joined")
            Using window As New MainWindowTests.Window(gateway.Port)
                Dim dimmer As Integer = GlobalData.gulfstreamcl.AddDevice("0x1001", "000D6F00004A5301", 0, True, "1.4", True)
                Dim keypad As Integer = GlobalData.gulfstreamcl.AddDevice("0x1002", "000D6F00004A5302", 3, False, "1.4", True)
                ' A keypad button that switches the dimmer puts the keypad into the dimmer's table.
                GlobalData.gulfstreamcl.AddRemoteDevice(keypad, dimmer, 0)
                Assert.True(window.Logged(gateway, "sendUnicast 0x1001 1 1 0x0020 {000D6F00004A5302}"))
                GlobalSubs.ShowDevice(dimmer)

                Dim shown As String = Nothing
                ' The dialog is modal: it is driven from inside its own message loop.
                window.Form.BeginInvoke(New MethodInvoker(
                    Sub()
                        Try
                            window.WaitFor(Function() GlobalData.deviceremotesform IsNot Nothing AndAlso GlobalData.deviceremotesform.TextBox1.Text <> "", 5000)
                            Dim remotes As DeviceRemotes = GlobalData.deviceremotesform
                            shown = remotes.TextBox1.Text
                            remotes.CheckBox0.Checked = True
                            Answer(MsgBoxResult.Yes)
                            remotes.Button2.PerformClick()
                            Answer(MsgBoxResult.Yes)
                            remotes.RemoveDevices.PerformClick()
                        Catch ex As Exception
                            shown = ex.Message
                        Finally
                            If GlobalData.deviceremotesform IsNot Nothing Then GlobalData.deviceremotesform.Close()
                        End Try
                    End Sub))
                window.ClickTool(GlobalData.deviceForm, "Remote Devices")

                Assert.Equal("Device 2 - 000D6F00004A5302", shown)
                Assert.True(window.Logged(gateway, "sendUnicast 0x1001 1 1 0x0022 {}"), "not all removed")
                Assert.NotNull(gateway.LogLine("sendUnicast 0x1001 1 1 0x0021 {000D6F00004A5302}"))
                ' Read on opening and again after the removal of one.
                Assert.Equal(4, gateway.LogLines("sendUnicast 0x1001 1 1 0x0023 {000").Count)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TwoFirmwareUpdatesFromTheDeviceEditorReachTheDeviceWhole()
        Dim folder As String = ConnectionTests.NewFolder()
        Dim image As String = Path.Combine(folder, "mako_onebuttondimmer.ebl")
        File.WriteAllBytes(image, New Byte(999) {})
        Using gateway As New ConnectionTests.StandIn("--devices dimmer --joined")
            Using window As New MainWindowTests.Window(gateway.Port)
                GlobalSubs.ShowDevice(GlobalData.gulfstreamcl.AddDevice("0x1001", "000D6F00004A5301", 0, True, "1.4", True))
                For round As Integer = 1 To 2
                    Assert.True(GlobalData.deviceForm.updatebtn.Visible And GlobalData.deviceForm.updatebtn.Enabled, "no Update Firmware button")
                    GlobalData.deviceForm.updatebtn.PerformClick()
                    Dim update As XmodemFrm = GlobalData.xmodemform
                    GlobalData.updatefilename = image
                    update.StartBtn.PerformClick()
                    Dim complete As Boolean = window.WaitFor(Function() update.StatusTB.Text = "Transfer complete", 20000)
                    Dim ended As Boolean = window.WaitFor(Function() Not GlobalData.filetransfer, 3000)
                    ' Closing while a transfer is marked as running would ask first.
                    GlobalData.filetransfer = False
                    update.Close()
                    Assert.True(complete, "update " & round & ": " & update.StatusTB.Text)
                    Assert.True(ended, "update " & round & " still marked as running")
                Next
                Assert.Equal(2, gateway.LogLines("<< b 0 ""000D6F00004A5301""").Count)
                Assert.Equal(2, gateway.LogLines("image for Dimmer 1 (0x1001) received: 1024 bytes in 8 blocks").Count)
            End Using
        End Using
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub TableTopButtonSetToToggleASceneIsSentAndShownAgain()
        Using gateway As New ConnectionTests.StandIn("--devices tabletop --joined")
            Using window As New MainWindowTests.Window(gateway.Port)
                Dim tabletop As Integer = GlobalData.gulfstreamcl.AddDevice("0x1001", "000D6F00004A5301", 8, False, "1.4", True)
                GlobalSubs.ShowDevice(tabletop, 4)
                Dim form As TableTopFrm = GlobalData.tableTopForm
                UserClick(form.sceneRB)
                MouseDown(form.inputBox)
                form.inputBox.SelectedIndex = 1
                ' Under Mono the radio is checked as it takes the focus, before its MouseDown.
                form.toggleBtn.Checked = True
                UserClick(form.toggleBtn)

                ' Button 5 (index 4): tap 7, scene toggle; its scene masks follow.
                Assert.True(window.Logged(gateway, "sendUnicast 0x1001 1 1 0x002E {0004"), "no scene masks sent")
                Assert.NotNull(gateway.LogLine("sendUnicast 0x1001 1 1 0x000F {0407"))
                Assert.NotNull(gateway.LogLine("sendUnicast 0x1001 1 1 0x002B {0004"))
                GlobalSubs.showMCS()
                GlobalSubs.ShowDevice(tabletop, 4)
                form = GlobalData.tableTopForm
                Assert.True(form.sceneRB.Checked And form.toggleBtn.Checked, "not shown as a scene toggle")
                Assert.Equal(GlobalData.gulfstreamcl.SceneList(1).Name, form.inputBox.Text)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Without Auto Connect the status bar says so; the first root click after the start draws
    ''' the master view; the Timeout box is enabled for a dimmer shown after a keypad.
    ''' </summary>
    <Fact>
    Public Sub StartStateAndTheTimeoutBoxFollowWhatIsShown()
        Using window As New MainWindowTests.Window("")
            Assert.Equal("Not Connected", window.Form.StatusBar1.Panels(0).Text)
            Dim dimmer As Integer = GlobalData.gulfstreamcl.AddDevice("0x1001", "000D6F00004A5301", 0, True, "1.4", True)
            Dim keypad As Integer = GlobalData.gulfstreamcl.AddDevice("0x1002", "000D6F00004A5302", 3, False, "1.4", True)
            GlobalSubs.GenerateDevTree()
            ' The Devices group draws the master view.
            window.Form.ExpMenu.Controls.OfType(Of Button)().First(Function(group) group.Tag Is window.Form.ExpMenu.Groups(0)).PerformClick()
            Assert.Equal(2, window.Form.PnlFrm.Controls.Count)
            ' The tree rebuilt under the master view takes a device added as the parser adds it.
            GlobalSubs.GenerateDevTree()
            GlobalSubs.AddDevToTree(GlobalData.gulfstreamcl.AddDevice("0x1003", "000D6F00004A5303", 0, True, "1.4", True), -1, -1, False)

            GlobalSubs.ShowDevice(keypad)
            GlobalSubs.ShowDevice(dimmer)
            Assert.True(GlobalData.deviceForm.TextBox1.Enabled, "Timeout box disabled for the dimmer")
        End Using
    End Sub

    ''' <summary>Answers the next message box with result once it shows.</summary>
    Private Shared Sub Answer(ByVal result As MsgBoxResult)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If box.GetType().Name = "MessageBoxForm" Then
                                           timer.Dispose()
                                           box.DialogResult = CType(result, DialogResult)
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>A click as the user makes it: the control's MouseDown, then its click.</summary>
    Private Shared Sub UserClick(ByVal radio As RadioButton)
        MouseDown(radio)
        radio.PerformClick()
    End Sub

    Friend Shared Sub MouseDown(ByVal control As Control, Optional ByVal x As Integer = 2, Optional ByVal y As Integer = 2)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(control, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

End Class
