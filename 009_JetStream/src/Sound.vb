Imports System.Media

''' <summary>
''' Plays the program's sounds: a wave file embedded in the program, found by its file name, or
''' one of the system sounds. Where no sound can be played nothing happens.
''' </summary>
Public Module Sound

    Public Sub PlayWaveResource(ByVal name As String)
        Try
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            For Each resname As String In asm.GetManifestResourceNames()
                If resname.EndsWith(name, StringComparison.OrdinalIgnoreCase) Then
                    Dim player As New SoundPlayer(asm.GetManifestResourceStream(resname))
                    player.Play()
                    Exit For
                End If
            Next
        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting to play " & name & ": " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' name is a Windows sound event name such as "SystemAsterisk", "SystemExclamation",
    ''' "SystemHand" or "SystemQuestion"; any other name gives the default beep.
    ''' </summary>
    Public Sub PlayWaveSystem(ByVal name As String)
        Try
            Dim lower As String = name.ToLower
            If lower.Contains("asterisk") Then
                SystemSounds.Asterisk.Play()
            ElseIf lower.Contains("excla") Then
                SystemSounds.Exclamation.Play()
            ElseIf lower.Contains("hand") Then
                SystemSounds.Hand.Play()
            ElseIf lower.Contains("question") Then
                SystemSounds.Question.Play()
            Else
                SystemSounds.Beep.Play()
            End If
        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting to play " & name & ": " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

End Module
