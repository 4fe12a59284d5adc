' Moves a job's settings between the stored job records and the main form, and closes known popup
' windows. loadJob and CarregarJob read job(jobInx) into the controls and the form-level fields.
' Button12_Click writes the same values back into the job selected in jobsList. The two directions
' must stay field-for-field symmetric, including the 1001-entry delay and frame arrays and the 0–3
' pass code, or a saved job will reload differently. VDubWarnings looks for one of a fixed list of
' window titles and posts WM_CLOSE to the first one it finds. Every method uses On Error GoTo, so
' any failure silently ends it at its jump label.
Imports System.IO
Imports Microsoft.Win32
Imports System
Imports System.Resources
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Restores every setting of job(jobInx) into the form and its module-level fields. The
    ''' protection calls at the end run only when protec is True, which is the only difference in
    ''' behaviour from CarregarJob apart from how the working path is shown.
    ''' </summary>
    Private Sub loadJob(ByVal jobInx As Integer, Optional ByVal protec As Boolean = False)
        ' Any runtime error, such as an out-of-range SelectedIndex, a Nothing array or a bad path,
        ' skips straight to jump. Every control after the failing line then keeps its previous
        ' value, so the form can end up half-loaded with no message.
        On Error GoTo jump

        Dim n1 As Integer
        ' Copies indices 0 to 1000 (1001 entries) element by element into the form's own arrays
        ' rather than assigning the array, so the form and the job do not share one array object.
        ' Both sides need at least 1001 slots, otherwise the loop throws and the rest of the
        ' restore is skipped.
        For n1 = 0 To 1000
            delaysAC3(n1) = job(jobInx).delays(n1)
            framesOthers(n1) = job(jobInx).frmOthers(n1)
        Next
        AudioSkew = job(jobInx).audioSk
        Encoder.SelectedIndex = job(jobInx).encoder
        regiaoOutput.SelectedIndex = job(jobInx).regiao
        videoCodec = job(jobInx).vCodec
        AudioRat = job(jobInx).audioRate
        hcSilent.Checked = job(jobInx).hcSilent
        srtCharset.SelectedIndex = job(jobInx).lCharset
        QuantCHAR.SelectedIndex = job(jobInx).quantchar
        metodoEncoding.SelectedIndex = job(jobInx).metodo
        legendasColadas.Checked = job(jobInx).colarLegendas
        fonteLegendas.SelectedIndex = job(jobInx).fonteLeg
        subsize.SelectedIndex = job(jobInx).tamanhoLeg
        alinhamentoHorizontal.SelectedIndex = job(jobInx).horizontalLeg
        alinhamentoVertical.SelectedIndex = job(jobInx).verticalLeg
        ' Decodes the pass code written by Button12_Click: 0 selects pass1 and 3 selects pass4.
        ' Any other value matches no case and leaves the radio buttons as they were.
        Select Case job(jobInx).passagens
            Case 0
                pass1.Checked = True
            Case 1
                pass2.Checked = True
            Case 2
                pass3.Checked = True
            Case 3
                pass4.Checked = True
        End Select
        ' Clearing first makes the list hold exactly the job's files. An empty job array gives a
        ' loop from 0 to -1, which adds nothing, while a Nothing array throws on .Length and
        ' aborts the load.
        ListBox1.Items.Clear()
        Dim n As Integer
        For n = 0 To job(jobInx).filmes.Length - 1
            ListBox1.Items.Add(job(jobInx).filmes(n))
        Next
        ListBox2.Items.Clear()
        For n = 0 To job(jobInx).legendas.Length - 1
            ListBox2.Items.Add(job(jobInx).legendas(n))
        Next
        bugPlaytime = job(jobInx).bugPlaytime
        trackMKV = job(jobInx).trackMKV
        EclCCE.Checked = job(jobInx).usarEclCCE
        ARWidescreen = job(jobInx).arWide
        badResolution = job(jobInx).difResolution
        IntelQuad.Checked = job(jobInx).HCEncQuad
        useDic.Checked = job(jobInx).usarDicionario
        audioExterno.Text = job(jobInx).audioExterno
        ' GetFullPath turns a relative stored folder into an absolute one against the current
        ' directory for display only; WorkingPath keeps the stored text. An empty or malformed
        ' path throws here and ends the load, which CarregarJob avoids by showing the raw value.
        TextBox1.Text = System.IO.Path.GetFullPath(job(jobInx).pastaTrabalho)
        WorkingPath = job(jobInx).pastaTrabalho
        monoSource = job(jobInx).mono
        sourceAC3 = job(jobInx).sourceAC3
        realAudioB = job(jobInx).realAudio
        mp3AudioDelayGrave = job(jobInx).mp3DelayGrave
        dropABit.SelectedIndex = job(jobInx).dropAB
        boostStereo.Checked = job(jobInx).boostStereo
        volumeStereo.Value = job(jobInx).volumeStereo
        boostAC3.Checked = job(jobInx).boostAC3
        volumeAC3.Value = job(jobInx).volumeAC3
        ' dropBitrate.SelectedIndex is set again below from maxBitr, and that later value is the
        ' one that stays. Button12_Click stores the same index in both dropBit and maxBitr, so
        ' they normally agree.
        dropBitrate.SelectedIndex = job(jobInx).dropBit
        usarVDUB.Enabled = job(jobInx).usarVDUB
        usarVDUB.Checked = job(jobInx).VDUBChecked
        ajustarMatriz.Checked = job(jobInx).ajustarMat
        qfactor_recomendado.Text = job(jobInx).qfactor
        dropBitrate.SelectedIndex = job(jobInx).maxBitr
        txtBitrate.Text = job(jobInx).avgBitr
        ' Reads the visible bitrate text from the selected item. If the restored index is -1,
        ' SelectedItem is Nothing and this line throws, ending the load here.
        maxbitrate = dropBitrate.SelectedItem.ToString
        RadioButton4.Checked = job(jobInx).DVDMenus
        series.Checked = job(jobInx).series
        series.Enabled = job(jobInx).enableSeries
        matrix.SelectedIndex = job(jobInx).iMatrix
        matrixHCEnc.SelectedIndex = job(jobInx).hcMatrix
        incluirUserCaps.Checked = job(jobInx).incluirUserCaps
        incluirUserCaps.Enabled = job(jobInx).enableUserCaps
        userTempo.SelectedIndex = job(jobInx).userTempo
        DVDCaps = job(jobInx).DVDCaps
        opcoesDVD = job(jobInx).opcoes
        audioBitrate = job(jobInx).audioBitrate
        oldAudioBitrate = job(jobInx).oldAudioBitrate
        StereoUpmix.Checked = job(jobInx).upmix
        metodoUpmix.SelectedIndex = job(jobInx).funcaoUpmix
        frameCount = job(jobInx).jFrameCount
        TextBox4.Text = job(jobInx).pathMenuMain
        TextBox2.Text = job(jobInx).pathMenuCaps
        ' The path fields are read back from the text boxes just filled, so they always match what
        ' the user sees.
        pathMenuMain = TextBox4.Text
        pathMenuCaps = TextBox2.Text
        margem.SelectedIndex = job(jobInx).margemLeg
        duracaoFilme = job(jobInx).duracaoFilme
        isRealMedia = job(jobInx).isRealMedia
        UseNero.Checked = job(jobInx).burnWithNero
        useImgBurn.Checked = job(jobInx).burnWithImgburn
        tamanhoCD1 = job(jobInx).tamanhoCD1
        totalFrames = job(jobInx).jTotalFrames
        duracoes = job(jobInx).duracoes
        fazerMultiplex.Checked = job(jobInx).Multiplex
        fazerISO.Checked = job(jobInx).ImagemISO
        DVDAuthoring.Checked = job(jobInx).pastaDVD
        burn.Checked = job(jobInx).burn
        ' This Enabled state is overwritten by crgravacao further down. Both fields are saved from
        ' gravacao.Enabled, so the final value is the same either way.
        gravacao.Enabled = job(jobInx).gravacao
        fazerMultiplex.Enabled = job(jobInx).crMultiplex
        fazerISO.Enabled = job(jobInx).crImagemISO
        DVDAuthoring.Enabled = job(jobInx).crpastaDVD
        burn.Enabled = job(jobInx).crburn
        gravacao.Enabled = job(jobInx).crgravacao
        roba.Checked = job(jobInx).sRoba
        DVDRW.SelectedIndex = job(jobInx).dvdrw
        ' Every tab is switched on first. The menus and subtitles tabs are then narrowed just
        ' below to the authoring and multiplex checkboxes, so those later lines decide their final
        ' state.
        TabCodificacao1.Enabled = True
        TabLog.Enabled = True
        TabLegendas.Enabled = True
        TabAuthoring.Enabled = True
        TabMenus.Enabled = True
        TabCodificacao2.Enabled = True
        If ListBox2.Items.Count > 0 Then TabLegendas.Enabled = True
        dualcore.Checked = job(jobInx).dualCore
        principal1.SelectedIndex = job(jobInx).thVideo
        principal2.SelectedIndex = job(jobInx).thAudio
        principal3.SelectedIndex = job(jobInx).thOutros
        ' Menus are only editable when DVD authoring is on, and subtitles only when multiplexing
        ' is on. These checkbox states were restored above, so they must be set before these lines
        ' run.
        TabMenus.Enabled = DVDAuthoring.Checked
        TabLegendas.Enabled = fazerMultiplex.Checked
        ' With pasted subtitles, vertical alignment has no effect, so it and its label are
        ' disabled. colarLegendas mirrors the checkbox for code that reads the field instead of
        ' the control.
        If legendasColadas.Checked Then
            Label12.Enabled = False
            alinhamentoVertical.Enabled = False
            colarLegendas = True
        Else
            Label12.Enabled = True
            alinhamentoVertical.Enabled = True
            colarLegendas = False
        End If

        interlaced.Checked = job(jobInx).interlac
        canaisAC3 = job(jobInx).AC3Canais

        dropHCTemplate.SelectedIndex = job(jobInx).dropHC
        bestQuality.Checked = job(jobInx).bestquality
        extremeQ.Checked = job(jobInx).extreme
        trellis.Checked = job(jobInx).trellis

        VideoGen = job(jobInx).vgen
        sourceDTS = job(jobInx).jo_sourceDTS
        sourceAAC = job(jobInx).jo_sourceAAC
        originalDTS = job(jobInx).jo_originalDTS
        otherRateINI = job(jobInx).jo_otherRateINI
        rateINI = job(jobInx).jo_rateINI
        resINI = job(jobInx).jo_resINI
        AudioCodec = job(jobInx).jo_AudioCodec
        otherThanAVI = job(jobInx).jo_otherThanAVI
        keepMatroska.Checked = job(jobInx).kMatroska
        DVD5.SelectedIndex = job(jobInx).tamanhoDVD
        ' Protection runs only on request. protegerOutros gets True as its first argument only
        ' when jobsList is empty, and it runs only for jobs whose source was flagged otherThanAVI.
        If protec Then proteger()
        If protec And otherThanAVI Then
            If jobsList.Items.Count > 0 Then
                protegerOutros(False, True)
            Else
                protegerOutros(True, True)
            End If
        End If

' Shared exit point for both normal completion and any error raised above.
jump:

    End Sub
    ''' <summary>
    ''' Performs the same restore as loadJob, but always runs the protection step and puts the
    ''' stored working path into TextBox1 unchanged. A relative or empty path therefore does not
    ''' abort this load, whereas loadJob's GetFullPath call would.
    ''' </summary>
    Private Sub CarregarJob(ByVal jobInx As Integer)

        ' As in loadJob, any error leaves the remaining controls untouched and exits silently.
        On Error GoTo jump
        Dim n1 As Integer
        For n1 = 0 To 1000
            delaysAC3(n1) = job(jobInx).delays(n1)
            framesOthers(n1) = job(jobInx).frmOthers(n1)
        Next
        AudioSkew = job(jobInx).audioSk
        Encoder.SelectedIndex = job(jobInx).encoder
        regiaoOutput.SelectedIndex = job(jobInx).regiao
        videoCodec = job(jobInx).vCodec
        AudioRat = job(jobInx).audioRate
        hcSilent.Checked = job(jobInx).hcSilent
        srtCharset.SelectedIndex = job(jobInx).lCharset
        QuantCHAR.SelectedIndex = job(jobInx).quantchar
        metodoEncoding.SelectedIndex = job(jobInx).metodo
        legendasColadas.Checked = job(jobInx).colarLegendas
        fonteLegendas.SelectedIndex = job(jobInx).fonteLeg
        subsize.SelectedIndex = job(jobInx).tamanhoLeg
        alinhamentoHorizontal.SelectedIndex = job(jobInx).horizontalLeg
        alinhamentoVertical.SelectedIndex = job(jobInx).verticalLeg
        ' Same 0–3 pass code as loadJob; an unknown code leaves the pass radios unchanged.
        Select Case job(jobInx).passagens
            Case 0
                pass1.Checked = True
            Case 1
                pass2.Checked = True
            Case 2
                pass3.Checked = True
            Case 3
                pass4.Checked = True
        End Select
        ListBox1.Items.Clear()
        Dim n As Integer
        For n = 0 To job(jobInx).filmes.Length - 1
            ListBox1.Items.Add(job(jobInx).filmes(n))
        Next
        ListBox2.Items.Clear()
        For n = 0 To job(jobInx).legendas.Length - 1
            ListBox2.Items.Add(job(jobInx).legendas(n))
        Next
        bugPlaytime = job(jobInx).bugPlaytime
        trackMKV = job(jobInx).trackMKV
        EclCCE.Checked = job(jobInx).usarEclCCE
        ARWidescreen = job(jobInx).arWide
        badResolution = job(jobInx).difResolution
        IntelQuad.Checked = job(jobInx).HCEncQuad
        useDic.Checked = job(jobInx).usarDicionario
        audioExterno.Text = job(jobInx).audioExterno
        ' Shown exactly as stored, with no normalisation to a full path.
        TextBox1.Text = job(jobInx).pastaTrabalho
        WorkingPath = job(jobInx).pastaTrabalho
        monoSource = job(jobInx).mono
        sourceAC3 = job(jobInx).sourceAC3
        realAudioB = job(jobInx).realAudio
        mp3AudioDelayGrave = job(jobInx).mp3DelayGrave
        dropABit.SelectedIndex = job(jobInx).dropAB
        boostStereo.Checked = job(jobInx).boostStereo
        volumeStereo.Value = job(jobInx).volumeStereo
        boostAC3.Checked = job(jobInx).boostAC3
        volumeAC3.Value = job(jobInx).volumeAC3
        dropBitrate.SelectedIndex = job(jobInx).dropBit
        usarVDUB.Enabled = job(jobInx).usarVDUB
        usarVDUB.Checked = job(jobInx).VDUBChecked
        ajustarMatriz.Checked = job(jobInx).ajustarMat
        qfactor_recomendado.Text = job(jobInx).qfactor
        ' The second assignment to dropBitrate wins; the next line then throws if the resulting
        ' index is -1.
        dropBitrate.SelectedIndex = job(jobInx).maxBitr
        txtBitrate.Text = job(jobInx).avgBitr
        maxbitrate = dropBitrate.SelectedItem.ToString
        RadioButton4.Checked = job(jobInx).DVDMenus
        series.Checked = job(jobInx).series
        series.Enabled = job(jobInx).enableSeries
        matrix.SelectedIndex = job(jobInx).iMatrix
        matrixHCEnc.SelectedIndex = job(jobInx).hcMatrix
        incluirUserCaps.Checked = job(jobInx).incluirUserCaps
        incluirUserCaps.Enabled = job(jobInx).enableUserCaps
        userTempo.SelectedIndex = job(jobInx).userTempo
        DVDCaps = job(jobInx).DVDCaps
        opcoesDVD = job(jobInx).opcoes
        audioBitrate = job(jobInx).audioBitrate
        oldAudioBitrate = job(jobInx).oldAudioBitrate
        StereoUpmix.Checked = job(jobInx).upmix
        metodoUpmix.SelectedIndex = job(jobInx).funcaoUpmix
        frameCount = job(jobInx).jFrameCount
        TextBox4.Text = job(jobInx).pathMenuMain
        TextBox2.Text = job(jobInx).pathMenuCaps
        pathMenuMain = TextBox4.Text
        pathMenuCaps = TextBox2.Text
        margem.SelectedIndex = job(jobInx).margemLeg
        duracaoFilme = job(jobInx).duracaoFilme
        isRealMedia = job(jobInx).isRealMedia
        UseNero.Checked = job(jobInx).burnWithNero
        useImgBurn.Checked = job(jobInx).burnWithImgburn
        tamanhoCD1 = job(jobInx).tamanhoCD1
        totalFrames = job(jobInx).jTotalFrames
        duracoes = job(jobInx).duracoes
        fazerMultiplex.Checked = job(jobInx).Multiplex
        fazerISO.Checked = job(jobInx).ImagemISO
        DVDAuthoring.Checked = job(jobInx).pastaDVD
        burn.Checked = job(jobInx).burn
        gravacao.Enabled = job(jobInx).gravacao
        fazerMultiplex.Enabled = job(jobInx).crMultiplex
        fazerISO.Enabled = job(jobInx).crImagemISO
        DVDAuthoring.Enabled = job(jobInx).crpastaDVD
        burn.Enabled = job(jobInx).crburn
        gravacao.Enabled = job(jobInx).crgravacao
        roba.Checked = job(jobInx).sRoba
        DVDRW.SelectedIndex = job(jobInx).dvdrw
        TabCodificacao1.Enabled = True
        TabLog.Enabled = True
        TabLegendas.Enabled = True
        TabAuthoring.Enabled = True
        TabMenus.Enabled = True
        TabCodificacao2.Enabled = True
        If ListBox2.Items.Count > 0 Then TabLegendas.Enabled = True
        dualcore.Checked = job(jobInx).dualCore
        principal1.SelectedIndex = job(jobInx).thVideo
        principal2.SelectedIndex = job(jobInx).thAudio
        principal3.SelectedIndex = job(jobInx).thOutros
        TabMenus.Enabled = DVDAuthoring.Checked
        TabLegendas.Enabled = fazerMultiplex.Checked
        If legendasColadas.Checked Then
            Label12.Enabled = False
            alinhamentoVertical.Enabled = False
            colarLegendas = True
        Else
            Label12.Enabled = True
            alinhamentoVertical.Enabled = True
            colarLegendas = False
        End If

        interlaced.Checked = job(jobInx).interlac
        canaisAC3 = job(jobInx).AC3Canais

        dropHCTemplate.SelectedIndex = job(jobInx).dropHC
        bestQuality.Checked = job(jobInx).bestquality
        extremeQ.Checked = job(jobInx).extreme
        trellis.Checked = job(jobInx).trellis

        VideoGen = job(jobInx).vgen
        sourceDTS = job(jobInx).jo_sourceDTS
        sourceAAC = job(jobInx).jo_sourceAAC
        originalDTS = job(jobInx).jo_originalDTS
        otherRateINI = job(jobInx).jo_otherRateINI
        rateINI = job(jobInx).jo_rateINI
        resINI = job(jobInx).jo_resINI
        AudioCodec = job(jobInx).jo_AudioCodec
        otherThanAVI = job(jobInx).jo_otherThanAVI
        keepMatroska.Checked = job(jobInx).kMatroska
        DVD5.SelectedIndex = job(jobInx).tamanhoDVD
        ' Unlike loadJob, protection is unconditional here; only the protegerOutros step still
        ' depends on otherThanAVI and on whether jobsList is empty.
        proteger()
        If otherThanAVI Then
            If jobsList.Items.Count > 0 Then
                protegerOutros(False, True)
            Else
                protegerOutros(True, True)
            End If
        End If
