' Turns the form's selected files into audio and video ready for authoring by writing job scripts
' or batch files into WorkingPath and running them through the shared processo object. Each step
' then checks the files it expects and reports in English or Portuguese through DelegateRelatorio.
' Steps run in sequence, and later steps read fixed file names that earlier ones produced:
' audio.mp3, audio_bes.ac3, audio_bes_fixed.ac3, dub_*.avi and avi_muxed.avi. ListBox1 holds the
' working list of inputs, and the join and decompress routines overwrite its items with their
' outputs. Small helpers search WorkingPath for produced files and find the largest frame size in
' the list.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Demuxes the first audio stream of AviFiles(0, 0) to audio.mp3, measures its delay,
    ''' re-encodes it to AC3 with a frame-rate-dependent tempo change, then trims or pads it by the
    ''' measured delay. The result is left in AudioFile.
    ''' </summary>
    Private Sub BadDemuxAudio_deprecated()
        Dim realDelay As String = "0"

        If Not dualcore.Checked Then
            If language = "english" Then
                DelegateRelatorio("Extracting audio with delay and converting, wait...", True)
            Else
                DelegateRelatorio("A extrair audio com delay e a converter, aguarde...", True)
            End If
        End If

        Dim dub2mpg2 As String
        Dim vdubjob As String
        Dim caminho, caminho_audio As String
        Dim temp() As String
        Dim sourcefile, filteredfile, besweet, besweet_args, besweet_audio, FrameRate As String
        Dim besweet_cmd As String
        Dim StereoVolume As String


        ' Backslashes are doubled because the paths go inside quoted string literals in the job
        ' script, where a single backslash would be read as an escape.
        caminho = AviFiles(0, 0)
        temp = Split(caminho, "\")
        caminho_audio = Replace(caminho, "\", "\\")
        sourcefile = caminho_audio
        ' GetDosPath returns an empty string when no short path is available, so every use here
        ' falls back to the long path.
        dub2mpg2 = GetDosPath(WorkingPath & "audio.mp3")
        If dub2mpg2 = "" Then
            dub2mpg2 = WorkingPath & "audio.mp3"
        End If
        filteredfile = Replace(dub2mpg2, "\", "\\")
        vdubjob = "VirtualDub.Open(""" & sourcefile & """,0,0);" & vbNewLine & _
                    "VirtualDub.stream[0].Demux(""" & filteredfile & """);" & vbNewLine & _
                     "VirtualDub.Close();"


        Try ' write the demuxing job to file
            ' The job file is overwritten on each run; if writing fails, the error is shown, but
            ' the tool is still launched below with whatever vdub.jobs already holds.
            Dim f As New StreamWriter(WorkingPath & "vdub.jobs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))

            f.Write(vdubjob)
            f.Close()
        Catch exep As Exception
            MessageBox.Show(exep.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        processo.programa = """" & startupfolder & "VirtualDubMod\VirtualDubMod.exe"""
        processo.args = "/s""" & WorkingPath & "vdub.jobs"" /x"
        processo.hide = True
        AudioProcess(processo)

        Dim temp_audiomp3 = GetDosPath(WorkingPath & "audio.mp3")
        If temp_audiomp3 = "" Then
            temp_audiomp3 = WorkingPath & "audio.mp3"
        End If
        ' The delay is measured on the demuxed MP3 before conversion and is used later as the
        ' -start value for the AC3 fix step.
        realDelay = realAudioDelay(temp_audiomp3)


        FrameRate = AviInfo.frameRate.ToString
        besweet = GetDosPath(WorkingPath & "audio.mp3")
        If besweet = "" Then
            ' Unlike the short path, the long fallback is wrapped in quotes because it goes onto a
            ' batch command line and may contain spaces.
            besweet = """" & WorkingPath & "audio.mp3" & """"
        End If
        besweet_audio = GetDosPath(WorkingPath & "audio_bes.ac3")
        If besweet_audio = "" Then
            besweet_audio = """" & WorkingPath & "audio_bes.ac3" & """"
        End If

        besweet_cmd = ""
        StereoVolume = ""
        If boostStereo.Checked Then ' check if amplify volume is checked
            StereoVolume = "-boost( /b=" & volumeStereo.Value.ToString & " )"
        End If

        ' An empty AudioRat is filled in with 48000 here, and the value stays in the shared field
        ' for later calls.
        If AudioRat = "" Then
            AudioRat = "48000"
        End If

        If Not IsNothing(dropABit.SelectedItem) Then
            audioBitrate = dropABit.SelectedItem
        End If

        ' Index 0 converts audio toward 25 fps: 29.97 and 30 sources get a tempo ratio to 25000,
        ' 23.976 gets -r 960 1001 (24000/1001 ÷ 25 = 960/1001), and 25 is only re-encoded. Any
        ' other index leaves everything unchanged except a 25 fps source, which is slowed by 25000
        ' to 23976.
        If regiaoOutput.SelectedIndex = 0 Then
            ' Checks run in order on the text form of the rate, so "29.97" matches the first
            ' branch and "23.976" the third. A rate matching none of the four leaves besweet_cmd
            ' empty, and an empty BES.BAT is written and run.
            If InStr(FrameRate, "29") <> 0 Then
                besweet_args = " -core( -input " & besweet & " -output " & besweet_audio & " ) " & StereoVolume & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -b " & audioBitrate & " ) "
                besweet_cmd = """" & startupfolder & "Besweet\besweet.exe""" & besweet_args
            ElseIf InStr(FrameRate, "30") <> 0 Then
                besweet_args = " -core( -input " & besweet & " -output " & besweet_audio & " ) " & StereoVolume & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -b " & audioBitrate & " ) "
                besweet_cmd = """" & startupfolder & "Besweet\besweet.exe""" & besweet_args
            ElseIf InStr(FrameRate, "23") <> 0 Then
                besweet_args = " -core( -input " & besweet & " -output " & besweet_audio & " ) " & StereoVolume & " -ota( -fs " & AudioRat.ToString & " -r 960 1001 ) -ac3enc( -b " & audioBitrate & " ) "
                besweet_cmd = """" & startupfolder & "Besweet\besweet.exe""" & besweet_args
            ElseIf InStr(FrameRate, "25") <> 0 Then
                besweet_args = " -core( -input " & besweet & " -output " & besweet_audio & " ) " & StereoVolume & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "
                besweet_cmd = """" & startupfolder & "Besweet\besweet.exe""" & besweet_args
            End If
        Else
            If InStr(FrameRate, "29") <> 0 Then
                besweet_args = " -core( -input " & besweet & " -output " & besweet_audio & " ) " & StereoVolume & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "
                besweet_cmd = """" & startupfolder & "Besweet\besweet.exe""" & besweet_args
            ElseIf InStr(FrameRate, "30") <> 0 Then
                besweet_args = " -core( -input " & besweet & " -output " & besweet_audio & " ) " & StereoVolume & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "
                besweet_cmd = """" & startupfolder & "Besweet\besweet.exe""" & besweet_args
            ElseIf InStr(FrameRate, "23") <> 0 Then
                besweet_args = " -core( -input " & besweet & " -output " & besweet_audio & " ) " & StereoVolume & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "
                besweet_cmd = """" & startupfolder & "Besweet\besweet.exe""" & besweet_args
            ElseIf InStr(FrameRate, "25") <> 0 Then
                besweet_args = " -core( -input " & besweet & " -output " & besweet_audio & " ) " & StereoVolume & " -ota( -fs " & AudioRat.ToString & " -r 25000 23976 ) -ac3enc( -b " & audioBitrate & " ) "
                besweet_cmd = """" & startupfolder & "Besweet\besweet.exe""" & besweet_args
            End If
        End If

        Try ' write the conversion batch to file
            Dim f As New StreamWriter(WorkingPath & "BES.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))

            f.Write(besweet_cmd)
            f.Close()
        Catch exep As Exception
            MessageBox.Show(exep.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        processo.programa = WorkingPath & "bes.BAT"
        processo.args = ""
        ' This batch runs with a visible window, unlike the other steps.
        processo.hide = False
        AudioProcess(processo)

        Dim ac3fixer As String
        besweet_audio = GetDosPath(WorkingPath & "audio_bes.ac3")
        If besweet_audio = "" Then
            besweet_audio = WorkingPath & "audio_bes.ac3"
        End If
        ' GetFullPath turns the short or long name into an absolute path before it is quoted into
        ' the fixer command.
        besweet_audio = System.IO.Path.GetFullPath(besweet_audio)
        ac3fixer = """" & startupfolder & "delaycut.exe"" -fixcrc fix -start " & realDelay & " -same """ & besweet_audio & """"

        Try ' write the ac3 fixer to file
            Dim F As New StreamWriter(WorkingPath & "ac3fix.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))

            F.Write(ac3fixer)
            F.Close()
        Catch exep As Exception
            MessageBox.Show(exep.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        processo.programa = WorkingPath & "ac3fix.BAT"
        processo.args = ""
        processo.hide = True
        AudioProcess(processo)

        ' The fix step is expected to write audio_bes_fixed.ac3 next to its input, and AudioFile
        ' points there whether or not that file was actually produced.
        AudioFile = GetDosPath(WorkingPath & "audio_bes_fixed.ac3")
        If AudioFile = "" Then
            AudioFile = WorkingPath & "audio_bes_fixed.ac3"
        End If

        If Not dualcore.Checked Then
            ' Success is judged only by the fixed file being larger than 1 byte, not by any exit
            ' code.
            If GetSize(WorkingPath & "audio_bes_fixed.ac3") > 1 Then
                If language = "english" Then
                    DelegateRelatorio("(OK) Audio converted to AC3 with " & realDelay & "ms Delay", False)
                Else
                    DelegateRelatorio("(OK) Audio convertido para AC3 com " & realDelay & "ms Delay", False)
                End If
            Else
                If language = "english" Then
                    DelegateRelatorio("(ERROR) Failed to extract or converting audio", False)
                Else
                    DelegateRelatorio("(ERRO) Falhou extracção do audio ou a sua conversão", False)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Points AudioFile at an external audio file, using its short path or, when none exists, the
    ''' quoted long path. The upper-cased extension is computed but not used to choose a branch.
    ''' </summary>
    Private Sub trataAudioExterno(ByVal externo As String)
        Dim ext As String = UCase(System.IO.Path.GetExtension(externo))

        AudioFile = GetDosPath(externo)

        If AudioFile = "" Then
            AudioFile = """" & externo & """"
        End If


    End Sub


    ''' <summary>
    ''' For each entry in ListBox1, writes and runs a job that saves a copy with uncompressed audio
    ''' as WorkingPath\dub_&lt;name&gt;.avi, then replaces the entry with that copy's short path.
    ''' </summary>
    Private Sub tratarVBR()
        Dim allAviFiles As String = ""
        Dim full_path_audio As String = ""
        Dim dubjobs, commande, filteredfile, genericfile As String
        Dim temp() As String
        Dim g As Integer

        If language = "english" Then
            DelegateRelatorio("Uncompressing MP3 audio to PCM format, wait...", True)
        Else
            DelegateRelatorio("A descomprimir audio MP3 para formato PCM, aguarde...", True)
        End If

        ' On the first failure the routine reports a warning and exits, so entries before that
        ' point already point to dub_ files and later entries remain unchanged.
        For g = 0 To ListBox1.Items.Count - 1
            full_path_audio = GetDosPath(ListBox1.Items.Item(g))
            If full_path_audio = "" Then
                full_path_audio = ListBox1.Items.Item(g)
            End If

            temp = Split(full_path_audio, "\")
            ' Drops the last four characters of the file name, assumed to be a dot plus a
            ' three-letter extension, turns remaining dots into underscores and adds .avi. For
            ' example, my.clip.avi becomes my_clip.avi, and the output is dub_my_clip.avi.
            genericfile = Replace(Mid(temp(UBound(temp)), 1, Len(temp(UBound(temp))) - 4), ".", "_") & ".avi"
            filteredfile = Replace(full_path_audio, "\", "\\")
            commande = Replace(WorkingPath & "dub_" & genericfile, "\", "\\")

            'Part 1 : Analyse File
            dubjobs = "VirtualDub.Open(""" & filteredfile & """);" & vbCrLf & _
                         "VirtualDub.audio.SetSource(1);" & vbCrLf & _
                         "VirtualDub.audio.SetMode(1);" & vbCrLf & _
                         "VirtualDub.audio.SetInterleave(1,0,1,1,0);" & vbCrLf & _
                         "VirtualDub.audio.SetClipMode(1,1);" & vbCrLf & _
                         "VirtualDub.audio.SetConversion(0,0,0,0,0);" & vbCrLf & _
                         "VirtualDub.audio.SetVolume();" & vbCrLf & _
                         "VirtualDub.audio.SetCompression();" & vbCrLf & _
                         "VirtualDub.audio.EnableFilterGraph(0);" & vbCrLf & _
                         "VirtualDub.video.SetFrameRate(0,1);" & vbCrLf & _
                         "VirtualDub.video.SetMode(0);" & vbCrLf & _
                         "VirtualDub.video.SetIVTC(0,0,-1,0);" & vbCrLf & _
                         "VirtualDub.video.SetCompression();" & vbCrLf & _
                         "VirtualDub.video.filters.Clear();" & vbCrLf & _
                         "VirtualDub.audio.filters.Clear();" & vbCrLf & _
                         "VirtualDub.SaveAVI(""" & commande & """);" & vbCrLf & _
                         "VirtualDub.Close();"


            Try ' write the analysing job to file
                Dim f As New StreamWriter(WorkingPath & "vdub.jobs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))

                f.Write(dubjobs)
                f.Close()

            Catch exep As Exception
                MessageBox.Show(exep.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            processo.programa = """" & startupfolder & "virtualdub\VDub.exe"""
            processo.args = "/s """ & WorkingPath & "vdub.jobs"" /x"
            processo.hide = True
            startProcess(processo, False)
            ' pExitCode is read right after startProcess; a non-zero code and a missing or empty
            ' output file get the same warning.
            If pExitCode = 0 Then
                ' The output must have a short path, exist and be non-empty; its short path is
                ' what replaces the list entry.
                If GetDosPath(WorkingPath & "dub_" & genericfile) <> "" And System.IO.File.Exists(WorkingPath & "dub_" & genericfile) And GetSize(WorkingPath & "dub_" & genericfile) > 0 Then
                    ListBox1.Items.Item(g) = GetDosPath(WorkingPath & "dub_" & genericfile)
                Else
                    If language = "english" Then
                        DelegateRelatorio("(WARNING) Error using VDUB to uncompress audio, continuing...", False)
                    Else
                        DelegateRelatorio("(AVISO) Erro no tratamento do audio MP3, a prosseguir...", False)
                    End If
                    Exit Sub
                End If
            Else
                If language = "english" Then
                    DelegateRelatorio("(WARNING) Error using VDUB to uncompress audio, continuing...", False)
                Else
                    DelegateRelatorio("(AVISO) Erro no tratamento do audio MP3, a prosseguir...", False)
                End If
                Exit Sub
            End If
        Next
        If language = "english" Then
            DelegateRelatorio("(OK) Audio MP3 successfully uncompressed", False)
        Else
            DelegateRelatorio("(OK) Audio MP3 descomprimido com sucesso", False)
        End If

    End Sub
    ''' <summary>
    ''' Returns the full path of the first file in WorkingPath that matches pattern f and whose full
    ''' path contains AC3 or MPA in any case, or an empty string if none does.
    ''' </summary>
    Private Function getAudio(ByVal f As String) As String
        Dim di As New IO.DirectoryInfo(WorkingPath)
        Dim aryFi As IO.FileInfo() = di.GetFiles(f)
        Dim fi As IO.FileInfo
        Dim nomeAudio As String = ""
        For Each fi In aryFi
            ' The test runs on FullName, not just the file name, so a folder in WorkingPath whose
            ' name contains those letters makes every matching file qualify.
            If InStr(UCase(fi.FullName), "AC3") <> 0 Or InStr(UCase(fi.FullName), "MPA") <> 0 Then
                nomeAudio = fi.FullName
                Exit For
            End If
        Next
        Return nomeAudio
    End Function
    ''' <summary>
    ''' Joins all files in ListBox1, in list order, into WorkingPath\avi_muxed.avi with a
    ''' stream-copy command written to join.bat, then makes that file the only list entry.
    ''' </summary>
    Private Sub AVISpeedJoin()
        Dim cmd_file As String = ""
        Dim i As Integer
        Dim full_path_avi As String
        Dim mencoder As String = ""
        Dim saida As String
        If language = "english" Then
            DelegateRelatorio("Joining video files, wait...", True)
        Else
            DelegateRelatorio("A juntar ficheiros de vídeo, aguarde...", True)
        End If

        mencoder = """" & startupfolder & "DVDAuthor\mencoder"" -oac copy -ovc copy -mc 0 -noskip  #INPUT# -o #OUTPUT#"

        For i = 0 To ListBox1.Items.Count - 1
            full_path_avi = GetDosPath(ListBox1.Items.Item(i))
            If full_path_avi = "" Then
                ' Long names are quoted because the inputs are space-separated on one command
                ' line.
                full_path_avi = """" & ListBox1.Items.Item(i) & """"
            End If
            cmd_file = cmd_file & " " & full_path_avi
        Next
        saida = WorkingPath & "avi_muxed.avi"
        ' The first assignment is replaced here; the short form of WorkingPath is used so the
        ' output path has no spaces, and it is assumed to end with a separator, as WorkingPath
        ' does elsewhere.
        saida = GetDosPath(WorkingPath)
        If saida = "" Then
            saida = WorkingPath & "avi_muxed.avi"
        Else
            saida = saida & "avi_muxed.avi"
        End If

        mencoder = Replace(mencoder, "#INPUT#", cmd_file)
        mencoder = Replace(mencoder, "#OUTPUT#", saida)

        Dim f As New StreamWriter(WorkingPath & "join.bat", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            f.Write(mencoder)
        Finally
            f.Close()
        End Try

        processo.programa = """" & WorkingPath & "join.bat"""
        processo.args = ""
        processo.hide = True
        startProcess(processo, False)

        ' The list is reset to the joined file even when the join failed; the existence check
        ' below only changes the message.
        ListBox1.Items.Clear()
        ListBox1.Items.Add(WorkingPath & "avi_muxed.avi")

        If Not System.IO.File.Exists(WorkingPath & "avi_muxed.avi") Then
            If language = "english" Then
                DelegateRelatorio("(ERROR) Failed to join files", False)
            Else
                DelegateRelatorio("(ERRO) Falhou a união dos ficheiros", False)
            End If
        Else
            If language = "english" Then
                DelegateRelatorio("(OK) Video files successfully joined", False)
            Else
                DelegateRelatorio("(OK) Ficheiros de vídeo unidos", False)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Second attempt at joining: fills the script template from VIDEOMUX.Text with one LOAD line
    ''' per file and the output path, then runs the muxer GUI on script.amg.
    ''' </summary>
    Private Sub SlowJoin()
        Dim cmd_file As String = ""
        Dim i As Integer
        Dim full_path_avi As String
        Dim amg As String = ""
        Dim saida As String
        amg = VIDEOMUX.Text
        If language = "english" Then
            DelegateRelatorio("(RECOVER) Trying to join files again, wait...", True)
        Else
            DelegateRelatorio("(RECUPERAÇÃO) A juntar ficheiros novamente, aguarde...", True)
        End If

        ' The loop count comes from UserBox while the paths come from ListBox1, so the two lists
        ' are expected to have the same number of items.
        For i = 0 To UserBox.Items.Count - 1
            full_path_avi = GetDosPath(ListBox1.Items.Item(i))
            If full_path_avi = "" Then
                full_path_avi = """" & ListBox1.Items.Item(i) & """"
            End If
            cmd_file = cmd_file & "LOAD " & full_path_avi
            ' Lines are separated by newlines, with none after the last LOAD line, so the template
            ' controls what follows #FILES#.
            If i <> UserBox.Items.Count - 1 Then
                cmd_file = cmd_file & vbNewLine
            End If
        Next
        saida = WorkingPath & "avi_muxed.avi"
        saida = GetDosPath(WorkingPath)
        If saida = "" Then
            saida = WorkingPath & "avi_muxed.avi"
        Else
            saida = saida & "avi_muxed.avi"
        End If

        amg = Replace(amg, "#FILES#", cmd_file)
        amg = Replace(amg, "#OUTPUT#", saida)

        Dim f As New StreamWriter(WorkingPath & "script.amg", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            f.Write(amg)
        Finally
            f.Close()
        End Try

        processo.programa = """" & startupfolder & "AVIMUX\AVIMux_GUI.exe"""
        processo.args = """" & WorkingPath & "script.amg" & """"
        ' processo.hide is not set here, so it keeps the value from the previous call.
        startProcess(processo, False)


        ' As in AVISpeedJoin, ListBox1 always ends up holding only avi_muxed.avi; the result is
        ' judged only by whether that file exists.
        ListBox1.Items.Clear()
        ListBox1.Items.Add(WorkingPath & "avi_muxed.avi")


        If Not System.IO.File.Exists(WorkingPath & "avi_muxed.avi") Then
            If language = "english" Then
                DelegateRelatorio("(ERROR) Can't join files, maybe corrupted audio", False)
            Else
                DelegateRelatorio("(ERRO) Falhou a união, provável audio corrompido", False)
            End If
        Else
            If language = "english" Then
                DelegateRelatorio("(OK) Recover succeeded", False)
            Else
                DelegateRelatorio("(OK) Recuperação bem sucedida", False)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns the full path of the first .mpv file found in WorkingPath, or an empty string if
    ''' there is none.
    ''' </summary>
    Private Function getVideo() As String
        Dim di As New IO.DirectoryInfo(WorkingPath)
        Dim aryFi As IO.FileInfo() = di.GetFiles("*.mpv")
        Dim fi As IO.FileInfo
        For Each fi In aryFi
            Return fi.FullName
        Next
        Return ""
    End Function
    ''' <summary>
    ''' getFrames loads a file's properties into AviInfo, and movieWidth is then read from that
    ''' shared state, so each read must directly follow its getFrames call. The first item seeds the
    ''' maximum, so the list must not be empty, because Items(0) would throw.
    ''' </summary>
    Private Function maxLargura() As Integer
        'selects the higher width in the list of videos to encode
        Dim s As String = AviInfo.getFrames(ListBox1.Items(0))
        Dim count As Integer
        Dim major As Integer = AviInfo.movieWidth

        For count = 0 To ListBox1.Items.Count - 1
            s = AviInfo.getFrames(ListBox1.Items(count))
            Dim tmp As Integer = AviInfo.movieWidth
            If tmp > major Then
                major = tmp
            End If
        Next
        Return major
    End Function
    ''' <summary>
    ''' Works the same way as maxLargura but reads movieHeight. For example, heights 480, 576 and
    ''' 480 give 576; the first item is read twice, which does not change the maximum.
    ''' </summary>
    Private Function maxAltura() As Integer
        'selects the higher height in the list of videos to encode
        Dim s As String = AviInfo.getFrames(ListBox1.Items(0))
        Dim count As Integer
        Dim major As Integer = AviInfo.movieHeight

        For count = 0 To ListBox1.Items.Count - 1
            s = AviInfo.getFrames(ListBox1.Items(count))
            Dim tmp As Integer = AviInfo.movieHeight
            If tmp > major Then
                major = tmp
            End If
        Next
        Return major
    End Function

End Class
