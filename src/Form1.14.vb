' Converts the first AVI's audio into an AC3 file in the working folder through a chain of
' external tools. VirtualDubMod demuxes the raw stream so the delay can be measured, then decodes
' an AviSynth script of the AVI to WAV. BeSweet encodes the WAV to AC3, and delaycut applies the
' measured delay and repairs CRCs. Each tool runs by filling the shared processo fields (programa,
' args, hide) and calling AudioProcess. The steps hand files to each other by fixed names in
' WorkingPath, so they must run in this order.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Audio Demuxer /Converter"

    ''' <summary>
    ''' Each stage reads a file the previous stage wrote, and the final AC3 path is left in
    ''' AudioFile. A stage whose job or batch file fails to write still runs its tool.
    ''' </summary>
    Private Sub BadDemuxAudio()
        Dim VdubJob As String
        Dim avsScript As String
        Dim AviFile As String
        Dim audio_delay As String = "0"
        ' Progress and result messages are posted only when dualcore is unchecked, in English or
        ' Portuguese according to language.
        If dualcore.Checked = False Then
            If language = "english" Then
                DelegateRelatorio("Extracting audio with delay and converting, wait...", True)
            Else
                DelegateRelatorio("A extrair audio com delay e a converter, aguarde...", True)
            End If

        End If
        ' Only the first entry of AviFiles is processed.
        AviFile = AviFiles(0, 0)
        Dim apath() As String = Split(AviFile, "\")
        ' Backslashes are doubled because the paths go inside quoted string literals of the
        ' VirtualDub job script.
        Dim new_path = Replace(AviFile, "\", "\\")
        ' GetDosPath returning an empty string means no short path was obtained, so the plain long
        ' path is used instead.
        Dim FilePath = GetDosPath(WorkingPath & "audio.mp3")
        If FilePath = "" Then
            FilePath = WorkingPath & "audio.mp3"
        End If
        FilePath = Replace(FilePath, "\", "\\")
        ' The first job opens the AVI and writes stream 0 to audio.mp3 unchanged, which is only
        ' used to measure the audio delay.
        VdubJob = "VirtualDub.Open(""" & new_path & """,0,0);" & vbCrLf & "VirtualDub.stream[0].Demux(""" & FilePath & """);" & vbCrLf & "VirtualDub.Close();"
        Try
            ' The job file is overwritten, not appended, in ISO-8859-1. A write error is shown,
            ' but VirtualDubMod is still started with whatever vdub.jobs holds.
            Dim WriteToFile As StreamWriter = New StreamWriter(WorkingPath & "vdub.jobs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            WriteToFile.Write(VdubJob)
            WriteToFile.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' processo is shared by every tool launch, so all three fields are set again before each
        ' AudioProcess call.
        processo.programa = """" & startupfolder & "VirtualDubMod\VirtualDubMod.exe"""
        processo.args = "/s""" & WorkingPath & "vdub.jobs"" /x"
        processo.hide = True
        AudioProcess(processo)
        ' The short path is looked up again now that the demuxer has had the chance to create
        ' audio.mp3.
        FilePath = GetDosPath(WorkingPath & "audio.mp3")
        If FilePath = "" Then
            FilePath = WorkingPath & "audio.mp3"
        End If
        ' The delay must be read before the mp3 is deleted on the next line, and the value is
        ' carried to the delaycut step.
        audio_delay = realAudioDelay(FilePath)
        deleteTmp("*.mp3")


        ' The second pass decodes the audio through DirectShow with normalisation rather than
        ' using the demuxed stream.
        avsScript = "DirectShowSource(""" & Path.GetFullPath(AviFile) & """).Normalize()"
        ' The writer is created outside the Try, so only a failing Write is covered by the Finally
        ' that closes the file.
        Dim sw2 As System.IO.StreamWriter = New System.IO.StreamWriter(WorkingPath + "scripta.avs")

        Try

            sw2.Write(avsScript)

        Finally

            sw2.Close()

        End Try



        ' The AviSynth script, not the AVI, is what VirtualDubMod opens in this second job.
        new_path = Replace(WorkingPath & "scripta.avs", "\", "\\")
        FilePath = GetDosPath(WorkingPath & "audio.wav")
        If FilePath = "" Then
            FilePath = WorkingPath & "audio.wav"
        End If
        FilePath = Replace(FilePath, "\", "\\")
        ' SaveWAV writes the decoded and normalised audio of the script to audio.wav, the input
        ' BeSweet reads.
        VdubJob = "VirtualDub.Open(""" & new_path & """,0,0);" & vbCrLf & "VirtualDub.stream[0].SaveWAV(""" & FilePath & """);" & vbCrLf & "VirtualDub.Close();"

        Try
            Dim WriteToFile As StreamWriter = New StreamWriter(WorkingPath & "vdub.jobs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            WriteToFile.Write(VdubJob)
            WriteToFile.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        processo.programa = """" & startupfolder & "VirtualDubMod\VirtualDubMod.exe"""
        processo.args = "/s""" & WorkingPath & "vdub.jobs"" /x"
        processo.hide = True
        AudioProcess(processo)

        ' The frame rate is matched as a substring in the order "29", "30", "23", "25". For
        ' example, "29.97" takes the first branch and "23.976" the third. If none matches,
        ' comandoBesweet stays empty.
        Dim fps As String = AviInfo.frameRate.ToString()


        ' A short path is used bare. The long-path fallback is wrapped in quotes so that spaces
        ' survive on the BeSweet command line.
        Dim audio As String = GetDosPath(WorkingPath & "audio.wav")
        If audio = "" Then
            audio = """" & WorkingPath & "audio.wav"""
        End If
        Dim AudioCodeString As String = GetDosPath(WorkingPath & "audio_bes.ac3")
        If AudioCodeString = "" Then
            AudioCodeString = """" & WorkingPath & "audio_bes.ac3"""
        End If

        Dim str5 As String
        Dim comandoBesweet As String = ""


        Dim value As String = ""
        ' When stereo boost is ticked, a BeSweet boost option with the chosen volume is inserted
        ' before the output-rate options, otherwise nothing is inserted.
        If Me.boostStereo.Checked Then
            value = (("-boost( /b=" & Me.volumeStereo.Value.ToString) & " )")
        End If
        ' An empty rate defaults to 48000. The next check then raises any rate at or under 44100,
        ' including a non-numeric one that Val reads as 0, to 44100, so "32000" becomes "44100"
        ' and "48000" is kept.
        If AudioRat = "" Then
            AudioRat = "48000"
        End If
        ' With no bitrate selected, audioBitrate keeps whatever value it already held.
        If Not IsNothing(Me.dropABit.SelectedItem) Then

            Me.audioBitrate = CInt(Me.dropABit.SelectedItem)
        End If

        If ((Val(AudioRat) <= 44100)) Then
            AudioRat = "44100"
        End If

        ' Region index 0 retimes the audio to 25 fps. For example "29.97" gives -soundtouch( -r
        ' 29970 25000 ), and a frame rate of 24 falls to the last branch and gives -soundtouch( -r
        ' 24000 25000 ). "23.976" instead gets -r 960 1001 inside the -ota block, and 25 fps is
        ' left as is.
        If regiaoOutput.SelectedIndex = 0 Then

            If Not (InStr(fps, "29") = 0) Then

                str5 = (((((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -b ") & audioBitrate) & " ) "
                comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
            ElseIf Not (InStr(fps, "30") = 0) Then
                str5 = (((((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -b ") & audioBitrate) & " ) "
                comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
            ElseIf Not (InStr(fps, "23") = 0) Then
                str5 = (((((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " -r 960 1001 ) -ac3enc( -b ") & audioBitrate) & " ) "
                comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
            ElseIf Not (InStr(fps, "25") = 0) Then
                str5 = (((((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -ac3enc( -b ") & audioBitrate) & " ) "
                comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
            Else
                ' The ratio comes from the real frame rate times 1000, rounded by CInt, so 50 fps
                ' gives -r 50000 25000.
                str5 = (((((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 ) -ac3enc( -b ") & audioBitrate) & " ) "
                comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
            End If

        Else

            ' In the other regions, rates matching "29", "30" or "23" are encoded with no
            ' retiming.
            If Not (InStr(fps, "29") = 0) Then

                str5 = (((((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -ac3enc( -b ") & audioBitrate) & " ) "
                comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
            ElseIf Not (InStr(fps, "30") = 0) Then
                str5 = (((((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -ac3enc( -b ") & audioBitrate) & " ) "
                comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)

            ElseIf Not (InStr(fps, "23") = 0) Then
                str5 = (((((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -ac3enc( -b ") & audioBitrate) & " ) "
                comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
            ElseIf Not (InStr(fps, "25") = 0) Then
                ' In other regions 25 fps input is retimed by 25000/23976, and other rates under
                ' 29 fps by their own ratio to 23.976.
                str5 = (((((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " -r 25000 23976 ) -ac3enc( -b ") & audioBitrate) & " ) "
                comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
            Else
                ' The retime is added only below 29 fps, so 24 gives " -r 24000 23976" and 50
                ' gives no -r option at all.
                str5 = (((((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & If(AviInfo.frameRate < 29, " -r " & CInt(AviInfo.frameRate * 1000) & " 23976", "") & " ) -ac3enc( -b ") & audioBitrate) & " ) "
                comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
            End If

        End If

        Try
            ' The whole command goes into a batch file that is then run with its window shown,
            ' unlike the hidden VirtualDubMod and delaycut runs.
            Dim WriteToFile As StreamWriter = New StreamWriter(WorkingPath & "BES.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            WriteToFile.Write(comandoBesweet)
            WriteToFile.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        processo.programa = WorkingPath & "bes.BAT"
        processo.args = ""
        processo.hide = False
        AudioProcess(processo)

        ' A missing output, or one of at most one byte, counts as a failed encode. The retry keeps
        ' the same branches and retime ratios but replaces the bitrate option with -ac3enc( -2ch
        ' ).
        If (GetSize(WorkingPath & "audio_bes.ac3") <= 1) Or (File.Exists(WorkingPath & "audio_bes.ac3") = False) Then
            If regiaoOutput.SelectedIndex = 0 Then
                If Not (InStr(fps, "29") = 0) Then
                    str5 = (((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -2ch ) "
                    comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
                ElseIf Not (InStr(fps, "30") = 0) Then
                    str5 = (((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -2ch ) "
                    comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
                ElseIf Not (InStr(fps, "23") = 0) Then
                    str5 = (((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " -r 960 1001 ) -ac3enc( -2ch ) "
                    comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
                ElseIf Not (InStr(fps, "25") = 0) Then
                    str5 = (((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -ac3enc( -2ch ) "
                    comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
                Else
                    str5 = (((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 ) -ac3enc( -2ch ) "
                    comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
                End If
            Else
                If Not (InStr(fps, "29") = 0) Then
                    ' The retry's retime ratios for this region match the first pass.
                    str5 = (((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -ac3enc( -2ch ) "
                    comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
                ElseIf Not (InStr(fps, "30") = 0) Then
                    str5 = (((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -ac3enc( -2ch ) "
                    comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
                ElseIf Not (InStr(fps, "23") = 0) Then
                    str5 = (((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " ) -ac3enc( -2ch ) "
                    comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
                ElseIf Not (InStr(fps, "25") = 0) Then
                    str5 = (((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & " -r 25000 23976 ) -ac3enc( -2ch ) "
                    comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
                Else
                    str5 = (((((((" -core( -input " & audio) & " -output ") & AudioCodeString) & " ) ") & value) & " -ota( -fs ") & AudioRat.ToString) & If(AviInfo.frameRate < 29, " -r " & CInt(AviInfo.frameRate * 1000) & " 23976", "") & " ) -ac3enc( -2ch ) "
                    comandoBesweet = ("""" & startupfolder & "Besweet\besweet.exe""" & str5)
                End If
            End If

            Try
                ' The retry overwrites BES.BAT, so only the last command attempted remains on
                ' disk.
                Dim WriteToFile As StreamWriter = New StreamWriter(WorkingPath & "BES.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
                WriteToFile.Write(comandoBesweet)
                WriteToFile.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            processo.programa = WorkingPath & "bes.BAT"
            processo.args = ""
            processo.hide = False
            AudioProcess(processo)
        End If

        ' This value is replaced again after delaycut runs.
        AudioFile = GetDosPath(WorkingPath & "audio_bes.ac3")
        If AudioFile = "" Then
            AudioFile = WorkingPath & "audio_bes.ac3"
        End If


        Dim ac3 As String = GetDosPath(WorkingPath & "audio_bes.ac3")
        If ac3 = "" Then
            ac3 = WorkingPath + "audio_bes.ac3"
        End If
        ' delaycut gets an absolute path, quoted in its command line.
        ac3 = Path.GetFullPath(ac3)
        ' The delay measured from the demuxed mp3 is passed as the start offset, with CRC fixing
        ' enabled and the same output format.
        Dim strb As String = """" & startupfolder & "delaycut.exe"" -fixcrc fix -start " & audio_delay & " -same """ & ac3 & """"


        Try
            Dim WriteToFile As StreamWriter = New StreamWriter(WorkingPath & "ac3fix.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            WriteToFile.Write(strb)
            WriteToFile.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' The tool call goes through a batch file like BeSweet's, but runs hidden.
        processo.programa = WorkingPath & "ac3fix.BAT"
        processo.args = ""
        processo.hide = True
        AudioProcess(processo)

        ' AudioFile ends up pointing at audio_bes_fixed.ac3 whether or not that file was produced,
        ' so callers receive this path even after a failure.
        AudioFile = GetDosPath(WorkingPath & "audio_bes_fixed.ac3")
        If AudioFile = "" Then
            AudioFile = WorkingPath & "audio_bes_fixed.ac3"
        End If

        If dualcore.Checked = False Then
            ' Success is judged only by the fixed file being larger than one byte, and the report
            ' shows the delay that was applied.
            If GetSize(WorkingPath & "audio_bes_fixed.ac3") > 1 Then
                If language = "english" Then
                    DelegateRelatorio("(OK) Audio converted to AC3 with " & audio_delay & "ms Delay", False)
                Else
                    DelegateRelatorio("(OK) Audio convertido para AC3 com " & audio_delay & "ms Delay", False)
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


#End Region


End Class
