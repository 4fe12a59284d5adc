' Builds AC3 audio for the job by writing an AviSynth script or a command line into a batch file
' under WorkingPath, running it through AudioProcess and pointing AudioFile and nomeAC3 at the
' result. MultiAAC upmixes audio.wav to 5.1 with wavi and aften. If that output comes out too
' small, it falls back to audio.ac3. converteDemuxedAAC encodes audio to audio.ac3 with BeSweet.
' The file also has a folder helper and the progress-bar pair: CalcularTarefas sets the expected
' step count as the maximum, and actualizarProgresso advances one step per call.
Imports System.IO
Imports Microsoft.Win32

Partial Class Form1
  Inherits System.Windows.Forms.Form

#Region "Mapear AAC 5.1"
  Private Sub MultiAAC()
    Dim wavFile As String = "0"
    Dim remov, cmd, line As String

    ' Status messages are reported only when dualcore is unchecked, in English or Portuguese
    ' depending on language.
    If dualcore.Checked = False Then
      If language = "english" Then
        DelegateRelatorio("Mapping AAC to 5.1, wait...", True)
      Else
        DelegateRelatorio("A mapear AAC para 5.1, aguarde...", True)
      End If
    End If

    'nome do fich AUDIO
    wavFile = AviFiles(0, 0)
    wavFile = System.IO.Path.GetFullPath(WorkingPath & "audio.wav")

    line = ""
    cmd = mapAAC.Text 'scripta de Upmix
    '#VIDEOFILE# --> substituir pelo fich nome das audiostreams do PASSO1
    cmd = Replace(cmd, "#VIDEOFILE#", """" & wavFile & """")
    ' The selected upmix method replaces the #FUNCAO# placeholder in the script template; any
    ' other index leaves the placeholder in the script.
    Select Case Me.metodoUpmix.SelectedIndex
      Case 0 : cmd = Replace(cmd, "#FUNCAO#", "UpMixGeneral()")
      Case 1 : cmd = Replace(cmd, "#FUNCAO#", "UpmixSOS()")
      Case 2 : cmd = Replace(cmd, "#FUNCAO#", "UpMixMultisonic()")
      Case 3 : cmd = Replace(cmd, "#FUNCAO#", "UpMixGerzen()")
      Case 4 : cmd = Replace(cmd, "#FUNCAO#", "UpMixFarina()")
      Case 5 : cmd = Replace(cmd, "#FUNCAO#", "UpMixJagger()")
      Case 6 : cmd = Replace(cmd, "#FUNCAO#", "UpMixHeadphones()")
    End Select
    ' The two plugin loads are placed ahead of the template so its filter calls can use them.
    line = "LoadPlugin(""" & startupfolder & "avi2wav\AudioLimiter.dll"")" & ControlChars.CrLf
    line = line & "LoadPlugin(""" & startupfolder & "avi2wav\soxfilter.dll"")" & ControlChars.CrLf
    line = line & cmd
    'preparar para escrever num novo avs
    Try
      Dim su As StreamWriter
      su = New StreamWriter(WorkingPath & "scripta.avs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
      su.Write(line)
      su.Close()
    Catch excpt As Exception
      MessageBox.Show(excpt.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
    'wavi scripta.avs para o aften, gera audio_map.ac3
    remov = " """ & WorkingPath & "scripta.avs"" - | """ & startupfolder & "avi2wav\aften.exe"" -acmod 7 -pad 0  -readtoeof 1 -v 0 -b 384 - """ & WorkingPath & "audio_map.ac3"""
    ' wavi renders scripta.avs to standard output ("-") and pipes it into aften, which reads
    ' standard input and encodes with acmod 7 (AC-3 3/2: left, centre, right and two surrounds) at
    ' 384 kbps into audio_map.ac3.
    line = """" & startupfolder & "avi2wav\wavi.exe""" & remov

    Try
      Dim str As StreamWriter
      str = New StreamWriter(WorkingPath & "stereo.bat", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
      str.Write(line)
      str.Close()
    Catch excpt As Exception
      MessageBox.Show(excpt.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
    processo.programa = WorkingPath & "stereo.bat"
    processo.args = ""
    processo.hide = True
    AudioProcess(processo)
    ' GetDosPath results of "" are replaced by the plain full path, so AudioFile is never left
    ' empty.
    AudioFile = GetDosPath(WorkingPath & "audio_map.ac3")
    If AudioFile = "" Then AudioFile = (WorkingPath & "audio_map.ac3")
    nomeAC3 = GetDosPath(WorkingPath & "audio_map.ac3")
    If dualcore.Checked = False Then
      ' An output of 1 byte or less counts as failure, and both AudioFile and nomeAC3 are
      ' redirected to audio.ac3 instead; this check runs only when dualcore is unchecked.
      If GetSize(WorkingPath & "audio_map.ac3") > 1 Then
        If language = "english" Then
          DelegateRelatorio("(OK) Audio mapped to Dolby 5.1", False)
        Else
          DelegateRelatorio("(OK) Audio mapeado para Dolby 5.1", False)
        End If
      Else
        If language = "english" Then
          DelegateRelatorio("(ERROR) Failed to map audio...recovering...", False)
        Else
          DelegateRelatorio("(ERRO) Falhou o mapeamento do audio...a recuperar...", False)
        End If
        AudioFile = GetDosPath(WorkingPath & "audio.ac3")
        If AudioFile = "" Then AudioFile = (WorkingPath & "audio.ac3")
        nomeAC3 = GetDosPath(WorkingPath & "audio.ac3")
      End If
    End If
  End Sub

  Private Sub converteDemuxedAAC(ByVal inAud As String)
    Dim FrameRateVideo, cmd, line, remov As String

    If language = "english" Then
      DelegateRelatorio("Converting AAC audio, wait...", True)
    Else
      DelegateRelatorio("A converter audio AAC, aguarde...", True)
    End If
    FrameRateVideo = AviInfo.frameRate.ToString
    ' An empty input defaults to audio.wav, wrapped in quotes so a WorkingPath with spaces stays
    ' one argument on the command line.
    If inAud = "" Then inAud = """" & WorkingPath & "audio.wav" & """"

    Dim outAud As String = GetDosPath(WorkingPath & "audio.ac3")
    If outAud = "" Then outAud = """" & WorkingPath & "audio.ac3" & """"

    line = ""
    remov = ""
    cmd = ""
    If boostStereo.Checked = True Then
      cmd = "-boost( /b=" & volumeStereo.Value.ToString & " )"
    End If
    If AudioRat = "" Then AudioRat = "48000"
    If Not IsNothing(dropABit.SelectedItem) Then audioBitrate = CInt(dropABit.SelectedItem)

    ' The optional -boost stage sits between -core and the AC3 encoder; -ota resamples to 48000 Hz
    ' before encoding.
    remov = " -core( -input " & inAud & " -output " & outAud & " ) " & cmd & " -azid( -g max ) -ota( -fs 48000 ) -ac3enc( )"
    line = """" & startupfolder & "Besweet\besweet.exe""" & remov

    Try
      Dim str As StreamWriter
      str = New StreamWriter(WorkingPath & "BES.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
      str.Write(line)
      str.Close()
    Catch excpt As Exception
      MessageBox.Show(excpt.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try

    ' On Windows' case-insensitive file system this names the same batch file written above as
    ' BES.BAT.
    processo.programa = WorkingPath & "bes.BAT"
    processo.args = ""
    processo.hide = False
    AudioProcess(processo)
    If language = "english" Then
      DelegateRelatorio("(OK) AAC audio converted to AC3", False)
    Else
      DelegateRelatorio("(OK) Audio AAC convertido para AC3", False)
    End If
    nomeAC3 = GetDosPath(WorkingPath & "audio.ac3")
  End Sub
#End Region

#Region "Utils"
  Function CreateFolder(ByVal strPath As String) As Boolean
    ' DirectoryInfo.Create also creates missing parent folders and succeeds if the folder already
    ' exists; any exception yields False.
    Dim newDir As New DirectoryInfo(strPath)
    Try
      newDir.Create()
      Return True
    Catch
      Return False
    End Try
  End Function

#End Region

#Region "Progress"
  ''' <summary>
  ''' Each increment counts one step expected later in the job, and the total becomes
  ''' ProgressBar1.Maximum.
  ''' </summary>
  Private Sub CalcularTarefas()
    ' A failing check is skipped and counting continues with the next one.
    On Error Resume Next
    Dim taref As Integer = 0
    ' The MPEG2 path counts 2 steps, or 3 when subtitles are queued, not pasted, there is no
    ' critical error and multiplexing is on.
    If otherThanAVI = True And VideoGen.tipo = "MPEG2" Then
      taref += 1
      If ListBox2.Items.Count > 0 And criticalError = False And colarLegendas = False And fazerMultiplex.Checked = True Then
        taref += 1
      End If
      taref += 1
    Else
      'CRIAR A PASTA DE TRABALHO
      If tipoUser <> 2 Then taref += 1
      If pass1.Checked = True And Encoder.SelectedIndex < 2 And roba.Checked = True Then taref += 1
      If ListBox1.Items.Count > 1 Then
        If otherThanAVI = False And badResolution = False Then
          taref += 1
        End If
      End If
      If otherThanAVI = True Then ' One pass with ffmpeg
        If pass1.Checked = True And Encoder.SelectedIndex < 2 And roba.Checked = True Then taref += 1
      End If
      If ListBox2.Items.Count > 0 Then
        taref += 1
      End If
      ' Dual-core mode counts decode and map as one step; otherwise they count as two.
      If dualcore.Checked = True Then
        taref += 1 'decodificar e mapear DUAL
      Else
        taref += 2 'decodificar o AC3 em 2
      End If

      Dim PAL As Boolean = InStr(AviInfo.frameRate.ToString, "25") = 0
      If regiaoOutput.SelectedIndex = 1 And Not otherThanAVI Then
        taref += 1
      ElseIf PAL = True And sourceDTS = True And Not otherThanAVI Then
        'AC3->PCM e resample para 48K com o Besweet
        taref += 1
      End If
      'merge em MPG ou preparar m2v
      If fazerMultiplex.Checked = True Then taref += 1
      If ListBox2.Items.Count > 0 And criticalError = False And colarLegendas = False Then taref += 1
      'Muxar DVD
      If pastaDVD = True And Multiplex = True Then taref += 1

      If fazerISO.Checked = True Then taref += 1
      ' Joined jobs repeat every step per job, e.g. 6 steps with 3 jobs gives a maximum of 18.
      If JuntarJobs.Checked = True Then taref *= jobsList.Items.Count
    End If
    ProgressBar1.Maximum = taref
  End Sub

  Private Sub actualizarProgresso()
    On Error GoTo err
    ' The guard keeps Value from going past Maximum, which the ProgressBar would reject. Extra
    ' calls therefore just leave the bar full.
    If ProgressBar1.Value < ProgressBar1.Maximum Then ProgressBar1.Value += 1
    ' DoEvents lets the form repaint the bar while work continues on this thread.
    Application.DoEvents()
err:
  End Sub
#End Region

End Class
