''' <summary>
''' Names the network that the channel scan chose a channel and PAN ID for, and forms it. The
''' name is the extended PAN ID: eight characters, space-padded, sent as hex, as JoinNetwork does.
''' </summary>
Public Class NetworkNameFrm

    Public channel As Integer
    Public hexchannel As String
    ' The network settings as they were before the scan filled in the new network's.
    Public found As JetStream_Lib.NetworkSettings

    Private Sub NetworkNameFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        channelLbl.Text = "Channel " & channel.ToString & " (" & hexchannel & "), PAN ID " & gulfstreamcl.netSettObj.PANID
    End Sub

    Private Sub createBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles createBtn.Click
        Dim name As String = nameTB.Text
        If name.Trim = "" Then
            MsgBox("Please enter a name for the network")
            Exit Sub
        End If
        While name.Length < 8
            name = name & " "
        End While
        gulfstreamcl.netSettObj.extPANID = name
        gulfstreamcl.CreateNetwork(gulfstreamcl.netSettObj.PANID, StrToHex(name), gulfstreamcl.netSettObj.RadioPower, hexchannel)
        Me.Close()
    End Sub

    ''' <summary>Without a name no network is formed, so the settings go back to what they were.</summary>
    Private Sub cancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBtn.Click
        gulfstreamcl.netSettObj = found
        Me.Close()
    End Sub
End Class
