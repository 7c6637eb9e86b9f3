Option Strict Off

''' <summary>
''' Scene editor tile for one load of a scene. SceneNum is the SceneList index and SceneLoadID the
''' index of the load in that scene's loads list; FillScenes sets both before the tile is shown.
''' A change of level, fade or delay is stored and the load is sent (cluster 22) at once.
''' </summary>
Public Class SceneCtrl

    Public SceneNum As Integer
    Public SceneLoadID As Integer

    ''' <summary>The boxes are loaded at once, so FillScenes can select an entry before LoadRates.</summary>
    Public Sub New()
        InitializeComponent()
        LoadRates()
    End Sub

    ''' <summary>
    ''' Loads the fade and delay boxes with the fade rate table, in the order the device tiles use.
    ''' </summary>
    Public Sub LoadRates()
        Dim ctr As Integer
        FadeRateBox.Items.Clear()
        DelayRateBox.Items.Clear()
        For ctr = 0 To arrFadeRateTable.Length - 1
            FadeRateBox.Items.Add(arrFadeRateTable(ctr))
            DelayRateBox.Items.Add(arrFadeRateTable(ctr))
        Next
    End Sub

    Private Sub SendLoad()
        If gulfstreamcl.Connected Then gulfstreamcl.SendScene(SceneLoadID, SceneNum, 22)
    End Sub

    Private Sub ShowLevel(ByVal level As Integer)
        presetLbl.Text = level & "%"
        presetLbl.BackColor = Color.FromArgb(CInt(level * 2.55), CInt(level * 2.55), 0)
        presetLbl.ForeColor = Color.FromArgb(CInt(255 - level * 2.55), 0, CInt(255 - level * 2.55))
    End Sub

    ''' <summary>A switched load's bar runs from 0 to 1, which stands for 0% and 100%.</summary>
    Private Function BarLevel() As Integer
        If presetBar.Maximum = 1 Then Return presetBar.Value * 100
        Return presetBar.Value
    End Function

    Private Sub presetBar_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles presetBar.Scroll
        ShowLevel(BarLevel())
    End Sub

    ''' <summary>
    ''' The level is stored and sent when the bar is let go; scenes that share this load may now
    ''' light other buttons, so the LED masks are brought up to date.
    ''' </summary>
    Private Sub presetBar_Release(ByVal sender As Object, ByVal e As System.EventArgs) Handles presetBar.MouseUp, presetBar.KeyUp
        Try
            ShowLevel(BarLevel())
            If gulfstreamcl.SceneList(SceneNum).loads(SceneLoadID).Level = BarLevel() Then Exit Sub
            gulfstreamcl.SceneList(SceneNum).loads(SceneLoadID).Level = BarLevel()
            SendLoad()
            UpdateSceneMask(SceneNum)
        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting to set the scene level: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub RateBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FadeRateBox.MouseDown, DelayRateBox.MouseDown
        sender.Tag = "TRUE"
    End Sub

    Private Sub RateBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FadeRateBox.KeyUp, DelayRateBox.KeyUp
        sender.Tag = "TRUE"
    End Sub

    Private Sub FadeRateBox_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FadeRateBox.ValueChanged
        If FadeRateBox.SelectedIndex >= 0 And FadeRateBox.Tag = "TRUE" Then
            FadeRateBox.Tag = "FALSE"
            gulfstreamcl.SceneList(SceneNum).loads(SceneLoadID).FadeRate = FadeRateBox.SelectedItem.ToString
            SendLoad()
        End If
    End Sub

    Private Sub DelayRateBox_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DelayRateBox.ValueChanged
        If DelayRateBox.SelectedIndex >= 0 And DelayRateBox.Tag = "TRUE" Then
            DelayRateBox.Tag = "FALSE"
            gulfstreamcl.SceneList(SceneNum).loads(SceneLoadID).Delay = DelayRateBox.SelectedItem.ToString
            SendLoad()
        End If
    End Sub

End Class
