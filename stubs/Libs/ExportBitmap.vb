' Stand-in for ExportBitmap.AviBase: one frame of a video as a Bitmap, cut by Debian's ffmpeg.
Namespace ExportBitmap

    Public Class AviBase
        Public Shared Function GetBitmap(ByVal file As String, ByVal frame As Integer) As System.Drawing.Bitmap
            Dim png As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "avibase_" & Guid.NewGuid().ToString("N") & ".png")
            Dim info As New System.Diagnostics.ProcessStartInfo("ffmpeg", "-v error -y -i """ & file.Replace("\", "/") & """ -vf ""select=eq(n\," & Math.Max(frame - 1, 0) & ")"" -frames:v 1 """ & png & """")
            info.UseShellExecute = False
            info.CreateNoWindow = True
            Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start(info)
                p.WaitForExit()
            End Using
            Using imagem As New System.Drawing.Bitmap(png)
                Dim copia As New System.Drawing.Bitmap(imagem)
                System.IO.File.Delete(png)
                Return copia
            End Using
        End Function
    End Class

End Namespace
