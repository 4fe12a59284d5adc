''' <summary>Iniciar in the advanced interface: the CCE branch, the audio branches threadAudio picks, the script editor.</summary>
Public Class ConversaoEncodersTests
    Inherits Teste

    Private relatorio As String

    ' Iniciar on the film with the advanced interface (QuEnc, PAL, two passes unless ajustar says
    ' otherwise, temporaries kept); asserts the image holds the DVD and returns the working folder.
    Private Function Converter(ByVal filme As String, Optional ByVal ajustar As Action(Of AVI2ISO.Form1) = Nothing) As String
        Dim chave As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Freeware\AVI2ISO209")
        chave.SetValue("TipoUser", 2)
        chave.SetValue("pathCCE1", IO.Path.Combine(Pasta, "CCE\cctspt.exe"))
        chave.SetValue("pathCCE2", IO.Path.Combine(Pasta, "CCE\ccew.exe"))
        chave.SetValue("pathVSO", IO.Path.Combine(Pasta, "VSO\ConvertXtoDvd.exe"))
        Dim trabalho As String = PastaNova()
        Dim f As AVI2ISO.Form1 = NovoForm1()
        Try
            f.AdicionarFilme(filme)
            Processar(500)
            f.TextBox1.Text = trabalho
            f.Encoder.SelectedIndex = 2
            f.regiaoOutput.SelectedIndex = 0
            f.pass2.Checked = True
            f.dualcore.Checked = False
            f.StereoUpmix.Checked = False
            f.showScript.Checked = False
            f.audioExterno.Text = ""
            f.fazerISO.Checked = True
            f.temporarios.Checked = True
            If ajustar IsNot Nothing Then ajustar(f)
            f.Button5.PerformClick()
            Assert.True(Esperar(Function() f.Thread1 IsNot Nothing AndAlso Not f.Thread1.IsAlive, 120))
            relatorio = String.Join(vbLf, f.statusLista.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.True(ListaIso(IO.Path.Combine(trabalho, "DVDImage.iso")).Contains("VTS_01_1.VOB"), relatorio)
        Finally
            f.Close()
        End Try
        Return trabalho
    End Function

    ' One value of the first stream of that kind ("a", "v") of a file, as ffprobe gives it.
    Private Function Sonda(ByVal ficheiro As String, ByVal stream As String, ByVal campo As String) As String
        Return Correr("ffprobe", "-v error -count_frames -select_streams " & stream & ":0 -show_entries stream=" & campo & " -of default=nw=1:nk=1 """ & ficheiro & """").Trim()
    End Function

    Private Function Duracao(ByVal ficheiro As String) As Double
        Return Double.Parse(Correr("ffprobe", "-v error -show_entries format=duration -of default=nw=1:nk=1 """ & ficheiro & """").Trim(), Globalization.CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub CceSp1ComSimulacaoDoQFactorCodificaPelaListaDeTrabalho()
        Dim trabalho As String = Converter(Video("filme.avi", "-c:v mpeg4 -c:a libmp3lame -ar 48000 -ac 2"),
            Sub(f)
                f.Encoder.SelectedIndex = 0
                f.pass1.Checked = True
                f.roba.Checked = True
            End Sub)
        ' The simulated factor is the one the job list of the real encode asks for.
        Dim qfactor As String = Text.RegularExpressions.Regex.Match(relatorio, "QFactor .*:(\d+)").Groups(1).Value
        Assert.NotEqual("", qfactor)
        Assert.Contains("quality=" & qfactor, IO.File.ReadAllLines(IO.Path.Combine(trabalho, "template.ecl")))
        Assert.Equal("mpeg2video", Sonda(IO.Path.Combine(trabalho, "multiplex.mpg"), "v", "codec_name"))
    End Sub

    ' The other encoders -- CCE SP2, FreeEnc, HCEnc, ConvertXtoDVD, FFMPEG -- each take the film to
    ' the image; HCEnc's settings file names each key once, with no token left.
    <Theory>
    <InlineData(1)>
    <InlineData(3)>
    <InlineData(4)>
    <InlineData(5)>
    <InlineData(6)>
    Public Sub CadaEncoderLevaOFilmeAImagem(ByVal encoder As Integer)
        Dim trabalho As String = Converter(Video("filme.avi", "-c:v mpeg4 -c:a libmp3lame -ar 48000 -ac 2"), Sub(f) f.Encoder.SelectedIndex = encoder)
        If encoder = 4 Then
            Dim ini As String = IO.File.ReadAllText(IO.Path.Combine(trabalho, "hcenc.ini"))
            Dim chaves As String() = ini.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Split(" "c)(0)).ToArray()
            Assert.Equal(chaves.Distinct().Count(), chaves.Length)
            Assert.DoesNotContain("#", ini)
        End If
    End Sub

    ' A source not at 25 fps is shown at 25 on a PAL DVD: each audio branch retimes its track by
    ' the same ratio, so the sound lasts as long as the pictures; 24 and 50 fps too (BeSweet in
    ' demuxAudio and demuxAudio_Direct).
    <Theory>
    <InlineData("-c:a libmp3lame", "24000/1001")>
    <InlineData("-c:a ac3 -b:a 192k", "24000/1001")>
    <InlineData("-c:a dca -strict -2", "24000/1001")>
    <InlineData("-c:a libmp3lame", "24")>
    <InlineData("-c:a ac3 -b:a 192k", "50")>
    Public Sub FonteNaoPalParaPalTemOAudioComADuracaoPal(ByVal audio As String, ByVal fps As String)
        Dim trabalho As String = Converter(Video("filme.avi", "-c:v mpeg4 -ar 48000 -ac 2 " & audio, 3, fps))
        Dim mpeg As String = IO.Path.Combine(trabalho, "multiplex.mpg")
        Dim pal As Double = CInt(Sonda(IO.Path.Combine(trabalho, "video.mpv"), "v", "nb_read_frames")) / 25
        Assert.Equal("ac3", Sonda(mpeg, "a", "codec_name"))
        Assert.InRange(Duracao(mpeg), pal - 0.07, pal + 0.07)
    End Sub

    ' ConvertXtoDVD and FFMPEG take the sound from their script: an MKV's AC3 track that is not
    ' kept as it is, and an RM's AAC track, are demuxed for it first.
    <Theory>
    <InlineData("filme.mkv", "-c:v libx264 -c:a ac3 -ar 48000", 5)>
    <InlineData("filme.mkv", "-c:v libx264 -c:a ac3 -ar 48000", 6)>
    <InlineData("filme.rm", "-c:v rv20 -c:a aac -ar 44100", 5)>
    <InlineData("filme.rm", "-c:v rv20 -c:a aac -ar 44100", 6)>
    Public Sub AudioDoScriptDeMkvAc3EDeRmAac(ByVal nome As String, ByVal opcoes As String, ByVal encoder As Integer)
        Dim trabalho As String = Converter(Video(nome, opcoes),
            Sub(f)
                f.Encoder.SelectedIndex = encoder
                f.keepMatroska.Checked = False
            End Sub)
        Dim script As String = IO.File.ReadAllText(IO.Path.Combine(trabalho, If(encoder = 5, "dvd.avs", "script.avs")))
        Dim audio As String = Text.RegularExpressions.Regex.Match(script, "a=\w+Source\(""(.+)""\)").Groups(1).Value
        Assert.True(IO.File.Exists(audio), script)
    End Sub

    <Fact>
    Public Sub Ac3DaFontePassaTalQual()
        Dim trabalho As String = Converter(Video("filme.avi", "-c:v mpeg4 -c:a ac3 -ar 48000 -ac 6 -b:a 448k"))
        Dim mpeg As String = IO.Path.Combine(trabalho, "multiplex.mpg")
        Assert.Equal("6", Sonda(mpeg, "a", "channels"))
        Assert.Equal("448000", Sonda(mpeg, "a", "bit_rate"))
    End Sub

    <Fact>
    Public Sub StereoUpmixDaAudio51()
        Dim trabalho As String = Converter(Video("filme.avi", "-c:v mpeg4 -c:a libmp3lame -ar 48000 -ac 2"), Sub(f) f.StereoUpmix.Checked = True)
        Assert.Equal("6", Sonda(IO.Path.Combine(trabalho, "multiplex.mpg"), "a", "channels"))
    End Sub

    <Fact>
    Public Sub AudioExternoSubstituiODaFonte()
        Dim externo As String = IO.Path.Combine(PastaNova(), "externo.ac3")
        Correr("ffmpeg", "-v error -y -f lavfi -i sine=frequency=300:duration=3 -ac 1 -ar 48000 -c:a ac3 -b:a 96k """ & externo & """")
        Dim trabalho As String = Converter(Video("filme.avi", "-c:v mpeg4 -c:a libmp3lame -ar 48000 -ac 2"), Sub(f) f.audioExterno.Text = externo)
        Assert.Equal("1", Sonda(IO.Path.Combine(trabalho, "multiplex.mpg"), "a", "channels"))
    End Sub

    ' The encoders ask for the script editor on the conversion's thread; OK in it (clicked by a
    ' timer of the form's thread, as a user would) gives the edited script to the encoder.
    <Fact>
    Public Sub EditarOScriptAntesDeCodificarNaoPrendeAConversao()
        Dim relogio As New Timer With {.Interval = 200}
        AddHandler relogio.Tick, Sub()
                                     For Each editor As AVI2ISO.EditAVS In Application.OpenForms.OfType(Of AVI2ISO.EditAVS)().ToList()
                                         If Not editor.Visible Then Continue For
                                         editor.script.Text &= vbCrLf & "# editado"
                                         editor.Button1.PerformClick()
                                     Next
                                 End Sub
        relogio.Start()
        Try
            Dim trabalho As String = Converter(Video("filme.avi", "-c:v mpeg4 -c:a libmp3lame -ar 48000 -ac 2"), Sub(f) f.showScript.Checked = True)
            Assert.Contains("# editado", IO.File.ReadAllText(IO.Path.Combine(trabalho, "script.avs")))
        Finally
            relogio.Stop()
        End Try
    End Sub

End Class
