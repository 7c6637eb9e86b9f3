''' <summary>
''' The log (View › Log): every chunk the gateway sends is listed as it arrives, keep-alives only
''' while "Show keep-alive" is ticked. Characters that can't be shown are written as {nnn}, the
''' escape form NonPrintWrite reads.
''' </summary>
Public Class LogFrm

    Private Delegate Sub ListBoxUpdate(ByVal text As String)

    ''' <summary>Adds one received chunk; safe to call from the serial thread.</summary>
    Public Sub UpdateListBox(ByVal text As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New ListBoxUpdate(AddressOf UpdateListBox), text)
        Else
            Dim line As String = ""
            For Each c As Char In text
                If AscW(c) < 32 Or AscW(c) > 126 Then
                    line &= "{" & AscW(c).ToString & "}"
                Else
                    line &= c
                End If
            Next
            LogListBox.Items.Add(DateTime.Now.ToString("HH:mm:ss.fff") & "  " & line)
            LogListBox.TopIndex = LogListBox.Items.Count - 1
        End If
    End Sub

    Private Sub LogFrm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        keepaliveCB.Checked = printkeepalive
    End Sub

    Private Sub LogFrm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The parser writes to LogForm while it is set, so a closed log is let go.
        If LogForm Is Me Then LogForm = Nothing
    End Sub

    Private Sub keepaliveCB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles keepaliveCB.CheckedChanged
        printkeepalive = keepaliveCB.Checked
    End Sub

    Private Sub clearBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearBtn.Click
        LogListBox.Items.Clear()
    End Sub

    Private Sub closeBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeBtn.Click
        Me.Close()
    End Sub
End Class