jump:
    End Sub

    ''' <summary>
    ''' Saves the current form state into the job selected in jobsList, writing the fields that
    ''' loadJob and CarregarJob later read back. It then updates the job buttons, recalculates
    ''' joined jobs if requested and clears the form.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click

        ' When nothing is selected, num2 is -1 and the first job(num2) access fails for an array
        ' or list, so the handler skips to jump without saving anything.
        On Error GoTo jump

        Dim num2, n As Integer
        num2 = jobsList.SelectedIndex
        ' Stores the selected audio bitrate item, or 320 when no item is selected.
        If Not IsNothing(dropABit.SelectedItem) Then
            job(num2).ValorAudioB = dropABit.SelectedItem
        Else
            job(num2).ValorAudioB = 320
        End If
        job(num2).lCharset = srtCharset.SelectedIndex
        job(num2).mp3DelayGrave = mp3AudioDelayGrave

        ' All remaining fields go to the same job element, so a failure partway leaves that job
        ' partly updated with old values in the fields after the failing line.
        With job(num2)
            .FrmRate = AviInfo.frameRate
            .difResolution = badResolution
            .kMatroska = keepMatroska.Checked
            .ajustarMat = ajustarMatriz.Checked
            .vgen = VideoGen
            .jo_sourceDTS = sourceDTS
            .jo_sourceAAC = sourceAAC
            .jo_originalDTS = originalDTS
            .jo_otherRateINI = otherRateINI
            .jo_rateINI = rateINI
            .jo_resINI = resINI
            .jo_AudioCodec = AudioCodec
            .jo_otherThanAVI = otherThanAVI
            .usarDicionario = useDic.Checked
            .usarEclCCE = EclCCE.Checked
            .vCodec = videoCodec
            .realAudio = realAudioB
            .maxBitr = dropBitrate.SelectedIndex
            .avgBitr = txtBitrate.Text
            .iMatrix = matrix.SelectedIndex
            .hcMatrix = matrixHCEnc.SelectedIndex
            .dropBit = dropBitrate.SelectedIndex
            .audioSk = AudioSkew
            .encoder = Encoder.SelectedIndex
            .metodo = metodoEncoding.SelectedIndex
            .regiao = regiaoOutput.SelectedIndex
            .usarVDUB = usarVDUB.Enabled
            .VDUBChecked = usarVDUB.Checked
            .qfactor = qfactor_recomendado.Text
            .dropHC = dropHCTemplate.SelectedIndex
            .dropAB = dropABit.SelectedIndex
            .bestquality = bestQuality.Checked
            .extreme = extremeQ.Checked
            .trellis = trellis.Checked
            .colarLegendas = legendasColadas.Checked
            .fonteLeg = fonteLegendas.SelectedIndex
            .tamanhoLeg = subsize.SelectedIndex
            .horizontalLeg = alinhamentoHorizontal.SelectedIndex
            .verticalLeg = alinhamentoVertical.SelectedIndex
            .margemLeg = margem.SelectedIndex
            ' Checks the radios in order, so if several were checked the last one wins. If none is
            ' checked, passes stays 0, which the loaders turn back into pass1.
            Dim passes As Integer
            If pass1.Checked = True Then passes = 0
            If pass2.Checked = True Then passes = 1
            If pass3.Checked = True Then passes = 2
            If pass4.Checked = True Then passes = 3
            .passagens = passes
            ' VB array bounds are upper indices: with 3 files this is New String(2), giving slots
            ' 0 to 2. An empty list gives New String(-1), a zero-length array that the loaders
            ' handle with a loop that runs no times.
            .filmes = New String(ListBox1.Items.Count - 1) {}
            For n = 0 To ListBox1.Items.Count - 1
                .filmes(n) = ListBox1.Items.Item(n)
            Next
            ' New String(1000) yields 1001 slots, matching the 0-to-1000 loops in both loaders.
            ' Fresh arrays keep the saved job independent of later edits to delaysAC3 and
            ' framesOthers.
            .delays = New String(1000) {}
            .frmOthers = New String(1000) {}
            For n = 0 To 1000
                .delays(n) = delaysAC3(n)
                .frmOthers(n) = framesOthers(n)
            Next
            .legendas = New String(ListBox2.Items.Count - 1) {}
            For n = 0 To ListBox2.Items.Count - 1
                .legendas(n) = ListBox2.Items.Item(n)
            Next
            .sRoba = roba.Checked
            .pastaTrabalho = WorkingPath
            ' The audio track index is always saved as 0, whatever was chosen before.
            .faixaAudio = 0
            .audioExterno = audioExterno.Text
            .boostStereo = boostStereo.Checked
            .volumeStereo = volumeStereo.Value
            .boostAC3 = boostAC3.Checked
            .volumeAC3 = volumeAC3.Value
            .DVDMenus = RadioButton4.Checked
            .series = series.Checked
            .enableSeries = series.Enabled
            .incluirUserCaps = incluirUserCaps.Checked
            .enableUserCaps = incluirUserCaps.Enabled
            .userTempo = userTempo.SelectedIndex
            .DVDCaps = DVDCaps
            .opcoes = opcoesDVD
            .Multiplex = fazerMultiplex.Checked
            .ImagemISO = fazerISO.Checked
            .pastaDVD = DVDAuthoring.Checked
            .burn = burn.Checked
            ' gravacao and crgravacao both hold gravacao.Enabled; the loaders assign both, and the
            ' crgravacao assignment comes last.
            .gravacao = gravacao.Enabled
            .crMultiplex = fazerMultiplex.Enabled
            .crImagemISO = fazerISO.Enabled
            .crpastaDVD = DVDAuthoring.Enabled
            .crburn = burn.Enabled
            .crgravacao = gravacao.Enabled
            .audioBitrate = audioBitrate
            .oldAudioBitrate = oldAudioBitrate
            .upmix = StereoUpmix.Checked
            .funcaoUpmix = metodoUpmix.SelectedIndex
            .jFrameCount = frameCount
            .pathMenuMain = TextBox4.Text
            .pathMenuCaps = TextBox2.Text
            .duracaoFilme = duracaoFilme
            .isRealMedia = isRealMedia
            .burnWithNero = UseNero.Checked
            .burnWithImgburn = useImgBurn.Checked
            .sourceAC3 = sourceAC3
            .tamanhoCD1 = tamanhoCD1
            .jTotalFrames = totalFrames
            .duracoes = duracoes
            .dvdrw = DVDRW.SelectedIndex
            .dualCore = dualcore.Checked
            .thVideo = principal1.SelectedIndex
            .thAudio = principal2.SelectedIndex
            .thOutros = principal3.SelectedIndex
            .interlac = interlaced.Checked
            .AC3Canais = canaisAC3
            .tamanhoDVD = DVD5.SelectedIndex
        End With
        ' Joining and deleting only make sense with two or more jobs. JuntarJobs is additionally
        ' limited to Encoder indices below 5, for example index 4 enables it and index 5 does not.
        If jobsList.Items.Count > 1 Then
            If Encoder.SelectedIndex < 5 Then JuntarJobs.Enabled = True
            Button12.Enabled = True
            delJob.Enabled = True
        End If
        ' calcularJobs runs only when joining is ticked. limparForm(False) comes last so that
        ' every value above has already been read from the controls before they are reset.
        If JuntarJobs.Checked = True Then calcularJobs()
        limparForm(False)
