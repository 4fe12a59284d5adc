''' <summary>Iniciar: the conversion from the film in the list to the DVD and its image.</summary>
Public Class ConversaoTests
    Inherits Teste

    <Fact>
    Public Sub UmAviPassaAIsoPeloEncoderPorOmissao()
        Dim filme As String = Video("filme.avi", "-c:v mpeg4 -c:a libmp3lame -ar 48000 -ac 2")
        Dim trabalho As String = PastaNova()
        Dim f As AVI2ISO.Form1 = NovoForm1()
        Try
            f.AdicionarFilme(filme)
            Processar(500)
            f.TextBox1.Text = trabalho
            f.Button5.PerformClick()
            Assert.True(Esperar(Function() f.Thread1 IsNot Nothing AndAlso Not f.Thread1.IsAlive, 300))
            Dim relatorio As String = String.Join(vbLf, f.statusLista.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.DoesNotContain("ERRO", relatorio)
            ' The image holds the DVD-Video that dvdauthor made from the encoded streams.
            Assert.Contains("VTS_01_1.VOB", ListaIso(IO.Path.Combine(trabalho, "DVDImage.iso")))
            ' "Manter temporários" is not ticked: of the working folder's files only the image stays.
            Assert.Equal({"DVDImage.iso"}, IO.Directory.GetFiles(trabalho).Select(Function(n) IO.Path.GetFileName(n)))
            ' The form is given back.
            Assert.True(f.Button5.Enabled)
        Finally
            f.Close()
        End Try
    End Sub

End Class
