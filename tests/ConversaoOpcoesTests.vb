''' <summary>
''' Iniciar with the conversion's options: joined AVIs, other sources, subtitles, chapters, menus,
''' authoring and its recovery, burn, cancel, and the refusal of a start with no video.
''' </summary>
Public Class ConversaoOpcoesTests
    Inherits Teste

    Private Const AVI As String = "-c:v mpeg4 -c:a libmp3lame -ar 48000 -ac 2"

    ' Form1 with the options an earlier test may have left in prefs.tpl set back: QuENC, chapters every
    ' N minutes, one thread, an ISO, no burn; the temporaries kept.
    Private Function Abrir() As AVI2ISO.Form1
        Dim f As AVI2ISO.Form1 = NovoForm1()
        f.Encoder.SelectedIndex = 2
        f.incluirUserCaps.Checked = True
        f.dualcore.Checked = False
        f.fazerISO.Checked = True
        f.burn.Checked = False
        f.temporarios.Checked = True
        Return f
    End Function

    ' Iniciar in the working folder; the report once the conversion ends.
    Private Function Converter(ByVal f As AVI2ISO.Form1, ByVal trabalho As String) As String
        Processar(300)
        f.TextBox1.Text = trabalho
        f.Button5.PerformClick()
        Assert.True(Esperar(Function() f.Thread1 IsNot Nothing AndAlso Not f.Thread1.IsAlive, 120))
        Dim relatorio As String = String.Join(vbLf, f.statusLista.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        Console.WriteLine(relatorio)
        Return relatorio
    End Function

    ' A file of the image, as isoinfo reads it out.
    Private Function DoIso(ByVal trabalho As String, ByVal nome As String) As String
        Dim destino As String = IO.Path.Combine(PastaNova(), nome)
        Dim info As New ProcessStartInfo("sh", "-c ""isoinfo -i '" & IO.Path.Combine(trabalho, "DVDImage.iso") & "' -x '/VIDEO_TS/" & nome & ";1' > '" & destino & "'""")
        info.UseShellExecute = False
        Process.Start(info).WaitForExit()
        Return destino
    End Function

    ' Titles and the first title's chapters, from the title table of the image's VIDEO_TS.IFO.
    Private Function TitulosECapitulos(ByVal trabalho As String) As Integer()
        Dim ifo() As Byte = IO.File.ReadAllBytes(DoIso(trabalho, "VIDEO_TS.IFO"))
        Dim tabela As Integer = 2048 * (ifo(&HC6) * 256 + ifo(&HC7))
        Return {ifo(tabela) * 256 + ifo(tabela + 1), ifo(tabela + 10) * 256 + ifo(tabela + 11)}
    End Function

    ' ffprobe's answer for one file.
    Private Function Sonda(ByVal ficheiro As String, ByVal pedido As String) As String
        Return Correr("ffprobe", "-v error " & pedido & " -of default=nw=1 """ & ficheiro & """")
    End Function

    <Fact>
    Public Sub IniciarSemVideoRecusaSemComecar()
        Dim f As AVI2ISO.Form1 = Abrir()
        Try
            f.TextBox1.Text = PastaNova()
            f.Button5.PerformClick()
            Processar(300)
            Assert.Contains("Nenhum ficheiro de vídeo seleccionado", Caixas)
            Assert.Null(f.Thread1)
            Assert.True(f.Button5.Enabled)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DoisAvisUnidosDaoUmTituloComASomaEUmCapituloPorFicheiro()
        Dim trabalho As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Abrir()
        Try
            f.AdicionarFilme(Video("a.avi", AVI, 2))
            f.AdicionarFilme(Video("b.avi", AVI, 3))
            f.series.Checked = True
            Converter(f, trabalho)
            Assert.Equal({1, 2}, TitulosECapitulos(trabalho))
            Dim duracao As Double = Val(Sonda(DoIso(trabalho, "VTS_01_1.VOB"), "-show_entries format=duration").Split("="c)(1))
            Assert.InRange(duracao, 4.8, 5.4)
        Finally
            f.Close()
        End Try
    End Sub

    ' A subtitle file of one line, shown from 0.5 s to 2 s, with italic tags in both cases.
    Private Function Legenda() As String
        Dim srt As String = IO.Path.Combine(PastaNova(), "filme.srt")
        IO.File.WriteAllText(srt, "1" & vbCrLf & "00:00:00,500 --> 00:00:02,000" & vbCrLf & "Olá <i>mundo</I>" & vbCrLf & vbCrLf)
        Return srt
    End Function

    <Fact>
    Public Sub LegendasMisturadasDaoUmStreamDeSubpictureNoVob()
        Dim trabalho As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Abrir()
        Try
            f.AdicionarFilme(Video("filme.avi", AVI))
            Chamar(f, "adicionarLegenda", Legenda())
            f.legendasColadas.Checked = False
            Dim relatorio As String = Converter(f, trabalho)
            Assert.Contains("Legendas adicionadas", relatorio)
            Assert.Contains("codec_name=dvd_subtitle", Sonda(DoIso(trabalho, "VTS_01_1.VOB"), "-show_entries stream=codec_name"))
            ' The default font (Microsoft Sans Serif) has its file in the font list; "Remover itálicos" is ticked.
            Assert.DoesNotContain("Tipo de fonte inválida para legendas", Caixas)
            Assert.Contains("font=""/usr/share/fonts/opentype/urw-base35/NimbusSans-Regular.otf""", IO.File.ReadAllText(IO.Path.Combine(trabalho, "legendas.xml")))
            Assert.Contains(" mundo" & vbCrLf, IO.File.ReadAllText(IO.Path.Combine(trabalho, "legendas.srt")))
            f.fonteLegendas.SelectedIndex = f.fonteLegendas.FindStringExact("DejaVu Sans")
            Chamar(f, "muxLegendas", "outra.mpg")
            Assert.Contains("font=""/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf""", IO.File.ReadAllText(IO.Path.Combine(trabalho, "legendas.xml")))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LegendasFixasVaoNaImagemSemStreamDeSubpicture()
        Dim trabalho As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Abrir()
        Try
            f.AdicionarFilme(Video("filme.avi", AVI))
            Chamar(f, "adicionarLegenda", Legenda())
            f.legendasColadas.Checked = True
            f.fonteLegendas.SelectedIndex = f.fonteLegendas.FindStringExact("DejaVu Serif")
            f.remItalics.Checked = False
            Converter(f, trabalho)
            Assert.Contains("TextSub", IO.File.ReadAllText(IO.Path.Combine(trabalho, "script.avs")))
            Assert.DoesNotContain("Tipo de fonte inválida para legendas", Caixas)
            Assert.Contains("Style: Default,DejaVu Serif,", IO.File.ReadAllText(IO.Path.Combine(trabalho, "legendas.srt.style")))
            Assert.Contains("<i>mundo</I>", IO.File.ReadAllText(IO.Path.Combine(trabalho, "legendas.srt")))
            Dim fluxos As String = Sonda(DoIso(trabalho, "VTS_01_1.VOB"), "-show_entries stream=codec_name")
            Assert.Contains("codec_name=mpeg2video", fluxos)
            Assert.DoesNotContain("dvd_subtitle", fluxos)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MenusDoDvdComOsMenusDeBinsENoveCapitulos()
        Dim trabalho As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Abrir()
        Try
            f.AdicionarFilme(Video("filme.avi", AVI, 10))
            f.RadioButton4.Checked = True
            Dim relatorio As String = Converter(f, trabalho)
            Assert.DoesNotContain("ERRO", relatorio)
            Assert.Equal({1, 9}, TitulosECapitulos(trabalho))
            Assert.Contains("codec_name=dvd_subtitle", Sonda(DoIso(trabalho, "VTS_01_0.VOB"), "-show_entries stream=codec_name"))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AutoriaQueFalhaERecuperadaPeloMuxman()
        ' Three seconds hold three of the nine chapters the menu's buttons jump to: dvdauthor refuses.
        Dim trabalho As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Abrir()
        Try
            f.AdicionarFilme(Video("filme.avi", AVI))
            f.RadioButton4.Checked = True
            Dim relatorio As String = Converter(f, trabalho)
            Assert.Contains("(ERRO) Falhou a construção do DVD", relatorio)
            Assert.Contains("Finalizou a recuperação do DVD", relatorio)
            Assert.Equal({1, 1}, TitulosECapitulos(trabalho))
            Assert.Contains("codec_name=mpeg2video", Sonda(DoIso(trabalho, "VTS_01_1.VOB"), "-show_entries stream=codec_name"))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MkvGuardaOAudioOriginal()
        Dim trabalho As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Abrir()
        Try
            f.AdicionarFilme(Video("filme.mkv", "-c:v libx264 -c:a ac3 -b:a 384k -ar 48000 -ac 2"))
            f.keepMatroska.Checked = True
            Converter(f, trabalho)
            Dim audio As String = Sonda(DoIso(trabalho, "VTS_01_1.VOB"), "-select_streams a -show_entries stream=codec_name,bit_rate")
            Assert.Contains("codec_name=ac3", audio)
            Assert.Contains("bit_rate=384000", audio)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub MpegDoisVaiAoDvd()
        Dim trabalho As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Abrir()
        Try
            f.AdicionarFilme(Video("filme.mpg", "-c:v mpeg2video -c:a mp2 -ar 48000 -f dvd", 3, "25", "720x576"))
            Converter(f, trabalho)
            Dim fluxos As String = Sonda(DoIso(trabalho, "VTS_01_1.VOB"), "-show_entries stream=codec_name")
            Assert.Contains("codec_name=mpeg2video", fluxos)
            Assert.Contains("codec_name=ac3", fluxos)
        Finally
            f.Close()
        End Try
    End Sub

    <Theory>
    <InlineData("filme.wmv", "-c:v wmv2 -c:a wmav2 -ar 44100", "conversion.avi")>
    <InlineData("filme.flv", "-c:v flv -c:a libmp3lame -ar 44100", "conversion.avi")>
    <InlineData("filme.mpg", "-c:v mpeg1video -c:a mp2 -ar 44100 -f mpeg", "converted.avi")>
    Public Sub WmvFlvEMpegUmPassamPorUmAvi(ByVal nome As String, ByVal opcoes As String, ByVal avi As String)
        Dim trabalho As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Abrir()
        Try
            f.AdicionarFilme(Video(nome, opcoes))
            Converter(f, trabalho)
            Assert.True(IO.File.Exists(IO.Path.Combine(trabalho, avi)))
            Dim fluxos As String = Sonda(DoIso(trabalho, "VTS_01_1.VOB"), "-show_entries stream=codec_name")
            Assert.Contains("codec_name=mpeg2video", fluxos)
            Assert.Contains("codec_name=ac3", fluxos)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub GravacaoComImgBurnDeixaODvdPronto()
        Dim trabalho As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Abrir()
        Try
            f.AdicionarFilme(Video("filme.avi", AVI))
            f.burn.Checked = True
            f.useImgBurn.Checked = True
            f.useImgBurn.PerformClick()
            Dim relatorio As String = Converter(f, trabalho)
            ' The burner answers 0 only for the DVD-Video image its /SRC names.
            Assert.Contains("DVD Pronto", relatorio)
            Assert.True(f.DVDPronto)
            Assert.Contains("/SRC " & f.WorkingPath & "DVDImage.iso", f.processo.args)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub GravacaoComNeroEntregaAImagemAoNero()
        Dim trabalho As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Abrir()
        Try
            f.AdicionarFilme(Video("filme.avi", AVI))
            f.burn.Checked = True
            f.UseNero.Checked = True
            f.UseNero.PerformClick()
            Dim relatorio As String = Converter(f, trabalho)
            Assert.Contains("(ERROR) DVD burn failed", relatorio)
            Assert.False(f.DVDPronto)
            Assert.Contains("no burner on this machine: " & f.WorkingPath & "DVDImage.iso was not written", relatorio)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CancelarParaAConversaoEDevolveOFormulario()
        ' A working folder that is not empty only warns: the conversion starts.
        Dim trabalho As String = PastaNova()
        IO.File.WriteAllText(IO.Path.Combine(trabalho, "antigo.mpg"), "")
        Dim f As AVI2ISO.Form1 = Abrir()
        Try
            f.AdicionarFilme(Video("filme.avi", AVI, 20))
            Processar(300)
            f.TextBox1.Text = trabalho
            f.Button5.PerformClick()
            Assert.True(Esperar(Function() f.statusLista.Items.Count > 0, 30))
            Assert.Contains(Caixas, Function(c) c.StartsWith("Cuidado ! A Pasta de trabalho não está vazia"))
            Assert.False(f.Button5.Enabled)
            RespostaCaixa = DialogResult.Yes
            f.Button6.PerformClick()
            Assert.True(Esperar(Function() Not f.Thread1.IsAlive, 10))
            Assert.False(IO.File.Exists(IO.Path.Combine(trabalho, "DVDImage.iso")))
            Assert.True(f.Button5.Enabled)
            Assert.True(f.ListBox1.Visible)
            Assert.Equal(0, f.statusLista.Items.Count)
        Finally
            RespostaCaixa = DialogResult.OK
            Esperar(Function() Not f.Thread1.IsAlive, 60)
            f.Close()
        End Try
    End Sub

End Class
