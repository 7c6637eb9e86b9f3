Imports System.Linq
Imports System.Threading
Imports System.Windows.Forms
Imports JetStream

''' <summary>
''' The forms that the parser opens when a device speaks first: the button capture after the
''' find-device broadcast, and the remote's and the sensor's settings when they report, against
''' the gateway stand-in. The parser's threads show each modally (under Mono on the window's
''' thread), so their controls are read and set on their own thread.
''' </summary>
Public Class CaptureTests

    <Fact>
    Public Sub ButtonCaptureNamesThePressedButtonAndShowsItInTheDeviceEditor()
        Using gateway As New ConnectionTests.StandIn("--devices dimmer,keypad3 --joined --press 2:3")
            Using window As New MainWindowTests.Window(gateway.Port)
                Assert.True(window.WaitFor(Function() GlobalData.gulfstreamcl.netSettObj.JoinedNetwork, 5000), "not on the gateway's network")
                GlobalData.gulfstreamcl.AddDevice("0x1001", "000D6F00004A5301", 0, True, "1.4", True)
                GlobalData.gulfstreamcl.AddDevice("0x1002", "000D6F00004A5302", 3, False, "1.4", True)
                GlobalSubs.ShowDevice(0)
                window.Dialog(AddressOf GlobalData.deviceForm.Button7.PerformClick,
                    Sub()
                        Dim capture As ButtonCaptureFrm = window.Shown(Of ButtonCaptureFrm)()
                        Assert.Equal("Device ""Device 2"" button 3 pressed", MainWindowTests.Window.OnItsThread(capture, Function() capture.Label1.Text))
                        capture.Invoke(New MethodInvoker(AddressOf capture.showBtn.PerformClick))
                    End Sub)
                Assert.True(window.WaitFor(Function() GlobalData.deviceForm.id = 1, 5000), "the editor does not show the keypad")
                Assert.Equal(2, GlobalData.deviceForm.CurrentButton)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub RemoteReportOpensItsFormAndTheSettingsMadeThereGoOutOnItsNextReport()
        Using gateway As New ConnectionTests.StandIn("--devices remote")
            Using window As New MainWindowTests.Window(gateway.Port)
                window.Dialog(Sub() window.WaitFor(Function() GlobalData.remoteform IsNot Nothing, 8000),
                    Sub()
                        Dim form As remoteFrm = window.Shown(Of remoteFrm)()
                        Assert.True(SpinWait.SpinUntil(Function() MainWindowTests.Window.OnItsThread(form, Function() form.nameTB.Text) = "Car remote 1", 3000), "not filled from the remote")
                        form.Invoke(New MethodInvoker(Sub()
                                                          form.nameTB.Text = "My car"
                                                          form.button2CB.SelectedIndex = 3
                                                      End Sub))
                        Dim scene As Integer = GlobalData.gulfstreamcl.SceneList(2).ID
                        Assert.NotNull(gateway.LogLine("sendUnicast 0x1001 1 1 0x0204 {" & ToHex("My car".PadRight(32)) & "0000" & scene.ToString("X4") & "0000}"))
                        CloseReportForms(form)
                    End Sub)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SensorReportOpensItsFormBesideAnOpenRemoteFormAndItsSettingsGoOutOnItsNextReport()
        Using gateway As New ConnectionTests.StandIn("--devices remote,sensor")
            Using window As New MainWindowTests.Window(gateway.Port)
                window.Dialog(Sub() window.WaitFor(Function() GlobalData.remoteform IsNot Nothing And GlobalData.sensorform IsNot Nothing, 8000),
                    Sub()
                        Dim form As SensorFrm = window.Shown(Of SensorFrm)()
                        Dim remote As remoteFrm = GlobalData.remoteform
                        Assert.True(MainWindowTests.Window.OnItsThread(remote, Function() remote.Visible), "the remote form is not open")
                        Assert.True(SpinWait.SpinUntil(Function() MainWindowTests.Window.OnItsThread(form, Function() form.typeTB.Text & " " & form.nameTB.Text & " " & form.timeoutNUD.Value) = "62 000D6F00004A5302 1", 3000), "not filled from the sensor")
                        form.Invoke(New MethodInvoker(Sub()
                                                          form.contactNUD.Value = 1
                                                          form.masterNUD.Value = 10
                                                          form.timeoutNUD.Value = 2
                                                      End Sub))
                        ' 01, contact type 1, master ID 10, the sensor's ID, 2 x 240 seconds.
                        Assert.NotNull(gateway.LogLine("sendUnicast 0x1002 1 1 0x020C {0101000A000D6F00004A530201E0} 14"))
                        CloseReportForms(form, remote)
                    End Sub)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Ends the link, so that no report opens them again, and closes the report forms, the one
    ''' shown last first: under Mono a modal form ends only after the ones shown later.
    ''' </summary>
    Private Shared Sub CloseReportForms(ByVal ParamArray forms() As Form)
        GlobalData.gulfstreamcl.ClosePort()
        For Each form As Form In forms
            form.Invoke(New MethodInvoker(AddressOf form.Close))
        Next
    End Sub

    Private Shared Function ToHex(ByVal text As String) As String
        Return String.Concat(text.Select(Function(c) AscW(c).ToString("X2")))
    End Function

End Class
