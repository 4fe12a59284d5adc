' Builds an AviSynth script that turns the first source file into DVD-sized video, saves it as
' dvd.avs in the working folder and then starts the external converter on a project file.
' Trata_VSO first fixes the output frame size from the region choice. For MKV or RMVB input it
' then calls the demux helpers, so that a separate audio file exists before the script lines that
' name it are written. The script text comes from one of four near-identical blocks, chosen by the
' denoiser flag and template number; they share the source, resize and subtitle logic and differ
' only in their filter chains. The finished text may be edited by the user, is written to disk and
' passed to PrepareVSO with the source path, and the converter process is started last.
Imports System.io
Imports System.Text
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports ManagementClass = System.Management.ManagementClass
Imports ManagementObject = System.Management.ManagementObject
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Vars"

    ''' <summary>
    ''' Works entirely from form state: the source list, the region and overscan choices, the
    ''' checkboxes, opcoesDVD, VideoGen and the source-type flags set elsewhere. The only error it
    ''' catches itself is a failure to write the script. File names are appended to WorkingPath and
    ''' startupfolder by plain concatenation, so both must already end with a path separator.
    ''' </summary>
    Private Sub Trata_VSO()
        ' tmpAudio holds the path of the separately extracted audio file. It stays empty unless
        ' one of the demux branches below runs, and the MKV AC3/DTS and RMVB script lines insert
        ' it exactly as it stands.
        Dim tmpAudio As String
        Dim scriptc As String = ""

        Dim comando As String
        Dim tempVideo As String

        Dim legendas As String = ""

        tmpAudio = ""

        ' VideoFile is form-level state, set here to video.mpv in the working folder, preferring
        ' the short path form.
        VideoFile = GetDosPath(WorkingPath + "video.mpv")
        If VideoFile = "" Then VideoFile = WorkingPath + "video.mpv"
        ' Only the first entry of AviFiles is used as the source. GetFullPath turns a relative
        ' entry into an absolute one, so DirectShowSource and PrepareVSO receive a complete path.
        tempVideo = AviFiles(0, 0)
        tempVideo = IO.Path.GetFullPath(tempVideo)
        ' mkvVideo is the short-path form of the same source file. Only the FFmpegSource and
        ' FFAudioSource lines use it; the other source readers take tempVideo.
        Dim mkvVideo As String = GetDosPath(tempVideo)
        If mkvVideo = "" Then mkvVideo = tempVideo

        scriptc = ""

        legendas = GetDosPath(WorkingPath + "legendas.srt")

        scriptc = ""

        ' legendas is the subtitle path written into TextSub. A short path has no spaces inside
        ' the quoted AviSynth string, and the long name is used when no short form exists.
        legendas = GetDosPath(WorkingPath + "legendas.srt")
        If legendas = "" Then legendas = WorkingPath + "legendas.srt"

        Dim tempRes As String = ""
        Dim NomeSub As Double

        ' NomeSub holds whatever getDAR returns and is used only in the test NomeSub > 2, together
        ' with a source wider than 1000 pixels, to pick the letterboxed resize. If getDAR returned
        ' 2.4 for a 1920-pixel-wide source, that test would choose the 60-line borders.
        NomeSub = getDAR()

        'Predefinição da largura e altura do ficheiro video a gerar
        If regiaoOutput.SelectedIndex = 0 Then  '"PAL"
            ' Index 0 of regiaoOutput gives 720x576 and any other index gives 720x480. The same
            ' index later selects 25 or 23.976 fps in DirectShowSource, so frame size and frame
            ' rate always change together.
            opcoesDVD.width = 720
            opcoesDVD.height = 576
        Else  '"NTSC"
            opcoesDVD.width = 720
            opcoesDVD.height = 480
        End If

        ' The whole block is skipped for AVI input, whose audio is read together with the picture.
        ' An MKV with AAC audio is skipped too, so its sound is later read straight from the
        ' container by FFAudioSource.
        If otherThanAVI Then
            If Not sourceAAC Or VideoGen.tipo = "RMVB" Then
                ' A Matroska AC3 or DTS track is demuxed for NicAC3Source or NicDTSSource, and
                ' RMVB audio, AAC included, is saved as the WAV that WAVSource reads.
                If VideoGen.tipo = "MKV" And (sourceAC3 Or sourceDTS) Then
                    ' After DemuxMKVMute the audio path is taken from nomeAC3, or from AudioFile
                    ' when nomeAC3 is empty.
                    DemuxMKVMute()
                    If sourceAC3 Or sourceDTS Then
                        If nomeAC3 = "" Then nomeAC3 = AudioFile
                        tmpAudio = GetDosPath(nomeAC3)
                        ' GetDosPath returns an empty string when no short path is available, so
                        ' the long name is used instead.
                        If tmpAudio = "" Then tmpAudio = nomeAC3
                    End If
                ElseIf VideoGen.tipo = "RMVB" Then
                    ' After demuxOtherMute the audio path is AudioFile, which the RMVB script
                    ' lines open with WAVSource.
                    demuxOtherMute()
                    tmpAudio = GetDosPath(AudioFile)
                    If tmpAudio = "" Then tmpAudio = AudioFile
                End If
            End If
        End If


        '----------------------------
        ' DEFINIÇÃO SCRIPT AVS
        '----------------------------

        If opcoesDVD.denoiser Then
            ' TemplateDenoiser picks one of three filter chains. Any other value matches none of
            ' them, leaving scriptc empty, so an empty dvd.avs is written. Template 0 is the
            ' lightest: after the source it only sharpens with aSharp, with no Deen, UnDot or
            ' Blockbuster.
            If opcoesDVD.TemplateDenoiser = 0 Then
                ' The plugin list and the resize.avsi import are identical in all four blocks, so
                ' a new plugin or import has to be added to each block. The paths are built by
                ' appending to startupfolder, which must therefore end with a backslash.
                scriptc = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\Convolution3DYV12.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbCrLf
                scriptc = scriptc + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\ffmpegsource.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\NicAudio.dll"")" + vbCrLf

                ' AviSynth's try/catch makes the script try AVISource on the entry as stored first
                ' and, if that throws, fall back to DirectShowSource on the full path followed by
                ' Normalize. A file typed AVI but flagged otherThanAVI skips this and goes to the
                ' generic DirectShowSource branch.
                If otherThanAVI = False And VideoGen.tipo = "AVI" Then
                    scriptc += "Try { AVISource(""" + AviFiles(0, 0) + """) } " & vbCrLf
                    scriptc += "Catch(Err_Msg) { " & vbCrLf
                    scriptc += "DirectShowSource(""" & tempVideo & """).Normalize() }" & vbCrLf
                ElseIf VideoGen.tipo = "MKV" Then
                    ' For MKV the picture always comes from FFmpegSource. AC3 and DTS tracks come
                    ' from the demuxed file through the matching NicAudio reader, any other track
                    ' is read from the container by FFAudioSource, and AudioDub joins the two
                    ' clips.
                    If sourceAC3 Then
                        scriptc += "v=FFmpegSource(""" + mkvVideo + """)" + vbCrLf
                        scriptc += "a=NicAC3Source(""" + tmpAudio + """)" + vbCrLf
                        scriptc += "AudioDub(v, a)" + vbCrLf
                    ElseIf sourceDTS Then
                        scriptc += "v=FFmpegSource(""" + mkvVideo + """)" + vbCrLf
                        scriptc += "a=NicDTSSource(""" + tmpAudio + """)" + vbCrLf
                        scriptc += "AudioDub(v, a)" + vbCrLf
                    Else
                        scriptc += "v=FFmpegSource(""" + mkvVideo + """)" + vbCrLf
                        scriptc += "a=FFAudioSource(""" + mkvVideo + """)" + vbCrLf
                        scriptc += "AudioDub(v, a)" & vbCrLf
                    End If
                ElseIf VideoGen.tipo = "RMVB" Then
                    ' RMVB video is opened with audio=false because the sound comes from the
                    ' separate WAV. convertfps=true makes DirectShowSource deliver a constant
                    ' frame rate by adding or dropping frames, here 25 for PAL and 23.976
                    ' otherwise.
                    If regiaoOutput.SelectedIndex = 0 Then
                        scriptc += "v=DirectShowSource(""" & tempVideo & """,fps=25,convertfps=true,audio=false)" & vbCrLf
                    Else
                        scriptc += "v=DirectShowSource(""" & tempVideo & """,fps=23.976,convertfps=true,audio=false)" & vbCrLf
                    End If
                    scriptc += "a=WAVSource(""" + tmpAudio + """)" & vbCrLf
                    scriptc += "AudioDub(v, a)" & vbCrLf

                Else
                    ' Any other container goes through DirectShowSource with its own audio, again
                    ' forced to the frame rate that matches the region.
                    If regiaoOutput.SelectedIndex = 0 Then
                        scriptc += "DirectShowSource(""" & tempVideo & """,fps=25,convertfps=true)" & vbCrLf
                    Else
                        scriptc += "DirectShowSource(""" & tempVideo & """,fps=23.976,convertfps=true)" & vbCrLf
                    End If
                End If

                ' The clip is converted to YV12 before any of the filters that follow in this
                ' chain.
                scriptc += "ConvertToyv12()" + vbCrLf
                scriptc += "aSharp(2,2,-1,false)" + vbCrLf
                ' The Tweak values are concatenated as text. i_hue, i_sat, i_brilho and i_cont
                ' must therefore already hold numbers written the way AviSynth parses them, with a
                ' dot as the decimal separator.
                If opcoesDVD.cores Then
                    scriptc += "Tweak(hue=" + opcoesDVD.i_hue + ",sat=" + opcoesDVD.i_sat + ",bright=" + opcoesDVD.i_brilho + ",cont=" + opcoesDVD.i_cont + ")" & vbCrLf
                End If

                ' In every block, deinterlacing and the monitor filter come after the cleaning
                ' filters and before any resizing.
                If interlaced.Checked Then
                    scriptc += "FieldDeinterlace()" + vbCrLf
                End If
                If AviMonitor.Checked Then
                    scriptc += "MonitorFilter" & vbCrLf
                End If
                ' These lines define AviSynth script variables that the resize calls below read by
                ' name. AviSynth names are case-insensitive, so Overscan here is the same variable
                ' as OVERSCAN in DivXBorders. The overscan list must have a selected item, because
                ' Items(-1) throws.
                scriptc += "WIDESCREEN=" + opcoesDVD.widescreen.ToString + vbCrLf
                scriptc += "Overscan=" + overscan.Items(overscan.SelectedIndex).ToString + vbCrLf
                scriptc += "source_widescreen=" + opcoesDVD.source_widescreen.ToString + vbCrLf
                scriptc += "Width=" + opcoesDVD.width.ToString + vbCrLf
                scriptc += "Height=" + opcoesDVD.height.ToString + vbCrLf

                ' With opcao 0, DivXResize and DivXBorders are always used, and the only choice is
                ' the kernel: BilinearResize above 1000 pixels of source width, Lanczos4Resize
                ' otherwise. Val returns 0 for a width that is not numeric, which selects
                ' Lanczos4Resize.
                If opcoesDVD.opcao = 0 Then '0
                    If Val(VideoGen.Width) > 1000 Then

                        tempRes = "BilinearResize"
                    Else
                        tempRes = "Lanczos4Resize"
                    End If
                    scriptc += "DivXResize(Width, Height, 0, """ + tempRes + """, WIDESCREEN)" + vbCrLf
                    scriptc += "DivXBorders(Height, OVERSCAN)" + vbCrLf
                Else
                    ' Two cases get a fixed letterbox: an exact 1280x544 source (compared as
                    ' strings), or any source over 1000 pixels wide with NomeSub above 2. The
                    ' picture is scaled to 720 by the height minus 120, and 60 black lines are
                    ' added at top and bottom. For PAL that is 576 - 120 = 456 plus 2 x 60 = 576;
                    ' for NTSC it is 360 plus 120 = 480.
                    If VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                        scriptc += "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbCrLf
                        scriptc += "AddBorders(0,60,0,60)" & vbCrLf
                    ElseIf Val(VideoGen.Width) > 1000 And NomeSub > 2 Then
                        scriptc += "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbCrLf
                        scriptc += "AddBorders(0,60,0,60)" & vbCrLf
                    Else
                        ' A negative widescreen value stretches the whole frame directly to 720 by
                        ' the region height with no borders. Zero or a positive value falls back
                        ' to DivXResize with the same kernel rule as opcao 0.
                        If opcoesDVD.widescreen < 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                scriptc += "BilinearResize(720," + opcoesDVD.height.ToString + ")" + vbCrLf
                            Else
                                scriptc += "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbCrLf
                            End If
                        Else
                            If Val(VideoGen.Width) > 1000 Then
                                tempRes = "BilinearResize"
                            Else
                                tempRes = "Lanczos4Resize"
                            End If
                            scriptc += "DivXResize(Width, Height, 0, """ + tempRes + """, WIDESCREEN)" + vbCrLf
                            scriptc += "DivXBorders(Height, OVERSCAN)" + vbCrLf
                        End If
                    End If
                End If

                ' Subtitles are burned in with TextSub only when ListBox2 holds at least one item,
                ' colarLegendas is set and legendas.srt exists in the working folder. TextSub is
                ' the last step, so the text is drawn on the already resized and bordered frame.
                If ListBox2.Items.Count > 0 Then

                    If colarLegendas And System.IO.File.Exists(WorkingPath + "legendas.srt") Then
                        scriptc += "TextSub(""" & legendas & """)" & vbCrLf
                    End If
                End If
            ElseIf opcoesDVD.TemplateDenoiser = 1 Then
                ' Template 1 repeats the template 0 source, resize and subtitle steps but adds
                ' Deen and UnDot before aSharp and a Blockbuster noise pass after it. A change to
                ' any of the shared steps has to be made in all four blocks.
                scriptc = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\Convolution3DYV12.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbCrLf
                scriptc = scriptc + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\ffmpegsource.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\NicAudio.dll"")" + vbCrLf


                If otherThanAVI = False And VideoGen.tipo = "AVI" Then
                    scriptc += "Try { AVISource(""" + AviFiles(0, 0) + """) } " & vbCrLf
                    scriptc += "Catch(Err_Msg) { " & vbCrLf
                    scriptc += "DirectShowSource(""" & tempVideo & """).Normalize() }" & vbCrLf
                ElseIf VideoGen.tipo = "MKV" Then
                    If sourceAC3 Then
                        scriptc += "v=FFmpegSource(""" + mkvVideo + """)" + vbCrLf
                        scriptc += "a=NicAC3Source(""" + tmpAudio + """)" + vbCrLf
                        scriptc += "AudioDub(v, a)" + vbCrLf
                    ElseIf sourceDTS Then
                        scriptc += "v=FFmpegSource(""" + mkvVideo + """)" + vbCrLf
                        scriptc += "a=NicDTSSource(""" + tmpAudio + """)" + vbCrLf
                        scriptc += "AudioDub(v, a)" + vbCrLf
                    Else
                        scriptc += "v=FFmpegSource(""" + mkvVideo + """)" + vbCrLf
                        scriptc += "a=FFAudioSource(""" + mkvVideo + """)" + vbCrLf
                        scriptc += "AudioDub(v, a)" & vbCrLf
                    End If
                ElseIf VideoGen.tipo = "RMVB" Then
                    If regiaoOutput.SelectedIndex = 0 Then
                        scriptc += "v=DirectShowSource(""" & tempVideo & """,fps=25,convertfps=true,audio=false)" & vbCrLf
                    Else
                        scriptc += "v=DirectShowSource(""" & tempVideo & """,fps=23.976,convertfps=true,audio=false)" & vbCrLf
                    End If
                    scriptc += "a=WAVSource(""" + tmpAudio + """)" & vbCrLf
                    scriptc += "AudioDub(v, a)" & vbCrLf

                Else
                    If regiaoOutput.SelectedIndex = 0 Then
                        scriptc += "DirectShowSource(""" & tempVideo & """,fps=25,convertfps=true)" & vbCrLf
                    Else
                        scriptc += "DirectShowSource(""" & tempVideo & """,fps=23.976,convertfps=true)" & vbCrLf
                    End If
                End If

                scriptc += "ConvertToyv12()" + vbCrLf
                ' Deen runs in its c2d mode with the fixed parameters shown, followed by UnDot, so
                ' the sharpening after them works on the already smoothed picture.
                scriptc += "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" + vbCrLf
                scriptc += "UnDot()" & vbCrLf
                scriptc += "aSharp(2,2,-1,false)" + vbCrLf
                ' Blockbuster in noise mode runs after sharpening with variance 0.3 and a fixed
                ' seed of 2.
                scriptc += "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" + vbCrLf
                If opcoesDVD.cores Then
                    scriptc += "Tweak(hue=" + opcoesDVD.i_hue + ",sat=" + opcoesDVD.i_sat + ",bright=" + opcoesDVD.i_brilho + ",cont=" + opcoesDVD.i_cont + ")" & vbCrLf
                End If

                If interlaced.Checked Then
                    scriptc += "FieldDeinterlace()" + vbCrLf
                End If
                If AviMonitor.Checked Then
                    scriptc += "MonitorFilter" & vbCrLf
                End If
                scriptc += "WIDESCREEN=" + opcoesDVD.widescreen.ToString + vbCrLf
                scriptc += "Overscan=" + overscan.Items(overscan.SelectedIndex).ToString + vbCrLf
                scriptc += "source_widescreen=" + opcoesDVD.source_widescreen.ToString + vbCrLf
                scriptc += "Width=" + opcoesDVD.width.ToString + vbCrLf
                scriptc += "Height=" + opcoesDVD.height.ToString + vbCrLf

                If opcoesDVD.opcao = 0 Then '0
                    If Val(VideoGen.Width) > 1000 Then

                        tempRes = "BilinearResize"
                    Else
                        tempRes = "Lanczos4Resize"
                    End If
                    scriptc += "DivXResize(Width, Height, 0, """ + tempRes + """, WIDESCREEN)" + vbCrLf
                    scriptc += "DivXBorders(Height, OVERSCAN)" + vbCrLf
                Else
                    ' The letterbox rule here is the same as in template 0; for NTSC,
                    ' BilinearResize is given 720x360 before the borders bring it back to 480.
                    If VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                        scriptc += "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbCrLf
                        scriptc += "AddBorders(0,60,0,60)" & vbCrLf
                    ElseIf Val(VideoGen.Width) > 1000 And NomeSub > 2 Then
                        scriptc += "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbCrLf
                        scriptc += "AddBorders(0,60,0,60)" & vbCrLf
                    Else
                        If opcoesDVD.widescreen < 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                scriptc += "BilinearResize(720," + opcoesDVD.height.ToString + ")" + vbCrLf
                            Else
                                scriptc += "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbCrLf
                            End If
                        Else
                            If Val(VideoGen.Width) > 1000 Then
                                tempRes = "BilinearResize"
                            Else
                                tempRes = "Lanczos4Resize"
                            End If
                            scriptc += "DivXResize(Width, Height, 0, """ + tempRes + """, WIDESCREEN)" + vbCrLf
                            scriptc += "DivXBorders(Height, OVERSCAN)" + vbCrLf
                        End If
                    End If
                End If

                If ListBox2.Items.Count > 0 Then

                    If colarLegendas And System.IO.File.Exists(WorkingPath + "legendas.srt") Then
                        scriptc += "TextSub(""" & legendas & """)" & vbCrLf
                    End If
                End If

            ElseIf opcoesDVD.TemplateDenoiser = 2 Then
                ' Template 2 is the longest chain: a fade-in, a mild Blockbuster pass, Deen, a
                ' stronger aSharp(1,4) and UnDot, then the optional Tweak and a second, stronger
                ' Blockbuster pass.
                scriptc = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\Convolution3DYV12.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbCrLf
                scriptc = scriptc + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\ffmpegsource.dll"")" + vbCrLf
                scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\NicAudio.dll"")" + vbCrLf

                If otherThanAVI = False And VideoGen.tipo = "AVI" Then
                    scriptc += "Try { AVISource(""" + AviFiles(0, 0) + """) } " & vbCrLf
                    scriptc += "Catch(Err_Msg) { " & vbCrLf
                    scriptc += "DirectShowSource(""" & tempVideo & """).Normalize() }" & vbCrLf
                ElseIf VideoGen.tipo = "MKV" Then
                    If sourceAC3 Then
                        scriptc += "v=FFmpegSource(""" + mkvVideo + """)" + vbCrLf
                        scriptc += "a=NicAC3Source(""" + tmpAudio + """)" + vbCrLf
                        scriptc += "AudioDub(v, a)" + vbCrLf
                    ElseIf sourceDTS Then
                        scriptc += "v=FFmpegSource(""" + mkvVideo + """)" + vbCrLf
                        scriptc += "a=NicDTSSource(""" + tmpAudio + """)" + vbCrLf
                        scriptc += "AudioDub(v, a)" + vbCrLf
                    Else
                        scriptc += "v=FFmpegSource(""" + mkvVideo + """)" + vbCrLf
                        scriptc += "a=FFAudioSource(""" + mkvVideo + """)" + vbCrLf
                        scriptc += "AudioDub(v, a)" & vbCrLf
                    End If
                ElseIf VideoGen.tipo = "RMVB" Then
                    If regiaoOutput.SelectedIndex = 0 Then
                        scriptc += "v=DirectShowSource(""" & tempVideo & """,fps=25,convertfps=true,audio=false)" & vbCrLf
                    Else
                        scriptc += "v=DirectShowSource(""" & tempVideo & """,fps=23.976,convertfps=true,audio=false)" & vbCrLf
                    End If
                    scriptc += "a=WAVSource(""" + tmpAudio + """)" & vbCrLf
                    scriptc += "AudioDub(v, a)" & vbCrLf

                Else
                    If regiaoOutput.SelectedIndex = 0 Then
                        scriptc += "DirectShowSource(""" & tempVideo & """,fps=25,convertfps=true)" & vbCrLf
                    Else
                        scriptc += "DirectShowSource(""" & tempVideo & """,fps=23.976,convertfps=true)" & vbCrLf
                    End If
                End If

                scriptc += "ConvertToyv12()" + vbCrLf
                ' FadeIn(50) fades the start of the clip in from black over 50 frames, which is 2
                ' seconds when the clip runs at 25 fps.
                scriptc += "FadeIn(50)" + vbCrLf
                ' This first noise pass is lighter than the later one: detail_max 3 and variance
                ' 0.1 with seed 1, against 10, 0.3 and seed 2.
                scriptc += "Blockbuster(method=""noise"",detail_min=1,detail_max=3,variance=0.1,seed=1)" + vbCrLf
                scriptc += "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                scriptc += "aSharp(1,4)" + vbCrLf
                scriptc += "UnDot()" & vbCrLf

                If opcoesDVD.cores Then
                    scriptc += "Tweak(hue=" + opcoesDVD.i_hue + ",sat=" + opcoesDVD.i_sat + ",bright=" + opcoesDVD.i_brilho + ",cont=" + opcoesDVD.i_cont + ")" & vbCrLf
                End If

                ' The second Blockbuster call uses exactly the settings template 1 uses, and it
                ' runs after Tweak, so the colour adjustment happens between the two noise passes.
                scriptc += "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" + vbCrLf
                If interlaced.Checked Then
                    scriptc += "FieldDeinterlace()" + vbCrLf
                End If
                If AviMonitor.Checked Then
                    scriptc += "MonitorFilter" & vbCrLf
                End If
                scriptc += "WIDESCREEN=" + opcoesDVD.widescreen.ToString + vbCrLf
                scriptc += "Overscan=" + overscan.Items(overscan.SelectedIndex).ToString + vbCrLf
                scriptc += "source_widescreen=" + opcoesDVD.source_widescreen.ToString + vbCrLf
                scriptc += "Width=" + opcoesDVD.width.ToString + vbCrLf
                scriptc += "Height=" + opcoesDVD.height.ToString + vbCrLf

                If opcoesDVD.opcao = 0 Then '0
                    If Val(VideoGen.Width) > 1000 Then

                        tempRes = "BilinearResize"
                    Else
                        tempRes = "Lanczos4Resize"
                    End If
                    scriptc += "DivXResize(Width, Height, 0, """ + tempRes + """, WIDESCREEN)" + vbCrLf
                    scriptc += "DivXBorders(Height, OVERSCAN)" + vbCrLf
                Else
                    If VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                        scriptc += "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbCrLf
                        scriptc += "AddBorders(0,60,0,60)" & vbCrLf
                    ElseIf Val(VideoGen.Width) > 1000 And NomeSub > 2 Then
                        scriptc += "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbCrLf
                        scriptc += "AddBorders(0,60,0,60)" & vbCrLf
                    Else
                        If opcoesDVD.widescreen < 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                scriptc += "BilinearResize(720," + opcoesDVD.height.ToString + ")" + vbCrLf
                            Else
                                scriptc += "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbCrLf
                            End If
                        Else
                            If Val(VideoGen.Width) > 1000 Then
                                tempRes = "BilinearResize"
                            Else
                                tempRes = "Lanczos4Resize"
                            End If
                            scriptc += "DivXResize(Width, Height, 0, """ + tempRes + """, WIDESCREEN)" + vbCrLf
                            scriptc += "DivXBorders(Height, OVERSCAN)" + vbCrLf
                        End If
                    End If
                End If

                If ListBox2.Items.Count > 0 Then

                    If colarLegendas And System.IO.File.Exists(WorkingPath + "legendas.srt") Then
                        scriptc += "TextSub(""" & legendas & """)" & vbCrLf
                    End If
                End If

            End If
        Else
            ' With the denoiser off, the cleaning is UnDot plus Convolution3d with fixed settings
            ' and no sharpening. Unlike in the templates, Tweak runs before these filters.
            scriptc = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbCrLf
            scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbCrLf
            scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbCrLf
            scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbCrLf
            scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbCrLf
            scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\Convolution3DYV12.dll"")" + vbCrLf
            scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbCrLf
            scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbCrLf
            scriptc = scriptc + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbCrLf
            scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\ffmpegsource.dll"")" + vbCrLf
            scriptc = scriptc + "LoadPlugin(""" + startupfolder + "DVDAuthor\NicAudio.dll"")" + vbCrLf


            If otherThanAVI = False And VideoGen.tipo = "AVI" Then
                scriptc += "Try { AVISource(""" + AviFiles(0, 0) + """) } " & vbCrLf
                scriptc += "Catch(Err_Msg) { " & vbCrLf
                scriptc += "DirectShowSource(""" & tempVideo & """).Normalize() }" & vbCrLf
            ElseIf VideoGen.tipo = "MKV" Then
                If sourceAC3 Then
                    scriptc += "v=FFmpegSource(""" + mkvVideo + """)" + vbCrLf
                    scriptc += "a=NicAC3Source(""" + tmpAudio + """)" + vbCrLf
                    scriptc += "AudioDub(v, a)" + vbCrLf
                ElseIf sourceDTS Then
                    scriptc += "v=FFmpegSource(""" + mkvVideo + """)" + vbCrLf
                    scriptc += "a=NicDTSSource(""" + tmpAudio + """)" + vbCrLf
                    scriptc += "AudioDub(v, a)" + vbCrLf
                Else
                    scriptc += "v=FFmpegSource(""" + mkvVideo + """)" + vbCrLf
                    scriptc += "a=FFAudioSource(""" + mkvVideo + """)" + vbCrLf
                    scriptc += "AudioDub(v, a)" & vbCrLf
                End If
            ElseIf VideoGen.tipo = "RMVB" Then
                If regiaoOutput.SelectedIndex = 0 Then
                    scriptc += "v=DirectShowSource(""" & tempVideo & """,fps=25,convertfps=true,audio=false)" & vbCrLf
                Else
                    scriptc += "v=DirectShowSource(""" & tempVideo & """,fps=23.976,convertfps=true,audio=false)" & vbCrLf
                End If
                scriptc += "a=WAVSource(""" + tmpAudio + """)" & vbCrLf
                scriptc += "AudioDub(v, a)" & vbCrLf

            Else
                If regiaoOutput.SelectedIndex = 0 Then
                    scriptc += "DirectShowSource(""" & tempVideo & """,fps=25,convertfps=true)" & vbCrLf
                Else
                    scriptc += "DirectShowSource(""" & tempVideo & """,fps=23.976,convertfps=true)" & vbCrLf
                End If
            End If

            ' The lower-case name behaves the same as ConvertToyv12 in the other blocks, because
            ' AviSynth function names are case-insensitive.
            scriptc += "converttoyv12()" + vbCrLf
            If opcoesDVD.cores Then
                scriptc += "Tweak(hue=" + opcoesDVD.i_hue + ",sat=" + opcoesDVD.i_sat + ",bright=" + opcoesDVD.i_brilho + ",cont=" + opcoesDVD.i_cont + ")" & vbCrLf
            End If

            scriptc += "UnDot()" + vbCrLf
            ' Convolution3d gets the fixed argument list shown; these numbers are not taken from
            ' any form option.
            scriptc += "Convolution3d(0, 10, 17, 10, 13, 2.8, 0)" + vbCrLf

            If interlaced.Checked Then
                scriptc += "FieldDeinterlace()" & vbCrLf
            End If
            If AviMonitor.Checked Then
                scriptc += "MonitorFilter" & vbCrLf
            End If
            scriptc += "WIDESCREEN=" + opcoesDVD.widescreen.ToString + vbCrLf
            scriptc += "Overscan=" + overscan.Items(overscan.SelectedIndex).ToString + vbCrLf
            scriptc += "source_widescreen=" + opcoesDVD.source_widescreen.ToString + vbCrLf
            scriptc += "Width=" + opcoesDVD.width.ToString + vbCrLf
            scriptc += "Height=" + opcoesDVD.height.ToString + vbCrLf

            If opcoesDVD.opcao = 0 Then '0
                If Val(VideoGen.Width) > 1000 Then

                    tempRes = "BilinearResize"
                Else
                    tempRes = "Lanczos4Resize"
                End If
                scriptc += "DivXResize(Width, Height, 0, """ + tempRes + """, WIDESCREEN)" + vbCrLf
                scriptc += "DivXBorders(Height, OVERSCAN)" + vbCrLf
            Else
                If VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                    ' As in the denoised blocks, the 720 by height-minus-120 picture plus 60 lines
                    ' above and below always adds back up to the full 576 or 480.
                    scriptc += "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbCrLf
                    scriptc += "AddBorders(0,60,0,60)" & vbCrLf
                ElseIf Val(VideoGen.Width) > 1000 And NomeSub > 2 Then
                    scriptc += "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbCrLf
                    scriptc += "AddBorders(0,60,0,60)" & vbCrLf
                Else
                    If opcoesDVD.widescreen < 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            scriptc += "BilinearResize(720," + opcoesDVD.height.ToString + ")" + vbCrLf
                        Else
                            scriptc += "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbCrLf
                        End If
                    Else
                        If Val(VideoGen.Width) > 1000 Then
                            tempRes = "BilinearResize"
                        Else
                            tempRes = "Lanczos4Resize"
                        End If
                        scriptc += "DivXResize(Width, Height, 0, """ + tempRes + """, WIDESCREEN)" + vbCrLf
                        scriptc += "DivXBorders(Height, OVERSCAN)" + vbCrLf
                    End If
                End If
            End If

            If ListBox2.Items.Count > 0 Then

                ' The subtitle test is the same in all four blocks, so subtitles are burned in
                ' regardless of which filter chain is used.
                If colarLegendas And System.IO.File.Exists(WorkingPath + "legendas.srt") Then
                    scriptc += "TextSub(""" & legendas & """)" & vbCrLf
                End If
            End If

        End If


        ' When showScript is checked, EditarScriptAVS receives the generated text and its return
        ' value replaces the script. Whatever it returns is what gets written and run.
        If showScript.Checked Then

            scriptc = EditarScriptAVS(scriptc)

        End If

        Try
            ' The writer overwrites any existing dvd.avs (append is False) and encodes the text as
            ' ISO-8859-1, which writes no byte-order mark. Characters outside Latin-1 are written
            ' as question marks, so a path containing them would no longer match the file on disk.
            Dim Sw As New IO.StreamWriter(WorkingPath + "dvd.avs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            Sw.Write(scriptc)
            Sw.Close()
        Catch ex As Exception
            ' After the message, the routine stops without preparing or launching the converter.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' PrepareVSO is reached only after the script was written, and it receives the full source
        ' path together with the script path.
        PrepareVSO(tempVideo, WorkingPath + "dvd.avs")

        comando = ""

        ' The #PROJ# placeholder is replaced with the quoted project path, so a working folder
        ' whose name contains spaces stays a single argument. The other switches go to the
        ' converter unchanged.
        comando = " #PROJ# /auto=true /close /overwrite=true"
        comando = Replace(comando, "#PROJ#", """" + WorkingPath + "project.XtoDVD""")

        ' The executable path is quoted for the same reason. processo is form-level state, so
        ' these three assignments overwrite whatever the previous launch left in it before
        ' startProcess runs the converter.
        processo.programa = """" + pathDefs.VSO_exec + """"
        processo.args = comando
        processo.hide = False
        startProcess(processo, False)

    End Sub

#End Region

End Class