jump:

    End Sub
    ''' <summary>
    ''' Closes one popup window per call by title. A "VirtualDub Warning" window is checked first;
    ''' otherwise a fixed chain of titles is tried in order and the first match receives WM_CLOSE.
    ''' If nothing matches, the method returns without posting anything.
    ''' </summary>
    Private Sub VDubWarnings()
        On Error GoTo jump
        Dim div1 As String
        ' div1 to div18 are titles of the same ffmpeg application-error dialog in several
        ' interface languages and letter-case variants, so the dialog is found whatever language
        ' the system uses.
        div1 = "ffmpeg.exe - Erro de aplicação"
        Dim div2, div3, div4, div5, div6, div7, div8, div9, div10 As String
        div2 = "ffmpeg.exe - Erro de Aplicação"
        div3 = "ffmpeg.exe - Application Error"
        div4 = "ffmpeg.exe - Application error"
        div5 = "ffmpeg.exe - Erro na Aplicação"
        div6 = "ffmpeg.exe - Erro na aplicação"
        div7 = "ffmpeg.exe - Erro da Aplicação"
        div8 = "ffmpeg.exe - Erro da aplicação"
        div9 = "ffmpeg.exe - Erro do aplicativo"
        div10 = "ffmpeg.exe - Erro de aplicativo"
        Dim div11, div12, div13, div14, div15, div16, div17, div18 As String
        div11 = "ffmpeg.exe - Toepassingsfout"
        div12 = "ffmpeg.exe - Erreur d'application"
        div13 = "ffmpeg.exe - Sovellusvirhe"
        div14 = "ffmpeg.exe - Fehler in Anwendung"
        div15 = "ffmpeg.exe - Fehler in anwendung"
        div16 = "ffmpeg.exe - Error de aplicación"
        div17 = "ffmpeg.exe - Error de aplicacion"
        div18 = "ffmpeg.exe - Errore di applicazione"

        Dim wins As Integer
        Dim winsn As String = Nothing
        winsn = "VirtualDub Warning"
        ' With Nothing as the class name, FindWindow matches any top-level window with this exact
        ' title and returns 0 when none exists. "If wins Then" treats any non-zero handle as True.
        wins = FindWindow(Nothing, winsn)
        ' PostMessage queues the close request and returns without waiting for the window to
        ' actually close.
        If wins Then PostMessage(wins, WM_CLOSE, 0, 0)

        ' The chain tries AC3Filter, ActiveMovie, div1 to div17, XviD Status, VirtualDub Warning
        ' again, div18 and finally "Microsoft Windows". Each lookup runs only when every earlier
        ' one returned 0, so the first hit stops the search.
        If wins = 0 Then
            winsn = Nothing
            winsn = "AC3Filter control: ffmpeg.exe - Application Error"
            wins = FindWindow(Nothing, winsn)

            If wins = 0 Then

                winsn = Nothing
                winsn = "ActiveMovie Window: ffmpeg.exe - Application Error"
                wins = FindWindow(Nothing, winsn)

                If wins = 0 Then

                    winsn = Nothing
                    wins = FindWindow(Nothing, div1)

                    If wins = 0 Then

                        winsn = Nothing
                        wins = FindWindow(Nothing, div2)
                        If wins = 0 Then

                            winsn = Nothing
                            wins = FindWindow(Nothing, div3)
                            If wins = 0 Then

                                winsn = Nothing
                                wins = FindWindow(Nothing, div4)
                                If wins = 0 Then

                                    winsn = Nothing
                                    wins = FindWindow(Nothing, div5)
                                    If wins = 0 Then
                                        winsn = Nothing
                                        wins = FindWindow(Nothing, div6)
                                        If wins = 0 Then
                                            winsn = Nothing
                                            wins = FindWindow(Nothing, div7)
                                            If wins = 0 Then
                                                winsn = Nothing
                                                wins = FindWindow(Nothing, div8)
                                                If wins = 0 Then
                                                    winsn = Nothing
                                                    wins = FindWindow(Nothing, div9)
                                                    If wins = 0 Then
                                                        winsn = Nothing
                                                        wins = FindWindow(Nothing, div10)
                                                        If wins = 0 Then
                                                            winsn = Nothing
                                                            wins = FindWindow(Nothing, div11)
                                                            If wins = 0 Then
                                                                winsn = Nothing
                                                                wins = FindWindow(Nothing, div12)
                                                                If wins = 0 Then
                                                                    winsn = Nothing
                                                                    wins = FindWindow(Nothing, div13)
                                                                    If wins = 0 Then
                                                                        winsn = Nothing
                                                                        wins = FindWindow(Nothing, div14)
                                                                        If wins = 0 Then
                                                                            winsn = Nothing
                                                                            wins = FindWindow(Nothing, div15)
                                                                            If wins = 0 Then
                                                                                winsn = Nothing
                                                                                wins = FindWindow(Nothing, div16)
                                                                                If wins = 0 Then
                                                                                    winsn = Nothing
                                                                                    wins = FindWindow(Nothing, div17)
                                                                                    If wins = 0 Then
                                                                                        winsn = Nothing
                                                                                        winsn = "XviD Status"
                                                                                        wins = FindWindow(Nothing, winsn)
                                                                                        If wins = 0 Then
                                                                                            winsn = Nothing
                                                                                            winsn = "VirtualDub Warning"
                                                                                            wins = FindWindow(Nothing, winsn)
                                                                                            If wins = 0 Then
                                                                                                winsn = Nothing
                                                                                                wins = FindWindow(Nothing, div18)
                                                                                                If wins = 0 Then
                                                                                                    winsn = Nothing
                                                                                                    winsn = "Microsoft Windows"
                                                                                                    wins = FindWindow(Nothing, winsn)
                                                                                                    ' No title in the chain matched, so the method
                                                                                                    ' returns without posting any message.
                                                                                                    If wins = 0 Then
                                                                                                        Exit Sub
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Closes whichever title from div1 onward was found; reaching here means one
                    ' lookup returned a non-zero handle.
                    If wins Then PostMessage(wins, WM_CLOSE, 0, 0)
                Else
                    ' Reached when the ActiveMovie window title was found.
                    If wins Then PostMessage(wins, WM_CLOSE, 0, 0)
                End If
            Else
                ' Reached when the AC3Filter control title was found.
                If wins Then PostMessage(wins, WM_CLOSE, 0, 0)
            End If

        Else
            ' Reached when the first "VirtualDub Warning" lookup succeeded, before any other title
            ' was tried.
            If wins Then PostMessage(wins, WM_CLOSE, 0, 0)
        End If
' Errors from the window API calls skip to here and end the method silently.
jump:
    End Sub

End Class
