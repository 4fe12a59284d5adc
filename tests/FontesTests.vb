''' <summary>Adicionar/Remover: the films and subtitles that go into the DVD, with their media info.</summary>
Public Class FontesTests
    Inherits Teste

    Private Const Avi As String = "-c:v mpeg4 -c:a libmp3lame -ar 48000 -ac 2"
    Private Const Mkv As String = "-c:v libx264 -c:a ac3 -ar 48000 -ac 2"

    Private Function Textos(ByVal nos As TreeNodeCollection) As String
        Return String.Join(vbLf, nos.Cast(Of TreeNode).Select(Function(n) n.Text & vbLf & Textos(n.Nodes)))
    End Function

    <Fact>
    Public Sub UmFilmeNaLinhaDeComandosEntraNaListaNaArvoreENoBitrate()
        For Each filme As String In {Video("filme.avi", Avi), Video("filme.mkv", Mkv)}
            Dim legenda As String = IO.Path.ChangeExtension(filme, ".srt")
            IO.File.WriteAllText(legenda, "1" & vbCrLf & "00:00:01,000 --> 00:00:02,000" & vbCrLf & "Olá" & vbCrLf)
            Dim f As AVI2ISO.Form1 = NovoForm1(filme)
            Try
                Assert.Equal(filme, f.ListBox1.Items(0))
                ' The subtitle of the same name beside the film comes in with it.
                Assert.Equal(legenda, f.ListBox2.Items(0))
                Dim arvore As String = Textos(f.TreeView1.Nodes)
                Assert.Equal(1, f.TreeView1.Nodes.Count)
                Assert.Equal(2, f.TreeView1.Nodes(0).Nodes.Count)
                Assert.Contains("25 FPS", arvore)
                Assert.Contains("320x240", arvore)
                Assert.Contains("48000 Hz", arvore)
                Assert.True(Val(f.txtBitrate.Text) > 0, arvore)
                Assert.True(Val(f.qfactor_recomendado.Text) > 0)
                Assert.Equal(3.0, CType(Campo(f, "duracoes"), Double())(0), 0)
            Finally
                f.Close()
            End Try
        Next
    End Sub

    <Fact>
    Public Sub UmSegundoFilmeDeOutraCadenciaEhRecusado()
        For Each opcoes As String In {Avi, Mkv}
            Dim extensao As String = If(opcoes = Avi, ".avi", ".mkv")
            Dim f As AVI2ISO.Form1 = NovoForm1(Video("a" & extensao, opcoes, 3, "25"))
            Try
                f.AdicionarFilme(Video("b" & extensao, opcoes, 3, "30"))
                Processar()
                Assert.Equal(1, f.ListBox1.Items.Count)
                Assert.Equal(1, f.TreeView1.Nodes.Count)
                Assert.Contains(Caixas, Function(c) c.Contains("JOIN JOBS"))
            Finally
                f.Close()
            End Try
        Next
    End Sub

    <Fact>
    Public Sub RemoverOUltimoFilmeLimpaOFormulario()
        Dim f As AVI2ISO.Form1 = NovoForm1(Video("a.avi", Avi, 3, "25"))
        Try
            ' With no film selected, none is removed.
            f.TreeView1.SelectedNode = Nothing
            f.Button21.PerformClick()
            Assert.Equal(1, f.ListBox1.Items.Count)
            f.TreeView1.SelectedNode = f.TreeView1.Nodes(0)
            f.Button21.PerformClick()
            Processar()
            Assert.Equal(0, f.ListBox1.Items.Count)
            Assert.Equal(0, f.TreeView1.Nodes.Count)
            Assert.Equal("", f.txtBitrate.Text)
            Assert.False(f.GroupBox2.Enabled)
            Assert.False(f.TabCodificacao1.Enabled)
            Assert.False(f.info_imdb.Enabled)
            ' The first film's rate is forgotten: one of another rate may now come in.
            f.AdicionarFilme(Video("b.avi", Avi, 3, "30"))
            Assert.Equal(1, f.ListBox1.Items.Count)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub UmaLegendaEntraNaListaESaiComRemover()
        Dim legenda As String = IO.Path.Combine(PastaNova(), "filme.srt")
        IO.File.WriteAllText(legenda, "1" & vbCrLf & "00:00:01,000 --> 00:00:02,000" & vbCrLf & "Olá" & vbCrLf)
        Dim f As AVI2ISO.Form1 = NovoForm1(Video("a.avi", Avi))
        Try
            Chamar(f, "adicionarLegenda", legenda)
            Assert.Equal(legenda, f.ListBox2.Items(0))
            Assert.Contains("SRT", Textos(f.TreeView2.Nodes))
            Assert.True(f.TabLegendas.Enabled)
            f.TreeView2.SelectedNode = f.TreeView2.Nodes(0)
            f.Button4.PerformClick()
            Assert.Equal(0, f.ListBox2.Items.Count)
            Assert.Equal(0, f.TreeView2.Nodes.Count)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub UmaLegendaQueNaoEhSrtNemSubEhRecusada()
        Dim pasta As String = PastaNova()
        Dim f As AVI2ISO.Form1 = NovoForm1(Video("a.avi", Avi))
        Try
            For Each nome As String In {"ma.srt", "ma.sub"}
                IO.File.WriteAllText(IO.Path.Combine(pasta, nome), "isto não é uma legenda" & vbCrLf)
                Caixas.Clear()
                Chamar(f, "adicionarLegenda", IO.Path.Combine(pasta, nome))
                Processar()
                Assert.Equal(0, f.ListBox2.Items.Count)
                Assert.Equal(0, f.TreeView2.Nodes.Count)
                Assert.Single(Caixas)
            Next
        Finally
            f.Close()
        End Try
    End Sub

End Class
