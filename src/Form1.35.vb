' Resets the main form between conversions and keeps a queue of conversion jobs. limparForm puts
' variables and controls back to their defaults. When it is called with manual = True, it also
' rebuilds the tab layout and picks the encoder for the user level held in tipoUser. addJob_Click
' copies the current form state into a new rsJOBS entry at the end of job and then calls
' limparForm(False). delJob_Click removes the selected entry from both job and JobsList through
' ArrayRemoveItem and keeps jobsSpace and totalJobs in step. Index i in JobsList always names
' entry i in job, so both must be changed together and in the same order. When JuntarJobs is
' checked, calcularJobs reruns after each add or delete.
Imports System
Imports System.IO
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports System.Security.Permissions
Imports System.Globalization.CultureInfo
Imports System.ApplicationException
Imports System.Linq
Imports Microsoft.Win32
Imports System.Environment
Imports System.Math

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' manual = False is passed by addJob_Click and delJob_Click, so those calls reset values but
    ''' leave the tab layout and the encoder choice as they are. On Error Resume Next means a step
    ''' that throws is skipped and the reset carries on with the next line.
    ''' </summary>
    Private Sub limparForm(Optional ByVal manual As Boolean = False)
        On Error Resume Next
        ' This call comes before any control is reset, so whatever guardarPreferencias reads from
        ' the form still sees the user's current settings rather than the defaults set below.
        guardarPreferencias()

        mp3AudioDelayGrave = False
        showScript.Checked = False
        tipoAudio1 = ""
        tipoAudio2 = ""
        ARWidescreen = False
        trackMKV = "2"
        bugPlaytime = ""
        sourceDTS = False
        sourceAAC = False
        otherRateINI = ""
        rateINI = ""
        resINI = ""
        rateFilme = ""
        otherThanAVI = False
        VideoGen = Nothing
        VideoGen = Nothing
        AudioCodec = ""
        badResolution = False

        'não remover lista se houver pelo menos um job
        If JobsList.Items.Count = 0 Then statusLista.Items.Clear()

        UserBox.Visible = False
        ListBox1.Visible = True

        rateINI = ""
        resINI = ""
        otherRateINI = ""
        totalFrames = 0
        frameCount = 0
        AudioSkew = 0
        actualDelay = 0
        videoCodec = ""
        monitor = True
        totalEpisodios = 0
        ' Default channel label, copied into each job as AC3Canais by addJob_Click.
        canaisAC3 = "6ch"
        regiaoOutput.Enabled = True
        regiaoOutput.SelectedIndex = 0
        TreeView1.Nodes.Clear()
        TreeView2.Nodes.Clear()
        alinhamentoHorizontal.SelectedIndex = 2
        alinhamentoVertical.SelectedIndex = 2


        ListBox1.Items.Clear()
        UserBox.Items.Clear()
        ListBox2.Items.Clear()
        temporarios.Checked = False
        usarVDUB.Enabled = False
        usarVDUB.Checked = False
        boostStereo.Checked = False
        volumeStereo.Value = 3
        volumeStereo.Enabled = False
        boostAC3.Checked = False
        volumeAC3.Value = 4
        volumeAC3.Enabled = False
        fazerMultiplex.Checked = True
        fazerMultiplex.Enabled = True
        DVDAuthoring.Checked = True
        DVDAuthoring.Enabled = True
        fazerISO.Checked = True
        fazerISO.Enabled = True

        burn.Checked = False
        gravacao.Enabled = False
        burn.Enabled = True
        gravacao.Enabled = False

        audioBitrate = 256
        frameCount = 0
        duracaoFilme = 0
        isRealMedia = False
        UseNero.Checked = True
        useImgBurn.Checked = False
        sourceAC3 = False
        totalFrames = 0
        ' ReDim without Preserve creates a new 11-element array (indices 0 to 10). addJob_Click
        ' stores only a reference to duracoes in the job, so creating a new array here keeps the
        ' saved job's durations apart from the next job's.
        ReDim duracoes(10)
        DVDRW.SelectedIndex = 0
        opcoesDVD.i_hue = "0"
        opcoesDVD.i_sat = "1.1"
        opcoesDVD.i_brilho = "0"
        opcoesDVD.i_cont = "0.9"
        opcoesDVD.opcao = 0
        opcoesDVD.opcao = 0
        opcoesDVD.cores = False
        opcoesDVD.denoiser = False
        opcoesDVD.TemplateDenoiser = 0

        dualcore.Checked = False
        principal1.SelectedIndex = 4
        principal2.SelectedIndex = 3
        principal3.SelectedIndex = 3
        colarLegendas = True
        legendasColadas.Checked = True

        rateINI = ""
        resINI = ""
        totalFrames = 0
        frameCount = 0
        AudioSkew = 0
        actualDelay = 0
        audioBitrate = 256
        realAudioB = ""
        Button2.Enabled = False
        qfactor_recomendado.Text = ""
        txtBitrate.Text = ""
        DVDCaps = "00:00:00"
        incluirUserCaps.Checked = True
        userTempo.SelectedIndex = 2
        TabCodificacao1.Enabled = False
        TabLog.Enabled = False
        TabLegendas.Enabled = False
        TabAuthoring.Enabled = False
        TabMenus.Enabled = False
        TabCodificacao2.Enabled = False


        dualcore.Checked = False
        ' These selections replace the indices 4, 3 and 3 set a few lines earlier. If the text is
        ' not found, FindStringExact returns -1, and setting SelectedIndex to -1 leaves the combo
        ' with nothing selected.
        principal1.SelectedIndex = principal1.FindStringExact("RealTime")
        principal2.SelectedIndex = principal1.FindStringExact("Normal")
        principal3.SelectedIndex = principal1.FindStringExact("Normal")
        interlaced.Checked = False
        dropHCTemplate.SelectedIndex = 2
        bestQuality.Checked = True
        extremeQ.Checked = False
        trellis.Checked = False
        ' Resets all 1001 slots (0 to 1000) of both arrays. addJob_Click copies the same 0 to 1000
        ' range into every job, so each array must hold at least 1001 elements.
        For rowAjustar As Integer = 0 To 1000
            delaysAC3(rowAjustar) = "0"
            framesOthers(rowAjustar) = "0"
        Next
        Label2.Enabled = True
        Encoder.Enabled = True
        Encoder.SelectedIndex = 2
        bestQuality.Checked = True
        dualcore.Enabled = True
        ' Defaults are chosen by their visible text. Any text missing from a list gives -1 and an
        ' empty selection rather than an error.
        fonteLegendas.SelectedIndex = fonteLegendas.FindStringExact("Microsoft Sans Serif")
        subsize.SelectedIndex = subsize.FindStringExact("47")
        margem.SelectedIndex = margem.FindStringExact("48")
        matrix.SelectedIndex = matrix.FindStringExact("STANDARD")
        dropBitrate.SelectedIndex = dropBitrate.FindStringExact("8000")
        metodoUpmix.SelectedIndex = metodoUpmix.FindStringExact("UpMixFarina")
        Dim bskip As Boolean = False
        pass2.Checked = True
        ' Only a manual reset rebuilds the layout. Case 0 and Case Else remove four tabs. Case 1
        ' removes three and keeps TabMenus. Case 2 removes none.
        If manual = True Then

            Select Case tipoUser
                Case 0
                    TabProgramMain.TabPages.Remove(TabCodificacao1)
                    TabProgramMain.TabPages.Remove(TabCodificacao2)
                    TabProgramMain.TabPages.Remove(TabAuthoring)
                    TabProgramMain.TabPages.Remove(TabMenus)
                    bskip = LoadPreferencias()
                    setAppLanguage()
                    JobsPanel.Enabled = False
                    metodoEncoding.SelectedIndex = 1
                    ToolStripButton1.Enabled = False

                    ' Encoder priority: index 1 when CCE2_exec exists, otherwise 0 when CCE1_exec
                    ' exists, otherwise 2. For example, with only CCE1_exec on disk the result is
                    ' index 0.
                    If System.IO.File.Exists(pathDefs.CCE2_exec) Or System.IO.File.Exists(pathDefs.CCE1_exec) Then
                        If System.IO.File.Exists(pathDefs.CCE2_exec) Then
                            Encoder.SelectedIndex = 1
                        Else
                            Encoder.SelectedIndex = 0
                        End If

                        fastEncode.Visible = True

                    Else
                        Encoder.SelectedIndex = 2
                        fastEncode.Visible = True
                    End If
                    ' The output folder is reset to the desktop "output\" folder only when the
                    ' queue is empty. While jobs are queued, TextBox1 and WorkingPath keep their
                    ' values, so later jobs use the same working folder.
                    If JobsList.Items.Count <= 0 Then
                        TextBox1.Text = DesktopFolder() & "output\"
                        WorkingPath = TextBox1.Text
                    End If
                    basicPAL.Visible = True
                    basicNTSC.Visible = True
                    vcdQual.Visible = False
                    youtube.Visible = False
                    legendasColadas.Checked = True
                    fazerISO.Checked = True
                    ' Only the exact value "english" gives the English title. Any other language
                    ' value shows the Portuguese title.
                    If language = "english" Then
                        Me.Text = "AVI2ISO Version 2.09.00 - RC1 - Basic Interface Mode"
                    Else
                        Me.Text = "AVI2ISO Versão 2.09.00 - RC1 - Modo de Interface Básico"
                    End If

                Case 1
                    TabProgramMain.TabPages.Remove(TabCodificacao1)
                    TabProgramMain.TabPages.Remove(TabCodificacao2)
                    TabProgramMain.TabPages.Remove(TabAuthoring)
                    bskip = LoadPreferencias()
                    setAppLanguage()
                    JobsPanel.Enabled = True
                    metodoEncoding.SelectedIndex = 1
                    ToolStripButton1.Enabled = True
                    If System.IO.File.Exists(pathDefs.CCE2_exec) Or System.IO.File.Exists(pathDefs.CCE1_exec) Then
                        If System.IO.File.Exists(pathDefs.CCE2_exec) Then
                            Encoder.SelectedIndex = 1
                        Else
                            Encoder.SelectedIndex = 0
                        End If

                        fastEncode.Visible = True

                    Else
                        Encoder.SelectedIndex = 2
                        fastEncode.Visible = True
                    End If
                    If JobsList.Items.Count <= 0 Then
                        TextBox1.Text = DesktopFolder() & "output\"
                        WorkingPath = TextBox1.Text
                    End If
                    basicPAL.Visible = True
                    basicNTSC.Visible = True
                    fazerISO.Checked = True
                    vcdQual.Visible = False
                    youtube.Visible = False
                    legendasColadas.Checked = True
                    If language = "english" Then
                        Me.Text = "AVI2ISO Version 2.09.00 - RC1 - Medium Interface Mode"
                    Else
                        Me.Text = "AVI2ISO Versão 2.09.00 - RC1 - Modo de Interface Médio"
                    End If
                ' Advanced mode keeps every tab and does not touch JobsPanel, metodoEncoding or
                ' ToolStripButton1. It unchecks fastEncode and hides it, and shows the vcdQual and
                ' youtube options instead of the PAL/NTSC basics.
                Case 2
                    If System.IO.File.Exists(pathDefs.CCE2_exec) Then
                        Encoder.SelectedIndex = 1
                    ElseIf System.IO.File.Exists(pathDefs.CCE1_exec) Then
                        Encoder.SelectedIndex = 0
                    Else
                        Encoder.SelectedIndex = 2
                    End If
                    bskip = LoadPreferencias()
                    setAppLanguage()
                    If JobsList.Items.Count <= 0 Then
                        TextBox1.Text = DesktopFolder() & "output\"
                        WorkingPath = TextBox1.Text
                    End If
                    basicPAL.Visible = False
                    basicNTSC.Visible = False
                    fastEncode.Checked = False
                    fastEncode.Visible = False
                    vcdQual.Visible = True
                    youtube.Visible = True
                    If language = "english" Then
                        Me.Text = "AVI2ISO Version 2.09.00 - RC1 - Advanced Interface Mode"
                    Else
                        Me.Text = "AVI2ISO Versão 2.09.00 - RC1 - Modo de Interface Avançado"
                    End If
                ' Any tipoUser value other than 0, 1 or 2 gets the same basic layout as Case 0.
                Case Else
                    TabProgramMain.TabPages.Remove(TabCodificacao1)
                    TabProgramMain.TabPages.Remove(TabCodificacao2)
                    TabProgramMain.TabPages.Remove(TabAuthoring)
                    TabProgramMain.TabPages.Remove(TabMenus)
                    bskip = LoadPreferencias()
                    setAppLanguage()
                    JobsPanel.Enabled = False
                    metodoEncoding.SelectedIndex = 1
                    ToolStripButton1.Enabled = False
                    If System.IO.File.Exists(pathDefs.CCE2_exec) Or System.IO.File.Exists(pathDefs.CCE1_exec) Then
                        If System.IO.File.Exists(pathDefs.CCE2_exec) Then
                            Encoder.SelectedIndex = 1
                        Else
                            Encoder.SelectedIndex = 0
                        End If
                        fastEncode.Visible = True

                    Else
                        Encoder.SelectedIndex = 2
                        fastEncode.Visible = True
                    End If
                    If JobsList.Items.Count <= 0 Then
                        TextBox1.Text = DesktopFolder() & "output\"
                        WorkingPath = TextBox1.Text
                    End If
                    basicPAL.Visible = True
                    basicNTSC.Visible = True
                    vcdQual.Visible = False
                    youtube.Visible = False
                    legendasColadas.Checked = True
                    fazerISO.Checked = True
                    If language = "english" Then
                        Me.Text = "AVI2ISO Version 2.09.00 - RC1 - Basic Interface Mode"
                    Else
                        Me.Text = "AVI2ISO Versão 2.09.00 - RC1 - Modo de Interface Básico"
                    End If
            End Select
        End If
        ' With jobs queued and an output path set, Button8 is disabled, and checking JuntarJobs
        ' forces roba off. Otherwise the encoder controls are re-enabled, and protegerEncoder runs
        ' only on a manual reset.
        If (JobsList.Items.Count > 0) And (TextBox1.Text <> "") Then
            Button8.Enabled = False
            If JuntarJobs.Checked = True Then roba.Checked = False
        Else
            Button8.Enabled = True
            Encoder.Enabled = True
            Label2.Enabled = True
            If manual = True Then
                protegerEncoder()
            End If
        End If
        mp3AudioDelayGrave = False
        monoSource = False
        ProgressBar1.Value = 0
        ' LoadPreferencias runs again after every default above, so any control or variable it
        ' sets ends with the loaded value instead of the default.
        LoadPreferencias()
        ' A manual reset clears statusLista even when jobs are queued, unlike the earlier check
        ' that keeps the list while JobsList has items.
        If manual = True Then statusLista.Items.Clear()
    End Sub

    ''' <summary>
    ''' limparPreviews runs before the tudoOK check, so previews are cleared even when validation
    ''' stops the add. The new entry's index is the current list count: with 2 jobs queued,
    ''' totalJobs becomes 3 and job grows to hold index 2.
    ''' </summary>
    Private Sub addJob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addJob.Click
        On Error Resume Next
        limparPreviews()
        If tudoOK() = False Then Exit Sub
        totalJobs = JobsList.Items.Count + 1
        ReDim Preserve job(totalJobs - 1)

        ' The queue label is the first source file's name without its extension. The other sources
        ' are stored only in filmes below.
        JobsList.Items.Add(Path.GetFileNameWithoutExtension(ListBox1.Items(0)))

        ' Estimated space is 20000 when temporarios is checked and 14000 otherwise. It is added to
        ' the jobsSpace running total, and delJob_Click subtracts the same value on removal.
        If temporarios.Checked = True Then
            job(totalJobs - 1).space = 20000
        Else
            job(totalJobs - 1).space = 14000
        End If

        jobsSpace = jobsSpace + job(totalJobs - 1).space

        ' When no audio bitrate is selected, 320 is stored.
        If Not IsNothing(dropABit.SelectedItem) Then
            job(totalJobs - 1).ValorAudioB = CInt(dropABit.SelectedItem)
        Else
            job(totalJobs - 1).ValorAudioB = 320
        End If
        job(totalJobs - 1).audioRate = AudioRat
        job(totalJobs - 1).hcSilent = hcSilent.Checked

        job(totalJobs - 1).lCharset = srtCharset.SelectedIndex
        job(totalJobs - 1).quantchar = QuantCHAR.SelectedIndex
        job(totalJobs - 1).arWide = ARWidescreen
        job(totalJobs - 1).bugPlaytime = bugPlaytime
        job(totalJobs - 1).trackMKV = trackMKV
        job(totalJobs - 1).HCEncQuad = IntelQuad.Checked

        job(totalJobs - 1).mono = monoSource
        job(totalJobs - 1).mp3DelayGrave = mp3AudioDelayGrave
        job(totalJobs - 1).FrmRate = AviInfo.frameRate

        job(totalJobs - 1).difResolution = badResolution
        job(totalJobs - 1).kMatroska = keepMatroska.Checked
        job(totalJobs - 1).ajustarMat = ajustarMatriz.Checked

        job(totalJobs - 1).vgen = VideoGen

        job(totalJobs - 1).jo_sourceDTS = sourceDTS
        job(totalJobs - 1).jo_sourceAAC = sourceAAC
        job(totalJobs - 1).jo_originalDTS = originalDTS
        job(totalJobs - 1).jo_otherRateINI = otherRateINI
        job(totalJobs - 1).jo_rateINI = rateINI
        job(totalJobs - 1).jo_resINI = resINI
        job(totalJobs - 1).jo_AudioCodec = AudioCodec
        job(totalJobs - 1).jo_otherThanAVI = otherThanAVI
        job(totalJobs - 1).usarDicionario = useDic.Checked
        job(totalJobs - 1).usarEclCCE = EclCCE.Checked
        job(totalJobs - 1).vCodec = videoCodec
        job(totalJobs - 1).realAudio = realAudioB
        job(totalJobs - 1).maxBitr = dropBitrate.SelectedIndex
        job(totalJobs - 1).avgBitr = txtBitrate.Text
        job(totalJobs - 1).iMatrix = matrix.SelectedIndex
        job(totalJobs - 1).hcMatrix = matrixHCEnc.SelectedIndex
        job(totalJobs - 1).dropBit = dropBitrate.SelectedIndex
        job(totalJobs - 1).audioSk = AudioSkew
        job(totalJobs - 1).encoder = Encoder.SelectedIndex
        job(totalJobs - 1).metodo = metodoEncoding.SelectedIndex
        job(totalJobs - 1).regiao = regiaoOutput.SelectedIndex
        ' The enabled state and the tick of usarVDUB are stored separately. The later cr* fields
        ' likewise record whether each output option was enabled, next to whether it was checked.
        job(totalJobs - 1).usarVDUB = usarVDUB.Enabled
        job(totalJobs - 1).VDUBChecked = usarVDUB.Checked
        job(totalJobs - 1).qfactor = qfactor_recomendado.Text
        job(totalJobs - 1).dropHC = dropHCTemplate.SelectedIndex
        job(totalJobs - 1).dropAB = dropABit.SelectedIndex
        job(totalJobs - 1).bestquality = bestQuality.Checked
        job(totalJobs - 1).extreme = extremeQ.Checked
        job(totalJobs - 1).trellis = trellis.Checked
        job(totalJobs - 1).colarLegendas = legendasColadas.Checked
        job(totalJobs - 1).fonteLeg = fonteLegendas.SelectedIndex
        job(totalJobs - 1).tamanhoLeg = subsize.SelectedIndex
        job(totalJobs - 1).horizontalLeg = alinhamentoHorizontal.SelectedIndex
        job(totalJobs - 1).verticalLeg = alinhamentoVertical.SelectedIndex
        job(totalJobs - 1).margemLeg = margem.SelectedIndex

        ' The pass checks are tested in order, so a later checked box overrides an earlier one. If
        ' none is checked, passagem stays 0. For example, pass3 checked stores 2.
        Dim rowAjustar As Integer
        Dim passagem As Integer
        If pass1.Checked Then passagem = 0
        If pass2.Checked Then passagem = 1
        If pass3.Checked Then passagem = 2
        If pass4.Checked Then passagem = 3
        job(totalJobs - 1).passagens = passagem
        ' An empty ListBox1 gives ReDim filmes(-1), which is a zero-length array in VB.NET, and
        ' the loop below does not run.
        ReDim job(totalJobs - 1).filmes(ListBox1.Items.Count - 1)
        For rowAjustar = 0 To ListBox1.Items.Count - 1
            job(totalJobs - 1).filmes(rowAjustar) = ListBox1.Items(rowAjustar)
        Next

        ' The delays are copied element by element into new 1001-slot arrays, so limparForm
        ' resetting delaysAC3 and framesOthers afterwards does not change the saved job.
        ReDim job(totalJobs - 1).delays(1000)
        ReDim job(totalJobs - 1).frmOthers(1000)
        For rowAjustar = 0 To 1000
            job(totalJobs - 1).delays(rowAjustar) = delaysAC3(rowAjustar)
            job(totalJobs - 1).frmOthers(rowAjustar) = framesOthers(rowAjustar)
        Next

        ' Subtitle paths are copied the same way. An empty ListBox2 leaves a zero-length legendas
        ' array.
        ReDim job(totalJobs - 1).legendas(ListBox2.Items.Count - 1)
        For rowAjustar = 0 To ListBox2.Items.Count - 1
            job(totalJobs - 1).legendas(rowAjustar) = ListBox2.Items(rowAjustar)
        Next
        job(totalJobs - 1).sRoba = roba.Checked
        job(totalJobs - 1).pastaTrabalho = WorkingPath
        ' The audio track index is always stored as 0 here.
        job(totalJobs - 1).faixaAudio = 0
        job(totalJobs - 1).audioExterno = audioExterno.Text
        job(totalJobs - 1).boostStereo = boostStereo.Checked
        job(totalJobs - 1).volumeStereo = volumeStereo.Value
        job(totalJobs - 1).boostAC3 = boostAC3.Checked
        job(totalJobs - 1).volumeAC3 = volumeAC3.Value
        job(totalJobs - 1).DVDMenus = RadioButton4.Checked
        job(totalJobs - 1).series = series.Checked
        job(totalJobs - 1).enableSeries = series.Enabled
        job(totalJobs - 1).incluirUserCaps = incluirUserCaps.Checked
        job(totalJobs - 1).enableUserCaps = incluirUserCaps.Enabled
        job(totalJobs - 1).userTempo = userTempo.SelectedIndex
        job(totalJobs - 1).DVDCaps = DVDCaps
        job(totalJobs - 1).opcoes = opcoesDVD
        job(totalJobs - 1).Multiplex = fazerMultiplex.Checked
        job(totalJobs - 1).ImagemISO = fazerISO.Checked
        job(totalJobs - 1).pastaDVD = DVDAuthoring.Checked
        job(totalJobs - 1).burn = burn.Checked
        job(totalJobs - 1).gravacao = gravacao.Enabled
        job(totalJobs - 1).crMultiplex = fazerMultiplex.Enabled
        job(totalJobs - 1).crImagemISO = fazerISO.Enabled
        job(totalJobs - 1).crpastaDVD = DVDAuthoring.Enabled
        job(totalJobs - 1).crburn = burn.Enabled
        job(totalJobs - 1).crgravacao = gravacao.Enabled
        job(totalJobs - 1).audioBitrate = audioBitrate
        job(totalJobs - 1).oldAudioBitrate = oldAudioBitrate
        job(totalJobs - 1).upmix = StereoUpmix.Checked
        job(totalJobs - 1).funcaoUpmix = metodoUpmix.SelectedIndex
        job(totalJobs - 1).jFrameCount = frameCount
        job(totalJobs - 1).pathMenuMain = TextBox4.Text
        job(totalJobs - 1).pathMenuCaps = TextBox2.Text
        job(totalJobs - 1).duracaoFilme = duracaoFilme
        job(totalJobs - 1).isRealMedia = isRealMedia
        job(totalJobs - 1).burnWithNero = UseNero.Checked
        job(totalJobs - 1).burnWithImgburn = useImgBurn.Checked
        job(totalJobs - 1).sourceAC3 = sourceAC3
        job(totalJobs - 1).tamanhoCD1 = tamanhoCD1
        job(totalJobs - 1).jTotalFrames = totalFrames
        ' Only the array reference is stored. limparForm's ReDim duracoes gives the next job a new
        ' array instead of writing into this one.
        job(totalJobs - 1).duracoes = duracoes
        job(totalJobs - 1).dvdrw = DVDRW.SelectedIndex
        job(totalJobs - 1).dualCore = dualcore.Checked
        job(totalJobs - 1).thVideo = principal1.SelectedIndex
        job(totalJobs - 1).thAudio = principal2.SelectedIndex
        job(totalJobs - 1).thOutros = principal3.SelectedIndex
        job(totalJobs - 1).interlac = interlaced.Checked
        job(totalJobs - 1).AC3Canais = canaisAC3
        job(totalJobs - 1).tamanhoDVD = DVD5.SelectedIndex
        ' The first queued job enables Button12 and delJob. From the second job on, JuntarJobs
        ' becomes available, but only while the encoder index is below 5.
        If JobsList.Items.Count = 1 Then
            Button12.Enabled = True
            delJob.Enabled = True
        ElseIf JobsList.Items.Count > 1 Then
            If Encoder.SelectedIndex < 5 Then JuntarJobs.Enabled = True
        End If

        ' Joined jobs are recalculated before limparForm(False) clears the form for the next
        ' entry. The False argument keeps the current tab layout.
        If JuntarJobs.Checked = True Then calcularJobs()
        limparForm(False)
    End Sub

    ''' <summary>
    ''' Removes one element by shifting every later element down one place, then shrinks the array
    ''' by one. For example, with bounds 0 to 3 and ItemElement 1, entry 2 moves to 1 and entry 3
    ''' moves to 2, and the array is resized to 0 to 2. Error 13 is raised for a non-array and error
    ''' 9 for an index outside the bounds.
    ''' </summary>
    Public Sub ArrayRemoveItem(ByRef ItemArray() As rsJOBS, ByVal ItemElement As Integer)
        If Not IsArray(ItemArray) Then
            Err.Raise(13, , "Type Mismatch")
            Exit Sub
        End If
        Dim intTotalElements As Integer
        Dim intLowerBound As Integer
        intTotalElements = UBound(ItemArray)
        intLowerBound = LBound(ItemArray)
        If ItemElement < intLowerBound Or ItemElement > intTotalElements Then
            Err.Raise(9, , "Subscript out of Range")
            Exit Sub
        End If
        For i As Integer = ItemElement To intTotalElements - 1
            ItemArray(i) = ItemArray(i + 1)
        Next
        ' The handler covers only the resize. Any failure is raised again with the same error
        ' number and a new message. Removing the last remaining element gives ReDim Preserve to
        ' -1, which leaves an empty array.
        On Error GoTo error_handler
        ReDim Preserve ItemArray(intTotalElements - 1)
        Exit Sub
