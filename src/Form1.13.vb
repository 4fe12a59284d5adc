' Pulls the audio out of the loaded video as a WAV, re-encodes it to AC3 with BeSweet, and then
' passes the AC3 through delaycut. It drives external tools through job or batch files in
' WorkingPath and launches each one with the shared processo object via AudioProcess. After each
' stage, a GetSize check on the expected output file decides whether a fallback runs. WAV
' extraction tries VirtualDubMod on an AviSynth script, then AVI2WAVCMD, then VirtualDubMod on the
' first AVI directly. AC3 encoding tries the chosen bitrate and then a two-channel retry. The
' method reads and sets the form-level AudioRat, audioBitrate and AudioFile values.
Imports System.IO
Imports System.Text
Imports VB = Microsoft.VisualBasic


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub VBRAudioDemux()
        Dim args As String
        ' Overwritten by realAudioDelay before its only use, so this "0" never reaches delaycut.
        Dim delay As String = "0"
        Dim bsmux As StreamWriter

        ' Progress text is posted only when dualcore is unchecked, and the language value picks
        ' the English or Portuguese wording.
        If dualcore.Checked = False Then
            If language = "english" Then
                DelegateRelatorio("Extracting audio and converting, wait...", True)
            Else
                DelegateRelatorio("A extrair audio e a converter, aguarde...", True)
            End If
        End If

        ' Read only by the last WAV fallback, which opens this file directly instead of going
        ' through the script.
        Dim vdubs As String = AviFiles(0, 0)
        ' EnsureVBRMP3Sync is appended as the final statement, so it applies to the clip that the
        ' joined scripts produce.
        Dim script As String = JoinScripts() & vbNewLine
        script = script & "EnsureVBRMP3Sync()"

        ' Try/Finally closes the writer, but a write error still leaves the method. The later job
        ' and batch writers instead show a MessageBox and carry on.
        Dim bswrite As New System.IO.StreamWriter(WorkingPath & "scripta.avs")
        Try
            bswrite.Write(script)
        Finally
            bswrite.Close()
        End Try

        ' Backslashes are doubled because the VirtualDub job language escapes with them, so
        ' C:\w\scripta.avs becomes C:\\w\\scripta.avs.
        Dim avistuff As String = VB.Replace(WorkingPath & "scripta.avs", "\", "\\")
        ' An empty short path falls back to the long path, left unquoted because the job line
        ' already wraps it in quotes.
        Dim audiofiles As String = GetDosPath(WorkingPath & "audio.wav")
        If audiofiles = "" Then
            audiofiles = WorkingPath & "audio.wav"
        End If
        audiofiles = VB.Replace(audiofiles, "\", "\\")
        Dim generate As String = "VirtualDub.Open(""" & avistuff & """,0,0);" & vbNewLine & "VirtualDub.stream[0].SaveWAV(""" & audiofiles & """);" & vbNewLine & "VirtualDub.Close();"
        Try
            ' The job file is overwritten on every run and saved as Latin-1, so each accented path
            ' character becomes a single byte.
            Dim vdub As New StreamWriter(WorkingPath & "vdub.jobs", False, Encoding.GetEncoding("iso-8859-1"))
            vdub.Write(generate)
            vdub.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' /s runs the job script and /x closes VirtualDubMod when it ends.
        processo.programa = """" & startupfolder & "VirtualDubMod\VirtualDubMod.exe" & """"
        processo.args = "/s""" & WorkingPath & "vdub.jobs" & """ /x"
        processo.hide = True
        AudioProcess(processo)


        ' A WAV of 1 byte or less counts as a failed extraction and triggers the AVI2WAVCMD
        ' attempt.
        If GetSize(WorkingPath & "audio.wav") <= 1 Then
            Dim filesd As String
            ' With several user files, the joined avi_muxed.avi in WorkingPath is read; otherwise
            ' the first listed file is. An empty UserBox makes Items(0) throw.
            If UserBox.Items.Count > 1 Then
                filesd = Chr(34) & WorkingPath & "avi_muxed.avi" & Chr(34)
            Else
                filesd = Chr(34) & UserBox.Items(0) & Chr(34)
            End If

            processo.programa = """" & startupfolder & "avi2wav\AVI2WAVCMD.exe" & """"
            processo.args = filesd + " " + Chr(34) + WorkingPath + "audio.wav" + Chr(34)
            processo.hide = True
            AudioProcess(processo)
        End If

        ' Still no usable WAV, so the VirtualDubMod job is rebuilt to open AviFiles(0, 0) itself,
        ' skipping the AviSynth script.
        If GetSize(WorkingPath & "audio.wav") <= 1 Then
            Dim fil1s() As String = Split(vdubs, "\")
            avistuff = VB.Replace(vdubs, "\", "\\")
            audiofiles = GetDosPath(WorkingPath & "audio.wav")
            If audiofiles = "" Then
                audiofiles = WorkingPath & "audio.wav"
            End If
            audiofiles = VB.Replace(audiofiles, "\", "\\")
            generate = "VirtualDub.Open(""" & avistuff & """,0,0);" & vbNewLine & "VirtualDub.stream[0].SaveWAV(""" & audiofiles & """);" & vbNewLine & "VirtualDub.Close();"
            Try
                Dim vdub As New StreamWriter(WorkingPath & "vdub.jobs", False, Encoding.GetEncoding("iso-8859-1"))
                vdub.Write(generate)
                vdub.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            processo.programa = """" & startupfolder & "VirtualDubMod\VirtualDubMod.exe" & """"
            processo.args = "/s""" & WorkingPath & "vdub.jobs" & """ /x"
            processo.hide = True
            AudioProcess(processo)
        End If

        ' Frame rates are matched as substrings in the order 29, 30, 23, 25, so "29.97" picks the
        ' first branch. A rate matching none leaves besweetcur empty, and an empty BES.BAT is
        ' written and run.
        Dim fps As String = AviInfo.frameRate.ToString
        Dim audiowav As String = GetDosPath(WorkingPath & "audio.wav")
        ' Unlike the VirtualDub job paths, these go straight onto a command line, so the long-path
        ' fallback is quoted.
        If audiowav = "" Then audiowav = """" & WorkingPath & "audio.wav" & """"
        Dim audioac3 As String = GetDosPath(WorkingPath & "audio.ac3")
        If audioac3 = "" Then audioac3 = """" & WorkingPath & "audio.ac3" & """"

        ' BESWEET start
        Dim besweetcur As String = ""
        Dim par As String = ""
        If boostStereo.Checked = True Then
            par = "-boost( /b=" & volumeStereo.Value.ToString & " )"
        End If
        ' The sample rate defaults to 48000 and is raised to at least 44100. For example, "32000"
        ' or a non-numeric value (Val gives 0) both become "44100".
        If AudioRat = "" Then AudioRat = "48000"
        ' A selected dropdown entry replaces audioBitrate; with nothing selected, the earlier
        ' value is kept.
        If Not IsNothing(dropABit.SelectedItem) Then
            audioBitrate = dropABit.SelectedItem
        End If
        If Val(AudioRat) < 44100 Then AudioRat = "44100"

        ' Index 0 retimes the audio to 25 fps. Other indexes retime only 25 fps audio, to 23.976
        ' fps. The tempo ratio is the source rate over the target rate.
        If regiaoOutput.SelectedIndex = 0 Then
            If InStr(fps, "29") <> 0 Then
                ' 29970/25000 gives a ratio of about 1.199, so the audio is shortened to match the
                ' sped-down 25 fps video.
                args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -b " & audioBitrate & " ) "
                besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
            ElseIf InStr(fps, "30") <> 0 Then
                args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -b " & audioBitrate & " ) "
                besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
            ElseIf InStr(fps, "23") <> 0 Then
                ' For 23.976 fps, the ratio is applied inside -ota rather than through soundtouch:
                ' 960/1001 is about 0.959, which is 23.976/25.
                args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " -r 960 1001 ) -ac3enc( -b " & audioBitrate & " ) "
                besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
            ElseIf InStr(fps, "25") <> 0 Then
                ' 25 fps source already matches index 0's target, so only resampling and encoding
                ' happen.
                args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " ) -ac3enc( -b " & audioBitrate & " ) "
                besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
            End If
        Else
            ' For the other indexes, only the 25 fps branch carries a ratio (25000/23976, about
            ' 1.043). The other rates are just resampled and encoded.
            If InStr(fps, "29") <> 0 Then
                args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " ) -ac3enc( -b " & audioBitrate & " ) "
                besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
            ElseIf InStr(fps, "30") <> 0 Then
                args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " ) -ac3enc( -b " & audioBitrate & " ) "
                besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
            ElseIf InStr(fps, "23") <> 0 Then
                args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " ) -ac3enc( -b " & audioBitrate & " ) "
                besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
            ElseIf InStr(fps, "25") <> 0 Then
                args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " -r 25000 23976 ) -ac3enc( -b " & audioBitrate & " ) "
                besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
            End If
        End If

        Try
            ' A write failure here only shows a message, so whatever BES.BAT is already on disk is
            ' still run.
            bsmux = New StreamWriter(WorkingPath & "BES.BAT", False, Encoding.GetEncoding("iso-8859-1"))
            bsmux.Write(besweetcur)
            bsmux.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' "bes.BAT" and "BES.BAT" name the same file on a case-insensitive Windows file system.
        ' hide is False, so BeSweet's console stays visible.
        processo.programa = WorkingPath & "bes.BAT"
        processo.args = ""
        processo.hide = False
        AudioProcess(processo)
        ' BESWEET end


        If GetSize(WorkingPath & "audio.ac3") <= 1 Or IO.File.Exists(WorkingPath & "audio.ac3") = False Then
            '' Backup start
            If regiaoOutput.SelectedIndex = 0 Then
                ' Retry when no AC3 of more than 1 byte exists. It mirrors the first pass branch
                ' for branch, but swaps the -b bitrate for -2ch.
                If InStr(fps, "29") <> 0 Then
                    args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -2ch ) "
                    besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
                ElseIf InStr(fps, "30") <> 0 Then
                    args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -2ch ) "
                    besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
                ElseIf InStr(fps, "23") <> 0 Then
                    args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " -r 960 1001 ) -ac3enc( -2ch ) "
                    besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
                ElseIf InStr(fps, "25") <> 0 Then
                    args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " ) -ac3enc( -2ch ) "
                    besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
                End If
            Else
                If InStr(fps, "29") <> 0 Then
                    args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " ) -ac3enc( -2ch ) "
                    besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
                ElseIf InStr(fps, "30") <> 0 Then
                    args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " ) -ac3enc( -2ch ) "
                    besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
                ElseIf InStr(fps, "23") <> 0 Then
                    args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " ) -ac3enc( -2ch ) "
                    besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
                ElseIf InStr(fps, "25") <> 0 Then
                    args = " -core( -input " & audiowav & " -output " & audioac3 & " ) " & par & " -ota( -fs " & AudioRat.ToString() & " -r 25000 23976 ) -ac3enc( -2ch ) "
                    besweetcur = """" & startupfolder & "Besweet\" & "besweet.exe" & """" & args
                End If
            End If

            Try
                ' Overwrites the first-pass BES.BAT with the two-channel command.
                bsmux = New StreamWriter(WorkingPath & "BES.BAT", False, Encoding.GetEncoding("iso-8859-1"))
                bsmux.Write(besweetcur)
                bsmux.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            processo.programa = WorkingPath & "bes.BAT"
            processo.args = ""
            processo.hide = False
            AudioProcess(processo)
            '' Backup end
        End If

        ' This AC3 path is only intermediate, because AudioFile is reassigned to the delaycut
        ' output further down.
        AudioFile = GetDosPath(WorkingPath & "audio.ac3")
        If AudioFile = "" Then
            AudioFile = WorkingPath & "audio.ac3"
        End If
        Dim hlpAudio As String
        ' Always the quoted long path, never the short form, since both realAudioDelay and
        ' delaycut receive it as a command-line argument.
        hlpAudio = """" & WorkingPath & "audio.ac3" & """"

        '' AC3 tweaks start 
        Dim ac3fix2 As String = GetDosPath(WorkingPath & "ac3_fixed.ac3")
        If ac3fix2 = "" Then ac3fix2 = """" & WorkingPath & "ac3_fixed.ac3" & """"

        ' The measured delay becomes delaycut's -start value.
        delay = realAudioDelay(hlpAudio)

        Dim AC3batches As String
        ' The command names no output file. The code afterward looks for audio_fixed.ac3 in
        ' WorkingPath as delaycut's result.
        AC3batches = """" & startupfolder & "delaycut.exe"" -fixcrc" & " fix -start " & delay & " -same " & hlpAudio

        Try
            Dim AC3mux As New StreamWriter(WorkingPath & "ac3fix.BAT", False, Encoding.GetEncoding("iso-8859-1"))
            AC3mux.Write(AC3batches)
            AC3mux.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        processo.programa = WorkingPath & "ac3fix.BAT"
        processo.args = ""
        processo.hide = True
        AudioProcess(processo)

        ' This is AudioFile's final value: the short path when GetDosPath returns one, otherwise
        ' the unquoted long path.
        AudioFile = GetDosPath(WorkingPath & "audio_fixed.ac3")
        If AudioFile = "" Then
            AudioFile = WorkingPath & "audio_fixed.ac3"
        End If
        '' AC3 tweaks end 

        If dualcore.Checked = False Then
            ' Success is judged only by audio_fixed.ac3 being larger than 1 byte, whatever the
            ' earlier fallbacks did.
            If GetSize(WorkingPath & "audio_fixed.ac3") > 1 Then
                If language = "english" Then
                    DelegateRelatorio("(OK) Audio extracted and converted to AC3", False)
                Else
                    DelegateRelatorio("(OK) Audio extraído e convertido para AC3", False)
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
End Class
