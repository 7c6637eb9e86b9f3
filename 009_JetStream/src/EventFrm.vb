Partial Public Class EventFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents activeCB As System.Windows.Forms.CheckBox
    Friend WithEvents pmRB As System.Windows.Forms.RadioButton
    Friend WithEvents amRB As System.Windows.Forms.RadioButton
    Friend WithEvents SunsetRB As System.Windows.Forms.RadioButton
    Friend WithEvents sunriseRB As System.Windows.Forms.RadioButton
    Friend WithEvents afterRB As System.Windows.Forms.RadioButton
    Friend WithEvents beforeRB As System.Windows.Forms.RadioButton
    Friend WithEvents astroCB As System.Windows.Forms.CheckBox
    Friend WithEvents DecemberCB As System.Windows.Forms.CheckBox
    Friend WithEvents NovemberCB As System.Windows.Forms.CheckBox
    Friend WithEvents OctoberCB As System.Windows.Forms.CheckBox
    Friend WithEvents SeptemberCB As System.Windows.Forms.CheckBox
    Friend WithEvents AugustCB As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAll2CB As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAllCB As System.Windows.Forms.CheckBox
    Friend WithEvents actDayCB As System.Windows.Forms.CheckBox
    Friend WithEvents actNightCB As System.Windows.Forms.CheckBox

#Region "Public Procedures"


    ''' <summary>
    ''' Each KeyUp handler stores the string "TRUE" in its own control's Tag to mark that control as
    ''' changed from the keyboard. Any key released while the control has focus sets the mark,
    ''' whatever e.KeyCode is. Nothing in this class clears it.
    ''' </summary>
    Private Sub AugustCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        AugustCB.Tag = "TRUE"
    End Sub
    Private Sub SeptemberCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        SeptemberCB.Tag = "TRUE"
    End Sub
    Private Sub OctoberCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        OctoberCB.Tag = "TRUE"
    End Sub
    Private Sub NovemberCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        NovemberCB.Tag = "TRUE"
    End Sub
    Private Sub DecemberCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        DecemberCB.Tag = "TRUE"
    End Sub
    Private Sub activeCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        activeCB.Tag = "TRUE"
    End Sub
    Private Sub astroCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        astroCB.Tag = "TRUE"
    End Sub
    Private Sub CheckAllCB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        CheckAllCB.Tag = "TRUE"
    End Sub
    Private Sub CheckAll2CB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        CheckAll2CB.Tag = "TRUE"
    End Sub
    Private Sub amRB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        amRB.Tag = "TRUE"
    End Sub
    Private Sub pmRB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        pmRB.Tag = "TRUE"
    End Sub
    Private Sub beforeRB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        beforeRB.Tag = "TRUE"
    End Sub
    Private Sub afterRB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        afterRB.Tag = "TRUE"
    End Sub
    Private Sub sunriseRB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        sunriseRB.Tag = "TRUE"
    End Sub
    Private Sub SunsetRB_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        SunsetRB.Tag = "TRUE"
    End Sub
    ''' <summary>
    ''' Checking night clears day. That raises actDayCB_CheckedChanged, which does nothing because
    ''' day is now unchecked, so the pair cannot loop. Both may still be unchecked at once.
    ''' </summary>
    Private Sub actNightCB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If actNightCB.Checked Then
            actDayCB.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' This mirrors the night handler, so after either box changes, at most one of day and night is
    ''' checked.
    ''' </summary>
    Private Sub actDayCB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If actDayCB.Checked Then
            actNightCB.Checked = False
        End If
    End Sub
    Private Sub OnRB_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

#End Region

End Class
