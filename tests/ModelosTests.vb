''' <summary>The templates the jobs fill are accepted by the programs they are written for.</summary>
Public Class ModelosTests
    Inherits Teste

    <Fact>
    Public Sub DVDAuthorXMLPreenchidoComoORecuperaAuthorEAceitePeloDvdauthor()
        Dim trabalho As String = PastaNova() & "\"
        Dim f As AVI2ISO.Form1 = NovoForm1()
        Try
            Dim mpeg As String = Video("multiplex.mpg", "-target pal-dvd", 2)
            IO.File.Copy(mpeg, trabalho & "multiplex.mpg")
            f.WorkingPath = trabalho
            f.regiaoOutput.SelectedIndex = 0
            Chamar(f, "recuperaAuthor")

            Dim p As Process = Process.Start(New ProcessStartInfo(Pasta & "/dvdauthor/dvdauthor", "-x """ & trabalho & "DVDAuthor.xml""") With {.UseShellExecute = False})
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
            Assert.True(IO.File.Exists(trabalho & "author2/VIDEO_TS/VTS_01_1.VOB"))
        Finally
            f.Close()
        End Try
    End Sub

End Class
