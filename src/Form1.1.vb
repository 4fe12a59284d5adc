Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Conversao"

    ''' <summary>
    ''' The conversion, run on Thread1 by Button5_Click: the film in the form, or each queued job
    ''' in turn (CarregarJob), through the steps CalcularTarefas counts; joined jobs end in one DVD.
    ''' </summary>
    Private Sub ProcessAll()
        On Error Resume Next
        Dim j As Integer
        errosJOBS = 0
        DVDPronto = False
        EnableTimer(True)

        If jobsList.Items.Count = 0 Then
            CalcularTarefas()
            converterFilme(-1)
            apagarTemporarios(WorkingPath)
        Else
            For j = 0 To jobsList.Items.Count - 1
                DelegateCarregarJob(j)
                ' tudoINIOK skips these when jobs are queued.
                loadCCEVersionECL()
                If EclCCE.Checked Then prepareEclCCE()
                If j = 0 Then CalcularTarefas()
                converterFilme(j)
                If cancelado() Then Exit Sub
                ' Joined jobs keep their files until the joined DVD is authored (autorJobs).
                If Not JuntarJobs.Checked Then apagarTemporarios(WorkingPath)
                limparMemoriaJobs()
            Next
            If JuntarJobs.Checked Then autorJobs()
        End If
        If cancelado() Then Exit Sub

        EnableTimer(False)
        notificar()
        ' The pop-up is a window: it is opened on the form's own thread.
        If language = "english" Then
            Me.Invoke(New Action(Of String, Boolean)(AddressOf showPopup), "Conversion finished (" & errosJOBS & " errors)", True)
        Else
            Me.Invoke(New Action(Of String, Boolean)(AddressOf showPopup), "Conversão terminada (" & errosJOBS & " erros)", True)
        End If
        Me.Invoke(New MethodInvoker(AddressOf desproteger))
        limparMemoriaFinal()
    End Sub

    ''' <summary>
    ''' One film: working folder, sources, QFactor, join, subtitles, video and audio, multiplex,
    ''' subtitle stream, DVD, ISO and burn. With joined jobs (jobInx >= 0) it stops after the
    ''' subtitle stream and leaves the film's MPEG in JobsMPG(jobInx).
    ''' </summary>
    Private Sub converterFilme(ByVal jobInx As Integer)
        On Error Resume Next
        Dim i As Integer
        Dim juntar As Boolean = jobInx >= 0 And JuntarJobs.Checked
        Dim mpeg As String

        criticalError = False
        erroLegendas = False
        nomeAC3 = ""
        Multiplex = fazerMultiplex.Checked
        pastaDVD = DVDAuthoring.Checked
        ImagemISO = fazerISO.Checked And fazerISO.Enabled

        CreateFolder(WorkingPath)
        If tipoUser <> 2 Then actualizarProgresso()
        ' The steps below replace the files of the list; UserBox keeps the user's own.
        UserBox.Items.Clear()
        For i = 0 To ListBox1.Items.Count - 1
            UserBox.Items.Add(ListBox1.Items(i))
        Next
        UserBox.Visible = True
        ListBox1.Visible = False

        If otherThanAVI And VideoGen.tipo = "MPEG2" Then
            ' Already MPEG-2: ffmpeg keeps the picture, the audio is demuxed beside it.
            getAviInfo()
            Thread2 = New Threading.Thread(AddressOf threadFFMPEG)
            Thread2.Start()
            threadAudio()
            Thread2.Join()
            actualizarProgresso()
        Else
            If otherThanAVI Then
                Select Case VideoGen.tipo
                    Case "WMV" : convertWMV()
                    Case "FLV" : convertFLV()
                    Case "RMVB" : convertRealMedia()
                    Case "MPEG1" : convertMPEG()
                End Select
            ElseIf badResolution Then
                converterResolucoes()
            End If
            If usarVDUB.Checked And Not otherThanAVI Then tratarVBR()
            getAviInfo()

            If cancelado() Then Exit Sub
            If pass1.Checked And Encoder.SelectedIndex < 2 And roba.Checked Then
                simulacao()
                actualizarProgresso()
                If otherThanAVI Then actualizarProgresso()
            End If

            If cancelado() Then Exit Sub
            If ListBox1.Items.Count > 1 And Not otherThanAVI And Not badResolution Then
                AVISpeedJoin()
                If Not IO.File.Exists(WorkingPath & "avi_muxed.avi") Then SlowJoin()
                getAviInfo()
                actualizarProgresso()
            End If

            If ListBox2.Items.Count > 0 Then
                loadLegendas()
                prepareLegendas(colarLegendas)
                If colarLegendas Then escreverEstilo()
                actualizarProgresso()
            End If

            If cancelado() Then Exit Sub
            If dualcore.Checked And Encoder.SelectedIndex < 5 Then
                Thread2 = New Threading.Thread(AddressOf threadVideo)
                Thread3 = New Threading.Thread(AddressOf threadAudio)
                Thread2.Start()
                Thread3.Start()
                Thread2.Join()
                Thread3.Join()
                actualizarProgresso()
            Else
                threadVideo()
                actualizarProgresso()
                If cancelado() Then Exit Sub
                ' ConvertXtoDVD and FFMPEG take the audio from the script themselves.
                If Encoder.SelectedIndex < 5 Then threadAudio()
                actualizarProgresso()
            End If
            If (regiaoOutput.SelectedIndex = 1 Or (InStr(AviInfo.frameRate.ToString, "25") = 0 And sourceDTS)) And Not otherThanAVI Then
                ' A DTS track kept as it is (demuxAudioAC3) is brought to the output's speed as AC3.
                If sourceDTS And nomeAC3 <> "" Then converterAC3(nomeAC3)
                actualizarProgresso()
            End If

            ' ConvertXtoDVD writes its own DVD folder.
            If Encoder.SelectedIndex = 5 Then
                makeVSOISO()
                Exit Sub
            End If
        End If

        If cancelado() Then Exit Sub
        If Multiplex And (Encoder.SelectedIndex <> 6 Or VideoGen.tipo = "MPEG2") Then
            fazerMultiplexagem()
            actualizarProgresso()
        End If

        If cancelado() Then Exit Sub
        mpeg = WorkingPath & "multiplex.mpg"
        If ListBox2.Items.Count > 0 And Not criticalError And Not colarLegendas Then
            If juntar Then
                mpeg = muxLegendas("Muxed_File_subbed_" & jobInx & ".mpg")
            Else
                mpeg = muxLegendas("Muxed_File_subbed.mpg")
            End If
            actualizarProgresso()
        End If

        If juntar Then
            JobsMPG(jobInx) = mpeg
            Exit Sub
        End If

        If cancelado() Then Exit Sub
        If pastaDVD And Multiplex Then
            If RadioButton4.Checked Then
                autorDVD(Replace(Replace(DVDFullMenus.Text, "#MENU_MAIN#", pathMenuMain), "#MENU_CAPS#", pathMenuCaps), mpeg)
            Else
                autorDVD(DVDChapters.Text, mpeg)
            End If
            actualizarProgresso()
            If cancelado() Then Exit Sub
            If erroDVD Then
                DVDMuxman(VideoFile, Replace(nomeAC3, """", ""))
                Exit Sub
            End If
            makeVSOISO()
            If ImagemISO Then actualizarProgresso()
        End If
    End Sub

    ''' <summary>
    ''' Cancelar (Button6_Click) aborts Thread1. Mono, unlike .NET, ends that abort in the first handler
    ''' it meets below an On Error, and the thread goes on; the abort stays asked for, and the steps
    ''' stop on it here.
    ''' </summary>
    Private Function cancelado() As Boolean
        Return (Threading.Thread.CurrentThread.ThreadState And Threading.ThreadState.AbortRequested) <> 0
    End Function

    ''' <summary>
    ''' The joined jobs on one DVD: one title per job (DVDMultiJobs), or with the titles menu that
    ''' gerarJobsMenu builds (DVDJobsMenu).
    ''' </summary>
    Private Sub autorJobs()
        On Error Resume Next
        Dim j As Integer
        Dim titulos As String = ""
        Dim botoes As String = ""
        Dim xml As String
        For j = 0 To jobsList.Items.Count - 1
            titulos &= "<pgc><vob file=""" & JobsMPG(j) & """ /></pgc>" & vbCrLf
            botoes &= "<button>jump title " & (j + 1) & ";</button>" & vbCrLf
        Next
        xml = DVDMultiJobs.Text
        If jobsMenu.Checked Then
            gerarJobsMenu()
            If Not jobsMenuDefs.erro Then xml = Replace(Replace(DVDJobsMenu.Text, "#MENU#", jobsMenuDefs.titlesMenu), "#BUTTONS#", botoes)
        End If
        autorDVD(Replace(xml, "#TITLES#", titulos), "")
        If Not erroDVD Then makeVSOISO()
        For j = 0 To jobsList.Items.Count - 1
            apagarTemporarios(job(j).pastaTrabalho)
        Next
    End Sub

    ''' <summary>
    ''' Once the DVD of WorkingPath is authored, the temporaries of a film's working folder go
    ''' through deleteTmpAC3 (kept when "Manter temporários" is ticked): every file but the image;
    ''' the DVD folder stays. An MKV source also loses its index caches (deleteTmpMKV).
    ''' </summary>
    Private Sub apagarTemporarios(ByVal pasta As String)
        On Error Resume Next
        Dim ficheiro As String
        If Not IO.File.Exists(WorkingPath & "dvd\VIDEO_TS\VIDEO_TS.IFO") Then Exit Sub
        For Each ficheiro In IO.Directory.GetFiles(pasta)
            If IO.Path.GetFileName(ficheiro) <> "DVDImage.iso" Then deleteTmpAC3(ficheiro)
        Next
        If VideoGen.tipo = "MKV" And Not manterTemporarios Then deleteTmpMKV()
    End Sub

    ''' <summary>
    ''' Writes the authoring XML (#DESTINO# #REGIAO# #MPEG# #CAPS#) and runs dvdauthor into
    ''' WorkingPath\dvd, the folder makeVSOISO makes the image of. Sets erroDVD.
    ''' </summary>
    Private Sub autorDVD(ByVal xml As String, ByVal mpeg As String)
        On Error Resume Next
        If language = "english" Then
            DelegateRelatorio("Starting DVD authoring, wait...", True)
        Else
            DelegateRelatorio("A construir o DVD, aguarde...", True)
        End If
        EraseDirectory(WorkingPath & "dvd")
        xml = Replace(xml, "#DESTINO#", WorkingPath & "dvd")
        If regiaoOutput.SelectedIndex = 0 Then
            xml = Replace(xml, "#REGIAO#", "pal")
        Else
            xml = Replace(xml, "#REGIAO#", "ntsc")
        End If
        xml = Replace(xml, "#MPEG#", mpeg)
        xml = Replace(xml, "#CAPS#", DVDCaps)
        escreveBAT(xml, WorkingPath & "DVDAuthor.xml")

        processo.programa = """" & startupfolder & "dvdauthor\dvdauthor"""
        processo.args = "-x """ & WorkingPath & "DVDAuthor.xml"""
        processo.hide = True
        Call startProcess(processo, False)

        erroDVD = pExitCode <> 0 Or Not IO.File.Exists(WorkingPath & "dvd\VIDEO_TS\VIDEO_TS.IFO")
        If erroDVD Then
            If language = "english" Then
                DelegateRelatorio("(ERROR) DVD authoring failure", False)
            Else
                DelegateRelatorio("(ERRO) Falhou a construção do DVD", False)
            End If
        Else
            If language = "english" Then
                DelegateRelatorio("(OK) DVD ready", False)
            Else
                DelegateRelatorio("(OK) Finalizou a construção do DVD", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Multiplexes the encoded video with the audio into WorkingPath\multiplex.mpg (mplex).
    ''' </summary>
    Private Sub fazerMultiplexagem()
        On Error Resume Next
        If language = "english" Then
            DelegateRelatorio("Multiplexing video and audio, wait...", True)
        Else
            DelegateRelatorio("A multiplexar vídeo e audio, aguarde...", True)
        End If
        ' CCE writes the video.mpv its job list names; only simulacao sets VideoFile for it.
        If Encoder.SelectedIndex < 2 Then VideoFile = WorkingPath & "video.mpv"
        ' An AC3 or DTS track kept from the source is in nomeAC3 (demuxAudioAC3), the others in AudioFile.
        If nomeAC3 = "" Then nomeAC3 = AudioFile
        processo.programa = """" & startupfolder & "dvdauthor\mplex"""
        processo.args = "-f 8 -o """ & WorkingPath & "multiplex.mpg"" """ & VideoFile & """ """ & Replace(nomeAC3, """", "") & """"
        processo.hide = True
        Call startProcess(processo, False)

        criticalError = GetSize(WorkingPath & "multiplex.mpg") <= 0
        If criticalError Then
            If language = "english" Then
                DelegateRelatorio("(ERROR) Multiplex failure", False)
            Else
                DelegateRelatorio("(ERRO) Falhou a multiplexagem", False)
            End If
        Else
            If language = "english" Then
                DelegateRelatorio("(OK) Video and audio multiplexed", False)
            Else
                DelegateRelatorio("(OK) Vídeo e audio multiplexados", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds legendas.srt to multiplex.mpg as a subpicture stream (spumux with SubXML, or
    ''' SubXML_Other for the other sources). Returns the MPEG to author: the subtitled one, or
    ''' multiplex.mpg when spumux failed (erroLegendas).
    ''' </summary>
    Private Function muxLegendas(ByVal saida As String) As String
        On Error Resume Next
        Dim xml As String
        Dim charset As String = "ISO-8859-1"
        Dim lingua As String = srtCharset.Text

        If language = "english" Then
            DelegateRelatorio("Adding subtitles to the DVD stream, wait...", True)
        Else
            DelegateRelatorio("A juntar as legendas ao vídeo, aguarde...", True)
        End If
        ' The language's own code page, e.g. "Czech (cs)" gives CP1250.
        If InStr(lingua, "(") > 0 Then charset = "CP" & New Globalization.CultureInfo(Split(Split(lingua, "(")(1), ")")(0)).TextInfo.ANSICodePage

        If otherThanAVI Then xml = SubXML_Other.Text Else xml = SubXML.Text
        xml = Replace(xml, "#LEGENDA#", WorkingPath & "legendas.srt")
        xml = Replace(xml, "#FONTE#", fontFile())
        xml = Replace(xml, "#TAMANHO#", subsize.Text)
        xml = Replace(xml, "#MARGEM#", margem.Text)
        xml = Replace(xml, "#HORIZONTAL#", alinhamentoHorizontal.Text)
        xml = Replace(xml, "#VERTICAL#", alinhamentoVertical.Text)
        xml = Replace(xml, "#CHARSET#", charset)
        xml = Replace(xml, "#FPS#", Replace(AviInfo.frameRate.ToString, ",", "."))
        xml = Replace(xml, "#LARGURA#", "720")
        If regiaoOutput.SelectedIndex = 0 Then
            xml = Replace(xml, "#ALTURA#", "576")
            xml = Replace(xml, "#REGIAO#", "PAL")
        Else
            xml = Replace(xml, "#ALTURA#", "480")
            xml = Replace(xml, "#REGIAO#", "NTSC")
        End If
        escreveBAT(xml, WorkingPath & "legendas.xml")
        escreveBAT("""" & startupfolder & "dvdauthor\spumux"" """ & WorkingPath & "legendas.xml"" < """ & WorkingPath & "multiplex.mpg"" > """ & WorkingPath & saida & """", WorkingPath & "spumux.bat")

        processo.programa = WorkingPath & "spumux.bat"
        processo.args = ""
        processo.hide = True
        Call startProcess(processo, False)

        erroLegendas = GetSize(WorkingPath & saida) <= 0
        If erroLegendas Then
            If language = "english" Then
                DelegateRelatorio("(ERROR) Subtitles failure", False)
            Else
                DelegateRelatorio("(ERRO) Falhou a junção das legendas", False)
            End If
            Return WorkingPath & "multiplex.mpg"
        End If
        If language = "english" Then
            DelegateRelatorio("(OK) Subtitles added", False)
        Else
            DelegateRelatorio("(OK) Legendas adicionadas", False)
        End If
        Return WorkingPath & saida
    End Function

    ''' <summary>
    ''' The style TextSub reads beside legendas.srt when the subtitles are burned into the picture.
    ''' </summary>
    Private Sub escreverEstilo()
        On Error Resume Next
        Dim estilo As String = subStyle.Text
        estilo = Replace(estilo, "#FONTE#", fonteLegendas.Text)
        estilo = Replace(estilo, "#TAMANHO#", subsize.Text)
        estilo = Replace(estilo, "#COR1#", v_corlegendas)
        estilo = Replace(estilo, "#COR2#", v_corcaixa)
        estilo = Replace(estilo, "#MARGEM#", margem.Text)
        ' right, left, center are the SSA alignments 3, 1, 2.
        Select Case alinhamentoHorizontal.SelectedIndex
            Case 0
                estilo = Replace(estilo, "#ALINHAMENTO#", "3")
            Case 1
                estilo = Replace(estilo, "#ALINHAMENTO#", "1")
            Case 2
                estilo = Replace(estilo, "#ALINHAMENTO#", "2")
        End Select
        estilo = Replace(estilo, "#CAIXA#", tamanhoCaixa.Text)
        escreveBAT(estilo, WorkingPath & "legendas.srt.style")
    End Sub

#End Region

End Class
