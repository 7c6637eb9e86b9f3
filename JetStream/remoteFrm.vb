''' <summary>
''' Settings of a remote control that reported itself (cluster 517): its name and the scene each
''' of its three buttons recalls. A remote only listens right after it reports, so the parser
''' sends the settings (cluster 516) through SendDevice when the remote reports again while the
''' form is open. Each change is written to dev at once, so SendDevice touches no control from the
''' parser's thread.
''' </summary>
Public Class remoteFrm

    Public dev As JetStream_Lib.Device

    Public Sub SendDevice()
        gulfstreamcl.SendRemoteControl(dev, 516)
    End Sub

    Private Sub remoteFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim boxes() As ComboBox = {button1CB, button2CB, button3CB}
        nameTB.Text = dev.Name
        For b As Integer = 0 To 2
            boxes(b).Items.Add("None")
            boxes(b).SelectedIndex = 0
            For i As Integer = 0 To gulfstreamcl.SceneList.Count - 1
                boxes(b).Items.Add(gulfstreamcl.SceneList(i).Name)
                If IsNumeric(dev.buttonList(b).tap.RemoteID) AndAlso CInt(dev.buttonList(b).tap.RemoteID) = gulfstreamcl.SceneList(i).ID Then
                    boxes(b).SelectedIndex = i + 1
                End If
            Next
            boxes(b).Tag = b
        Next
    End Sub

    Private Sub nameTB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nameTB.TextChanged
        dev.Name = nameTB.Text
    End Sub

    ''' <summary>A button's RemoteID is the ID of the scene it recalls, 0 for none.</summary>
    Private Sub buttonCB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles button1CB.SelectedIndexChanged, button2CB.SelectedIndexChanged, button3CB.SelectedIndexChanged
        Dim box As ComboBox = CType(sender, ComboBox)
        If box.Tag Is Nothing Then Exit Sub
        If box.SelectedIndex > 0 Then
            dev.buttonList(CInt(box.Tag)).tap.RemoteID = gulfstreamcl.SceneList(box.SelectedIndex - 1).ID
        Else
            dev.buttonList(CInt(box.Tag)).tap.RemoteID = 0
        End If
    End Sub

    Private Sub closeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeBtn.Click
        Me.Close()
    End Sub
End Class
