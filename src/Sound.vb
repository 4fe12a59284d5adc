''' <summary>
''' Plays a .wav file, as notificar does when a conversion ends.
''' </summary>
Public Class Sound

    Public Shared Sub PlayWaveFile(ByVal ficheiro As String)
        Dim som As New System.Media.SoundPlayer(ficheiro)
        som.Play()
    End Sub

End Class
