''' <summary>Iniciar: the conversion from the film in the list to the DVD and its image.</summary>
Public Class ConversaoTests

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
            Console.WriteLine(relatorio)
            Console.WriteLine("AVIFILES=" & CType(Campo(f, "AviFiles"), String(,))(0, 0) & " caixas=" & String.Join("/", Caixas))
            Console.WriteLine(String.Join(vbLf, IO.Directory.GetFileSystemEntries(trabalho)))
            Assert.True(IO.File.Exists(IO.Path.Combine(trabalho, "DVDImage.iso")), relatorio)
        Finally
            f.Close()
        End Try
    End Sub

End Class
