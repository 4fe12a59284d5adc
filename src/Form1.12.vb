' Prepares the audio track for encoding by writing AviSynth scripts, VirtualDubMod jobs and batch
' files into WorkingPath and running each external tool through AudioProcess with the shared
' processo object. demuxOtherMute and demuxAudio_other build the same retimed, normalized AviSynth
' script and have VirtualDubMod save its audio as audio.wav. demuxAudio_other then has BeSweet
' turn that wav into audio.ac3. StereoToMulti fills the UpmixBat template, pipes it through wavi
' into aften to get a 5.1 audio.ac3, then runs delaycut on it. The steps reuse fixed file names
' such as scripta.avs and audio.ac3, each later step reads what the earlier one wrote, and the
' AudioFile field is left naming the last output.
Imports System.Text
Imports System.IO
Imports System
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System.Diagnostics
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Extracts the joined source audio to audio.wav only, with no AC3 conversion and no progress
    ''' messages, and leaves AudioFile pointing at the wav.
    ''' </summary>
    Private Sub demuxOtherMute()

        Dim AudioDelay As String = "0"
        Dim TempScriptH, newVideo, audioCmd As String

        newVideo = AviFiles(0, 0)


        ' Sources with bad resolution are joined by JoinBadResVideos(True) instead of JoinScripts.
        ' AssumeFPS with true keeps audio in sync with the new frame rate, so the audio is sped up
        ' or slowed down along with the video.
        If badResolution Then
            TempScriptH = JoinBadResVideos(True) + vbCrLf
            ' Non-AVI sources are retimed only for MKV output. Output index 0 retimes only NTSC
            ' sources, to 25 fps. Any other index always retimes to 23.976.
            If otherThanAVI Then
                If VideoGen.tipo = "MKV" Then
                    If regiaoOutput.SelectedIndex = 0 Then
                        If NTSCsource Then
                            TempScriptH = TempScriptH & "AssumeFPS(25,true)" & vbCrLf
                        End If
                    Else
                        TempScriptH = TempScriptH & "AssumeFPS(23.976,true)" & vbCrLf
                    End If
                End If

            Else
                ' AVI sources use the measured frame rate. With a non-zero output index, a 25 fps
                ' source is slowed to 23.976, while 29.97 stays untouched because it is not below
                ' 29.
                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then
                        TempScriptH = TempScriptH & "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else
                    If AviInfo.frameRate < 29 Then
                        TempScriptH = TempScriptH & "AssumeFPS(23.976,true)" & vbCrLf
                    End If
                End If

            End If

        Else

            TempScriptH = JoinScripts() + vbCrLf
        End If

        ' Normalize() is appended last, so gain is applied after any retiming.
        TempScriptH = TempScriptH & "Normalize()" & vbCrLf
        ' Written with the StreamWriter default encoding, unlike the job and batch files below,
        ' which use iso-8859-1.
        Dim script1 As New StreamWriter(WorkingPath & "scripta.avs")
        Try : script1.Write(TempScriptH) : Finally : script1.Close() : End Try

        ' Backslashes are doubled because paths sit inside quoted string literals in the
        ' VirtualDub job script.
        Dim scriptFile As String = Replace(WorkingPath & "scripta.avs", "\", "\\")
        Dim AUdioPath As String = GetDosPath(WorkingPath & "audio.wav")

        ' When GetDosPath returns an empty string, the full long path is used instead.
        If AUdioPath = "" Then AUdioPath = WorkingPath + "audio.wav"

        AUdioPath = Replace(AUdioPath, "\", "\\")
        ' The job opens the AviSynth script as its input, saves stream 0 (its audio) as a WAV
        ' file, then closes the file.
        Dim comandovdub As String = "VirtualDub.Open(" & Chr(34) & scriptFile & Chr(34) & ",0,0);" & vbCrLf & "VirtualDub.stream[0].SaveWAV(" & Chr(34) & AUdioPath & Chr(34) & ");" & vbCrLf & "VirtualDub.Close();"

        Try
            Dim vdubScript As New StreamWriter(WorkingPath & "vdub.jobs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            vdubScript.Write(comandovdub) : vdubScript.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        ' /s runs the given job script and /x makes VirtualDubMod exit when it finishes, so
        ' AudioProcess can move on.
        processo.programa = Chr(34) & startupfolder & "VirtualDubMod\VirtualDubMod.exe" & Chr(34)
        processo.args = "/s" & Chr(34) & WorkingPath & "vdub.jobs" & Chr(34) & " /x"
        processo.hide = True
        AudioProcess(processo)

        ' Later steps read AudioFile, so it must name the wav produced above.
        AudioFile = GetDosPath(WorkingPath & "audio.wav")
        If AudioFile = "" Then AudioFile = WorkingPath + "audio.wav"

    End Sub
    ''' <summary>
    ''' Extracts the joined source audio to audio.wav exactly as demuxOtherMute does, then builds a
    ''' BeSweet command line that converts the wav to audio.ac3. Channel count, sample rate, speed
    ''' change and bitrate are chosen from the output type, output region, source frame rate and
    ''' whether the source was DTS. Finally it reports success or failure by the size of the AC3
    ''' file.
    ''' </summary>
    Private Sub demuxAudio_other()

        Dim AudioDelay As String = "0"
        Dim TempScriptH, newVideo As String
        Dim audioCmd As String = ""

        ' Progress messages are shown only when dualcore is unchecked. Any language other than
        ' "english" gets the Portuguese text.
        If Not dualcore.Checked Then
            If language = "english" Then
                DelegateRelatorio("Extracting audio and converting, wait...", True)
            Else
                DelegateRelatorio("A extrair audio e a converter, aguarde...", True)
            End If
        End If
        newVideo = AviFiles(0, 0)

        ' Same script building and retiming rules as in demuxOtherMute.
        If badResolution Then
            TempScriptH = JoinBadResVideos(True) + vbCrLf
            If otherThanAVI Then
                If VideoGen.tipo = "MKV" Then
                    If regiaoOutput.SelectedIndex = 0 Then
                        If NTSCsource Then
                            TempScriptH = TempScriptH & "AssumeFPS(25,true)" & vbCrLf
                        End If
                    Else
                        TempScriptH = TempScriptH & "AssumeFPS(23.976,true)" & vbCrLf
                    End If
                End If

            Else
                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then
                        TempScriptH = TempScriptH & "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else
                    If AviInfo.frameRate < 29.0 Then
                        TempScriptH = TempScriptH & "AssumeFPS(23.976,true)" & vbCrLf
                    End If
                End If
            End If

        Else
            TempScriptH = JoinScripts() + vbCrLf
        End If

        TempScriptH = TempScriptH & "Normalize()" & vbCrLf
        Dim script As New StreamWriter(WorkingPath & "scripta.avs")
        Try : script.Write(TempScriptH) : Finally : script.Close() : End Try

        Dim scriptFile As String = Replace(WorkingPath & "scripta.avs", "\", "\\")
        Dim AUdioPath As String = GetDosPath(WorkingPath & "audio.wav")

        If AUdioPath = "" Then AUdioPath = WorkingPath + "audio.wav"

        AUdioPath = Replace(AUdioPath, "\", "\\")
        Dim comandovdub As String = "VirtualDub.Open(" & Chr(34) & scriptFile & Chr(34) & ",0,0);" & vbCrLf & "VirtualDub.stream[0].SaveWAV(" & Chr(34) & AUdioPath & Chr(34) & ");" & vbCrLf & "VirtualDub.Close();"

        Try
            Dim vdubScript As New StreamWriter(WorkingPath & "vdub.jobs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            vdubScript.Write(comandovdub) : vdubScript.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        processo.programa = Chr(34) & startupfolder & "VirtualDubMod\VirtualDubMod.exe" & Chr(34)
        processo.args = "/s" & Chr(34) & WorkingPath & "vdub.jobs" & Chr(34) & " /x"
        processo.hide = True
        AudioProcess(processo)

        Dim stringao As String = ""
        ' The frame rate is matched below by substring with InStr, so 29.97 matches "29" and
        ' 23.976 matches "23". The tests run in the order 29, 30, 23, 25, so the first hit wins.
        Dim taxaFrames As String = AviInfo.frameRate.ToString()
        Dim AUdioPathData As String = GetDosPath(WorkingPath & "audio.wav")
        If AUdioPathData = "" Then AUdioPathData = WorkingPath & "audio.wav"

        Dim AC3Path As String = GetDosPath(WorkingPath & "audio.ac3")
        ' The fallback path already carries its own quotes because AC3Path is inserted unquoted
        ' into the command. The wav path gets its quotes at the point of use instead.
        If AC3Path = "" Then AC3Path = Chr(34) & WorkingPath & "audio.ac3" & Chr(34)

        Dim BoostOption As String = ""
        Dim BoostString As String = ""


        ' The boost stage uses the volumeStereo slider value. It is spliced only into the MKV
        ' command lines.
        If boostStereo.Checked Then
            BoostString = "-boost( /b=" & volumeStereo.Value.ToString() & " )"
        End If

        If AudioRat = "" Then AudioRat = "48000"

        ' FLV forces 192 kbps. Otherwise the dropdown value is used if one is selected, and with
        ' no selection audioBitrate keeps whatever value it already held.
        If VideoGen.tipo = "FLV" Then
            audioBitrate = 192
        Else
            If Not IsNothing(dropABit.SelectedItem) Then
                audioBitrate = CInt(dropABit.SelectedItem)
            End If
        End If

        If Val(AudioRat) < 44100 Then AudioRat = "44100"

        ' FLV and WMV get a stereo downmix at a fixed 44100 Hz and 192 kbps. These options ignore
        ' AudioRat, audioBitrate and the boost setting.
        If VideoGen.tipo = "FLV" Or VideoGen.tipo = "WMV" Then
            stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " -2ch )" & _
            " -azid( -g max )" & _
            " -ota( -fs 44100 )" & _
            " -ac3enc( -b 192 )"
        ElseIf VideoGen.tipo = "MKV" Then
            ' For DTS sources the -azid stage is left out. The non-DTS branch below builds the
            ' same commands with -azid( -g max ) added.
            If originalDTS Then
                ' Output index 0 targets 25 fps. 29.97 and 30 fps audio is stretched by soundtouch
                ' with the rate pair, for example 29970 to 25000. 23.976 is changed through the -r
                ' option of -ota, and 25 fps needs no change.
                If regiaoOutput.SelectedIndex = 0 Then
                    If Not InStr(taxaFrames, "29") = 0 Then
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -ota( -fs " & AudioRat.ToString() & " )" & _
                                          " -soundtouch( -r 29970 25000 )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "

                    ElseIf Not InStr(taxaFrames, "30") = 0 Then
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -ota( -fs " & AudioRat.ToString() & " )" & _
                                          " -soundtouch( -r 30000 25000 )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "

                    ElseIf Not InStr(taxaFrames, "23") = 0 Then
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -ota( -fs " & AudioRat.ToString() & " -r 23976 25000 )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "

                    ElseIf Not InStr(taxaFrames, "25") = 0 Then
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -ota( -fs " & AudioRat.ToString() & " )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "
                    Else
                        ' Any other rate is expressed in thousandths. For example, a 24 fps source
                        ' gives "-soundtouch( -r 24000 25000 )".
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -ota( -fs " & AudioRat.ToString() & " )" & _
                                          " -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "
                    End If
                Else
                    ' For other output indexes, 29, 30 and 23 rates keep their speed. Anything
                    ' else, such as 25 fps, is slowed with -r 25000 23976 to match the 23.976
                    ' retime done in the AviSynth script.
                    If Not InStr(taxaFrames, "29") = 0 Or Not InStr(taxaFrames, "30") = 0 Or Not InStr(taxaFrames, "23") = 0 Then
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -ota( -fs " & AudioRat.ToString() & " )" & _
                                               " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "
                    Else
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -ota( -fs " & AudioRat.ToString() & " -r 25000 23976 )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "
                    End If
                End If
            Else
                ' The same frame-rate cases as the DTS branch, each with -azid( -g max ) inserted
                ' before resampling.
                If regiaoOutput.SelectedIndex = 0 Then
                    If Not InStr(taxaFrames, "29") = 0 Then
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -azid( -g max )" & _
                                      " -ota( -fs " & AudioRat.ToString() & " )" & _
                                      " -soundtouch( -r 29970 25000 )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "

                    ElseIf Not InStr(taxaFrames, "30") = 0 Then
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -azid( -g max )" & _
                                      " -ota( -fs " & AudioRat.ToString() & " )" & _
                                      " -soundtouch( -r 30000 25000 )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "

                    ElseIf Not InStr(taxaFrames, "23") = 0 Then
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -azid( -g max )" & _
                                      " -ota( -fs " & AudioRat.ToString() & " -r 23976 25000 )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "

                    ElseIf Not InStr(taxaFrames, "25") = 0 Then
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                     " " & BoostString & "" & _
                                      " -azid( -g max )" & _
                                      " -ota( -fs " & AudioRat.ToString() & " )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "
                    Else
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -azid( -g max )" & _
                                      " -ota( -fs " & AudioRat.ToString() & " )" & _
                                      " -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "
                    End If
                Else
                    If Not InStr(taxaFrames, "29") = 0 Or Not InStr(taxaFrames, "30") = 0 Or Not InStr(taxaFrames, "23") = 0 Then
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -azid( -g max )" & _
                                      " -ota( -fs " & AudioRat.ToString() & " )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "
                    Else
                        stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " )" & _
                                      " " & BoostString & "" & _
                                      " -azid( -g max )" & _
                                      " -ota( -fs " & AudioRat.ToString() & " -r 25000 23976 )" & _
                                      " -ac3enc( -6ch" & _
                                      " -b " & audioBitrate & " ) "
                    End If
                End If

            End If
        Else
            ' Other output types get a stereo AC3 at 192 kbps using the clamped AudioRat sample
            ' rate.
            stringao = " -core( -input " & Chr(34) & AUdioPathData & Chr(34) & " -output " & AC3Path & " -2ch )" & _
                       " -azid( -g max )" & _
                       " -ota( -fs " & AudioRat.ToString() & " )" & _
                       " -ac3enc( -b 192 )"
        End If

        ' The whole BeSweet invocation goes into BES.BAT so the quoted paths and nested
        ' parentheses reach the tool as a single command line.
        BoostOption = Chr(34) & startupfolder & "Besweet\besweet.exe" & Chr(34) & stringao

        Try
            Dim sw As New StreamWriter(WorkingPath & "BES.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            sw.Write(BoostOption) : sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        processo.programa = WorkingPath & "bes.BAT"

        processo.args = ""

        ' The console window is left visible while BeSweet runs.
        processo.hide = False
        AudioProcess(processo)

        ' AudioFile is switched from the wav to the AC3 result for the steps that follow.
        AudioFile = GetDosPath(WorkingPath & "audio.ac3")
        If AudioFile = "" Then AudioFile = WorkingPath + "audio.ac3"
        If Not dualcore.Checked Then
            ' A file of 1 byte or less counts as a failed extraction or conversion.
            If GetSize(WorkingPath & "audio.ac3") > 1 Then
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
    ''' <summary>
    ''' Upmixes the first source's stereo audio to a six-channel AC3 through an AviSynth upmix
    ''' script, then passes the result through delaycut to apply the audio delay and CRC fixing.
    ''' AudioFile is left pointing at audio_fixed.ac3.
    ''' </summary>
    Private Sub StereoToMulti()
        Dim audioCmd1, audioCmd2, strAUX As String
        Dim AudioDelay As String = "0"
        Dim avsScript, avsFile, tempAudio, tempAudio2 As String
        If Not dualcore.Checked Then
            If language = "english" Then
                DelegateRelatorio("Upmixing stereo 2.0 to 5.1, wait...", True)
            Else
                DelegateRelatorio("A converter stereo 2.0 para 5.1, aguarde...", True)

            End If
        End If

        ' The absolute path replaces the #VIDEOFILE# placeholder in the user-editable UpmixBat
        ' template.
        avsFile = AviFiles(0, 0)
        avsFile = System.IO.Path.GetFullPath(avsFile)
        strAUX = ""
        Dim Filter As String = UpmixBat.Text
        Filter = Replace(Filter, "#VIDEOFILE#", Chr(34) & avsFile & Chr(34))

        ' Each method index inserts a different upmix function call into the template. An index
        ' outside 0 to 6 leaves #FUNCAO# unreplaced in the script.
        Select Case metodoUpmix.SelectedIndex
            Case 0 : Filter = Replace(Filter, "#FUNCAO#", "UpMixGeneral()")
            Case 1 : Filter = Replace(Filter, "#FUNCAO#", "UpmixSOS()")
            Case 2 : Filter = Replace(Filter, "#FUNCAO#", "UpMixMultisonic()")
            Case 3 : Filter = Replace(Filter, "#FUNCAO#", "UpMixGerzen()")
            Case 4 : Filter = Replace(Filter, "#FUNCAO#", "UpMixFarina()")
            Case 5 : Filter = Replace(Filter, "#FUNCAO#", "UpMixJagger()")
            Case 6 : Filter = Replace(Filter, "#FUNCAO#", "UpMixHeadphones()")

        End Select

        ' The plugin loads are placed before the template so that its functions are available when
        ' the script runs. Doubled quotes in VB produce literal quotes around each DLL path.
        strAUX = "LoadPlugin(""" & startupfolder & "avi2wav\AudioLimiter.dll"")" & vbCrLf
        strAUX = strAUX & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbCrLf
        strAUX = strAUX & "LoadPlugin(""" & startupfolder & "avi2wav\soxfilter.dll"")" & vbCrLf

        avsScript = strAUX & Filter

        Try
            ' This overwrites the scripta.avs that any earlier demux step created.
            Dim script1 As New StreamWriter(WorkingPath & "scripta.avs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            script1.Write(avsScript) : script1.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' wavi renders the script's audio to standard output ("-"), and it is piped into aften,
        ' which reads standard input ("-"). Here -acmod 7 selects the 3/2 channel layout, -b 384
        ' sets the bitrate in kbps, and -readtoeof 1 makes aften read to the end of the stream
        ' rather than trust a WAV length a pipe cannot give.
        audioCmd2 = " " & Chr(34) & WorkingPath & "scripta.avs" & Chr(34) & " - | " & _
                        Chr(34) & startupfolder & "avi2wav\aften.exe" & Chr(34) & " -acmod 7 -pad 0 " & _
                        " -readtoeof 1 -v 0 -b 384" & _
                        " - " & Chr(34) & WorkingPath & "audio.ac3" & Chr(34)

        audioCmd1 = Chr(34) & startupfolder & "avi2wav\wavi.exe" & Chr(34) & audioCmd2

        Try
            Dim ficherosom As New StreamWriter(WorkingPath & "stereo.bat", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            ficherosom.Write(audioCmd1) : ficherosom.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        processo.programa = WorkingPath & "stereo.bat"
        processo.args = ""
        processo.hide = False
        AudioProcess(processo)

        ' This AudioFile value is temporary, since it is overwritten after the delaycut step
        ' below.
        AudioFile = GetDosPath(WorkingPath & "audio.ac3")

        If AudioFile = "" Then AudioFile = WorkingPath + "audio.ac3"


        ' audioCmd1 is reused here as the quoted path of the upmixed AC3, which is the input to
        ' both realAudioDelay and delaycut.
        audioCmd1 = Chr(34) & WorkingPath & "audio.ac3" & Chr(34)
        tempAudio = GetDosPath(WorkingPath & "ac3_fixed.ac3")

        If tempAudio = "" Then tempAudio = Chr(34) & WorkingPath & "ac3_fixed.ac3" & Chr(34)
        AudioDelay = realAudioDelay(audioCmd1)

        ' AC3 or DTS sources are shifted by AudioSkew. Other sources use the delay computed by
        ' realAudioDelay.
        If sourceAC3 Or sourceDTS Then
            ' -fixcrc fix asks delaycut to repair frame CRCs while it cuts, and -start gives the
            ' delay in milliseconds. The code then expects the result in audio_fixed.ac3.
            audioCmd2 = Chr(34) & startupfolder & "delaycut.exe" & _
            Chr(34) & " -fixcrc fix -start " & AudioSkew.ToString & " -same " & audioCmd1
        Else
            audioCmd2 = Chr(34) & startupfolder & "delaycut.exe" & Chr(34) & " -fixcrc fix -start " & AudioDelay & " -same " & audioCmd1
        End If

        Try
            Dim sw As New StreamWriter(WorkingPath & "ac3fix.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            sw.Write(audioCmd2) : sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        processo.programa = WorkingPath & "ac3fix.BAT"
        processo.args = ""
        processo.hide = True
        AudioProcess(processo)

        ' From here on AudioFile names the delay-corrected file, not the raw upmix.
        AudioFile = GetDosPath(WorkingPath & "audio_fixed.ac3")
        If AudioFile = "" Then AudioFile = WorkingPath + "audio_fixed.ac3"


        If Not dualcore.Checked Then
            ' Success is judged only by audio_fixed.ac3 being larger than 1 byte, and messages are
            ' suppressed in dualcore mode as above.
            If GetSize(WorkingPath & "audio_fixed.ac3") > 1 Then
                If language = "english" Then
                    DelegateRelatorio("(OK) Audio upmixed to Dolby 5.1", False)
                Else
                    DelegateRelatorio("(OK) Audio upmixed para Dolby 5.1", False)
                End If

            Else
                If language = "english" Then
                    DelegateRelatorio("(ERROR) Failed to process audio", False)
                Else
                    DelegateRelatorio("(ERRO) Falhou o processamento do audio", False)
                End If
            End If

        End If

    End Sub

End Class
