''' <summary>
''' Tells which device button was pressed after Button Capture (the parser fills devid, buttonid
''' and Label1 from the cluster 39 report). Show Button opens that device's editor at that button.
''' The form runs on the parser's message thread, so the editor is opened on the main form's.
''' </summary>
Public Class ButtonCaptureFrm

    Public devid As Integer
    Public buttonid As Integer

    Private Delegate Sub ShowButtonDelegate()

    Private Sub showBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showBtn.Click
        mainForm.Invoke(New ShowButtonDelegate(AddressOf ShowButton))
        Me.Close()
    End Sub

    Private Sub ShowButton()
        CurrentDevice = devid
        pnlView = "DEVICE" & AddZeroes(devid, 3)
        ShowDevice(devid, buttonid)
    End Sub

    Private Sub closeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeBtn.Click
        Me.Close()
    End Sub
End Class
