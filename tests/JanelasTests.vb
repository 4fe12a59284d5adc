Imports Microsoft.Win32

''' <summary>The other windows and options, reached from the main window, and what they hand back to it.</summary>
Public Class JanelasTests
    Inherits Teste

    Private Const Chave As String = "Software\Freeware\AVI2ISO209"

    Private Function Janela(Of T As Form)() As T
        Esperar(Function() Application.OpenForms.OfType(Of T).Any(), 10)
        Return Application.OpenForms.OfType(Of T).First()
    End Function

    <Fact>
    Public Sub ConfigGravaOsCaminhosEONivelQueOArranqueSeguinteLe()
        Dim f As AVI2ISO.Form1 = NovoForm1()
        Try
            f.ToolStripButton4.PerformClick()
            Dim c As AVI2ISO.Config = Janela(Of AVI2ISO.Config)()
            c.pathCCE1.Text = Pasta & "/CCE/cctspt.exe"
            c.pathCCE2.Text = Pasta & "/CCE/ccew.exe"
            c.userMedio.Checked = True
            c.Button2.PerformClick()
            Processar(300)
            Assert.Contains(Caixas, Function(t) t.Contains("Interface"))
            Dim menu As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Classes\*\shell\Newtonica.Utility.ContextMenu\command")
            Assert.Contains("AVI2ISO.EXE", CStr(menu.GetValue("")))
        Finally
            f.Close()
        End Try

        ' The next start: lerDefs reads the paths, the medium level keeps the menus tab only.
        f = NovoForm1()
        Try
            Assert.Equal(Pasta & "/CCE/ccew.exe", f.pathDefs.CCE2_exec)
            Assert.Equal(1, f.tipoUser)
            Assert.Equal(1, f.Encoder.SelectedIndex)
            Assert.Contains(f.TabMenus, f.TabProgramMain.TabPages.Cast(Of TabPage))
            Assert.DoesNotContain(f.TabAuthoring, f.TabProgramMain.TabPages.Cast(Of TabPage))
            f.ToolStripButton4.PerformClick()
            Dim c As AVI2ISO.Config = Janela(Of AVI2ISO.Config)()
            Assert.Equal(Pasta & "/CCE/cctspt.exe", c.pathCCE1.Text)
            Assert.True(c.userMedio.Checked)
            c.Close()
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PreferenciasGravadasAoFecharVoltamNoArranqueEAoLimparOForm()
        Registry.CurrentUser.CreateSubKey(Chave).SetValue("TipoUser", 2)
        Dim trabalho As String = PastaNova() & "\"
        Dim f As AVI2ISO.Form1 = NovoForm1()
        f.regiaoOutput.SelectedIndex = 1
        f.metodoEncoding.SelectedIndex = 1
        f.remItalics.Checked = False
        f.opcoesDVD.denoiser = True
        f.TextBox1.Text = trabalho
        f.Close()

        f = NovoForm1()
        Try
            Assert.Equal(1, f.regiaoOutput.SelectedIndex)
            Assert.Equal(1, f.metodoEncoding.SelectedIndex)
            Assert.False(f.remItalics.Checked)
            Assert.True(f.opcoesDVD.denoiser)
            Assert.Equal(trabalho, f.TextBox1.Text)
            ' Limpar Form: the film goes, the defaults come back, then the preferences as they stood.
            f.ListBox1.Items.Add("filme.avi")
            f.temporarios.Checked = True
            f.Button14.PerformClick()
            Assert.Equal(0, f.ListBox1.Items.Count)
            Assert.True(f.temporarios.Checked)
            Assert.Equal(1, f.regiaoOutput.SelectedIndex)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ImagemDevolveOFormatoEscolhidoEOPreviewEscreveOScript()
        Registry.CurrentUser.CreateSubKey(Chave).SetValue("TipoUser", 2)
        Dim f As AVI2ISO.Form1 = NovoForm1()
        Try
            f.AdicionarFilme(Video("filme.avi", "-c:v mpeg4 -c:a libmp3lame -ar 48000 -ac 2", 2, "25", "640x352"))
            f.TextBox1.Text = PastaNova() & "\"
            f.ToolStripButton1.PerformClick()
            Dim o As AVI2ISO.Options = Janela(Of AVI2ISO.Options)()
            o.anamorfico.Checked = True
            o.Button3.PerformClick()
            Assert.True(IO.File.Exists(f.TextBox1.Text & "preview.avs"))
            Assert.NotNull(Janela(Of AVI2ISO.Preview)())
            o.Button1.PerformClick()
            Assert.Equal(1, f.opcoesDVD.opcao)
            Assert.Equal(1, f.opcoesDVD.widescreen)
        Finally
            For Each p As AVI2ISO.Preview In Application.OpenForms.OfType(Of AVI2ISO.Preview).ToList()
                p.Close()
            Next
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CapitulosEditadosVoltamJuntosEmDVDCaps()
        Dim f As AVI2ISO.Form1 = NovoForm1()
        Try
            f.DVDCaps = "00:00:00,00:10:00"
            Chamar(f, "Button18_Click", Nothing, EventArgs.Empty)
            Dim c As AVI2ISO.frmChapters = Janela(Of AVI2ISO.frmChapters)()
            Assert.Equal(2, c.DataGridView1.Rows.Count)
            c.DataGridView1.Rows(1).Cells(0).Value = "00:12:30"
            c.Button1.PerformClick()
            Assert.Equal("00:00:00,00:12:30", f.DVDCaps)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DicionarioGravaCustomDicQueAJuncaoDasLegendasAplica()
        Dim dic As String = Pasta & "/custom.dic"
        Dim original As Byte() = IO.File.ReadAllBytes(dic)
        Dim f As AVI2ISO.Form1 = NovoForm1()
        Try
            Chamar(f, "btnDic_Click", Nothing, EventArgs.Empty)
            Dim d As AVI2ISO.frmDicionario = Janela(Of AVI2ISO.frmDicionario)()
            d.DataGridView1.Rows.Add("mundo", "MUNDO")
            d.Button1.PerformClick()
            Assert.Contains("mundo:MUNDO", IO.File.ReadAllText(dic))

            Dim srt As String = IO.Path.Combine(PastaNova(), "filme.srt")
            IO.File.WriteAllText(srt, "1" & vbCrLf & "00:00:01,000 --> 00:00:02,000" & vbCrLf & "Ola mundo" & vbCrLf & vbCrLf)
            f.ListBox2.Items.Add(srt)
            f.WorkingPath = PastaNova() & "\"
            f.useDic.Checked = True
            Chamar(f, "loadLegendas")
            Chamar(f, "prepareLegendas", False)
            Assert.Contains("Ola MUNDO", IO.File.ReadAllText(f.WorkingPath & "legendas.srt"))
        Finally
            IO.File.WriteAllBytes(dic, original)
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PersonalizarMenusGeraOMenuComUmFrameDoFilmeEDevolveO()
        Registry.CurrentUser.CreateSubKey(Chave).SetValue("TipoUser", 2)
        Dim f As AVI2ISO.Form1 = NovoForm1()
        Try
            f.AdicionarFilme(Video("filme.avi", "-c:v mpeg4 -c:a libmp3lame -ar 48000 -ac 2", 2))
            f.language = "portuguese"
            Chamar(f, "construirMenus_Click", Nothing, EventArgs.Empty)
            Dim t As AVI2ISO.Templates = Janela(Of AVI2ISO.Templates)()
            ' The background picture and the frames of the first film.
            Assert.NotNull(t.CapsImagem.Image)
            Assert.Equal(CInt(AVI2ISO.AviInfo.getFrames(f.ListBox1.Items(0))), t.ComboBox1.Items.Count)
            t.Gerar.PerformClick()
            Processar(300)
            Assert.Contains("Nenhuma pasta de trabalho seleccionada", Caixas)

            Dim pasta As String = PastaNova()
            t.TextBox1.Text = pasta
            t.ComboBox1.SelectedIndex = 24
            t.Button1.PerformClick()
            t.Gerar.PerformClick()
            Assert.True(Esperar(Function() t.TextBox2.Text.Contains("MENU PRONTO") Or t.TextBox2.Text.Contains("ERRO"), 120), t.TextBox2.Text)
            Assert.Contains("MENU PRONTO", t.TextBox2.Text)
            t.Button6.PerformClick()
            Assert.Equal(IO.Path.Combine(pasta, "main_menu.mpg"), f.TextBox4.Text)
            Assert.Equal(f.TextBox4.Text, f.pathMenuMain)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NotificacaoDoFimDaConversaoAparece()
        Dim f As AVI2ISO.Form1 = NovoForm1()
        Try
            Dim aviso As Form = CType(Campo(f, "_taskbarNotifier1"), Form)
            aviso.Hide()
            ' When the conversion ends, ProcessAll has the form's own thread show it (Invoke).
            f.Invoke(New Action(Sub() Chamar(f, "showPopup", "Conversão terminada (0 erros)", True)))
            Assert.True(Esperar(Function() aviso.Visible AndAlso aviso.Opacity = 1.0, 5))
        Finally
            f.Close()
        End Try
    End Sub

End Class
