' Stand-in for DexterLib.MediaDet, DirectShow's media detector: the length of a file's stream,
' in seconds, read by Debian's ffprobe.
Namespace DexterLib

    Public Class MediaDet
        Public Property Filename As String = ""
        Public Property CurrentStream As Integer

        Public ReadOnly Property StreamLength As Double
            Get
                Dim info As New System.Diagnostics.ProcessStartInfo("ffprobe", "-v error -show_entries format=duration -of default=nw=1:nk=1 """ & Filename.Replace("\", "/") & """")
                info.UseShellExecute = False
                info.RedirectStandardOutput = True
                info.CreateNoWindow = True
                Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start(info)
                    Dim saida As String = p.StandardOutput.ReadToEnd().Trim()
                    p.WaitForExit()
                    Dim segundos As Double
                    If Double.TryParse(saida, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, segundos) Then Return segundos
                End Using
                Throw New System.IO.IOException("no duration for " & Filename)
            End Get
        End Property
    End Class

End Namespace
