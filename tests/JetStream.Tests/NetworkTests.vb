Imports System.Linq
Imports System.Windows.Forms
Imports JetStream

''' <summary>
''' Network Configuration (AvailableNetworks) on a gateway that is on no network: the scan, a new
''' network named in NetworkNameFrm, leaving it; against the gateway stand-in.
''' </summary>
Public Class NetworkTests

    <Fact>
    Public Sub ScanListsTheNetworksHeardANewNetworkIsFormedWithTheNameGivenAndLeft()
        Using gateway As New ConnectionTests.StandIn("--no-network")
            Using window As New MainWindowTests.Window(gateway.Port)
                Assert.True(window.WaitFor(Function() GlobalData.gulfstreamcl.Connected, 5000), "not connected")
                window.Form.NetworkConfigurationToolStripMenuItem1.PerformClick()
                Dim networks As AvailableNetworks = GlobalData.AvailableNetworksFrm

                ' The two networks the gateway hears: one takes joins (green), one does not (red).
                Task(networks, "Refresh network list").PerformClick()
                Dim rows As ListView.ListViewItemCollection = CType(networks.UltraListView1.Controls(0), ListView).Items
                Assert.True(window.WaitFor(Function() rows.Count = 2, 15000), "no networks listed")
                Assert.Equal({"Connect: Channel 15: network ID 0x2B3C Extended ID JETSTRM2 Green", "Channel 20: network ID 0x3C4D Extended ID NEIGHBOR - joins not allowed Red"},
                             rows.Cast(Of ListViewItem)().Select(Function(row) row.Text & " " & row.ForeColor.Name).ToArray())

                ' Cancel in the naming dialog leaves no PAN ID behind, so the list can be scanned again.
                window.Dialog(Sub() Task(networks, "Set up a new network").PerformClick(),
                    Sub()
                        Dim naming As NetworkNameFrm = window.Shown(Of NetworkNameFrm)()
                        naming.Invoke(New MethodInvoker(AddressOf naming.cancelBtn.PerformClick))
                    End Sub)
                Assert.Equal("", GlobalData.gulfstreamcl.netSettObj.PANID)

                ' Create without a name is refused with a message; then the network is named HOME.
                window.Dialog(Sub() Task(networks, "Set up a new network").PerformClick(),
                    Sub()
                        Dim naming As NetworkNameFrm = window.Shown(Of NetworkNameFrm)()
                        naming.BeginInvoke(New MethodInvoker(AddressOf naming.createBtn.PerformClick))
                        Dim box As Form = window.Shown(Of Form)()
                        box.Invoke(New MethodInvoker(Sub() box.DialogResult = DialogResult.OK))
                        naming.Invoke(New MethodInvoker(
                            Sub()
                                naming.nameTB.Text = "HOME"
                                naming.createBtn.PerformClick()
                            End Sub))
                    End Sub)
                ' Channel 16, the quietest, a new PAN ID, the name space-padded to eight, in hex.
                Assert.True(window.Logged(gateway, "now on channel 16"), gateway.ReadLog())
                Dim formed As List(Of String) = gateway.LogLines("<< formNetwork")
                Assert.Single(formed)
                Assert.Matches("<< formNetwork 0x10 0x[0-9A-F]{4} ""484F4D4520202020"" 3\\r$", formed(0))

                window.Dialog(Sub() Task(networks, "Leave Network").PerformClick(),
                    Sub()
                        Dim box As Form = window.Shown(Of Form)()
                        box.Invoke(New MethodInvoker(Sub() box.DialogResult = DialogResult.Yes))
                        Report(window, "Successfully left network")
                    End Sub)
                Assert.True(window.Logged(gateway, "<< leave\r"), gateway.ReadLog())
                networks.UltraButton2.PerformClick()
            End Using
        End Using
    End Sub

    ''' <summary>Closes the parser's report of the gateway's answer (DialogFrm, on a thread of its own) once it says text.</summary>
    Private Shared Sub Report(ByVal window As MainWindowTests.Window, ByVal text As String)
        Dim report As DialogFrm = window.Shown(Of DialogFrm)()
        Assert.Contains(text, report.Label1.Text)
        report.Invoke(New MethodInvoker(AddressOf report.Close))
    End Sub

    ''' <summary>The button of the explorer bar's task named text.</summary>
    Private Shared Function Task(ByVal networks As AvailableNetworks, ByVal text As String) As Button
        Return Descendants(networks.expBar).OfType(Of Button)().First(Function(button) button.Text = text)
    End Function

    Friend Shared Iterator Function Descendants(ByVal parent As Control) As IEnumerable(Of Control)
        For Each child As Control In parent.Controls
            Yield child
            For Each grandchild As Control In Descendants(child)
                Yield grandchild
            Next
        Next
    End Function

End Class
