' Builds an AviSynth script for the current source, writes it to script.avs in WorkingPath, and
' then starts ffmpeg.exe to encode that script into multiplex.mpg with a PAL or NTSC DVD target.
' One of four branches builds the script: non-AVI sources other than MKV and FLV, FLV, MKV, and
' AVI (otherThanAVI false). In the MKV and AVI branches, opcoesDVD.denoiser and
' opcoesDVD.TemplateDenoiser then pick one of four filter chains. Every branch reads shared form
' state: the region and overscan combos, opcoesDVD sizing and colour fields, VideoGen, AviInfo,
' both list boxes and the check boxes. The ffmpeg arguments are built only after the script file
' has been written.
Imports System.IO
Imports System.Text
Imports System.Timers
Imports System.Media

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region "Trata FFMPEG"
    ''' <summary>
    ''' Takes no parameters and returns nothing. Its results are the script.avs file and the ffmpeg
    ''' process it starts. Shared fields are read, not passed in, so opcoesDVD, VideoGen, AviInfo,
    ''' badResolution, NTSCsource, colarLegendas and the region selection must be set before the
    ''' call. The FLV and non-AVI branches also write opcoesDVD.width and opcoesDVD.height.
    ''' </summary>
    Private Sub Trata_FFMPEG__DEPRECATED()


        Dim strwrt As StreamWriter
        ' Accumulates the whole script as text. Every appended fragment ends with a newline, so
        ' each AviSynth statement sits on its own line, which AviSynth needs.
        Dim VideoFilter As String = ""

        ' Holds the resizer name that is passed as a quoted string argument to DivXResize. Only
        ' the MKV branches set and use it.
        Dim Resize As String
        Dim VideoAvs As String = ""
        ' VideoFile is a form-level field that is set here from GetDosPath applied to the
        ' video.mpv path under WorkingPath. When GetDosPath returns an empty string, the next line
        ' falls back to the plain path.
        VideoFile = GetDosPath(WorkingPath + "video.mpv")


        If VideoFile = "" Then VideoFile = WorkingPath + "video.mpv"

        ' The first entry of the two-dimensional AviFiles array is the single source that
        ' DirectShowSource or FFmpegSource reads, unless one of the join helpers supplies the
        ' source instead.
        Dim Trata_FFMPEG As String = AviFiles(0, 0)
        ' GetFullPath resolves a relative entry against the process's current directory, so the
        ' script always gets an absolute path to the source.
        Trata_FFMPEG = IO.Path.GetFullPath(Trata_FFMPEG)
        ' Resetting to empty matters for the MKV denoiser templates, which append to VideoFilter
        ' instead of assigning its first line.
        VideoFilter = ""
        ' TextSub receives this converted path, with the same empty-result fallback as VideoFile.
        ' The File.Exists checks further down test the plain path under WorkingPath.
        Dim sub_srt As String = GetDosPath(WorkingPath + "legendas.srt")
        If sub_srt = "" Then sub_srt = WorkingPath + "legendas.srt"
        Dim OSD As String = ""
        ' Read once, and used only by the letterbox tests that compare it with 2.0. A value such
        ' as 2.35 with a source wider than 1000 pixels selects the bordered resize.
        Dim DAR As Double = getDAR()


        ' Non-AVI sources that are neither MKV nor FLV: the source is read with DirectShowSource,
        ' and UnDot plus Convolution3d are always applied, whatever the denoiser settings are.
        If otherThanAVI And VideoGen.tipo <> "MKV" And VideoGen.tipo <> "FLV" Then
            ' Every plugin path is startupfolder joined directly to "DVDAuthor\", so startupfolder
            ' must end with a path separator. Each LoadPlugin has to come before any call to a
            ' filter from that DLL.
            VideoFilter = "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbNewLine
            VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbNewLine
            VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Convolution3DYV12.dll"")" + vbNewLine

            VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbNewLine
            VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbNewLine
            VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbNewLine


            ' Import has to come before the DivXResize and DivXBorders calls further down. Those
            ' are not built-in AviSynth filters.
            VideoFilter = VideoFilter + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbNewLine
            ' When badResolution is set, the text from JoinBadResVideos(False) becomes the source
            ' expression in place of a single DirectShowSource line.
            If badResolution Then
                VideoFilter = VideoFilter + JoinBadResVideos(False) + vbNewLine
            Else
                VideoFilter = VideoFilter + "DirectShowSource(""" + Trata_FFMPEG + """)" + vbNewLine
            End If

            ' The clip is converted to YV12 before UnDot and Convolution3d run, so those filters
            ' get that colour format whatever the decoder delivers.
            VideoFilter = VideoFilter + "converttoyv12()" + vbNewLine
            VideoFilter = VideoFilter + "UnDot()" + vbNewLine

            VideoFilter = VideoFilter + "Convolution3d(0, 10, 17, 10, 13, 2.8, 0)" + vbNewLine

            ' Region index 0 pairs with the pal-dvd target chosen later and gives 720x576; any
            ' other index gives 720x480. Storing the size in opcoesDVD also feeds the Width and
            ' Height script variables and the height-minus-120 letterbox sums.
            If regiaoOutput.SelectedIndex = 0 Then
                opcoesDVD.width = 720
                opcoesDVD.height = 576
            Else
                opcoesDVD.width = 720
                opcoesDVD.height = 480
            End If


            ' These five lines become AviSynth global variables that DivXResize and DivXBorders
            ' read by name, so they must come before those calls. The Overscan value is the text
            ' of the selected combo item; a SelectedIndex of -1 throws here, before any file is
            ' written.
            VideoFilter = VideoFilter + ("WIDESCREEN=" + opcoesDVD.widescreen.ToString() + vbNewLine)
            VideoFilter = VideoFilter + ("Overscan=" + overscan.Items(overscan.SelectedIndex).ToString + vbNewLine)
            VideoFilter = VideoFilter + ("source_widescreen=" + opcoesDVD.source_widescreen.ToString() + vbNewLine)
            VideoFilter = VideoFilter + ("Width=" + CStr(opcoesDVD.width) + vbNewLine)
            VideoFilter = VideoFilter + ("Height=" + CStr(opcoesDVD.height) + vbNewLine)

            If VideoGen.tipo = "MKV" Then


                ' The width and height are compared as exact strings here. Any other text falls
                ' through to the Val-based width test that follows.
                If VideoGen.Width = "1280" And VideoGen.Height = "544" Then


                    ' Letterbox: the picture is squeezed to 720 by (height − 120) and 60 rows are
                    ' added above and below, which restores the full frame. For PAL this is 576 −
                    ' 120 = 456, plus 60 + 60 = 576; for NTSC it is 360 + 120 = 480.
                    VideoFilter = VideoFilter + "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbNewLine
                    VideoFilter = VideoFilter + "AddBorders(0,60,0,60)" + vbNewLine



                ElseIf Val(VideoGen.Width) > 1000 And DAR > 2.0 Then
                    ' Any source wider than 1000 pixels whose getDAR value is above 2.0 gets the
                    ' same letterbox. For example, 1920 wide at 2.35 becomes 720x456 plus 120
                    ' border rows on PAL.
                    VideoFilter = VideoFilter + "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbNewLine
                    VideoFilter = VideoFilter + "AddBorders(0,60,0,60)" + vbNewLine
                Else
                    ' A negative widescreen value skips the DivX helpers and stretches the frame
                    ' straight to 720 by the region height, with no borders.
                    If opcoesDVD.widescreen < 0 Then
                        VideoFilter = VideoFilter + "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                    Else
                        VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" + vbNewLine
                        VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                    End If


                End If
            ElseIf VideoGen.tipo = "WMV" Or VideoGen.tipo = "FLV" Then
                ' This resize ignores the widescreen and overscan settings and always fills the
                ' whole region frame: 720x576 for index 0, otherwise 720x480.
                If regiaoOutput.SelectedIndex = 0 Then
                    VideoFilter = VideoFilter + "Lanczos4Resize(720,576)" + vbNewLine
                Else
                    VideoFilter = VideoFilter + "Lanczos4Resize(720,480)" + vbNewLine
                End If
            Else
                If opcoesDVD.widescreen < 0 Then
                    VideoFilter = VideoFilter + "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                Else
                    VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" + vbNewLine
                    VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                End If

            End If
            ' MonitorFilter comes from the avsmon plugin loaded above. It is added after the
            ' resize, so it sees the final frame size.
            If AviMonitor.Checked Then
                VideoFilter = VideoFilter + "MonitorFilter" + vbNewLine
            End If
            ' Fades in from black over 50 frames, which is 2 seconds at 25 fps.
            VideoFilter = VideoFilter + "FadeIn(50)" + vbNewLine

            ' Subtitles are burned in only if all three hold: ListBox2 has at least one item,
            ' colarLegendas is true, and legendas.srt exists under WorkingPath. TextSub is added
            ' after the resize, so the text is drawn at DVD resolution.
            If ListBox2.Items.Count > 0 Then
                If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                    VideoFilter = VideoFilter + "TextSub(""" + sub_srt + """)" + vbNewLine
                End If
            End If
            If VideoGen.tipo = "MKV" Then
                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then
                        VideoFilter = VideoFilter + "AssumeFPS(25,true)" + vbNewLine
                    End If
                Else
                    VideoFilter = VideoFilter + "AssumeFPS(23.976,true)" + vbNewLine
                End If

            End If

        ElseIf otherThanAVI And VideoGen.tipo = "FLV" Then

            ' FLV sources: this is a fresh script that assigns its first line. The frame rate is
            ' fixed by the source call itself, so this branch adds no AssumeFPS later.
            VideoFilter = "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbNewLine
            VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbNewLine
            VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Convolution3DYV12.dll"")" + vbNewLine

            VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbNewLine
            VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbNewLine
            VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbNewLine


            VideoFilter = VideoFilter + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbNewLine
            ' With fps and convertfps=true, DirectShowSource delivers a constant 25 fps (index 0)
            ' or 23.976 fps (other index) by repeating or dropping frames, matching the DVD target
            ' picked from the same index.
            If regiaoOutput.SelectedIndex = 0 Then
                VideoFilter = VideoFilter + "DirectShowSource(""" + Trata_FFMPEG + """, fps=25, convertfps=true)" + vbNewLine
            Else
                VideoFilter = VideoFilter + "DirectShowSource(""" + Trata_FFMPEG + """, fps=23.976, convertfps=true)" + vbNewLine
            End If

            VideoFilter = VideoFilter + "converttoyv12()" + vbNewLine
            VideoFilter = VideoFilter + "UnDot()" + vbNewLine

            VideoFilter = VideoFilter + "Convolution3d(0, 10, 17, 10, 13, 2.8, 0)" + vbNewLine

            ' The size is stored in opcoesDVD even though the resize below uses literal numbers.
            ' This keeps opcoesDVD consistent for code that reads it after this call.
            If regiaoOutput.SelectedIndex = 0 Then
                opcoesDVD.width = 720
                opcoesDVD.height = 576
            Else
                opcoesDVD.width = 720
                opcoesDVD.height = 480
            End If


            ' The FLV resize has no widescreen, overscan or border handling and always fills the
            ' full region frame.
            If regiaoOutput.SelectedIndex = 0 Then
                VideoFilter = VideoFilter + "Lanczos4Resize(720,576)" + vbNewLine
            Else
                VideoFilter = VideoFilter + "Lanczos4Resize(720,480)" + vbNewLine
            End If


            ' The monitor, fade and subtitle steps follow the same rules as in the first branch.
            If AviMonitor.Checked Then
                VideoFilter = VideoFilter + "MonitorFilter" + vbNewLine
            End If
            VideoFilter = VideoFilter + "FadeIn(50)" + vbNewLine

            If ListBox2.Items.Count > 0 Then
                If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                    VideoFilter = VideoFilter + "TextSub(""" + sub_srt + """)" + vbNewLine
                End If
            End If


        ElseIf otherThanAVI And VideoGen.tipo = "MKV" Then

            ' MKV sources: with denoising on, TemplateDenoiser values 0, 1 and 2 each have their
            ' own filter chain. Any other value appends nothing, which leaves an empty script to
            ' be written.
            If opcoesDVD.denoiser Then


                If opcoesDVD.TemplateDenoiser = 0 Then

                    ' This appends to VideoFilter, which was reset to empty at the start, so the
                    ' result is the same as assigning the first line.
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbNewLine

                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbNewLine
                    ' ffmpegsource.dll is loaded only in the MKV branches, because only they read
                    ' the file with FFmpegSource.
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\ffmpegsource.dll"")" + vbNewLine


                    VideoFilter = VideoFilter + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbNewLine
                    ' The source is chosen in this order: JoinBadResVideos(False) when
                    ' badResolution is set, then JoinScripts when ListBox1 holds more than one
                    ' item, and otherwise a single FFmpegSource on the first AviFiles entry.
                    If badResolution Then
                        VideoFilter = VideoFilter + JoinBadResVideos(False) + vbNewLine
                    Else
                        If ListBox1.Items.Count > 1 Then
                            VideoFilter = VideoFilter + JoinScripts() + vbNewLine
                        Else
                            VideoFilter = VideoFilter + "FFmpegSource(""" + Trata_FFMPEG + """)" + vbNewLine
                        End If

                    End If
                    ' The MKV branches never assign opcoesDVD.width or height, so Width and Height
                    ' hold whatever opcoesDVD already contained when this method ran.
                    VideoFilter = VideoFilter + ("WIDESCREEN=" + opcoesDVD.widescreen.ToString() + vbNewLine)
                    VideoFilter = VideoFilter + "Overscan=" + overscan.Items(overscan.SelectedIndex).ToString + vbNewLine
                    VideoFilter = VideoFilter + ("source_widescreen=" + opcoesDVD.source_widescreen.ToString() + vbNewLine)
                    VideoFilter = VideoFilter + ("Width=" + opcoesDVD.width.ToString + vbNewLine)
                    VideoFilter = VideoFilter + ("Height=" + opcoesDVD.height.ToString + vbNewLine)

                    ' In AviSynth, variable assignments do not change the current clip.
                    ' ConvertToyv12 and FadeIn therefore act on the source even though they follow
                    ' the variable lines.
                    VideoFilter = VideoFilter + "ConvertToyv12()" + vbNewLine
                    VideoFilter = VideoFilter + "FadeIn(50)" + vbNewLine

                    ' Template 0 applies only aSharp for detail; the other templates add Deen,
                    ' UnDot and Blockbuster.
                    VideoFilter = VideoFilter + "aSharp(2,2,-1,false)" + vbNewLine


                    ' The four Tweak values are inserted as text exactly as opcoesDVD stores them,
                    ' so they must already be valid AviSynth numbers, or the script fails to load.
                    If opcoesDVD.cores Then
                        VideoFilter = VideoFilter + "Tweak(hue=" + opcoesDVD.i_hue + ",sat=" + opcoesDVD.i_sat + ",bright=" + opcoesDVD.i_brilho + ",cont=" + opcoesDVD.i_cont + ")" + vbNewLine
                    End If
                    ' FieldDeinterlace from Decomb runs before the resize, so the fields are
                    ' merged at the source height, before scaling.
                    If interlaced.Checked Then
                        VideoFilter = VideoFilter + "FieldDeinterlace()" + vbNewLine
                    End If
                    ' Only the resize steps sit inside the AviSynth Try block. If the resize
                    ' throws when the script is loaded, the Catch part's MessageClip replaces the
                    ' clip and the encode goes on with a message instead of failing.
                    VideoFilter = VideoFilter + "Try { " + vbNewLine
                    ' With opcao 0, DivXResize is always used and the letterbox tests are skipped.
                    ' The resizer depends only on width: 1920 gives BilinearResize and 720 gives
                    ' Lanczos4Resize. Val of non-numeric text is 0, which selects Lanczos4Resize.
                    If opcoesDVD.opcao = 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            Resize = "BilinearResize"
                        Else
                            Resize = "Lanczos4Resize"
                        End If
                        VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, """ + Resize + """, WIDESCREEN)" + vbNewLine
                        VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                    Else
                        ' With any other opcao value, the 1280x544 and wide getDAR cases get the
                        ' letterbox described in the first branch.
                        If VideoGen.Width = "1280" And VideoGen.Height = "544" Then


                            VideoFilter = VideoFilter + "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbNewLine
                            VideoFilter = VideoFilter + "AddBorders(0,60,0,60)" + vbNewLine


                        ElseIf Val(VideoGen.Width) > 1000 And DAR > 2.0 Then
                            VideoFilter = VideoFilter + "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbNewLine
                            VideoFilter = VideoFilter + "AddBorders(0,60,0,60)" + vbNewLine
                        Else

                            ' If no letterbox case matches, a negative widescreen value stretches
                            ' to 720 by the height, and any other value uses DivXResize and
                            ' DivXBorders. Both choose the resizer by the same 1000-pixel width
                            ' rule.
                            If opcoesDVD.widescreen < 0 Then
                                If Val(VideoGen.Width) > 1000 Then
                                    VideoFilter = VideoFilter + "BilinearResize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                                Else
                                    VideoFilter = VideoFilter + "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                                End If

                            Else
                                If Val(VideoGen.Width) > 1000 Then
                                    Resize = "BilinearResize"
                                Else
                                    Resize = "Lanczos4Resize"
                                End If
                                VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, """ + Resize + """, WIDESCREEN)" + vbNewLine
                                VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                            End If

                        End If


                    End If


                    ' These lines close the Try block and open the Catch block. Err_Msg receives
                    ' the AviSynth error text, but only the fixed message is shown.
                    VideoFilter = VideoFilter + "} " + vbNewLine
                    VideoFilter = VideoFilter + "Catch(Err_Msg) {" + vbNewLine
                    ' Any language value other than exactly "english" gets the Portuguese message.
                    ' The message clip is always 720x480 in both regions.
                    If language = "english" Then
                        VideoFilter = VideoFilter + "MessageClip(""Can't convert this movie"",720,480) " + vbNewLine
                    Else
                        VideoFilter = VideoFilter + "MessageClip(""Não é possível converter este filme"",720,480) " + vbNewLine
                    End If
                    VideoFilter = VideoFilter + "} " + vbNewLine

                    ' MonitorFilter and TextSub come after the Try/Catch, so they apply to either
                    ' the resized clip or the message clip.
                    If AviMonitor.Checked Then
                        VideoFilter = VideoFilter + "MonitorFilter" + vbNewLine
                    End If


                    If ListBox2.Items.Count > 0 Then
                        If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                            VideoFilter = VideoFilter + "TextSub(""" + sub_srt + """)" + vbNewLine
                        End If
                    End If
                    ' PAL output retimes to 25 fps only when NTSCsource is set. NTSC output
                    ' retimes to 23.976 only when AviInfo.frameRate is below 29, so a 25 fps
                    ' source is slowed to 23.976 and a 29.97 source is left alone. The true
                    ' argument retimes the audio with the video.
                    If regiaoOutput.SelectedIndex = 0 Then
                        If NTSCsource Then
                            VideoFilter = VideoFilter + "AssumeFPS(25,true)" + vbNewLine
                        End If
                    Else
                        If AviInfo.frameRate < 29 Then
                            VideoFilter = VideoFilter + "AssumeFPS(23.976,true)" + vbNewLine
                        End If
                    End If

                ElseIf opcoesDVD.TemplateDenoiser = 1 Then

                    ' Template 1 has the same source, variable and resize layout as template 0;
                    ' only the cleanup filters between FadeIn and Tweak differ.
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\ffmpegsource.dll"")" + vbNewLine

                    VideoFilter = VideoFilter + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbNewLine
                    If badResolution Then
                        VideoFilter = VideoFilter + JoinBadResVideos(False) + vbNewLine
                    Else
                        If ListBox1.Items.Count > 1 Then
                            VideoFilter = VideoFilter + JoinScripts() + vbNewLine
                        Else
                            VideoFilter = VideoFilter + "FFmpegSource(""" + Trata_FFMPEG + """)" + vbNewLine
                        End If

                    End If
                    VideoFilter = VideoFilter + ("WIDESCREEN=" + opcoesDVD.widescreen.ToString() + vbNewLine)
                    VideoFilter = VideoFilter + "Overscan=" + overscan.Items(overscan.SelectedIndex).ToString + vbNewLine
                    VideoFilter = VideoFilter + ("source_widescreen=" + opcoesDVD.source_widescreen.ToString() + vbNewLine)
                    VideoFilter = VideoFilter + ("Width=" + opcoesDVD.width.ToString + vbNewLine)
                    VideoFilter = VideoFilter + ("Height=" + opcoesDVD.height.ToString + vbNewLine)

                    VideoFilter = VideoFilter + "ConvertToyv12()" + vbNewLine
                    VideoFilter = VideoFilter + "FadeIn(50)" + vbNewLine

                    ' Deen smooths first, then UnDot removes single-pixel noise, aSharp sharpens,
                    ' and Blockbuster adds noise with a fixed seed. The noise is added after
                    ' sharpening, so it is not sharpened itself.
                    VideoFilter = VideoFilter + "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" + vbNewLine
                    VideoFilter = VideoFilter + "UnDot()" + vbNewLine
                    VideoFilter = VideoFilter + "aSharp(2,2,-1,false)" + vbNewLine
                    VideoFilter = VideoFilter + "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" + vbNewLine

                    If opcoesDVD.cores Then
                        VideoFilter = VideoFilter + "Tweak(hue=" + opcoesDVD.i_hue + ",sat=" + opcoesDVD.i_sat + ",bright=" + opcoesDVD.i_brilho + ",cont=" + opcoesDVD.i_cont + ")" + vbNewLine
                    End If
                    If interlaced.Checked Then
                        VideoFilter = VideoFilter + "FieldDeinterlace()" + vbNewLine
                    End If
                    VideoFilter = VideoFilter + "Try { " + vbNewLine
                    ' The resize selection and the Try/Catch wrapping repeat the rules of template
                    ' 0 unchanged.
                    If opcoesDVD.opcao = 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            Resize = "BilinearResize"
                        Else
                            Resize = "Lanczos4Resize"
                        End If
                        VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, """ + Resize + """, WIDESCREEN)" + vbNewLine
                        VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                    Else
                        If VideoGen.Width = "1280" And VideoGen.Height = "544" Then


                            VideoFilter = VideoFilter + "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbNewLine
                            VideoFilter = VideoFilter + "AddBorders(0,60,0,60)" + vbNewLine


                        ElseIf Val(VideoGen.Width) > 1000 And DAR > 2.0 Then
                            VideoFilter = VideoFilter + "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbNewLine
                            VideoFilter = VideoFilter + "AddBorders(0,60,0,60)" + vbNewLine
                        Else
                            If opcoesDVD.widescreen < 0 Then
                                If Val(VideoGen.Width) > 1000 Then
                                    VideoFilter = VideoFilter + "BilinearResize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                                Else
                                    VideoFilter = VideoFilter + "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                                End If

                            Else
                                If Val(VideoGen.Width) > 1000 Then
                                    Resize = "BilinearResize"
                                Else
                                    Resize = "Lanczos4Resize"
                                End If
                                VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, """ + Resize + """, WIDESCREEN)" + vbNewLine
                                VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                            End If
                        End If


                    End If
                    VideoFilter = VideoFilter + "} " + vbNewLine
                    VideoFilter = VideoFilter + "Catch(Err_Msg) {" + vbNewLine
                    If language = "english" Then
                        VideoFilter = VideoFilter + "MessageClip(""Can't convert this movie"",720,480) " + vbNewLine
                    Else
                        VideoFilter = VideoFilter + "MessageClip(""Não é possível converter este filme"",720,480) " + vbNewLine
                    End If
                    VideoFilter = VideoFilter + "} " + vbNewLine


                    If AviMonitor.Checked Then
                        VideoFilter = VideoFilter + "MonitorFilter" + vbNewLine
                    End If

                    If ListBox2.Items.Count > 0 Then
                        If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                            VideoFilter = VideoFilter + "TextSub(""" + sub_srt + """)" + vbNewLine
                        End If
                    End If

                    ' Retiming follows the same region, NTSCsource and 29 fps rules as template 0.
                    If regiaoOutput.SelectedIndex = 0 Then
                        If NTSCsource Then
                            VideoFilter = VideoFilter + "AssumeFPS(25,true)" + vbNewLine
                        End If
                    Else
                        If AviInfo.frameRate < 29 Then
                            VideoFilter = VideoFilter + "AssumeFPS(23.976,true)" + vbNewLine
                        End If
                    End If

                ElseIf opcoesDVD.TemplateDenoiser = 2 Then

                    ' Template 2 has the same source and resize layout as the others and the
                    ' strongest cleanup chain.
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\ffmpegsource.dll"")" + vbNewLine

                    VideoFilter = VideoFilter + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbNewLine
                    If badResolution Then
                        VideoFilter = VideoFilter + JoinBadResVideos(False) + vbNewLine
                    Else
                        If ListBox1.Items.Count > 1 Then
                            VideoFilter = VideoFilter + JoinScripts() + vbNewLine
                        Else
                            VideoFilter = VideoFilter + "FFmpegSource(""" + Trata_FFMPEG + """)" + vbNewLine
                        End If
                    End If

                    VideoFilter = VideoFilter + ("WIDESCREEN=" + opcoesDVD.widescreen.ToString() + vbNewLine)
                    VideoFilter = VideoFilter + "Overscan=" + overscan.Items(overscan.SelectedIndex).ToString + vbNewLine
                    VideoFilter = VideoFilter + ("source_widescreen=" + opcoesDVD.source_widescreen.ToString() + vbNewLine)
                    VideoFilter = VideoFilter + ("Width=" + opcoesDVD.width.ToString + vbNewLine)
                    VideoFilter = VideoFilter + ("Height=" + opcoesDVD.height.ToString + vbNewLine)

                    VideoFilter = VideoFilter + "ConvertToyv12()" + vbNewLine
                    VideoFilter = VideoFilter + "FadeIn(50)" + vbNewLine

                    ' A light Blockbuster pass (detail_max 3, variance 0.1) runs before Deen and a
                    ' gentler aSharp(1,4). A second, heavier pass (detail_max 10, variance 0.3,
                    ' different seed) comes after Tweak, so the colour change does not touch that
                    ' second noise layer.
                    VideoFilter = VideoFilter + "Blockbuster(method=""noise"",detail_min=1,detail_max=3,variance=0.1,seed=1)" + vbNewLine
                    VideoFilter = VideoFilter + "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" + vbNewLine
                    VideoFilter = VideoFilter + "aSharp(1,4)" + vbNewLine
                    VideoFilter = VideoFilter + "UnDot()" + vbNewLine

                    If opcoesDVD.cores Then
                        VideoFilter = VideoFilter + "Tweak(hue=" + opcoesDVD.i_hue + ",sat=" + opcoesDVD.i_sat + ",bright=" + opcoesDVD.i_brilho + ",cont=" + opcoesDVD.i_cont + ")" + vbNewLine
                    End If
                    VideoFilter = VideoFilter + "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" + vbNewLine
                    If interlaced.Checked Then
                        VideoFilter = VideoFilter + "FieldDeinterlace()" + vbNewLine
                    End If
                    VideoFilter = VideoFilter + "Try { " + vbNewLine
                    ' Resize choice, Try/Catch and the later monitor, subtitle and frame-rate
                    ' steps match templates 0 and 1.
                    If opcoesDVD.opcao = 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            Resize = "BilinearResize"
                        Else
                            Resize = "Lanczos4Resize"
                        End If
                        VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, """ + Resize + """, WIDESCREEN)" + vbNewLine
                        VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                    Else
                        If VideoGen.Width = "1280" And VideoGen.Height = "544" Then


                            VideoFilter = VideoFilter + "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbNewLine
                            VideoFilter = VideoFilter + "AddBorders(0,60,0,60)" + vbNewLine


                        ElseIf Val(VideoGen.Width) > 1000 And DAR > 2.0 Then
                            VideoFilter = VideoFilter + "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbNewLine
                            VideoFilter = VideoFilter + "AddBorders(0,60,0,60)" + vbNewLine
                        Else
                            If opcoesDVD.widescreen < 0 Then
                                If Val(VideoGen.Width) > 1000 Then
                                    VideoFilter = VideoFilter + "BilinearResize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                                Else
                                    VideoFilter = VideoFilter + "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                                End If

                            Else
                                If Val(VideoGen.Width) > 1000 Then
                                    Resize = "BilinearResize"
                                Else
                                    Resize = "Lanczos4Resize"
                                End If
                                VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, """ + Resize + """, WIDESCREEN)" + vbNewLine
                                VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                            End If
                        End If
                    End If
                    VideoFilter = VideoFilter + "} " + vbNewLine
                    VideoFilter = VideoFilter + "Catch(Err_Msg) {" + vbNewLine
                    If language = "english" Then
                        VideoFilter = VideoFilter + "MessageClip(""Can't convert this movie"",720,480) " + vbNewLine
                    Else
                        VideoFilter = VideoFilter + "MessageClip(""Não é possível converter este filme"",720,480) " + vbNewLine
                    End If
                    VideoFilter = VideoFilter + "} " + vbNewLine

                    If AviMonitor.Checked Then
                        VideoFilter = VideoFilter + "MonitorFilter" + vbNewLine
                    End If

                    If ListBox2.Items.Count > 0 Then
                        If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                            VideoFilter = VideoFilter + "TextSub(""" + sub_srt + """)" + vbNewLine
                        End If
                    End If

                    If regiaoOutput.SelectedIndex = 0 Then
                        If NTSCsource Then
                            VideoFilter = VideoFilter + "AssumeFPS(25,true)" + vbNewLine
                        End If
                    Else
                        If AviInfo.frameRate < 29 Then
                            VideoFilter = VideoFilter + "AssumeFPS(23.976,true)" + vbNewLine
                        End If
                    End If

                End If

            Else

                ' MKV without denoising: this assigns a fresh script. It loads Convolution3DYV12
                ' and uses UnDot plus Convolution3d instead of the Deen/aSharp/Blockbuster chains,
                ' although it still loads those plugins.
                VideoFilter = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Convolution3DYV12.dll"")" + vbNewLine

                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\ffmpegsource.dll"")" + vbNewLine

                VideoFilter = VideoFilter + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbNewLine
                If badResolution Then
                    VideoFilter = VideoFilter + JoinBadResVideos(False) + vbNewLine
                Else
                    If ListBox1.Items.Count > 1 Then
                        VideoFilter = VideoFilter + JoinScripts() + vbNewLine
                    Else
                        VideoFilter = VideoFilter + "FFmpegSource(""" + Trata_FFMPEG + """)" + vbNewLine
                    End If
                End If

                ' Here the colour conversion and fade come before the variable lines. Assignments
                ' do not touch the clip, so the result matches the template branches.
                VideoFilter = VideoFilter + "converttoyv12()" + vbNewLine
                VideoFilter = VideoFilter + "FadeIn(50)" + vbNewLine

                VideoFilter = VideoFilter + ("WIDESCREEN=" + opcoesDVD.widescreen.ToString() + vbNewLine)
                VideoFilter = VideoFilter + "Overscan=" + overscan.Items(overscan.SelectedIndex).ToString + vbNewLine
                VideoFilter = VideoFilter + ("source_widescreen=" + opcoesDVD.source_widescreen.ToString() + vbNewLine)
                VideoFilter = VideoFilter + ("Width=" + opcoesDVD.width.ToString + vbNewLine)
                VideoFilter = VideoFilter + ("Height=" + opcoesDVD.height.ToString + vbNewLine)


                ' Tweak runs before UnDot and Convolution3d here, so the colour change is applied
                ' to the unfiltered picture.
                If opcoesDVD.cores Then
                    VideoFilter = VideoFilter + "Tweak(hue=" + opcoesDVD.i_hue + ",sat=" + opcoesDVD.i_sat + ",bright=" + opcoesDVD.i_brilho + ",cont=" + opcoesDVD.i_cont + ")" + vbNewLine
                End If
                VideoFilter = VideoFilter + "UnDot()" + vbNewLine
                VideoFilter = VideoFilter + "Convolution3d(0, 10, 17, 10, 13, 2.8, 0)" + vbNewLine
                If interlaced.Checked Then
                    VideoFilter = VideoFilter + "FieldDeinterlace()" + vbNewLine
                End If
                VideoFilter = VideoFilter + "Try { " + vbNewLine
                ' The resize, Try/Catch, monitor, subtitle and frame-rate steps follow the same
                ' rules as the MKV denoiser templates.
                If opcoesDVD.opcao = 0 Then
                    If Val(VideoGen.Width) > 1000 Then
                        Resize = "BilinearResize"
                    Else
                        Resize = "Lanczos4Resize"
                    End If
                    VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, """ + Resize + """, WIDESCREEN)" + vbNewLine
                    VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                Else
                    If VideoGen.Width = "1280" And VideoGen.Height = "544" Then


                        VideoFilter = VideoFilter + "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbNewLine
                        VideoFilter = VideoFilter + "AddBorders(0,60,0,60)" + vbNewLine


                    ElseIf Val(VideoGen.Width) > 1000 And DAR > 2.0 Then
                        VideoFilter = VideoFilter + "BilinearResize(720," + CStr(opcoesDVD.height - 120) + ")" + vbNewLine
                        VideoFilter = VideoFilter + "AddBorders(0,60,0,60)" + vbNewLine
                    Else
                        If opcoesDVD.widescreen < 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                VideoFilter = VideoFilter + "BilinearResize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                            Else
                                VideoFilter = VideoFilter + "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                            End If

                        Else
                            If Val(VideoGen.Width) > 1000 Then
                                Resize = "BilinearResize"
                            Else
                                Resize = "Lanczos4Resize"
                            End If
                            VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, """ + Resize + """, WIDESCREEN)" + vbNewLine
                            VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                        End If

                    End If


                End If
                VideoFilter = VideoFilter + "} " + vbNewLine
                VideoFilter = VideoFilter + "Catch(Err_Msg) {" + vbNewLine
                If language = "english" Then
                    VideoFilter = VideoFilter + "MessageClip(""Can't convert this movie"",720,480) " + vbNewLine
                Else
                    VideoFilter = VideoFilter + "MessageClip(""Não é possível converter este filme"",720,480) " + vbNewLine
                End If
                VideoFilter = VideoFilter + "} " + vbNewLine

                If AviMonitor.Checked Then
                    VideoFilter = VideoFilter + "MonitorFilter" + vbNewLine
                End If

                If ListBox2.Items.Count > 0 Then
                    If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                        VideoFilter = VideoFilter + "TextSub(""" + sub_srt + """)" + vbNewLine
                    End If
                End If

                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then
                        VideoFilter = VideoFilter + "AssumeFPS(25,true)" + vbNewLine
                    End If
                Else
                    If AviInfo.frameRate < 29 Then
                        VideoFilter = VideoFilter + "AssumeFPS(23.976,true)" + vbNewLine
                    End If
                End If

            End If

        Else

            ' AVI sources (otherThanAVI false): every variant reads with DirectShowSource or
            ' JoinBadResVideos. None uses JoinScripts or FFmpegSource, and none wraps the resize
            ' in Try/Catch, so a resize error stops the script from loading.
            If opcoesDVD.denoiser Then


                If opcoesDVD.TemplateDenoiser = 0 Then

                    ' Each AVI variant assigns its first line, replacing whatever VideoFilter
                    ' held.
                    VideoFilter = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbNewLine

                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbNewLine


                    VideoFilter = VideoFilter + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbNewLine
                    If badResolution Then
                        VideoFilter = VideoFilter + JoinBadResVideos(False) + vbNewLine
                    Else
                        VideoFilter = VideoFilter + "DirectShowSource(""" + Trata_FFMPEG + """)" + vbNewLine
                    End If

                    ' Template 0 is the only AVI variant that takes Overscan from the combo.
                    ' Templates 1 and 2 and the no-denoiser chain write Overscan=0.
                    VideoFilter = VideoFilter + ("WIDESCREEN=" + opcoesDVD.widescreen.ToString() + vbNewLine)
                    VideoFilter = VideoFilter + "Overscan=" + overscan.Items(overscan.SelectedIndex).ToString + vbNewLine
                    VideoFilter = VideoFilter + ("source_widescreen=" + opcoesDVD.source_widescreen.ToString() + vbNewLine)
                    VideoFilter = VideoFilter + ("Width=" + opcoesDVD.width.ToString + vbNewLine)
                    VideoFilter = VideoFilter + ("Height=" + opcoesDVD.height.ToString + vbNewLine)

                    VideoFilter = VideoFilter + "ConvertToyv12()" + vbNewLine
                    VideoFilter = VideoFilter + "FadeIn(50)" + vbNewLine

                    VideoFilter = VideoFilter + "aSharp(2,2,-1,false)" + vbNewLine


                    If opcoesDVD.cores Then
                        VideoFilter = VideoFilter + "Tweak(hue=" + opcoesDVD.i_hue + ",sat=" + opcoesDVD.i_sat + ",bright=" + opcoesDVD.i_brilho + ",cont=" + opcoesDVD.i_cont + ")" + vbNewLine
                    End If
                    If interlaced.Checked Then
                        VideoFilter = VideoFilter + "FieldDeinterlace()" + vbNewLine
                    End If

                    ' AVI resizing has no letterbox cases and no width-based resizer choice. A
                    ' negative widescreen value stretches with Lanczos4Resize to 720 by the
                    ' height; any other value uses DivXResize and DivXBorders.
                    If opcoesDVD.widescreen < 0 Then
                        VideoFilter = VideoFilter + "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                    Else
                        VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" + vbNewLine
                        VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                    End If

                    If AviMonitor.Checked Then
                        VideoFilter = VideoFilter + "MonitorFilter" + vbNewLine
                    End If


                    If ListBox2.Items.Count > 0 Then
                        If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                            VideoFilter = VideoFilter + "TextSub(""" + sub_srt + """)" + vbNewLine
                        End If
                    End If
                    ' Retiming follows the same rules as the MKV branches: 25 fps for PAL only
                    ' with NTSCsource set, and 23.976 for NTSC only below 29 fps.
                    If regiaoOutput.SelectedIndex = 0 Then
                        If NTSCsource Then
                            VideoFilter = VideoFilter + "AssumeFPS(25,true)" + vbNewLine
                        End If
                    Else
                        If AviInfo.frameRate < 29 Then
                            VideoFilter = VideoFilter + "AssumeFPS(23.976,true)" + vbNewLine
                        End If
                    End If

                ElseIf opcoesDVD.TemplateDenoiser = 1 Then

                    ' Template 1 for AVI has the same filter chain as the MKV template 1, with
                    ' Overscan fixed at 0 and the simpler AVI resize.
                    VideoFilter = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbNewLine

                    VideoFilter = VideoFilter + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbNewLine
                    If badResolution Then
                        VideoFilter = VideoFilter + JoinBadResVideos(False) + vbNewLine
                    Else
                        VideoFilter = VideoFilter + "DirectShowSource(""" + Trata_FFMPEG + """)" + vbNewLine
                    End If

                    VideoFilter = VideoFilter + ("WIDESCREEN=" + opcoesDVD.widescreen.ToString() + vbNewLine)
                    VideoFilter = VideoFilter + ("Overscan=0" + vbNewLine)
                    VideoFilter = VideoFilter + ("source_widescreen=" + opcoesDVD.source_widescreen.ToString() + vbNewLine)
                    VideoFilter = VideoFilter + ("Width=" + opcoesDVD.width.ToString + vbNewLine)
                    VideoFilter = VideoFilter + ("Height=" + opcoesDVD.height.ToString + vbNewLine)


                    VideoFilter = VideoFilter + "ConvertToyv12()" + vbNewLine
                    VideoFilter = VideoFilter + "FadeIn(50)" + vbNewLine


                    ' The order is Deen, then UnDot, then aSharp, then Blockbuster noise, with
                    ' Tweak after all four.
                    VideoFilter = VideoFilter + "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" + vbNewLine
                    VideoFilter = VideoFilter + "UnDot()" + vbNewLine
                    VideoFilter = VideoFilter + "aSharp(2,2,-1,false)" + vbNewLine
                    VideoFilter = VideoFilter + "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" + vbNewLine

                    If opcoesDVD.cores Then
                        VideoFilter = VideoFilter + "Tweak(hue=" + opcoesDVD.i_hue + ",sat=" + opcoesDVD.i_sat + ",bright=" + opcoesDVD.i_brilho + ",cont=" + opcoesDVD.i_cont + ")" + vbNewLine
                    End If
                    If interlaced.Checked Then
                        VideoFilter = VideoFilter + "FieldDeinterlace()" + vbNewLine
                    End If

                    If opcoesDVD.widescreen < 0 Then
                        VideoFilter = VideoFilter + "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                    Else
                        VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" + vbNewLine
                        VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                    End If

                    If AviMonitor.Checked Then
                        VideoFilter = VideoFilter + "MonitorFilter" + vbNewLine
                    End If


                    If ListBox2.Items.Count > 0 Then
                        If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                            VideoFilter = VideoFilter + "TextSub(""" + sub_srt + """)" + vbNewLine
                        End If
                    End If
                    If regiaoOutput.SelectedIndex = 0 Then
                        If NTSCsource Then
                            VideoFilter = VideoFilter + "AssumeFPS(25,true)" + vbNewLine
                        End If
                    Else
                        If AviInfo.frameRate < 29 Then
                            VideoFilter = VideoFilter + "AssumeFPS(23.976,true)" + vbNewLine
                        End If
                    End If

                ElseIf opcoesDVD.TemplateDenoiser = 2 Then

                    ' Template 2 for AVI mirrors MKV template 2: two Blockbuster passes around the
                    ' Deen, aSharp(1,4), UnDot and Tweak steps.
                    VideoFilter = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbNewLine
                    VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbNewLine

                    VideoFilter = VideoFilter + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbNewLine
                    If badResolution Then
                        VideoFilter = VideoFilter + JoinBadResVideos(False) + vbNewLine
                    Else
                        VideoFilter = VideoFilter + "DirectShowSource(""" + Trata_FFMPEG + """)" + vbNewLine
                    End If

                    VideoFilter = VideoFilter + ("WIDESCREEN=" + opcoesDVD.widescreen.ToString() + vbNewLine)
                    VideoFilter = VideoFilter + ("Overscan=0" + vbNewLine)
                    VideoFilter = VideoFilter + ("source_widescreen=" + opcoesDVD.source_widescreen.ToString() + vbNewLine)
                    VideoFilter = VideoFilter + ("Width=" + opcoesDVD.width.ToString + vbNewLine)
                    VideoFilter = VideoFilter + ("Height=" + opcoesDVD.height.ToString + vbNewLine)


                    VideoFilter = VideoFilter + "ConvertToyv12()" + vbNewLine
                    VideoFilter = VideoFilter + "FadeIn(50)" + vbNewLine

                    VideoFilter = VideoFilter + "Blockbuster(method=""noise"",detail_min=1,detail_max=3,variance=0.1,seed=1)" + vbNewLine
                    VideoFilter = VideoFilter + "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" + vbNewLine
                    VideoFilter = VideoFilter + "aSharp(1,4)" + vbNewLine
                    VideoFilter = VideoFilter + "UnDot()" + vbNewLine

                    If opcoesDVD.cores Then
                        VideoFilter = VideoFilter + "Tweak(hue=" + opcoesDVD.i_hue + ",sat=" + opcoesDVD.i_sat + ",bright=" + opcoesDVD.i_brilho + ",cont=" + opcoesDVD.i_cont + ")" + vbNewLine
                    End If
                    VideoFilter = VideoFilter + "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" + vbNewLine

                    If interlaced.Checked Then
                        VideoFilter = VideoFilter + "FieldDeinterlace()" + vbNewLine
                    End If

                    ' The resize rule is the same widescreen test as the other AVI variants.
                    If opcoesDVD.widescreen < 0 Then
                        VideoFilter = VideoFilter + "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbNewLine
                    Else
                        VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" + vbNewLine
                        VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                    End If

                    If AviMonitor.Checked Then
                        VideoFilter = VideoFilter + "MonitorFilter" + vbNewLine
                    End If

                    If ListBox2.Items.Count > 0 Then
                        If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                            VideoFilter = VideoFilter + "TextSub(""" + sub_srt + """)" + vbNewLine
                        End If
                    End If

                    If regiaoOutput.SelectedIndex = 0 Then
                        If NTSCsource Then
                            VideoFilter = VideoFilter + "AssumeFPS(25,true)" + vbNewLine
                        End If
                    Else
                        If AviInfo.frameRate < 29 Then
                            VideoFilter = VideoFilter + "AssumeFPS(23.976,true)" + vbNewLine
                        End If
                    End If

                End If


            Else

                ' AVI without denoising: UnDot and Convolution3d, with Tweak applied first when
                ' opcoesDVD.cores is set. Overscan is fixed at 0.
                VideoFilter = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Convolution3DYV12.dll"")" + vbNewLine

                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbNewLine
                VideoFilter = VideoFilter + "LoadPlugin(""" + startupfolder + "DVDAuthor\avsmon25a.dll"")" + vbNewLine


                VideoFilter = VideoFilter + "Import(""" + startupfolder + "DVDAuthor\resize.avsi"")" + vbNewLine
                If badResolution Then
                    VideoFilter = VideoFilter + JoinBadResVideos(False) + vbNewLine
                Else
                    VideoFilter = VideoFilter + "DirectShowSource(""" + Trata_FFMPEG + """)" + vbNewLine
                End If

                ' Conversion to YV12 comes before UnDot and Convolution3d further down, as in the
                ' first branch.
                VideoFilter = VideoFilter + "converttoyv12()" + vbNewLine

                VideoFilter = VideoFilter + "FadeIn(50)" + vbNewLine


                VideoFilter = VideoFilter + ("WIDESCREEN=" + opcoesDVD.widescreen.ToString() + vbNewLine)
                VideoFilter = VideoFilter + ("Overscan=0" + vbNewLine)
                VideoFilter = VideoFilter + ("source_widescreen=" + opcoesDVD.source_widescreen.ToString() + vbNewLine)
                VideoFilter = VideoFilter + ("Width=" + opcoesDVD.width.ToString + vbNewLine)
                VideoFilter = VideoFilter + ("Height=" + opcoesDVD.height.ToString + vbNewLine)


                If opcoesDVD.cores Then
                    VideoFilter = VideoFilter + "Tweak(hue=" + opcoesDVD.i_hue + ",sat=" + opcoesDVD.i_sat + ",bright=" + opcoesDVD.i_brilho + ",cont=" + opcoesDVD.i_cont + ")" + vbNewLine
                End If
                VideoFilter = VideoFilter + "UnDot()" + vbNewLine
                VideoFilter = VideoFilter + "Convolution3d(0, 10, 17, 10, 13, 2.8, 0)" + vbNewLine

                ' Deinterlacing, when checked, runs after the noise filters and before the resize.
                If interlaced.Checked Then
                    VideoFilter = VideoFilter + "FieldDeinterlace()" + vbNewLine
                End If


                ' vbCrLf and vbNewLine give the same line break on Windows, so the script still
                ' has one statement per line.
                If opcoesDVD.widescreen < 0 Then
                    VideoFilter = VideoFilter + "Lanczos4Resize(720," + opcoesDVD.height.ToString + ")" + vbCrLf
                Else
                    VideoFilter = VideoFilter + "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" + vbNewLine
                    VideoFilter = VideoFilter + "DivXBorders(Height, OVERSCAN)" + vbNewLine
                End If

                If AviMonitor.Checked Then
                    VideoFilter = VideoFilter + "MonitorFilter" + vbNewLine
                End If


                If ListBox2.Items.Count > 0 Then
                    If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                        VideoFilter = VideoFilter + "TextSub(""" + sub_srt + """)" + vbNewLine
                    End If
                End If
                ' The frame-rate rules are the same as in the other AVI variants.
                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then
                        VideoFilter = VideoFilter + "AssumeFPS(25,true)" + vbCrLf
                    End If
                Else
                    If AviInfo.frameRate < 29 Then
                        VideoFilter = VideoFilter + "AssumeFPS(23.976,true)" + vbNewLine
                    End If
                End If

            End If


        End If


        ' Latin-1 stores the accented letters of the Portuguese message as single bytes and writes
        ' no byte-order mark. Characters outside Latin-1, including any in paths, are written as
        ' '?'. Each run overwrites the file. If writing fails, a message box appears and the
        ' encoder below is not started.
        Try

            strwrt = New StreamWriter(WorkingPath + "script.avs", False, Encoding.GetEncoding("iso-8859-1"))
            strwrt.Write(VideoFilter)
            strwrt.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' FLV sources get ffmpeg's -sameq flag in addition to the DVD target preset. All other
        ' sources rely on the preset alone. #AVS#, #DESTINO#, #RATIO# and #OUTPUT# are
        ' placeholders that the replacements below fill in.
        Dim Args_trata_ffmpeg As String = ""
        If otherThanAVI And VideoGen.tipo = "FLV" Then
            Args_trata_ffmpeg = " -i #AVS# -target #DESTINO# -sameq -aspect #RATIO# #OUTPUT#"
        Else
            Args_trata_ffmpeg = " -i #AVS# -target #DESTINO# -aspect #RATIO# #OUTPUT#"
        End If

        ' Both paths are wrapped in quotes, so spaces in WorkingPath survive the command line.
        ' WorkingPath is joined directly to the file names, so it must end with a separator.
        Args_trata_ffmpeg = Replace(Args_trata_ffmpeg, "#AVS#", """" + WorkingPath + "script.avs" + """")
        Args_trata_ffmpeg = Replace(Args_trata_ffmpeg, "#OUTPUT#", """" + WorkingPath + "multiplex.mpg" + """")


        ' Index 0 gives the pal-dvd target and index 1 gives ntsc-dvd, which matches the 576 and
        ' 480 line sizes used in the script. Any other index leaves the #DESTINO# text in the
        ' arguments.
        Select Case regiaoOutput.SelectedIndex
            Case 0
                Args_trata_ffmpeg = Replace(Args_trata_ffmpeg, "#DESTINO#", "pal-dvd")
            Case 1
                Args_trata_ffmpeg = Replace(Args_trata_ffmpeg, "#DESTINO#", "ntsc-dvd")
        End Select

        ' The ratio uses the same widescreen value as the script. 0 gives 4:3, 1 gives 16:9, and
        ' any other value, such as the negative one that selects the plain stretch resize, defers
        ' to source_widescreen. For example, widescreen −1 with source_widescreen 1 gives 16:9,
        ' and with source_widescreen 0 gives 4:3.
        Select Case opcoesDVD.widescreen
            Case 0
                Args_trata_ffmpeg = Replace(Args_trata_ffmpeg, "#RATIO#", "4:3")
            Case 1
                Args_trata_ffmpeg = Replace(Args_trata_ffmpeg, "#RATIO#", "16:9")
            Case Else
                If opcoesDVD.source_widescreen = 0 Then
                    Args_trata_ffmpeg = Replace(Args_trata_ffmpeg, "#RATIO#", "4:3")
                Else

                    Args_trata_ffmpeg = Replace(Args_trata_ffmpeg, "#RATIO#", "16:9")
                End If
        End Select

        ' The encoder comes from the dvdauthor folder under startupfolder, the same folder that
        ' holds the AviSynth plugins.
        processo.programa = startupfolder + "dvdauthor\ffmpeg.exe"

        processo.args = Args_trata_ffmpeg
        ' The hide flag on processo is cleared and False is passed to startProcess along with the
        ' filled-in program and arguments.
        processo.hide = False
        startProcess(processo, False)

    End Sub

#End Region

End Class
