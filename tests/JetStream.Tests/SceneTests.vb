Imports System.Linq
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree
Imports JetStream

''' <summary>
''' The scenes: made in the scene editor and its device list (AddDeviceFrm), recalled from the
''' main window's tools, against the gateway stand-in.
''' </summary>
Public Class SceneTests

    ''' <summary>
    ''' Both dimmers are ticked and the second is then unticked before submit, so the gateway log
    ''' must show the scene sent to both and then taken off the second.
    ''' </summary>
    <Fact>
    Public Sub DevicesTickedIntoANewSceneAreSentItAndAllOnRecallsTheAllOnScene()
        Using gateway As New ConnectionTests.StandIn("--devices dimmer:2 --join-interval 300")
            Using window As New MainWindowTests.Window(gateway.Port)
                Assert.True(window.WaitFor(Function() GlobalData.gulfstreamcl.netSettObj.JoinedNetwork, 5000), "not on the gateway's network")
                ' Discovery captures both dimmers and puts each in the All On scene (ID 1, "All On" in hex).
                window.Discover(2)
                ' Each captured dimmer adds one log line carrying the All On record, so a count of
                ' 2 means both were captured before the editor opens.
                Assert.True(window.WaitFor(Function() gateway.LogLines("0x0016 {416C6C204F6E").Count = 2, 10000), "not both captured")

                window.Form.AddScnBtn.PerformClick()
                ' The rename form is closed straight after the scene is added, so the scene
                ' editor's own tools can be clicked.
                GlobalData.nodeRenameForm.Close()
                ' Dialog takes the click that shows a modal form and the code to run while that
                ' form is up.
                window.Dialog(Sub() window.ClickTool(GlobalData.sceneForm, "Add Devices"),
                    Sub()
                        Dim form As AddDeviceFrm = window.Shown(Of AddDeviceFrm)()
                        form.Invoke(New MethodInvoker(
                            Sub()
                                ' DEVICE000 and DEVICE001 are the tree keys used for the two
                                ' dimmers, in list order.
                                form.SceneDevTree.GetNodeByKey("DEVICE000").CheckedState = CheckState.Checked
                                form.SceneDevTree.GetNodeByKey("DEVICE001").CheckedState = CheckState.Checked
                                ' Unticking after ticking runs both the add and the remove path
                                ' for the same device within one edit.
                                form.SceneDevTree.GetNodeByKey("DEVICE001").CheckedState = CheckState.Unchecked
                                form.submitBtn.PerformClick()
                            End Sub))
                    End Sub)
                ' "Scene 4", ID 4, level 100, fade rate 2, no delay; then scene 4 taken off the second.
                Dim record As String = "1 1 0x0016 {5363656E652034202020202020202020202020200004006400020000} 28"
                Assert.True(window.Logged(gateway, "<< sendUnicast 0x1001 " & record), gateway.ReadLog())
                Assert.True(window.Logged(gateway, "<< sendUnicast 0x1002 " & record), gateway.ReadLog())
                ' Only the unticked device gets the removal of scene 4.
                Assert.True(window.Logged(gateway, "<< sendUnicast 0x1002 1 1 0x0017 {0004} 2"), gateway.ReadLog())

                window.Form.allonBtn.PerformClick()
                Assert.True(window.Logged(gateway, "<< sendBroadcast 2 2 0x0005 {0001} 2"), gateway.ReadLog())
                Assert.True(window.Logged(gateway, "Dimmer 1 (0x1001) level 100"), gateway.ReadLog())
                Assert.True(window.Logged(gateway, "Dimmer 2 (0x1002) level 100"), gateway.ReadLog())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SceneNamedOtherwiseOnASecondDeviceShowsInTheErrorReportUntilCleared()
        ' With --joined the program starts on the network, so no discovery is needed before the
        ' scene is sent.
        Using gateway As New ConnectionTests.StandIn("--devices dimmer:2 --joined")
            Using window As New MainWindowTests.Window(gateway.Port)
                Assert.True(window.WaitFor(Function() GlobalData.gulfstreamcl.netSettObj.JoinedNetwork, 5000), "not on the gateway's network")
                ' Scene 4 goes to the two dimmers under two names.
                Dim gulfstream As JetStream_Lib.GulfStreamCL = GlobalData.gulfstreamcl
                Dim scene As Integer = gulfstream.AddScene(True, -1)
                For device As Integer = 0 To 1
                    ' Addresses 0x1001 and 0x1002 and their long addresses are built from the loop
                    ' index plus one.
                    gulfstream.AddDevice("0x100" & (device + 1), "000D6F00004A530" & (device + 1), 0, True, "1.4", True)
                    ' The scene's name is changed before each send, so each device holds a
                    ' different name for the same scene ID.
                    gulfstream.SceneList(scene).Name = "Scene 4 of " & (device + 1)
                    gulfstream.SendScene(gulfstream.SceneList(scene).AddDevice(device, gulfstream.DeviceList(device), 100, 2, 0), scene, 22)
                Next
                ' Both sends must be logged before the report-in starts, or it could read back
                ' only one.
                Assert.True(window.WaitFor(Function() gateway.LogLines("0x0016 {").Count = 2, 5000), "the scene was not sent")

                window.Form.ToolStripButton1.PerformClick()
                ' ReportIn turns false when the report-in ends; up to 25 s is allowed for it.
                Assert.True(window.WaitFor(Function() Not GlobalData.ReportIn, 25000), "the report-in did not end")
                Dim shown As New List(Of String)
                InErrorReport(window,
                    Sub(form)
                        shown.Add(form.UltraGrid1(0, 0) & " " & form.UltraGrid1(0, 1))
                        ' The top row names the device with its error count; its first child row
                        ' holds the message itself.
                        form.UltraGrid1.NavigateTo(0, "parent2Child")
                        shown.Add(form.UltraGrid1(0, 0) & " " & form.UltraGrid1(0, 1))
                        ' UltraButton1 is pressed so the reopened report can be checked for the
                        ' errors being gone.
                        form.UltraButton1.PerformClick()
                    End Sub)
                ' The second device is flagged, quoting the name the first device holds.
                Assert.Equal({"0x1002 ""Dimmer 2"" has 1 configuration error.", "0x1002 There are scene name inconsistencies with scene ""Scene 4 of 1"""}, shown.ToArray())

                InErrorReport(window,
                    Sub(form)
                        shown.Add(form.UltraGrid1.BindingContext(form.UltraGrid1.DataSource, form.UltraGrid1.DataMember).Count.ToString)
                        form.Close()
                    End Sub)
                ' shown(2) is the row count from the second opening; 0 means the button cleared
                ' the listed errors.
                Assert.Equal("0", shown(2))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ErrorReportNamesAnUnnamedFloorAndLeavesOutDevicesItDoesNotList()
        ' An empty port runs the window with no gateway, so the error list is filled by hand.
        Using window As New MainWindowTests.Window("")
            Dim gulfstream As JetStream_Lib.GulfStreamCL = GlobalData.gulfstreamcl
            ' A floor the report-in added before its name came.
            Dim floor As Integer = gulfstream.AddFloor(3, "", 0)
            For device As Integer = 0 To 2
                gulfstream.AddDevice("0x100" & (device + 1), "000D6F00004A530" & (device + 1), 0, True, "1.4", True)
                ' All three error entries point at the same floor, one per device.
                GlobalData.arrErrorReport(device) = New errorObj With {.errorObjID = device, .errorItemID = floor, .errorSend = True,
                    .errorType = ErrorType.FLOOR, .errorMessage = "There are floor name inconsistencies with floor "}
            Next
            ' The second is inactive, as a project file may hold it; the third is removed as Remove Device does.
            gulfstream.DeviceList(1).Active = False
            ' A Nothing entry in DeviceList must be skipped, not dereferenced, when the report is
            ' built.
            gulfstream.DeviceList(2) = Nothing
            Dim shown As New List(Of String)
            InErrorReport(window,
                Sub(form)
                    ' A count of 1 shows the inactive and removed devices are left out.
                    shown.Add(form.UltraGrid1.BindingContext(form.UltraGrid1.DataSource, form.UltraGrid1.DataMember).Count.ToString)
                    form.UltraGrid1.NavigateTo(0, "parent2Child")
                    shown.Add(form.UltraGrid1(0, 0) & " " & form.UltraGrid1(0, 1))
                    form.UltraButton1.PerformClick()
                End Sub)
            ' The floor with an empty name is shown as Floor 3, built from the number passed to
            ' AddFloor.
            Assert.Equal({"1", "0x1001 There are floor name inconsistencies with floor Floor 3"}, shown.ToArray())
        End Using
    End Sub

    ''' <summary>Opens the error report from the main window's menu and runs read on its thread.</summary>
    Private Shared Sub InErrorReport(ByVal window As MainWindowTests.Window, ByVal read As Action(Of ErrorReportFrm))
        window.Dialog(Sub() window.Form.ErrorReportToolStripMenuItem.PerformClick(),
            Sub()
                Dim form As ErrorReportFrm = window.Shown(Of ErrorReportFrm)()
                ' read runs through Invoke because the form lives on the thread Dialog shows it
                ' on, not the test's.
                form.Invoke(New MethodInvoker(Sub() read(form)))
            End Sub)
    End Sub

End Class
