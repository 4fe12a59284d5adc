Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ' The CCE job lists that threadVideo picks by source. criarScriptAVS already opens each
    ' source as its type needs; what sets them apart here is whether script.avs conforms the frame
    ' rate to the region (AssumeFPS), which only the AVI script without stereo upmix does.
    Private Sub prepareECL_SP1()
        prepararECL(1, True)
    End Sub

    Private Sub prepareECL_SP1_Other()
        prepararECL(1, False)
    End Sub

    Private Sub prepareECL_SP1_upmix()
        prepararECL(1, False)
    End Sub

    Private Sub prepareECL_SP2()
        prepararECL(2, True)
    End Sub

    Private Sub prepareECL_SP2_Other()
        prepararECL(2, False)
    End Sub

    Private Sub prepareECL_SP2_upmix()
        prepararECL(2, False)
    End Sub

    ''' <summary>
    ''' Fills the encoder control list that loadCCEVersionECL put in CCL.Text for CCE-SP1 (versao 1)
    ''' or CCE-SP2 (versao 2), writes script.avs through criarScriptAVS and the list as
    ''' template.ecl, both in WorkingPath. retimado: script.avs runs at the region's frame rate;
    ''' otherwise it keeps the source's.
    ''' </summary>
    Private Sub prepararECL(ByVal versao As Integer, ByVal retimado As Boolean)
        Dim ecl As String = CCL.Text
        ' The name of the first file without its extension, dots made underscores: my.film.avi gives my_film.
        Dim nome As String = Replace(System.IO.Path.GetFileNameWithoutExtension(ListBox1.Items(0)), ".", "_")
        Dim frames As String = frameCount
        Dim juntos As Boolean = jobsList.Items.Count > 0 And JuntarJobs.Checked And txtBitrateJobs.Text <> ""
        Dim taxa As String = txtBitrate.Text
        Dim maximo As String = maxbitrate
        Dim minimo As String = minbitrate
        Dim passe As String = ""
        Dim modo As String = "2"
        Dim qf, radio, altura, fps, razao As String
        Dim regiao, unidade As Integer
        Dim tam1, tam2 As Long

        If frameCount = 0 Then frames = totalFrames
        If juntos Then taxa = txtBitrateJobs.Text

        ' The last checked pass wins; one pass runs in mode 0, the others in mode 2.
        If pass1.Checked Then passe = "0" : modo = "0"
        If pass2.Checked Then passe = "1" : modo = "2"
        If pass3.Checked Then passe = "2" : modo = "2"
        If pass4.Checked Then passe = "3" : modo = "2"

        ' One pass takes the computed Q factor, multipass a fixed 15 for joined jobs and 40 otherwise.
        If pass1.Checked And juntos Then
            qf = getJobsQFactor()
        ElseIf pass1.Checked Then
            qf = qfactor_recomendado.Text
        ElseIf juntos Then
            qf = "15"
        Else
            qf = "40"
        End If

        Select Case opcoesDVD.widescreen
            Case 0
                radio = "2"
            Case 1
                radio = "3"
            Case Else
                If opcoesDVD.source_widescreen = 0 Then radio = "2" Else radio = "3"
        End Select

        ' PAL is region 4 in SP1 and 3 in SP2, NTSC one more.
        If regiaoOutput.SelectedIndex = 0 Then
            regiao = 4
            altura = "576"
        Else
            regiao = 5
            altura = "480"
        End If
        If versao = 2 Then regiao = regiao - 1

        ' The frame rate CCE is told: 25 for PAL output when retimed or from a PAL source, 29.97
        ' for an NTSC source above 29 that keeps its rate, else 23.976 (as prepareECL_SP2_MKV).
        ' tam1 / tam2 is the size of a frame at that rate (4800, 4004, about 5005).
        fps = "1" : unidade = 2997 : razao = "2997/125" : tam1 = 36005941 : tam2 = 7194
        If (retimado Or Not NTSCsource) And regiaoOutput.SelectedIndex = 0 Then
            fps = "3" : unidade = 25 : razao = "25/1" : tam1 = 36163200 : tam2 = 7534
        ElseIf Not retimado And AviInfo.frameRate > 29 Then
            fps = "4" : razao = "1000000/33367" : tam1 = 6518577 : tam2 = 1628
        End If

        If versao = 1 Then
            ecl = Replace(ecl, "#ECL_HEADER#", pathDefs.headerCCE1)
        Else
            ' SP2 counts bitrates in 400 bit/s: 9000 kbit/s is 22500.
            ecl = Replace(ecl, "#ECL_HEADER#", pathDefs.headerCCE2)
            taxa = CInt(taxa) * 22500 / 9000
            maximo = CInt(maxbitrate) * 22500 / 9000
            minimo = 500
        End If

        ecl = Replace(ecl, "#MAIN FILE#", nome & ".avi")
        ecl = Replace(ecl, "#MPV_OUTPUT#", WorkingPath & "video.mpv")
        ecl = Replace(ecl, "#VAF_OUTPUT#", WorkingPath & nome & ".vaf")
        ecl = Replace(ecl, "#I32_OUTPUT#", WorkingPath & nome & ".i32")
        ecl = Replace(ecl, "#MPA_OUTPUT#", WorkingPath & "audio.mpa")
        ecl = Replace(ecl, "#EXEC_MODE#", modo)
        ecl = Replace(ecl, "#ENCODING PASS#", passe)
        ecl = Replace(ecl, "#QCHAR#", QuantCHAR.SelectedItem.ToString)
        If ajustarMatriz.Checked Then
            ecl = Replace(ecl, "#AJUSTAR#", "1")
        Else
            ecl = Replace(ecl, "#AJUSTAR#", "0")
        End If
        ecl = Replace(ecl, "#BITRATE#", taxa)
        ecl = Replace(ecl, "#MIN#", minimo)
        ecl = Replace(ecl, "#MAX#", maximo)
        ecl = Replace(ecl, "#QFACTOR#", qf)
        ecl = Replace(ecl, "#FPS#", fps)
        ecl = Replace(ecl, "#REGIAO#", regiao)
        ecl = Replace(ecl, "#RADIO#", radio)
        ecl = Replace(ecl, "#ALTURA#", altura)

        If versao = 1 Then
            ecl = Replace(ecl, "#AUDIOINDEX#", audioIndex)
            ecl = Replace(ecl, "#AUDIO_OUT#", "0")
            ecl = Replace(ecl, "#MARGIN#", "0")
            ecl = Replace(ecl, "#FILL#", "0")
            ecl = Replace(ecl, "#RESIZE#", "0")
            ecl = Replace(ecl, "#FILES#", "[file]" & vbCrLf & "name=" & WorkingPath & "script.avs" & vbCrLf & "stream_no=0" & vbCrLf & "encode_first=0" & vbCrLf & "encode_last=" & frames & vbCrLf & vbCrLf)
        Else
            ecl = Replace(ecl, "#PULL#", "0")
            ' The running time in whole seconds, counted in 1/25 or 1/2997: 90 s gives 2250/25.
            ecl = Replace(ecl, "#VIDDURATION#", New TimeSpan(0, 0, Math.Round(DuracaoSegmento(ListBox1.Items(0)), 0)).TotalSeconds * unidade & "/" & unidade)
            ' The template holds both names with the slash between them, replaced as one.
            ecl = Replace(ecl, "#FRAMERATE#/#FRAMERATE_RATIO#", razao)
            ecl = Replace(ecl, "#TAMANHO_OUTPUT#", Math.Round(tam1 * CInt(frames) / tam2, 0))
            ecl = Replace(ecl, "#CLSID1#", getCLSID_1())
            ecl = Replace(ecl, "#CLSID2#", getCLSID_2())
            ecl = Replace(ecl, "#PATH#", WorkingPath & "script.avs")
        End If

        criarScriptAVS()

        Try
            Dim escrita As New System.IO.StreamWriter(WorkingPath & "template.ecl", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            escrita.Write(Trim(ecl))
            escrita.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' CCE-SP2 reads script.avs through the handlers AviSynth's setup registers for .avs: the
    ' AVIFile (Video for Windows) one and the DirectShow source filter. Empty when not registered.
    Private Function getCLSID_1() As String
        Return RegValue(Microsoft.Win32.RegistryHive.ClassesRoot, "AVIFile\Extensions\AVS", "")
    End Function

    Private Function getCLSID_2() As String
        Return RegValue(Microsoft.Win32.RegistryHive.ClassesRoot, "Media Type\Extensions\.avs", "Source Filter")
    End Function

    ' FreeEnc reads the same script as QuEnc; Trata_QuENC gives encoder 3 its program and switches.
    Private Sub Trata_FreeEnc()
        Call Trata_QuENC()
    End Sub

    ''' <summary>
    ''' Writes script.avs through criarScriptAVS and hcenc.ini (the HCEnc\HC*.ini that
    ''' loadHCtemplate picks by matrix, its tokens filled as Trata_QuENC fills its options) in
    ''' WorkingPath, then runs HCEnc on it to encode video.mpv. One pass encodes at the quantizer of
    ''' HCQuant, capped by the maximum bitrate; otherwise at the average bitrate. hcSilent hides the
    ''' encoder's window.
    ''' </summary>
    Private Sub Trata_HCEnc()
        Dim ini As String = loadHCtemplate()

        VideoFile = GetDosPath(WorkingPath & "video.mpv")
        If VideoFile = "" Then VideoFile = WorkingPath & "video.mpv"

        criarScriptAVS()

        ini = Replace(ini, "#AVS#", WorkingPath & "script.avs")
        ini = Replace(ini, "#OUTPUT#", VideoFile)
        If jobsList.Items.Count > 0 And JuntarJobs.Checked And txtBitrateJobs.Text <> "" Then
            ini = Replace(ini, "#BITRATE#", txtBitrateJobs.Text)
        Else
            ini = Replace(ini, "#BITRATE#", txtBitrate.Text)
        End If
        ini = Replace(ini, "#MAXB#", maxbitrate)
        ' Fast, Normal or Best.
        ini = Replace(ini, "#PROFILE#", LCase(dropHCTemplate.Text))
        If opcoesDVD.widescreen = 1 Or (opcoesDVD.widescreen <> 0 And opcoesDVD.source_widescreen <> 0) Then
            ini = Replace(ini, "#RATIO#", "16:9")
        Else
            ini = Replace(ini, "#RATIO#", "4:3")
        End If
        If pass1.Checked Then ini = ini & "*CQ_MAXBITRATE " & HCQuant.Text & vbCrLf
        If IntelQuad.Checked Then ini = ini & "*SMP" & vbCrLf

        escreveBAT(ini, WorkingPath & "hcenc.ini")

        processo.programa = startupfolder & "HCEnc\HCEnc.exe"
        processo.args = " -ini """ & WorkingPath & "hcenc.ini"""
        processo.hide = hcSilent.Checked
        startProcess(processo, False)
    End Sub

End Class
