Imports System.Linq
Imports System.Windows.Forms
Imports JetStream

''' <summary>
''' The forms that the parser opens when a device speaks first: the button capture after the
''' find-device broadcast, and the remote's and the sensor's settings when they report, against
''' the gateway stand-in. The parser shows each on a thread of its own, so their controls are
''' read and set on that thread.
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
                GlobalData.deviceForm.Button7.PerformClick()

                Dim capture As ButtonCaptureFrm = Nothing
                Assert.True(window.WaitFor(Function() Shown(capture, Application.OpenForms.OfType(Of ButtonCaptureFrm)().FirstOrDefault()), 5000), "no button capture form")
                Assert.True(window.WaitFor(Function() MainWindowTests.Window.OnItsThread(capture, Function() capture.Label1.Text) = "Device ""Device 2"" button 3 pressed", 3000), "not the pressed button")
                capture.BeginInvoke(New MethodInvoker(AddressOf capture.showBtn.PerformClick))
                Assert.True(window.WaitFor(Function() GlobalData.deviceForm.id = 1, 5000), "the editor does not show the keypad")
                Assert.Equal(2, GlobalData.deviceForm.CurrentButton)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub RemoteReportOpensItsFormAndTheSettingsMadeThereGoOutOnItsNextReport()
        Using gateway As New ConnectionTests.StandIn("--devices remote --report-interval 1000")
            Using window As New MainWindowTests.Window(gateway.Port)
                Try
                    Dim form As remoteFrm = Nothing
                    Assert.True(window.WaitFor(Function() Shown(form, GlobalData.remoteform), 8000), "no remote form")
                    Assert.True(window.WaitFor(Function() MainWindowTests.Window.OnItsThread(form, Function() form.nameTB.Text) = "Car remote 1", 3000), "not filled from the remote")
                    form.Invoke(New MethodInvoker(Sub()
                                                      form.nameTB.Text = "My car"
                                                      form.button2CB.SelectedIndex = 3
                                                  End Sub))
                    Dim scene As Integer = GlobalData.gulfstreamcl.SceneList(2).ID
                    Assert.NotNull(gateway.LogLine("sendUnicast 0x1001 1 1 0x0204 {" & ToHex("My car".PadRight(32)) & "0000" & scene.ToString("X4") & "0000}"))
                Finally
                    CloseReportForms(window)
                End Try
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SensorReportOpensItsFormBesideAnOpenRemoteFormAndItsSettingsGoOutOnItsNextReport()
        Using gateway As New ConnectionTests.StandIn("--devices remote,sensor --report-interval 1000")
            Using window As New MainWindowTests.Window(gateway.Port)
                Try
                    Dim remote As remoteFrm = Nothing
                    Dim form As SensorFrm = Nothing
                    Assert.True(window.WaitFor(Function() Shown(remote, GlobalData.remoteform) And Shown(form, GlobalData.sensorform), 8000), "not both forms open")
                    Assert.True(window.WaitFor(Function() MainWindowTests.Window.OnItsThread(form, Function() form.typeTB.Text & " " & form.nameTB.Text & " " & form.timeoutNUD.Value) = "62 000D6F00004A5302 1", 3000), "not filled from the sensor")
                    form.Invoke(New MethodInvoker(Sub()
                                                      form.contactNUD.Value = 1
                                                      form.masterNUD.Value = 10
                                                      form.timeoutNUD.Value = 2
                                                  End Sub))
                    ' 01, contact type 1, master ID 10, the sensor's ID, 2 x 240 seconds.
                    Assert.NotNull(gateway.LogLine("sendUnicast 0x1002 1 1 0x020C {0101000A000D6F00004A530201E0} 14"))
                Finally
                    CloseReportForms(window)
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>Takes candidate as form once it is shown.</summary>
    Private Shared Function Shown(Of T As Form)(ByRef form As T, ByVal candidate As T) As Boolean
        If candidate Is Nothing OrElse Not candidate.IsHandleCreated OrElse Not candidate.Visible Then Return False
        form = candidate
        Return True
    End Function

    ''' <summary>
    ''' Ends the link, so that no report opens them again, and closes the remote and sensor
    ''' forms: their threads show them modally, and the main window does not close before them.
    ''' Under Mono a modal form ends only after the ones shown later, so they are closed until
    ''' neither shows.
    ''' </summary>
    Private Shared Sub CloseReportForms(ByVal window As MainWindowTests.Window)
        GlobalData.gulfstreamcl.ClosePort()
        window.WaitFor(Function()
                           Dim open As Boolean = False
                           For Each form As Form In New Form() {GlobalData.remoteform, GlobalData.sensorform}
                               If form IsNot Nothing AndAlso form.IsHandleCreated AndAlso Not form.IsDisposed AndAlso form.Visible Then
                                   form.Invoke(New MethodInvoker(AddressOf form.Close))
                                   open = True
                               End If
                           Next
                           Return Not open
                       End Function, 5000)
    End Sub

    Private Shared Function ToHex(ByVal text As String) As String
        Return String.Concat(text.Select(Function(c) AscW(c).ToString("X2")))
    End Function

End Class
