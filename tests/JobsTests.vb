Imports Microsoft.Win32

''' <summary>The job queue of the advanced interface: add, delete, change, load, join and convert.</summary>
Public Class JobsTests
    Inherits Teste

    ''' <summary>Form1 in the advanced interface (TipoUser 2), converting with QuEnc.</summary>
    Private Function Avancado() As AVI2ISO.Form1
        Registry.CurrentUser.CreateSubKey("Software\Freeware\AVI2ISO209").SetValue("TipoUser", 2)
        Dim f As AVI2ISO.Form1 = NovoForm1()
        f.Encoder.SelectedIndex = 2
        Return f
    End Function

    ''' <summary>The film and the working folder in the form, then "+".</summary>
    Private Sub NovoJob(ByVal f As AVI2ISO.Form1, ByVal filme As String, ByVal trabalho As String)
        f.AdicionarFilme(filme)
        Processar(300)
        f.TextBox1.Text = trabalho
        f.addJob.PerformClick()
        Processar(300)
    End Sub

    Private Function Avi(ByVal nome As String) As String
        Return Video(nome, "-c:v mpeg4 -c:a libmp3lame -ar 48000 -ac 2", 2)
    End Function

    ''' <summary>The titles of a DVD folder: VIDEO_TS.IFO's title table (TT_SRPT) counts them.</summary>
    Private Function Titulos(ByVal dvd As String) As Integer
        Dim ifo As Byte() = IO.File.ReadAllBytes(IO.Path.Combine(dvd, "VIDEO_TS", "VIDEO_TS.IFO"))
        Dim sector As Integer = ifo(&HC4) << 24 Or ifo(&HC5) << 16 Or ifo(&HC6) << 8 Or ifo(&HC7)
        Return ifo(sector * 2048) << 8 Or ifo(sector * 2048 + 1)
    End Function

    <Fact>
    Public Sub AdicionarDoisJobsEApagarOPrimeiroDeixaOSegundo()
        Dim a As String = Avi("a.avi"), b As String = Avi("b.avi")
        Dim w1 As String = PastaNova(), w2 As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Avancado()
        Try
            ' Without a video the job is refused with tudoINIOK's message.
            f.addJob.PerformClick()
            Processar(300)
            Assert.Empty(f.jobsList.Items)
            Assert.Contains(If(Campo(f, "language") = "english", "No video files selected", "Nenhum ficheiro de vídeo seleccionado"), Caixas)

            NovoJob(f, a, w1)
            ' Each job needs a working folder of its own.
            NovoJob(f, b, w1)
            Assert.Equal(1, f.jobsList.Items.Count)
            Assert.Contains(Caixas, Function(c) c.Contains(" 1 :"))
            f.TextBox1.Text = w2
            f.addJob.PerformClick()
            Processar(300)
            Assert.Equal({"a", "b"}, f.jobsList.Items.Cast(Of String))

            f.jobsList.SelectedIndex = 0
            f.delJob.PerformClick()
            Assert.Equal({"b"}, f.jobsList.Items.Cast(Of String))
            Assert.Single(f.job)
            Assert.Equal(b, f.job(0).filmes(0))
            Assert.Equal(f.job(0).space, f.jobsSpace)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AlterarEDuploCliqueDevolvemOJobAoFormulario()
        Dim a As String = Avi("a.avi")
        Dim w1 As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Avancado()
        Try
            f.AdicionarFilme(a)
            Processar(300)
            f.pass3.Checked = True
            f.DVD5.SelectedIndex = 2
            f.TextBox1.Text = w1
            f.addJob.PerformClick()
            Assert.Empty(f.ListBox1.Items)

            ' Double click: loadJob fills the form again, down to its last setting.
            f.jobsList.SelectedIndex = 0
            Chamar(f, "jobsList_DoubleClick", f.jobsList, EventArgs.Empty)
            Assert.Equal({a}, f.ListBox1.Items.Cast(Of String))
            Assert.True(f.pass3.Checked)
            Assert.Equal(2, f.DVD5.SelectedIndex)
            Assert.Equal(w1, f.TextBox1.Text.TrimEnd("/"c, "\"c))

            ' "Alterar" keeps what was changed in the job.
            f.pass4.Checked = True
            f.Button12.PerformClick()
            Assert.Equal(3, f.job(0).passagens)
            Chamar(f, "jobsList_DoubleClick", f.jobsList, EventArgs.Empty)
            Assert.True(f.pass4.Checked)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub JuntarJobsDaUmBitrateATodos()
        Dim w1 As String = PastaNova(), w2 As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Avancado()
        Try
            NovoJob(f, Avi("a.avi"), w1)
            NovoJob(f, Avi("b.avi"), w2)
            Assert.True(f.JuntarJobs.Enabled)
            f.JuntarJobs.Checked = True
            ' calcularJobs: 4 s of film leave the whole disc, so the bitrate is kept 500 under the
            ' maximum (8000); every job gets one pass and the QFactor of JoinQFactor (-10).
            Assert.Equal("7500", f.txtBitrateJobs.Text)
            For Each j As AVI2ISO.Form1.rsJOBS In f.job
                Assert.Equal(0, j.passagens)
                Assert.Equal("10", CStr(j.qfactor))
            Next
            Assert.True(f.jobsMenu.Enabled)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DoisJobsDaoDuasImagens()
        Dim w1 As String = PastaNova(), w2 As String = PastaNova()
        Dim f As AVI2ISO.Form1 = Avancado()
        Try
            f.fazerISO.Checked = True
            NovoJob(f, Avi("a.avi"), w1)
            f.fazerISO.Checked = True
            NovoJob(f, Avi("b.avi"), w2)
            f.Button5.PerformClick()
            Assert.True(Esperar(Function() f.Thread1 IsNot Nothing AndAlso Not f.Thread1.IsAlive, 300))
            For Each w As String In {w1, w2}
                Assert.True(IO.File.Exists(IO.Path.Combine(w, "DVDImage.iso")), w)
                Assert.Equal(1, Titulos(IO.Path.Combine(w, "dvd")))
            Next
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DoisJobsJuntosComMenuDaoUmDVDComDoisTitulos()
        Dim w1 As String = PastaNova(), w2 As String = PastaNova()
        Dim musica As String = Video("musica.mp3", "-map 1:a -c:a libmp3lame", 2)
        Dim f As AVI2ISO.Form1 = Avancado()
        Dim defs As New Timer With {.Interval = 500}
        Try
            NovoJob(f, Avi("a.avi"), w1)
            f.fazerISO.Checked = True
            NovoJob(f, Avi("b.avi"), w2)
            f.JuntarJobs.Checked = True
            f.jobsMenu.Checked = True
            ' "Defs": the audio the dialog's Abrir AUDIO would choose, then Aceitar.
            AddHandler defs.Tick, Sub()
                                      Dim t As Form = Application.OpenForms.OfType(Of AVI2ISO.JTemplates)().FirstOrDefault()
                                      If t Is Nothing Then Return
                                      defs.Stop()
                                      Dim m As AVI2ISO.Form1.jobsMenuStruct = Campo(t, "jobsM")
                                      m.pathAudio = musica
                                      m.converterAudio = True
                                      DefinirCampo(t, "jobsM", m)
                                      CType(t.Controls.Find("Button6", True)(0), Button).PerformClick()
                                  End Sub
            defs.Start()
            f.menuDefs.PerformClick()
            Processar(300)
            Assert.Equal(musica, f.jobsMenuDefs.pathAudio)
            Assert.True(f.Enabled)

            f.Button5.PerformClick()
            Assert.True(Esperar(Function() f.Thread1 IsNot Nothing AndAlso Not f.Thread1.IsAlive, 300))
            ' autorJobs authors into the last job's folder, with gerarJobsMenu's titles menu, from the
            ' films each job kept; then the temporaries of both go, and the image stays.
            Assert.True(IO.File.Exists(IO.Path.Combine(w2, "dvd", "VIDEO_TS", "VIDEO_TS.VOB")))
            Assert.Equal(2, Titulos(IO.Path.Combine(w2, "dvd")))
            Assert.Equal({"DVDImage.iso"}, IO.Directory.GetFiles(w2).Select(Function(n) IO.Path.GetFileName(n)))
            Assert.Empty(IO.Directory.GetFiles(w1))
            Assert.False(IO.Directory.Exists(IO.Path.Combine(w1, "dvd")))
        Finally
            defs.Dispose()
            f.Close()
        End Try
    End Sub

End Class
