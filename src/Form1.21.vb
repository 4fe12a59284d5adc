' Drives the encoding stage of a DVD authoring form. It picks the external video encoder, derives
' a QFactor by test-encoding a short sample, and extracts and re-encodes the audio track. Every
' launch goes through the shared `processo` record (program, args, hide), which each method fills
' just before calling `startProcess`, `startSimula` or `AudioProcess`. The audio methods pass
' their result on through the shared `AudioFile` and `nomeAC3` fields. Paths are built from
' `WorkingPath` and `startupfolder`, and progress text goes through `DelegateRelatorio` in English
' or Portuguese depending on `language`.
Imports System.Security.AccessControl
Imports NeroLibDLL_net2
Imports ShellContextMenus.ShellContextMenu

Imports System.IO
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Runs the encoder chosen by `Encoder.SelectedIndex` (0 to 6). The first two indices build an
    ''' ECL template and launch the encoder on it; the other indices hand off to their own `Trata_`
    ''' routine.
    ''' </summary>
    Private Sub threadVideo()


        'CHAMADA OS ENCODERS
        If (Encoder.SelectedIndex >= 5) Then dualcore.Checked = False

        ' In dual-core mode neither the start nor the completion message is reported by this
        ' method.
        If Not dualcore.Checked Then

            Select Case Encoder.SelectedIndex
                Case 0
                    If language = "english" Then DelegateRelatorio("Starting CCE-SP1 to encode, wait...", True) Else DelegateRelatorio("A iniciar o CCE-SP1 para codificação, aguarde...", True)
                Case 1
                    If language = "english" Then DelegateRelatorio("Starting CCE-SP2 to encode, wait...", True) Else DelegateRelatorio("A iniciar o CCE-SP2 para codificação, aguarde...", True)
                Case 2
                    If language = "english" Then DelegateRelatorio("Starting QuENC to encode, wait...", True) Else DelegateRelatorio("A iniciar o QuENC para codificação, aguarde...", True)
                Case 3
                    If language = "english" Then DelegateRelatorio("Starting FreeEnc to encode, wait...", True) Else DelegateRelatorio("A iniciar o FreeEnc para codificação, aguarde...", True)
                Case 4
                    If language = "english" Then DelegateRelatorio("Starting HCEnc to encode, wait...", True) Else DelegateRelatorio("A iniciar o HCEnc para codificação, aguarde...", True)
                Case 5
                    If language = "english" Then DelegateRelatorio("Starting VSO ConvertXtoDVD to encode, wait...", True) Else DelegateRelatorio("A iniciar o VSO ConvertXtoDVD para codificação, aguarde...", True)
                Case 6
                    If language = "english" Then DelegateRelatorio("Converting with FFMPEG, wait ( minutes or hours )...", True) Else DelegateRelatorio("A converter com o FFMPEG, aguarde ( minutos ou horas )...", True)

            End Select
        End If

        Dim EncoderCmdLine As String = ""

        ' Template choice is checked in order: non-AVI non-MKV input, then MKV input, then stereo
        ' upmix, then plain AVI. Upmix is therefore only honoured for AVI sources.
        If (Encoder.SelectedIndex = 0) Then 'Ficheiro ECL Template - CCE-SP1

            If otherThanAVI And Not (VideoGen.tipo = "MKV") Then 'Outros formatos

                prepareECL_SP1_Other()

            ElseIf otherThanAVI And VideoGen.tipo = "MKV" Then 'Ficheiros MKV

                prepareECL_SP1_MKV_AC3()

            ElseIf StereoUpmix.Checked Then

                prepareECL_SP1_upmix()

            Else

                prepareECL_SP1()

            End If

            ' The template path is wrapped in quotes so a `WorkingPath` containing spaces stays a
            ' single argument.
            EncoderCmdLine = """" & WorkingPath & "template.ecl" & """"

            ' With `EclCCE` ticked, the bundled `eclcce.exe` from the startup folder runs the same
            ' ECL batch instead of the configured encoder executable.
            If EclCCE.Checked Then

                processo.programa = startupfolder & "EclCCE\eclcce.exe"
                processo.args = " -ecl " & EncoderCmdLine & " -batch"
                processo.hide = False
                Call startProcess(processo, False)

            Else

                processo.programa = """" & pathDefs.CCE1_exec & """"
                processo.args = " -ecl " & EncoderCmdLine & " -batch"
                processo.hide = False
                Call startProcess(processo, False)

            End If

        ElseIf (Encoder.SelectedIndex = 1) Then 'Ficheiro ECL Template - CCE-SP2

            If (otherThanAVI) And Not (VideoGen.tipo = "MKV") Then 'Outros formatos

                prepareECL_SP2_Other()

            ElseIf (otherThanAVI And VideoGen.tipo = "MKV") Then 'Ficheiros MKV

                prepareECL_SP2_MKV()


            ElseIf StereoUpmix.Checked Then

                prepareECL_SP2_upmix()

            Else

                prepareECL_SP2()

            End If

            EncoderCmdLine = """" & WorkingPath & "template.ecl" & """"

            processo.programa = """" & pathDefs.CCE2_exec & """"
            processo.args = " -ecl " & EncoderCmdLine & " -batch"
            processo.hide = False
            Call startProcess(processo, False)

        ElseIf (Encoder.SelectedIndex = 2) Then

            Call Trata_QuENC()

        ElseIf (Encoder.SelectedIndex = 3) Then

            Call Trata_FreeEnc()

        ElseIf (Encoder.SelectedIndex = 4) Then

            Call Trata_HCEnc()

        ElseIf (Encoder.SelectedIndex = 5) Then

            Call Trata_VSO()

        ElseIf (Encoder.SelectedIndex = 6) Then

            Call Trata_FFMPEG()

        End If

        ' Completion is reported as soon as the launch call returns, whichever encoder branch ran.
        If Not dualcore.Checked Then

            If language = "english" Then
                DelegateRelatorio("(OK) Encode complete", False)
            Else
                DelegateRelatorio("(OK) Codificação completa", False)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a project file from the template text in `VSO_TEMPLATE` by replacing each `#...#`
    ''' placeholder with a computed value. It writes the result to `project.XtoDVD` in
    ''' `WorkingPath`, then calls `VSOConfig`.
    ''' </summary>
    Private Sub PrepareVSO(ByVal video As String, ByVal script As String)

        Dim VSOproject As String = ""

        ' A partir do template

        VSOproject = VSO_TEMPLATE.Text


        ' The movie name comes from the first entry of `ListBox1` without its extension, so the
        ' list must not be empty here.
        VSOproject = Replace(VSOproject, "#NOME_FILME#", Path.GetFileNameWithoutExtension(ListBox1.Items(0)))
        VSOproject = Replace(VSOproject, "#AVISYNTH_SCRIPT#", GetDosPath(script))
        VSOproject = Replace(VSOproject, "#SCRIPT_SIZE#", GetVSOSize(script).ToString)
        VSOproject = Replace(VSOproject, "#WORKING_PATH#", WorkingPath)
        VSOproject = Replace(VSOproject, "#DURACAO_SEGMENTO#", VSOTamanhoSegmento(video))

        'Escreve o ficheiro do projecto

        Try

            ' The file is written as ISO-8859-1. A write failure is only shown in a message box.
            Dim objSW As New System.IO.StreamWriter(WorkingPath & "project.XtoDVD", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            objSW.Write(VSOproject)
            objSW.Close()

        Catch E As Exception

            MessageBox.Show(E.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        ' `VSOConfig` runs even when the project file could not be written.
        VSOConfig()
    End Sub

    ''' <summary>
    ''' Estimates the output size for `frms` frames from the video and audio bitrates. For example,
    ''' 4000 PAL frames are 160 s; with `opvBitrate` 6000 and audio 192, video is 6000/8*160 =
    ''' 120000, audio is 192/8*160 = 3840, and the result is 123840 - 5000 = 118840.
    ''' </summary>
    Private Function valorEstimado(ByVal frms As Integer) As Long

        ' With `On Error Resume Next`, a failing step is skipped rather than raised. An empty file
        ' list exits early and returns the Long default of 0.
        On Error Resume Next
        If ListBox1.Items.Count = 0 Then Exit Function
        Dim tempo_video As Double

        Dim tam_audio As Long
        Dim tam_video As Long
        Dim tam_estimado As Long

        ' A PAL/SECAM output always counts 25 frames per second; any other region uses the source
        ' frame rate.
        If regiaoOutput.SelectedIndex = 0 Then
            'PAL/SECAM 
            tempo_video = frms / 25

        Else
            tempo_video = frms / AviInfo.frameRate

        End If

        ' The shared `audioBitrate` field is overwritten from the dropdown, so later code sees
        ' this selection too.
        If Not IsNothing(dropABit.SelectedItem) Then audioBitrate = dropABit.SelectedItem

        tam_video = (opvBitrate() / 8 * tempo_video)
        tam_audio = tempo_video * (audioBitrate / 8)

        tam_estimado = tam_video + tam_audio

        ' A fixed 5000 is subtracted from the sum, which keeps the estimate below the raw bitrate
        ' product.
        Return tam_estimado - 5000

    End Function

    ''' <summary>
    ''' Tunes the QFactor in `qfactor_recomendado` by encoding a 4000-frame sample twice. After each
    ''' pass it compares the sample's size with `valorEstimado` and nudges the QFactor by how far
    ''' off it was. Only encoder indices 0 and 1 launch a sample; for the others the loop measures
    ''' whatever `video.mpv` already holds.
    ''' </summary>
    Private Sub simulacao()

        Dim ganho As Double
        Dim tam_video As Long = 0
        Dim tam_estimado As Long = 0
        Dim qfactor As Integer
        Dim temp_estimado As Integer
        Dim tentativas As Integer

        ganho = 0
        ' The short DOS path is preferred; if it comes back empty, the long path is used as is.
        VideoFile = GetDosPath(WorkingPath & "video.mpv")
        If VideoFile = "" Then VideoFile = WorkingPath & "video.mpv"

        Select Case Encoder.SelectedIndex

            Case 0
                If language = "english" Then DelegateRelatorio("Starting CCE-SP1 QFactor prediction phase, wait...", True) Else DelegateRelatorio("A iniciar simulação do QFactor para CCE-SP1, aguarde...", True)
            Case 1
                If language = "english" Then DelegateRelatorio("Starting CCE-SP2 QFactor prediction phase, wait...", True) Else DelegateRelatorio("A iniciar simulação do QFactor para CCE-SP2, aguarde...", True)

        End Select

        Dim EncoderCmdLine As String = ""

        temp_estimado = 4000

        ' The loop below runs exactly two passes. The second pass starts from the value the first
        ' pass wrote to the text box, so the adjustments compound.
        tentativas = 2

        Do

            tam_estimado = valorEstimado(temp_estimado)
            ' The text box value is converted implicitly to Integer, so it must hold a number.
            qfactor = qfactor_recomendado.Text

            If Encoder.SelectedIndex = 0 Then

                SimularECL_SP1(1, temp_estimado)
                EncoderCmdLine = """" & WorkingPath & "template.ecl" & """"

                If EclCCE.Checked Then
                    processo.programa = startupfolder & "EclCCE\eclcce.exe"
                    processo.args = " -ecl " & EncoderCmdLine & " -batch"
                    processo.hide = False
                    Call startSimula(processo)
                Else

                    processo.programa = """" & pathDefs.CCE1_exec & """"
                    processo.args = " -ecl " & EncoderCmdLine & " -batch"
                    processo.hide = False
                    Call startSimula(processo)
                End If

            ElseIf Encoder.SelectedIndex = 1 Then

                SimularECL_SP2(1, temp_estimado)
                EncoderCmdLine = """" & WorkingPath & "template.ecl" & """"

                processo.programa = """" & pathDefs.CCE2_exec & """"
                processo.args = " -ecl " & EncoderCmdLine & " -batch"
                processo.hide = False
                Call startSimula(processo)

            End If

            tam_video = GetSize(WorkingPath & "video.mpv")

            ' The gain is the sample's size as a percentage of the estimate. For example, 130000
            ' against 100000 gives 130.
            ganho = (tam_video * 100) / tam_estimado

            ' Bands five points wide move the QFactor in steps of 5. A gain of 130 falls in the
            ' 125–130 band and adds 30; a gain of 40 subtracts 50. Oversized output raises the
            ' QFactor and undersized output lowers it.
            If ganho > 185 Then
                qfactor = qfactor + 90
            ElseIf ganho > 180 And ganho <= 185 Then
                qfactor = qfactor + 85
            ElseIf ganho > 175 And ganho <= 180 Then
                qfactor = qfactor + 80
            ElseIf ganho > 170 And ganho <= 175 Then
                qfactor = qfactor + 75
            ElseIf ganho > 165 And ganho <= 170 Then
                qfactor = qfactor + 70
            ElseIf ganho > 160 And ganho <= 165 Then
                qfactor = qfactor + 65
            ElseIf ganho > 155 And ganho <= 160 Then
                qfactor = qfactor + 60
            ElseIf ganho > 150 And ganho <= 155 Then
                qfactor = qfactor + 55
            ElseIf ganho > 145 And ganho <= 150 Then
                qfactor = qfactor + 50
            ElseIf ganho > 140 And ganho <= 145 Then
                qfactor = qfactor + 45
            ElseIf ganho > 135 And ganho <= 140 Then
                qfactor = qfactor + 40
            ElseIf ganho > 130 And ganho <= 135 Then
                qfactor = qfactor + 35
            ElseIf ganho > 125 And ganho <= 130 Then
                qfactor = qfactor + 30
            ElseIf ganho > 120 And ganho <= 125 Then
                qfactor = qfactor + 25
            ElseIf ganho > 115 And ganho <= 120 Then
                qfactor = qfactor + 20
            ElseIf ganho > 110 And ganho <= 115 Then
                qfactor = qfactor + 19
            ElseIf ganho > 105 And ganho <= 110 Then
                qfactor = qfactor + 18
            ElseIf ganho > 100 And ganho <= 105 Then
                ' Matrix index 4 gets a smaller step of 8 instead of 17 in this band.
                If matrix.SelectedIndex = 4 Then qfactor = qfactor + 8 Else qfactor = qfactor + 17
            ElseIf ganho <= 100 And ganho >= 85 Then
                If ganho >= 94 Then
                    If Not matrix.SelectedIndex = 4 Then qfactor = qfactor + 8
                ElseIf ListBox1.Items.Count = 1 Then
                    qfactor = qfactor - 6
                Else
                    qfactor = qfactor - 2
                End If
            ElseIf ganho < 85 And ganho >= 80 Then
                qfactor = qfactor - 10
            ElseIf ganho < 80 And ganho >= 75 Then
                qfactor = qfactor - 15
            ElseIf ganho < 75 And ganho >= 70 Then
                qfactor = qfactor - 20
            ElseIf ganho < 70 And ganho >= 65 Then
                qfactor = qfactor - 25
            ElseIf ganho < 65 And ganho >= 60 Then
                qfactor = qfactor - 30
            ElseIf ganho < 60 And ganho >= 55 Then
                qfactor = qfactor - 35
            ElseIf ganho < 55 And ganho >= 50 Then
                qfactor = qfactor - 40
            ElseIf ganho < 50 And ganho >= 45 Then
                qfactor = qfactor - 45
            ElseIf ganho < 45 And ganho >= 40 Then
                qfactor = qfactor - 50
            ElseIf ganho < 40 And ganho >= 35 Then
                qfactor = qfactor - 55
            ElseIf ganho < 35 And ganho >= 30 Then
                qfactor = qfactor - 60
            ElseIf ganho < 30 And ganho >= 25 Then
                qfactor = qfactor - 65
            ElseIf ganho < 25 And ganho >= 20 Then
                qfactor = qfactor - 70
            ElseIf ganho < 20 And ganho >= 15 Then
                qfactor = qfactor - 75
            ElseIf ganho < 15 And ganho >= 10 Then
                qfactor = qfactor - 80
            ElseIf ganho < 10 And ganho >= 5 Then
                qfactor = qfactor - 85
            ElseIf ganho < 5 And ganho >= 0 Then
                qfactor = qfactor - 90
            ElseIf ganho < 0 Then
                qfactor = qfactor - 95
            End If


            ' The QFactor is floored at 1. With several source files it is floored at 13 instead,
            ' and matrix 0 adds 2 more.
            If qfactor < 1 Then qfactor = 1

            If ListBox1.Items.Count > 1 Then

                If qfactor < 10 Then qfactor = 13
                If matrix.SelectedIndex = 0 Then qfactor = qfactor + 2

            End If

            qfactor_recomendado.Text = qfactor.ToString

            tentativas = tentativas - 1

            ' After the second pass a final offset is applied: matrix 0 or 1 adds 7, and matrix 2
            ' subtracts 7 for one file or 3 for several. Other matrices keep the loop result.
            If tentativas = 0 Then

                If matrix.SelectedIndex <= 1 Then

                    qfactor = qfactor + 7

                    If qfactor < 1 Then qfactor = 1
                    qfactor_recomendado.Text = qfactor.ToString

                ElseIf matrix.SelectedIndex = 2 Then

                    If ListBox1.Items.Count = 1 Then
                        qfactor = qfactor - 7
                    Else
                        qfactor = qfactor - 3

                    End If


                    If qfactor < 1 Then qfactor = 1
                    qfactor_recomendado.Text = qfactor.ToString

                End If

                Exit Do

            End If

        Loop


        ' The working files left by the sample encodes are cleared by `deleteTmp` with an
        ' all-files pattern before the result is reported.
        Call deleteTmp("*.*")

            If language = "english" Then
                DelegateRelatorio("(OK) QFactor readjusted to :" & qfactor_recomendado.Text, False)
            Else
                DelegateRelatorio("(OK) QFactor reajustado para :" & qfactor_recomendado.Text, False)
            End If

    End Sub

    ''' <summary>
    ''' Extracts the audio track numbered `trackMKV` from the first MKV in the list. It does no
    ''' progress reporting, fallback or AAC decoding, unlike `DemuxMatroska`.
    ''' </summary>
    Private Sub DemuxMKVMute()

        Dim destinoAC3 As String = ""
        Dim audioDTS As String = ""
        Dim nomeAC3 As String = ""
        
        ' The output extension follows the `sourceDTS` and `sourceAAC` flags, with DTS checked
        ' first; otherwise the audio is treated as AC3.
        If (sourceDTS) Then 'Especificado DTS
            
                destinoAC3 = WorkingPath & "audio.dts"

        ElseIf (sourceAAC) Then 'Especificado AAC

            destinoAC3 = WorkingPath & "audio.aac"

        Else

            destinoAC3 = WorkingPath & "audio.ac3"

        End If

        ' The short path avoids quoting. If no short path is returned, the long path is quoted
        ' instead.
        audioDTS = GetDosPath(ListBox1.Items(0))

        If (audioDTS = "") Then

            'Coloca aspas
            audioDTS = ChrW(34) & ListBox1.Items(0) & ChrW(34)

        End If

        processo.programa = """" & startupfolder & "Matroska\mkvextract.exe" & """"
        processo.args = "tracks " & audioDTS & " " & trackMKV & ":""" & destinoAC3 & """"
        processo.hide = True
        startProcess(processo, False)

        
            ' `AudioFile` ends up either as a short path or as a quoted long path. `nomeAC3` gets
            ' the raw short-path result, which may be empty.
            AudioFile = GetDosPath(destinoAC3)
            nomeAC3 = AudioFile

                If (AudioFile = "") Then AudioFile = """" & destinoAC3 & """"

    End Sub

    ''' <summary>
    ''' Fallback audio extraction. It writes a script that opens the first source through DirectShow
    ''' with normalization. A job file then has the video tool in the startup folder save the
    ''' script's audio to `audio.wav`.
    ''' </summary>
    Private Sub extrairAudioDirecto()

        Dim fonte As String
        Dim conteudo As String

        Dim swAVS As StreamWriter
        Dim myScript As String
        Dim myAviScriptPath As String

        Dim mycfg As String

        ' Only the first source file `AviFiles(0, 0)` is used.
        fonte = AviFiles(0, 0)

        conteudo = "DirectShowSource(" & ChrW(34) & fonte & ChrW(34) & ")" & vbNewLine ' Cria um avs para o video e audio
        conteudo = conteudo & "Normalize()" & vbNewLine

        swAVS = New StreamWriter(WorkingPath & "scripta.avs")
        Try
            swAVS.Write(conteudo)
        Finally
            swAVS.Close()
        End Try


        ' Backslashes are doubled so each survives as a single backslash inside the job script's
        ' quoted strings.
        myAviScriptPath = Replace(WorkingPath & "scripta.avs", "\", "\\")
        myScript = GetDosPath(WorkingPath & "audio.wav")
        If (myScript = "") Then myScript = WorkingPath & "audio.wav"
        myScript = Replace(myScript, "\", "\\")

        ' The job opens the script, saves stream 0 as WAV, then closes, so the tool can run it
        ' unattended.
        mycfg = "VirtualDub.Open(" & ChrW(34) + myAviScriptPath + ChrW(34) & ",0,0);" & vbNewLine
        mycfg = mycfg & "VirtualDub.stream[0].SaveWAV(" & ChrW(34) + myScript + ChrW(34) & ");" & vbNewLine
        mycfg = mycfg & "VirtualDub.Close();"

        'Escreve o ficheiro de jobs

        Try

            Dim objSW2 As New System.IO.StreamWriter(WorkingPath & "vdub.jobs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            objSW2.Write(mycfg)
            objSW2.Close()

        Catch E As Exception

            MessageBox.Show(E.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        processo.programa = """" & startupfolder & "VirtualDubMod\VirtualDubMod.exe" & """"
        processo.args = "/s""" & WorkingPath & "vdub.jobs" & """ /x"
        processo.hide = True
        Call AudioProcess(processo)
        ' `AudioFile` points at the WAV, using its short path when available.
        AudioFile = GetDosPath(WorkingPath & "audio.wav")
        If (AudioFile = "") Then AudioFile = WorkingPath & "audio.wav"

    End Sub

    ''' <summary>
    ''' Extracts the selected MKV audio track to a DTS, AAC or AC3 file in `WorkingPath`. If no
    ''' output file appears, it falls back to `extrairAudioDirecto`. AAC audio and the fallback WAV
    ''' are then passed on for further processing.
    ''' </summary>
    Private Sub DemuxMatroska()

        Dim destinoAC3 As String = ""
        Dim audioDTS As String = ""

        Dim nomeAC3 As String = ""

        Dim erro1 As Boolean = False

        If (language = "english") Then
            DelegateRelatorio("Extracting audio from MKV, wait...", True)
        Else
            DelegateRelatorio("A extrair audio do MKV, aguarde...", True)
        End If

        If (sourceDTS) Then 'Especificado DTS
            
                destinoAC3 = WorkingPath & "audio.dts"

        ElseIf (sourceAAC) Then

            destinoAC3 = WorkingPath & "audio.aac"

        Else
            destinoAC3 = WorkingPath & "audio.ac3"

        End If

        audioDTS = GetDosPath(ListBox1.Items(0))

        If (audioDTS = "") Then

            'Coloca aspas
            audioDTS = ChrW(34) & ListBox1.Items(0) & ChrW(34)

        End If

        processo.programa = """" & startupfolder & "Matroska\mkvextract.exe" & """"
        processo.args = "tracks " & audioDTS & " " & trackMKV & ":""" & destinoAC3 & """"
        processo.hide = True
        startProcess(processo, False)

        AudioFile = GetDosPath(destinoAC3)

        ' When the extracted file does not exist, the short path is empty and `Exists` returns
        ' False, which triggers the WAV fallback and marks `erro1`.
        If System.IO.File.Exists(AudioFile) = False Then
            erro1 = True
            extrairAudioDirecto()
        End If

        nomeAC3 = AudioFile


        ' After the fallback, `AudioFile` already holds the WAV path, so this quoting only applies
        ' when extraction produced a file but no short path.
        If (AudioFile = "") Then AudioFile = """" & destinoAC3 & """"

        ' Success is reported whether the direct extraction or the fallback produced the audio.
        If (language = "english") Then
            DelegateRelatorio("(OK) Audio extracted successfully", False)
        Else
            DelegateRelatorio("(OK) Audio extraído com sucesso", False)
        End If

        ' Extracted AAC is decoded by `trataAAC`; DTS and AC3 are left as they are. After the
        ' fallback, `MultiAAC` is called directly on the WAV result.
        If erro1 = False Then
            If sourceAAC = True Then
                trataAAC(AudioFile)
            End If
        Else
            Call MultiAAC()
        End If

    End Sub

    ''' <summary>
    ''' Re-encodes `audioAC3` to `bes_audio.ac3` with the bundled audio converter. Audio is retimed
    ''' where the source frame rate differs from the output region's rate. The converter command is
    ''' written to a batch file and run through `AudioProcess`.
    ''' </summary>
    Private Sub converterAC3(ByVal audioAC3 As String)

        Dim opcoes As String = ""

        Dim aviFrameRate As String = AviInfo.frameRate.ToString
        Dim strTry As String = ""

        Dim bestAUDIOpath As String = ""

        'BESWEET

        bestAUDIOpath = GetDosPath(WorkingPath & "bes_audio.ac3")

        ' If there is no short path, the output path is quoted because it appears unquoted in the
        ' options string.
        If bestAUDIOpath = "" Then bestAUDIOpath = """" & WorkingPath & "bes_audio.ac3" & """" ' Coloca aspas se for necessário

        ' An empty sample rate defaults to 48000.
        If AudioRat = "" Then AudioRat = "48000" 'Rate pf AC3


        If Not IsNothing(dropABit.SelectedItem) Then audioBitrate = dropABit.SelectedItem



        ' Source rates are matched by substring on their text, tested in the order 29, 30, 23, 25.
        ' For example, 29.97 hits the first test and gets 29970 to 25000. A PAL rate that matches
        ' none, such as 24 or 50, is retimed by its own ratio to 25.
        If (regiaoOutput.SelectedIndex = 0) Then

            'PAL/SECAM

            If Not InStr(aviFrameRate, "29") = 0 Then

                ' de 29.97 p/s para 25 p/s

                opcoes = " -core( -input """ & audioAC3 & """ -output " & bestAUDIOpath & " ) -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 29970 25000 ) -ac3enc( ) "


            ElseIf Not InStr(aviFrameRate, "30") = 0 Then

                ' de 30 p/s para 25 p/s

                opcoes = " -core( -input """ & audioAC3 & """ -output " & bestAUDIOpath & " ) -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 30000 25000 ) -ac3enc( ) "

            ElseIf Not InStr(aviFrameRate, "23") = 0 Then

                ' de 23.976 p/s para 25.000 p/s

                opcoes = " -core( -input """ & audioAC3 & """ -output " & bestAUDIOpath & " ) -azid( -g max ) -ota( -fs " & AudioRat.ToString & " -r 23976 25000 ) -ac3enc( ) "

            ElseIf Not InStr(aviFrameRate, "25") = 0 Then

                ' de 25 p/s

                opcoes = " -core( -input """ & audioAC3 & """ -output " & bestAUDIOpath & " ) -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -ac3enc( ) "

            Else

                opcoes = " -core( -input """ & audioAC3 & """ -output " & bestAUDIOpath & " ) -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 ) -ac3enc( ) "

            End If

        Else
            ' VAI PARA NTSC 29.97
            If Not InStr(aviFrameRate, "29") = 0 Or Not InStr(aviFrameRate, "30") = 0 Or Not InStr(aviFrameRate, "23") = 0 Then

                ' For NTSC output, sources whose rate text contains 29, 30 or 23 are encoded
                ' without retiming.
                opcoes = " -core( -input """ & audioAC3 & """ -output " & bestAUDIOpath & " ) -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -ac3enc( ) "

            Else

                ' Any other source, such as 25 fps, is retimed from 25000 to 23976 for NTSC.
                opcoes = " -core( -input """ & audioAC3 & """ -output " & bestAUDIOpath & " ) -azid( -g max ) -ota( -fs " & AudioRat.ToString & " -r 25000 23976 ) -ac3enc( ) "


            End If

        End If

        ' The command is the quoted converter executable followed by the options.
        strTry = """" & startupfolder & "Besweet\besweet.exe" & """" & opcoes


        'Escreve o ficheiro BAT
        Try

            ' The command runs from a batch file in `WorkingPath`, written as ISO-8859-1.
            Dim objSW As New System.IO.StreamWriter(WorkingPath & "BES.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            objSW.Write(strTry)
            objSW.Close()

        Catch E As Exception

            MessageBox.Show(E.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        processo.programa = WorkingPath & "BES.BAT"
        processo.args = ""
        processo.hide = False
        Call AudioProcess(processo)

        ' `AudioFile` and `nomeAC3` both point at the re-encoded file, as a short path or a quoted
        ' long path.
        AudioFile = GetDosPath(WorkingPath & "bes_audio.ac3")
        If AudioFile = "" Then AudioFile = """" & WorkingPath & "bes_audio.ac3" & """" ' Coloca aspas se for necessário

        nomeAC3 = GetDosPath(WorkingPath & "bes_audio.ac3")

        If nomeAC3 = "" Then nomeAC3 = """" & WorkingPath & "bes_audio.ac3" & """" ' Coloca aspas se for necessário

    End Sub

    ''' <summary>
    ''' Runs the AAC decoder from the Matroska folder with `-d` on the given file and waits through
    ''' `startProcess`. It then hands off to `MultiAAC`.
    ''' </summary>
    Private Sub trataAAC(ByVal audioAAC As String)

        processo.programa = """" & startupfolder & "Matroska\faad.exe" & """"
        processo.args = "-d " & audioAAC
        processo.hide = True
        startProcess(processo, False)

        Call MultiAAC()

    End Sub

End Class
