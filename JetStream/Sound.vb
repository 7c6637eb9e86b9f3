Imports System.Media

''' <summary>
''' Plays the program's sounds: a wave file embedded in the program, found by its file name, or
''' the system's exclamation sound. Where no sound can be played nothing happens.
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

    ''' <summary>The exclamation sound, the one its caller (AboutFrm) asks for by name.</summary>
    Public Sub PlayWaveSystem(ByVal name As String)
        Try
            SystemSounds.Exclamation.Play()
        Catch ex As Exception
            If DebugMode Then MsgBox("An error occurred while attempting to play " & name & ": " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

End Module
