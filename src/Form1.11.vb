' Turns the chosen video's audio into AC3 by writing AviSynth scripts, VirtualDubMod job files and
' batch files into WorkingPath, then running each one through AudioProcess using the shared
' processo fields. wavUpmix fills the mapAAC template and pipes the result through wavi into aften
' to produce audio_map.ac3. DemuxWAV and demuxAudio_Direct both write scripta.avs and have
' VirtualDubMod save it as audio.wav through vdub.jobs. BeSweet then encodes audio.wav to
' audio.ac3 through BES.BAT, and demuxAudio_Direct also retimes the audio, retries on failure and
' passes the result through delaycut. Each step leaves AudioFile pointing at its newest output,
' and because every run reuses the same file names, the steps inside a method only work in the
' order written.
Imports System.Math
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The template in mapAAC holds #VIDEOFILE#, which becomes ficheiroAudio wrapped in double
    ''' quotes, and #FUNCAO#, which becomes the upmix call picked in metodoUpmix.
    ''' </summary>
    Private Sub wavUpmix(ByVal ficheiroAudio As String)


        Dim Replacetext As String = ""


        Dim ho = mapAAC.Text
        ho = Replace(ho, "#VIDEOFILE#", """" & ficheiroAudio & """")


        ' Indexes 0 to 6 map to the seven upmix functions in order. Any other index, such as -1
        ' when nothing is selected, leaves the #FUNCAO# text in the script unchanged.
        Select Case metodoUpmix.SelectedIndex
            Case 0
                ho = Replace(ho, "#FUNCAO#", "UpMixGeneral()")
            Case 1
                ho = Replace(ho, "#FUNCAO#", "UpmixSOS()")
            Case 2
                ho = Replace(ho, "#FUNCAO#", "UpMixMultisonic()")
            Case 3
                ho = Replace(ho, "#FUNCAO#", "UpMixGerzen()")
            Case 4
                ho = Replace(ho, "#FUNCAO#", "UpMixFarina()")
            Case 5
                ho = Replace(ho, "#FUNCAO#", "UpMixJagger()")
            Case 6
                ho = Replace(ho, "#FUNCAO#", "UpMixHeadphones()")
        End Select


        ' The two LoadPlugin lines from avi2wav under startupfolder come before the template text,
        ' so they run before any function the template calls. Each line ends with CR LF.
        Replacetext = "LoadPlugin(""" & startupfolder & "avi2wav\AudioLimiter.dll" & """)" & Chr(13) & Chr(10)
        Replacetext &= "LoadPlugin(""" & startupfolder & "avi2wav\soxfilter.dll" & """)" & Chr(13) & Chr(10)

        Replacetext &= ho

        Try
            ' Passing False overwrites any scripta.avs left by an earlier run. A failed write only
            ' shows a message and the method carries on, so the batch below then reads whatever
            ' scripta.avs is already on disk.
            Dim sw As New StreamWriter(Me.WorkingPath & "scripta.avs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            sw.Write(Replacetext)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' wavi renders scripta.avs to standard output, and aften reads it from the pipe ("-") with
        ' -acmod 7 at 384 kbps. The -readtoeof 1 option makes it read until the pipe closes, and
        ' it writes audio_map.ac3.
        Dim merge_line As String = " """ & Me.WorkingPath & "scripta.avs"" - | """ & startupfolder & "avi2wav\aften.exe"" -acmod 7 -pad 0  -readtoeof 1 -v 0 -b 384 - """ & Me.WorkingPath & "audio_map.ac3"""

        Dim merge_run As String = """" & startupfolder & "avi2wav\wavi.exe""" & merge_line

        Try
            Dim sw As New StreamWriter(WorkingPath & "stereo.bat", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            sw.Write(merge_run)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' processo is shared by every external run, so all three fields are set again before each
        ' AudioProcess call. Otherwise the previous call's program, arguments or hide flag would
        ' carry over.
        processo.programa = (WorkingPath & "stereo.bat")
        processo.args = ""
        processo.hide = False
        AudioProcess(processo)

        ' The short DOS path is preferred. When GetDosPath returns an empty string, the long path
        ' is used instead, without quotes.
        AudioFile = GetDosPath(WorkingPath & "audio_map.ac3")

        If AudioFile = "" Then
            AudioFile = WorkingPath & "audio_map.ac3"
        End If

    End Sub

    ''' <summary>
    ''' Uses only the first file in AviFiles and never retimes the audio: the extracted WAV goes
    ''' straight to a two-channel AC3.
    ''' </summary>
    Private Sub DemuxWAV()

        Dim CMDline As String
        Dim Replacetext As String
        Dim VideoSource As String
        VideoSource = AviFiles(0, 0)
        ' GetFullPath resolves a relative AviFiles entry against the current directory, so both
        ' source calls get an absolute path.
        VideoSource = Path.GetFullPath(VideoSource)

        Dim fpscmd As String

        Replacetext = "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll" & """)" & Chr(13) & Chr(10)
        Replacetext &= "v=FFmpegSource(""" & GetDosPath(VideoSource) & """)" & Chr(13) & Chr(10)

        ' The source is opened twice: FFmpegSource supplies the video and DirectShowSource with
        ' video=false supplies normalized audio. AudioDub joins them, so the script carries both
        ' streams.
        Replacetext &= "a=DirectShowSource(""" & GetDosPath(VideoSource) & """,video=false).normalize()" & Chr(13) & Chr(10)
        Replacetext &= "AudioDub(v,a)"

        ' This writer uses the StreamWriter default encoding (UTF-8), not the Latin-1 used for the
        ' other files. Finally closes it even when Write throws, but the exception still leaves
        ' the method.
        Dim reader As New StreamWriter(WorkingPath & "scripta.avs")
        Try
            reader.Write(Replacetext)
        Finally
            reader.Close()
        End Try
        ' Backslashes are doubled because the job script reads these paths as string literals
        ' where a backslash escapes. For example, C:\work\scripta.avs becomes
        ' C:\\work\\scripta.avs.
        Dim ficheiroEntrada As String = Replace(WorkingPath & "scripta.avs", "\", "\\")
        Dim ficheiroSaida As String = GetDosPath(WorkingPath & "audio.wav")


        ' The fallback is applied before the doubling so that either form of the output path is
        ' escaped.
        If ficheiroSaida = "" Then ficheiroSaida = WorkingPath & "audio.wav"
        ficheiroSaida = Replace(ficheiroSaida, "\", "\\")


        ' The job opens scripta.avs, saves audio stream 0 as a WAV file and closes. Together with
        ' the /x switch below, VirtualDubMod exits on its own, so AudioProcess can move on.
        Replacetext = "VirtualDub.Open(""" & ficheiroEntrada & """,0,0);" & Chr(13) & Chr(10) & _
        "VirtualDub.stream[0].SaveWAV(""" & ficheiroSaida & """);" & Chr(13) & Chr(10) & _
        "VirtualDub.Close();"
        Try
            Dim sw As New StreamWriter(Me.WorkingPath & "vdub.jobs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            sw.Write(Replacetext)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' The program path is quoted in case startupfolder contains spaces. /s runs vdub.jobs, and
        ' hide = True keeps the window out of sight.
        processo.programa = """" & startupfolder & "VirtualDubMod\VirtualDubMod.exe"""
        processo.args = "/s" & """" & WorkingPath & "vdub.jobs"" /x"
        processo.hide = True
        AudioProcess(processo)


        '------------------------------------------
        Dim fps As String = AviInfo.frameRate.ToString
        Dim ficheiroSourceWAV = GetDosPath(WorkingPath & "audio.wav")
        Dim ficheiroSaidaAC3 = GetDosPath(WorkingPath & "audio.ac3")

        ' The long-path fallbacks are wrapped in quotes because they are spliced straight into the
        ' BeSweet command line, where a space would split the argument.
        If ficheiroSourceWAV = "" Then ficheiroSourceWAV = """" & WorkingPath & "audio.wav"""
        If ficheiroSaidaAC3 = "" Then ficheiroSaidaAC3 = """" & WorkingPath & "audio.ac3"""

        fpscmd = ""

        ' -ac3enc( -2ch ) gives a two-channel AC3 with no bitrate or sample-rate options. The
        ' batch is written as BES.BAT and run as bes.BAT, which name the same file on Windows.
        CMDline = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) -ac3enc( -2ch ) "
        fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & CMDline

        Try
            Dim sw As New StreamWriter(Me.WorkingPath & "BES.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            sw.Write(fpscmd)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        processo.programa = WorkingPath & "bes.BAT"
        processo.args = ""
        processo.hide = False
        AudioProcess(processo)

        AudioFile = GetDosPath(WorkingPath & "audio.ac3")
        If AudioFile = "" Then
            AudioFile = WorkingPath & "audio.ac3"
        End If

    End Sub


    ''' <summary>
    ''' Builds scripta.avs from the joined source clips and extracts audio.wav with VirtualDubMod.
    ''' It then encodes AC3 with BeSweet, retimed to match the output region, and retries once with
    ''' -2ch if the result is empty. Finally it runs delaycut on audio.ac3 using AudioSkew and
    ''' reports the outcome.
    ''' </summary>
    Private Sub demuxAudio_Direct()

        Dim BaseCommand As String
        Dim Replacetext As String

        Dim VideoSource As String
        Dim fpscmd As String

        ' Progress messages are posted only when dualcore is unchecked, in English when language
        ' is "english" and in Portuguese otherwise.
        If dualcore.Checked = False Then
            If language = "english" Then
                DelegateRelatorio("Extracting audio and converting, wait...", True)
            Else
                DelegateRelatorio("A extrair audio e a converter, aguarde...", True)
            End If
        End If

        VideoSource = AviFiles(0, 0)

        Dim sourceTo_avs As String

        ' For badResolution, JoinBadResVideos supplies the clip and the frame rate is adjusted
        ' here. Otherwise JoinScripts supplies it as is.
        If badResolution Then

            sourceTo_avs = Me.JoinBadResVideos(True) & Chr(13) & Chr(10)


            ' Index 0 targets 25 fps, so an NTSC source is sped up with AssumeFPS(25,true), where
            ' true keeps the audio in sync. Any other index slows sources below 29 fps to 23.976.
            ' The BeSweet retiming further down mirrors these choices.
            If regiaoOutput.SelectedIndex = 0 Then
                If NTSCsource = True Then
                    sourceTo_avs &= "AssumeFPS(25,true)" & Chr(13) & Chr(10)
                End If
            Else
                If AviInfo.frameRate < 29 Then
                    sourceTo_avs &= "AssumeFPS(23.976,true)" & Chr(13) & Chr(10)
                End If
            End If

        Else
            sourceTo_avs = JoinScripts() & Chr(13) & Chr(10)

        End If


        ' Normalize() goes last in the script, so it acts on the whole joined clip.
        If sourceAC3 Then
            sourceTo_avs &= "Normalize()" & Chr(13) & Chr(10)
        End If

        ' This overwrites the scripta.avs from any earlier step. Finally closes the writer even if
        ' Write throws.
        Dim writer As New StreamWriter(WorkingPath & "scripta.avs")

        Try

            writer.Write(sourceTo_avs)

        Finally
            writer.Close()
        End Try

        ' This follows the same escape-and-fallback pattern as DemuxWAV, so the VirtualDubMod job
        ' below is identical apart from the script it opens.
        Dim ficheiroEntrada = Replace(WorkingPath & "scripta.avs", "\", "\\")
        Dim ficheiroSaida As String = GetDosPath(WorkingPath & "audio.wav")

        If ficheiroSaida = "" Then ficheiroSaida = WorkingPath & "audio.wav"
        ficheiroSaida = Replace(ficheiroSaida, "\", "\\")


        Replacetext = "VirtualDub.Open(""" & ficheiroEntrada & """,0,0);" & Chr(13) & Chr(10) & _
        "VirtualDub.stream[0].SaveWAV(""" & ficheiroSaida & """);" & Chr(13) & Chr(10) & _
        "VirtualDub.Close();"
        Try
            Dim sw As New StreamWriter(Me.WorkingPath & "vdub.jobs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            sw.Write(Replacetext)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        processo.programa = """" & startupfolder & "VirtualDubMod\VirtualDubMod.exe"""
        processo.args = "/s" & """" & WorkingPath & "vdub.jobs"" /x"
        processo.hide = True


        AudioProcess(processo)

        '------------------------------------------
        Dim fps As String = AviInfo.frameRate.ToString
        Dim ficheiroSourceWAV = GetDosPath(WorkingPath & "audio.wav")
        Dim ficheiroSaidaAC3 = GetDosPath(WorkingPath & "audio.ac3")


        ' The fallbacks are quoted because the long path may contain spaces. A short DOS path does
        ' not need quotes.
        If ficheiroSourceWAV = "" Then ficheiroSourceWAV = """" & WorkingPath & "audio.wav"""
        If ficheiroSaidaAC3 = "" Then ficheiroSaidaAC3 = """" & WorkingPath & "audio.ac3"""


        fpscmd = ""
        Dim uPan = ""


        ' When boostStereo is unchecked, uPan stays empty and the command simply contains an extra
        ' space.
        If boostStereo.Checked = True Then
            uPan = "-boost( /b=" & Me.volumeStereo.Value.ToString & " )"
        End If

        ' AudioRat is a field, so these changes persist after this call. An empty value becomes
        ' 48000, and anything at or below 44100 is raised to 44100. For example, "32000" becomes
        ' "44100", while "48000" is kept. Val returns 0 for text with no leading number, so such
        ' text also becomes 44100.
        If AudioRat = "" Then
            AudioRat = "48000"
        End If

        ' With nothing selected in dropABit, audioBitrate keeps its previous value.
        If Not IsNothing(dropABit.SelectedItem) Then
            audioBitrate = dropABit.SelectedItem
        End If

        If Val(AudioRat) <= 44100 Then
            AudioRat = "44100"
        End If


        If regiaoOutput.SelectedIndex = 0 Then
            ' The match is on substrings of the frame rate's text, so it works whatever decimal
            ' separator the culture uses ("29.97" or "29,97" both contain "29"). The order of
            ' tests decides which branch wins. A rate that contains none of 29, 30, 23 or 25 is
            ' retimed to 25 fps by its own ratio, as AssumeFPS does to the video.
            If InStr(fps, "29") Then

                ' -soundtouch rescales tempo by the ratio of the two rates, written in thousandths
                ' of a frame per second: here 29.970 fps becomes 25.000.
                BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -b " & audioBitrate & " ) "
                fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand


            ElseIf InStr(fps, "30") Then

                BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -b " & audioBitrate & " ) "
                fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

            ElseIf InStr(fps, "23") Then

                ' For 23.x sources, -ota's -r 960 1001 changes the speed by a fixed ratio instead
                ' of using soundtouch. A 25 fps source needs no retiming at all.
                BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " -r 960 1001 ) -ac3enc( -b " & audioBitrate & " ) "
                fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

            ElseIf InStr(fps, "25") Then

                BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "
                fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

            Else

                ' Example: a frame rate of 24 has the text "24", which matches none of the tests
                ' above, so CInt(24 * 1000) gives -soundtouch( -r 24000 25000 ).
                BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 ) -ac3enc( -b " & audioBitrate & " ) "
                fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

            End If


        Else
            ' For the other region, 29, 30 and 23 sources keep their timing. A 25 fps source is
            ' slowed with -r 25000 23976 to match AssumeFPS(23.976) on the video.
            If InStr(fps, "29") Then

                BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "
                fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand


            ElseIf InStr(fps, "30") Then

                BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "
                fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

            ElseIf InStr(fps, "23") Then

                BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "
                fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

            ElseIf InStr(fps, "25") Then

                BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " -r 25000 23976 ) -ac3enc( -b " & audioBitrate & " ) "
                fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

            Else

                ' Example: a rate of 24 gives " -r 24000 23976", while a rate of 29 or above gets
                ' no -r option, matching the frameRate < 29 test applied to the video.
                BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & If(AviInfo.frameRate < 29, " -r " & CInt(AviInfo.frameRate * 1000) & " 23976", "") & " ) -ac3enc( -b " & audioBitrate & " ) "
                fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand


            End If

        End If


        ' This overwrites the BES.BAT from any earlier step. A failed write only shows a message,
        ' so the run below would execute the old batch.
        Try
            Dim sw As New StreamWriter(Me.WorkingPath & "BES.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            sw.Write(fpscmd)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        processo.programa = WorkingPath & "bes.BAT"
        processo.args = ""
        processo.hide = False
        AudioProcess(processo)

        ' This retry runs when audio.ac3 is missing or at most 1 byte. It encodes again with -2ch
        ' in place of the chosen bitrate, with the same retiming as the first encode.
        If GetSize(WorkingPath & "audio.ac3") <= 1 Or Not System.IO.File.Exists(WorkingPath & "audio.ac3") Then

            ' The region and frame-rate tests are repeated exactly as above, so the retry only
            ' changes the encoder options.
            If regiaoOutput.SelectedIndex = 0 Then

                If InStr(fps, "29") Then

                    BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -2ch ) "
                    fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand


                ElseIf InStr(fps, "30") Then

                    BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -2ch ) "
                    fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

                ElseIf InStr(fps, "23") Then

                    BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " -r 960 1001 ) -ac3enc( -2ch ) "
                    fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

                ElseIf InStr(fps, "25") Then

                    BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -2ch ) "
                    fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

                Else

                    BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 ) -ac3enc( -2ch ) "
                    fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

                End If


            Else
                If InStr(fps, "29") Then

                    BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -2ch ) "
                    fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand


                ElseIf InStr(fps, "30") Then

                    BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -2ch ) "
                    fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

                ElseIf InStr(fps, "23") Then

                    BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -2ch ) "
                    fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

                ElseIf InStr(fps, "25") Then

                    BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & " -r 25000 23976 ) -ac3enc( -2ch ) "
                    fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand

                Else

                    BaseCommand = " -core( -input " & ficheiroSourceWAV & " -output " & ficheiroSaidaAC3 & " ) " & uPan & " -ota( -fs " & AudioRat.ToString & If(AviInfo.frameRate < 29, " -r " & CInt(AviInfo.frameRate * 1000) & " 23976", "") & " ) -ac3enc( -2ch ) "
                    fpscmd = """" & startupfolder & "Besweet\besweet.exe""" & BaseCommand


                End If

            End If

            ' The retry runs once. Whatever it produces, the delaycut step below still runs.
            Try
                Dim sw As New StreamWriter(Me.WorkingPath & "BES.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
                sw.Write(fpscmd)
                sw.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try


            processo.programa = WorkingPath & "bes.BAT"
            processo.args = ""
            processo.hide = False
            AudioProcess(processo)

        End If

        ' This value is replaced again once delaycut has run below. It only matters if something
        ' reads AudioFile in between.
        AudioFile = GetDosPath(WorkingPath & "audio.ac3")
        If AudioFile = "" Then
            AudioFile = WorkingPath & "audio.ac3"
        End If


        ' The input path for delaycut is always the quoted long path, not the short DOS path.
        Dim ficheiroSaida2 = """" & WorkingPath & "audio.ac3"""
        Dim ficheiroSaidaAC3_Fixed = GetDosPath(WorkingPath & "ac3_fixed.ac3")

        If ficheiroSaidaAC3_Fixed = "" Then
            ficheiroSaidaAC3_Fixed = """" & WorkingPath & "ac3_fixed.ac3"""
        End If

        ' delaycut gets -fixcrc fix and -start set to AudioSkew. AudioSkew.ToString uses the
        ' current culture's number format. The code that follows expects the result in
        ' audio_fixed.ac3.
        Dim dclargs = """" & startupfolder & "delaycut.exe"" -fixcrc fix -start " & AudioSkew.ToString & " -same " & ficheiroSaida2


        Try
            Dim sw As New StreamWriter(Me.WorkingPath & "ac3fix.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            sw.Write(dclargs)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        ' hide = True runs delaycut without a visible window, unlike the BeSweet batch runs.
        processo.programa = WorkingPath & "ac3fix.BAT"
        processo.args = ""
        processo.hide = True
        AudioProcess(processo)

        ' AudioFile ends up pointing at audio_fixed.ac3, which is the file later steps receive.
        AudioFile = GetDosPath(WorkingPath & "audio_fixed.ac3")
        If AudioFile = "" Then
            AudioFile = WorkingPath & "audio_fixed.ac3"
        End If

        If dualcore.Checked = False Then
            ' The run counts as a success only when audio_fixed.ac3 is larger than 1 byte. The
            ' same threshold is used before the retry.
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