error_handler:
        Err.Raise(Err.Number, , "You must pass a resizable array to this function")
    End Sub

    ''' <summary>
    ''' The space is subtracted and the array entry removed before JobsList.Items.RemoveAt, because
    ''' removing the list item changes SelectedIndex. If nothing is selected, SelectedIndex is -1,
    ''' job(-1) throws, and control jumps to error_handler with nothing removed.
    ''' </summary>
    Private Sub delJob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles delJob.Click
        On Error GoTo error_handler
        If JobsList.Items.Count = 0 Then Exit Sub
        jobsSpace = jobsSpace - job(JobsList.SelectedIndex).space
        ArrayRemoveItem(job, JobsList.SelectedIndex)
        JobsList.Items.RemoveAt(JobsList.SelectedIndex)
        ' totalJobs is reset from the list count so the next addJob_Click appends at the right
        ' index.
        totalJobs = JobsList.Items.Count

        If JobsList.Items.Count > 0 Then
            If Encoder.SelectedIndex < 5 Then JuntarJobs.Enabled = True
            Button12.Enabled = True
            delJob.Enabled = True
        Else
            JuntarJobs.Enabled = False
            Button12.Enabled = False
            delJob.Enabled = False
        End If

        ' When one or no job remains, joining is turned off. With exactly one job left, JuntarJobs
        ' is enabled a few lines above and then disabled here, so it ends disabled. jobsMenu and
        ' menuDefs are disabled and txtBitrateJobs is cleared.
        If JobsList.Items.Count > 1 Then
            If JuntarJobs.Checked = True Then calcularJobs()
        Else
            JuntarJobs.Enabled = False
            jobsMenu.Enabled = False
            menuDefs.Enabled = False
            txtBitrateJobs.Text = ""
        End If
        limparForm(False)
' Any error raised in delJob_Click lands here and the handler ends without a message.
error_handler:
    End Sub


End Class
