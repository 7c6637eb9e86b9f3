''' <summary>
''' Settings of a wireless sensor that reported itself (cluster 523). A sensor only listens right
''' after it reports, so the settings made here are sent (cluster 524) by the parser through
''' SendDevice when the sensor reports again while the form is open. Each change is written to
''' dev at once, so SendDevice touches no control from the parser's thread.
''' </summary>
Public Class SensorFrm

    Public dev As JetStream_Lib.Sensor

    Public Sub SendDevice()
        gulfstreamcl.SendSensor(dev, 524)
    End Sub

    Private Sub SensorFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        typeTB.Text = dev.Type.ToString
        nameTB.Text = dev.Name
        contactNUD.Value = Math.Max(contactNUD.Minimum, Math.Min(contactNUD.Maximum, dev.ContactType))
        masterNUD.Value = Math.Max(masterNUD.Minimum, Math.Min(masterNUD.Maximum, dev.MasterID))
        timeoutNUD.Value = Math.Max(timeoutNUD.Minimum, Math.Min(timeoutNUD.Maximum, dev.InputID))
    End Sub

    Private Sub contactNUD_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles contactNUD.ValueChanged
        dev.ContactType = CInt(contactNUD.Value)
    End Sub

    Private Sub masterNUD_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles masterNUD.ValueChanged
        dev.MasterID = CInt(masterNUD.Value)
    End Sub

    ''' <summary>The timeout goes out in 4-minute steps (SendSensor sends InputID * 240 seconds).</summary>
    Private Sub timeoutNUD_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timeoutNUD.ValueChanged
        dev.InputID = CInt(timeoutNUD.Value)
    End Sub

    Private Sub closeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeBtn.Click
        Me.Close()
    End Sub
End Class
