Imports System.Linq
Imports System.Windows.Forms
Imports JetStream

''' <summary>
''' The bridge editor (RemoraFrm) and the dialogs it opens, against the gateway stand-in.
''' </summary>
Public Class BridgeEditorTests

    <Fact>
    Public Sub EventIsSentShownInTheCalendarAndTestedOnTheBridgesClockAndDaylightSavingGoesOut()
        Using gateway As New ConnectionTests.StandIn("--devices rs232 --joined")
            Using window As New MainWindowTests.Window(gateway.Port)
                Assert.True(window.WaitFor(Function() GlobalData.gulfstreamcl.netSettObj.JoinedNetwork, 5000), "not on the gateway's network")
                ' The bridge with its fifty events, as its capture makes it.
                GlobalData.gulfstreamcl.AddDevice("0x1001", "000D6F00004A5301", 42, False, "2.4", True)
                GlobalData.gulfstreamcl.DeviceList(0).CreateEvents()
                GlobalSubs.ShowDevice(0)
                Dim editor As RemoraFrm = GlobalData.remoraForm
                ' The editor reads the bridge's clock, which the test takes its date from.
                Assert.True(window.WaitFor(Function() editor.clockLbl.Text.Contains(vbCrLf), 5000), "the bridge's clock was not read")

                ' Event 1 becomes "Porch": All On (scene 1) at 7:30 PM every day of every month.
                editor.eventsLB.SelectedIndex = 0
                window.Dialog(Sub() window.ClickTool(editor, "Edit Event"),
                    Sub()
                        Dim form As EventFrm = window.Shown(Of EventFrm)()
                        form.Invoke(New MethodInvoker(
                            Sub()
                                form.NameTB.Text = "Porch"
                                form.activeCB.Checked = True
                                form.sceneBox.SelectedIndex = 0
                                form.HourBox.SelectedIndex = 7
                                form.Minutebox.SelectedIndex = 30
                                form.pmRB.Checked = True
                                For Each box As CheckBox In form.DaysGB.Controls.OfType(Of CheckBox)()
                                    box.Checked = True
                                Next
                                form.submitBtn.PerformClick()
                            End Sub))
                    End Sub)
                ' Name, flags 5 (clock time, scene on), no date, months and days masks, 30 min 19 h, scene 1, event 1.
                Assert.True(window.Logged(gateway, "<< sendUnicast 0x1001 1 1 0x0106 {506F7263682020202020" & "0005" & "0000" & "0FFF" & "007F" & "3019" & "0001" & "0001} 24"), gateway.ReadLog())
                ' Each day of the year shows it at 19:30 in the calendar and in the list of the day picked (today).
                Dim appointments As IEnumerable(Of Infragistics.Win.UltraWinSchedule.Appointment) = editor.UltraCalendarInfo1.Appointments.Cast(Of Infragistics.Win.UltraWinSchedule.Appointment)()
                Assert.Equal(New Date(Date.Today.Year, 12, 31).DayOfYear, appointments.Count(Function(shown) shown.Subject = "Porch" And shown.StartDateTime.ToString("HH:mm") = "19:30"))
                Assert.Equal({"Porch (active)"}, editor.eventsLB.Items.Cast(Of Object)().Select(Function(line) line.ToString()).Where(Function(line) line.EndsWith("(active)")).ToArray())
                Assert.Equal({"19:30 Porch"}, editor.dayLB.Items.Cast(Of Object)().Select(Function(line) line.ToString()).ToArray())

                ' The test sets the bridge's clock to five seconds before the event; Finished sets it back.
                editor.eventsLB.SelectedIndex = 0
                window.Dialog(Sub() window.ClickTool(editor, "Test Event"),
                    Sub()
                        Dim form As TestEventFrm = window.Shown(Of TestEventFrm)()
                        form.Invoke(New MethodInvoker(AddressOf form.finishedbtn.PerformClick))
                    End Sub)
                Assert.True(window.Logged(gateway, "clock set to"), gateway.ReadLog())
                Assert.EndsWith(" 19:29:55", gateway.LogLines("clock set to")(0))
                ' An event of no month has no date to test on: the form says so in place of the test's status.
                GlobalData.gulfstreamcl.DeviceList(0).eventlist(0).Months = New String("0"c, 12)
                window.Dialog(Sub() window.ClickTool(editor, "Test Event"),
                    Sub()
                        Dim box As Form = window.Shown(Of Form)()
                        box.Invoke(New MethodInvoker(Sub() box.DialogResult = DialogResult.OK))
                        Dim form As TestEventFrm = window.Shown(Of TestEventFrm)()
                        Assert.StartsWith("The event could not be tested", MainWindowTests.Window.OnItsThread(form, Function() form.lblStatus.Text))
                        form.Invoke(New MethodInvoker(AddressOf form.Close))
                    End Sub)

                ' Summer time from the second Sunday of March to the first Sunday of November.
                window.Dialog(Sub() window.ClickTool(editor, "Third Party Settings"),
                    Sub()
                        Dim form As ThirdPartySettingsFrm = window.Shown(Of ThirdPartySettingsFrm)()
                        form.Invoke(New MethodInvoker(
                            Sub()
                                form.beginSundayCombo.SelectedIndex = 1
                                form.beginMonthCombo.SelectedIndex = 2
                                form.endSundayCombo.SelectedIndex = 0
                                form.endMonthCombo.SelectedIndex = 10
                            End Sub))
                        form.BeginInvoke(New MethodInvoker(AddressOf form.Button1.PerformClick))
                        ' The test added the bridge without reading its location: "Sunrise and sunset could not be calculated".
                        Dim box As Form = window.Shown(Of Form)()
                        box.Invoke(New MethodInvoker(Sub() box.DialogResult = DialogResult.OK))
                    End Sub)
                Assert.True(window.Logged(gateway, "<< sendUnicast 0x1001 1 1 0x0111 {0203010B} 4"), gateway.ReadLog())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SunrisesAndSunsetsOfABridgeEastOfUtcGoOutWithinTheDay()
        ' Sydney (GMT+10), where the sun rises before midnight UTC.
        Using gateway As New ConnectionTests.StandIn("--devices rs232 --joined --location S03352,E15112,66")
            Using window As New MainWindowTests.Window(gateway.Port)
                Assert.True(window.WaitFor(Function() GlobalData.gulfstreamcl.netSettObj.JoinedNetwork, 5000), "not on the gateway's network")
                GlobalData.gulfstreamcl.AddDevice("0x1001", "000D6F00004A5301", 42, False, "2.4", True)
                ' The bridge's settings, with its location, as a report-in reads them.
                GlobalData.gulfstreamcl.GetDevice(0, 6)
                Assert.True(window.WaitFor(Function() GlobalData.gulfstreamcl.DeviceList(0).location.AstroCalculated, 5000), "no sunrise table")
                GlobalSubs.ShowDevice(0)
                window.Dialog(Sub() window.ClickTool(GlobalData.remoraForm, "Third Party Settings"),
                    Sub()
                        Dim form As ThirdPartySettingsFrm = window.Shown(Of ThirdPartySettingsFrm)()
                        form.Invoke(New MethodInvoker(AddressOf form.Button1.PerformClick))
                    End Sub)
                Assert.True(window.Logged(gateway, "<< s 0x1001 1 1 0x0103 {"), gateway.ReadLog())
                ' Twelve sunrises, then twelve sunsets, each as HHMM.
                Dim times As String = gateway.LogLine("<< s 0x1001 1 1 0x0103 {").Split("{"c)(1)
                For month As Integer = 0 To 23
                    Assert.InRange(CInt(times.Substring(month * 4, 2)), 0, 23)
                Next
            End Using
        End Using
    End Sub

End Class
