' Builds the two input files for one encoding run from the form's current state: an ECL template
' and an AviSynth script. The ECL text starts as the CCL text box contents, and each #...#
' placeholder is replaced with a value derived from form fields, checkboxes and source info; a
' placeholder absent from the template is left unchanged by Replace. The script is built as a
' string from one of four filter chains, chosen by the denoiser settings. Region and source frame
' rate then decide the rate-conversion lines. Both files are written to WorkingPath as ISO-8859-1,
' the script first, and the ECL's #PATH# points at that script.
Imports System
Imports Microsoft.Win32
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports ExportBitmap
Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Private Sub prepareECL_SP2__OLD_DEPRECATED()
        ' Splits the first ListBox1 entry on backslashes so the last element is the bare file
        ' name; ListBox1 must hold at least one item or the indexing throws.
        Dim a() As String = Split(ListBox1.Items(0), "\")
        Dim actualPass As String = ""
        Dim mpv_exec As String = "2"

        Dim video_number As String

        Dim AVAdif As String = ""

        Dim ecl_content As String
        Dim avs_script As String = ""


        Dim fixed_name As String
        Dim CLSID_1_real As String
        Dim CLSID_2_real As String
        Dim i32_size As Long

        Dim GCS1 As Long
        Dim GCS2 As String = ""

        Dim i As Integer
        Dim fps As Integer
        Dim framerate_ratio As String = ""
        Dim framerate As String = ""
        Dim accurateduration As String


        ' All later placeholder replacements work on this copy of the CCL text box, so the text
        ' box itself is never modified.
        ecl_content = CCL.Text


        ' Uses totalFrames when frameCount is still zero, otherwise frameCount; the result feeds
        ' the output size computed further down.
        If frameCount = 0 Then
            video_number = totalFrames
        Else
            video_number = frameCount
        End If



        ' maxbitrate and minbitrate are form-level values rewritten in place, so after this call
        ' they hold the scaled maximum and the fixed 500 minimum; for example, a stored 8000
        ' becomes 8000 * 22500 / 9000 = 20000.
        maxbitrate = CInt(maxbitrate) * 22500 / 9000
        minbitrate = 500

        ' Joined jobs take their bitrate from txtBitrateJobs only when the job list is non-empty,
        ' the join box is checked and the text is non-empty; a text of 4000 gives 10000. Either
        ' text box must hold an integer or CInt throws.
        If jobsList.Items.Count > 0 And (JuntarJobs.Checked = True) And txtBitrateJobs.Text <> "" Then
            bitrate = (CInt(txtBitrateJobs.Text) * 22500) / 9000
        Else
            bitrate = (CInt(txtBitrate.Text) * 22500) / 9000
        End If

        ' Drops the last four characters of the file name and turns the remaining dots into
        ' underscores, e.g. "my.movie.avi" becomes "my_movie"; this name is reused for the .avi,
        ' .vaf and .i32 entries.
        Dim str As String = Replace(Mid(a(UBound(a)), 1, Len(a(UBound(a))) - 4), ".", "_")


        ' The pass checkboxes are tested in order, so when several are checked the last one wins;
        ' with none checked the pass stays empty and the exec mode stays "2".
        If pass1.Checked = True Then actualPass = "0" : mpv_exec = "0"
        If pass2.Checked = True Then actualPass = "1" : mpv_exec = "2"
        If pass3.Checked = True Then actualPass = "2" : mpv_exec = "2"
        If pass4.Checked = True Then actualPass = "3" : mpv_exec = "2"


        '       replacing ecl_settings

        ecl_content = Replace(ecl_content, "#ECL_HEADER#", pathDefs.headerCCE2)
        ' The main file entry is the bare derived name with ".avi", not a full path.
        ecl_content = Replace(ecl_content, "#MAIN FILE#", str & ".avi")


        ' WorkingPath is joined without a separator, so it must already end in a backslash for
        ' these output paths to land inside it.
        ecl_content = Replace(ecl_content, "#MPV_OUTPUT#", WorkingPath & "video.mpv")
        ecl_content = Replace(ecl_content, "#VAF_OUTPUT#", WorkingPath & str & ".vaf")
        ecl_content = Replace(ecl_content, "#I32_OUTPUT#", WorkingPath & str & ".i32")
        ecl_content = Replace(ecl_content, "#MPA_OUTPUT#", WorkingPath & "audio.mpa")

        ' Exec mode is "0" only for the first pass and "2" for every later pass, while the pass
        ' placeholder gets the zero-based pass number.
        ecl_content = Replace(ecl_content, "#EXEC_MODE#", mpv_exec)
        ecl_content = Replace(ecl_content, "#ENCODING PASS#", actualPass)

        '       repleacing CC3 settings

        If ajustarMatriz.Checked = True Then
            ' The matrix adjust flag is written as "1" or "0" from the ajustarMatriz checkbox.
            ecl_content = Replace(ecl_content, "#AJUSTAR#", "1")
        Else
            ecl_content = Replace(ecl_content, "#AJUSTAR#", "0")
        End If

        If ajustarMatriz.Checked = True Then
            ecl_content = Replace(ecl_content, "#AJUSTAR#", "1")
        Else
            ecl_content = Replace(ecl_content, "#AJUSTAR#", "0")
        End If

        '--------------------------------------------
        ' setting bitrates
        If jobsList.Items.Count > 0 And (JuntarJobs.Checked = True) And txtBitrateJobs.Text <> "" Then
            ' The 2.5x scaled bitrate is written, with or without joined jobs.
            ecl_content = Replace(ecl_content, "#BITRATE#", bitrate)
        Else
            ecl_content = Replace(ecl_content, "#BITRATE#", bitrate)
        End If


        ' The minimum is always the fixed 500, and the maximum is the value scaled above.
        ecl_content = Replace(ecl_content, "#MIN#", minbitrate)

        ecl_content = Replace(ecl_content, "#MAX#", maxbitrate)


        ' Only the first pass takes a computed Q factor, from getJobsQFactor for joined jobs or
        ' from the recommended text box otherwise. Later passes get the fixed "15" for joined jobs
        ' or "40" for a single file.
        If jobsList.Items.Count > 0 And (JuntarJobs.Checked = True) And txtBitrateJobs.Text <> "" Then
            If pass1.Checked = True Then
                ecl_content = Replace(ecl_content, "#QFACTOR#", getJobsQFactor())
            Else
                ecl_content = Replace(ecl_content, "#QFACTOR#", "15")
            End If

        Else
            If pass1.Checked = True Then
                ' The recommended Q factor text is inserted as typed, without any check.
                ecl_content = Replace(ecl_content, "#QFACTOR#", qfactor_recomendado.Text)
            Else
                ecl_content = Replace(ecl_content, "#QFACTOR#", "40")
            End If
        End If

        ' setting framerate  

        If AviInfo.frameRate > 29 Then 'NTSC


            ' A source above 29 fps is handled here. Region index 0 gives 25 fps output. Otherwise
            ' the source AC3 flag decides: false gives 25/1 with FPS code "4", true gives
            ' 2997/125, which is 23.976 fps.
            If regiaoOutput.SelectedIndex = 0 Then ' PAL25 output
                ecl_content = Replace(ecl_content, "#FPS#", "3")
                ecl_content = Replace(ecl_content, "#REGIAO#", "3")
                ' The segment duration is rounded to whole seconds before multiplying, so 90.4 s
                ' gives 90 s, 2250 frames and "2250/25".
                Dim frame_duration As TimeSpan = New TimeSpan(0, 0, CInt(Math.Round(DuracaoSegmento(ListBox1.Items(0)), 0)))
                Dim total_frames As Double = frame_duration.TotalSeconds * 25
                accurateduration = total_frames.ToString & "/" & "25"
                framerate = "25/1"

            ElseIf sourceAC3 = False Then

                ecl_content = Replace(ecl_content, "#FPS#", "4")
                ecl_content = Replace(ecl_content, "#REGIAO#", "3")
                Dim frame_duration As TimeSpan = New TimeSpan(0, 0, CInt(Math.Round(DuracaoSegmento(ListBox1.Items(0)), 0)))
                Dim total_frames As Double = frame_duration.TotalSeconds * 25
                accurateduration = total_frames.ToString & "/" & "25"
                framerate = "25/1"

            Else
                ecl_content = Replace(ecl_content, "#FPS#", "4")
                ecl_content = Replace(ecl_content, "#REGIAO#", "3")
                Dim frame_duration As TimeSpan = New TimeSpan(0, 0, CInt(Math.Round(DuracaoSegmento(ListBox1.Items(0)), 0)))
                ' With the 2997 time base the same 90 s gives 269730 and "269730/2997", paired
                ' with the 2997/125 frame rate.
                Dim total_frames As Double = frame_duration.TotalSeconds * 2997
                accurateduration = total_frames.ToString & "/" & "2997"
                framerate = "2997/125"
            End If

        Else


            ' A source at or below 29 fps gets 25 fps output for region 0, and every other region
            ' index gets 2997/125 with FPS code "1" and region code "4".
            If regiaoOutput.SelectedIndex = 0 Then
                ecl_content = Replace(ecl_content, "#FPS#", "3")
                ecl_content = Replace(ecl_content, "#REGIAO#", "3")
                Dim frame_duration As TimeSpan = New TimeSpan(0, 0, CInt(Math.Round(DuracaoSegmento(ListBox1.Items(0)), 0)))
                Dim total_frames As Double = frame_duration.TotalSeconds * 25
                accurateduration = total_frames.ToString & "/" & "25"
                framerate = "25/1"
            Else
                ecl_content = Replace(ecl_content, "#FPS#", "1")
                ecl_content = Replace(ecl_content, "#REGIAO#", "4")
                Dim frame_duration As TimeSpan = New TimeSpan(0, 0, CInt(Math.Round(DuracaoSegmento(ListBox1.Items(0)), 0)))
                Dim total_frames As Double = frame_duration.TotalSeconds * 2997
                accurateduration = total_frames.ToString & "/" & "2997"
                framerate = "2997/125"
            End If
        End If

        ecl_content = Replace(ecl_content, "#VIDDURATION#", accurateduration)
        ' The frame rate and its ratio are replaced as one combined
        ' "#FRAMERATE#/#FRAMERATE_RATIO#" string, so the template must contain exactly that
        ' sequence.
        ecl_content = Replace(ecl_content, "#FRAMERATE#/#FRAMERATE_RATIO#", framerate)

        ' setting total frames

        If AviInfo.frameRate > 29 Then
            ' Output size is the frame count times GCS1 / fps. For the 36163200 / 7534 pair that
            ' ratio is exactly 4800, so 1000 frames give 4,800,000. The "/" yields a Double that
            ' is then stored in a Long.
            GCS1 = 36163200
            fps = 7534
            i32_size = GCS1 * CInt(video_number) / fps
        Else
            If regiaoOutput.SelectedIndex = 0 Then
                GCS1 = 36163200
                fps = 7534
                i32_size = GCS1 * CInt(video_number) / fps
            Else

                ' Only a source at or below 29 fps with a region other than index 0 uses this
                ' pair; 1000 frames give about 5,004,996.
                GCS1 = 36005941
                fps = 7194  'NTSC
                i32_size = GCS1 * CInt(video_number) / fps

            End If
        End If

        ' The value is already whole after the Long conversion, and Replace receives it converted
        ' to a string.
        ecl_content = Replace(ecl_content, "#TAMANHO_OUTPUT#", System.Math.Round(i32_size, 0))


        '       ----------------- Setting outputs - video and audio coding ----------------'

        CLSID_1_real = getCLSID_1()
        ' Both CLSIDs come from helper functions and are inserted verbatim.
        CLSID_2_real = getCLSID_2()

        ecl_content = Replace(ecl_content, "#CLSID1#", CLSID_1_real)
        ecl_content = Replace(ecl_content, "#CLSID2#", CLSID_2_real)
        ' #PATH# names script.avs, which this method writes below, so the ECL only becomes usable
        ' once that write succeeds.
        ecl_content = Replace(ecl_content, "#PATH#", WorkingPath & "script.avs")


        ' setting aspect ratio

        Select Case opcoesDVD.widescreen

            Case 0
                GCS2 = "2" '4:3 

            Case 1
                GCS2 = "3" '16:9 

            Case Else

                ' Any widescreen value other than 0 or 1, including the negative one that selects
                ' the plain resize below, follows the source's aspect flag instead.
                If opcoesDVD.source_widescreen = 0 Then
                    GCS2 = "2"
                Else
                    GCS2 = "3"
                End If
        End Select

        ecl_content = Replace(ecl_content, "#RADIO#", GCS2)

        ' Region index 0 gives 576 lines, and every other index gives 480.
        If regiaoOutput.SelectedIndex = 0 Then
            ' setting output height
            ecl_content = Replace(ecl_content, "#ALTURA#", "576")
        Else
            ecl_content = Replace(ecl_content, "#ALTURA#", "480")
        End If

        '---------- Setting SRT subtitles

        fixed_name = GetDosPath(WorkingPath & "legendas.srt")


        ' The DirectShowSource lines use this absolute form of the first source path, while
        ' AVISource gets the path exactly as stored in AviFiles.
        Dim new_path As String = AviFiles(0, 0)
        new_path = System.IO.Path.GetFullPath(new_path)

        ' With the denoiser on, TemplateDenoiser picks one of three chains (0, 1, anything else).
        ' With it off, the final Else builds a chain with no denoising filters.
        If opcoesDVD.denoiser Then

            If opcoesDVD.TemplateDenoiser = 0 Then
                ' Plugins and resize.avsi are loaded from startupfolder joined directly to
                ' "DVDAuthor\", so startupfolder must end in a separator. Every chain loads the
                ' same seven plugins whether or not it calls them.
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf

                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf

                avs_script &= "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

                ' For badResolution the source lines come from JoinBadResVideos instead of a
                ' single source filter.
                If badResolution = True Then
                    avs_script &= JoinBadResVideos(False) & vbCrLf
                Else

                    If metodoEncoding.SelectedIndex = 1 Then 'use DirectShow
                        avs_script &= "DirectShowSource(""" & new_path & """,audio=false)" & vbCrLf
                    Else
                        ' Uses AviSynth's try/catch to open the file with AVISource first and fall
                        ' back to DirectShowSource if that fails; audio is disabled in both.
                        avs_script &= "Try { AVISource(""" + AviFiles(0, 0) + """,audio=false) } " & vbCrLf
                        avs_script &= "Catch(Err_Msg) { " & vbCrLf
                        avs_script &= "DirectShowSource(""" & new_path & """,audio=false) }" & vbCrLf
                    End If
                End If


                ' These script variables are read by DivXResize and DivXBorders from resize.avsi.
                ' AviSynth names are case-insensitive, so the later OVERSCAN reads this Overscan.
                avs_script &= "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                ' Template 0 is the only chain that takes overscan from the combo box. This
                ' indexing needs an item to be selected, since index -1 throws.
                avs_script &= "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbCrLf
                avs_script &= "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                avs_script &= "Width=" & opcoesDVD.width.ToString & vbCrLf
                If regiaoOutput.SelectedIndex = 0 Then
                    avs_script &= "Height=576" & vbCrLf
                Else
                    avs_script &= "Height=480" & vbCrLf
                End If

                avs_script &= "ConvertToyv12()" & vbCrLf
                ' Template 0's only cleanup filter is aSharp, applied after conversion to YV12.
                avs_script &= "aSharp(2,2,-1,false)" & vbCrLf

                ' Color correction is added only when opcoesDVD.cores is set, with the hue,
                ' saturation, brightness and contrast values concatenated into the call as they
                ' stand.
                If opcoesDVD.cores Then
                    avs_script &= "Tweak(hue=" & opcoesDVD.i_hue & _
                                ",sat=" & opcoesDVD.i_sat & _
                                ",bright=" & opcoesDVD.i_brilho & _
                                ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If

                avs_script &= "FadeIn(50)" & vbCrLf

                ' Deinterlacing, when checked, runs before the resize so the resize works on full
                ' frames.
                If interlaced.Checked = True Then
                    avs_script &= "FieldDeinterlace()" & vbCrLf
                End If

                ' A negative widescreen value skips DivXResize and DivXBorders and resizes
                ' straight to 720 by opcoesDVD.height, without borders.
                If opcoesDVD.widescreen < 0 Then

                    avs_script &= "Lanczos4Resize(" + "720" + "," & opcoesDVD.height.ToString & ")" & vbCrLf

                Else

                    avs_script &= "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                    avs_script &= "DivXBorders(Height, OVERSCAN)" & vbCrLf

                End If


                ' Subtitles are burned in only when ListBox2 has entries, colarLegendas is set and
                ' legendas.srt exists, using the short DOS path from GetDosPath.
                If ListBox2.Items.Count > 0 Then
                    If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then
                        avs_script &= "TextSub(""" & fixed_name & """)" & vbCrLf
                    End If
                End If

                ' StereoUpmix

                If AviInfo.frameRate = 25 And StereoUpmix.Checked = True And regiaoOutput.SelectedIndex = 1 Then
                ElseIf regiaoOutput.SelectedIndex = 0 Then
                    ' The empty first branch above leaves the rate untouched for a 25 fps source
                    ' with StereoUpmix checked and region index 1. Otherwise region 0 forces 25
                    ' fps only for an NTSC source.
                    If NTSCsource Then
                        avs_script &= "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else

                    ' For other regions, a source below 29 fps is retimed to 23.976. A faster
                    ' source is retimed to 25 unless sourceAC3 is set, in which case no AssumeFPS
                    ' line is written.
                    If AviInfo.frameRate < 29 Then
                        avs_script &= "AssumeFPS(23.976,true)" & vbCrLf
                    ElseIf sourceAC3 = False Then
                        avs_script &= "AssumeFPS(25,true)" & vbCrLf
                    End If
                End If


                ' MonitorFilter comes from the avsmon plugin loaded above and is added only when
                ' AviMonitor is checked.
                If AviMonitor.Checked = True Then
                    avs_script &= "MonitorFilter" & vbCrLf
                End If

            ElseIf opcoesDVD.TemplateDenoiser = 1 Then

                ' Template 1 converts to YV12 before setting the variables, fixes Overscan at 0,
                ' and runs Deen, UnDot, aSharp and one Blockbuster noise pass before the color,
                ' fade and resize steps shared with template 0.
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf

                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf

                avs_script &= "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

                If badResolution = True Then
                    avs_script &= JoinBadResVideos(False) & vbCrLf
                Else

                    If metodoEncoding.SelectedIndex = 1 Then 'use DirectShow
                        avs_script &= "DirectShowSource(""" & new_path & """,audio=false)" & vbCrLf
                    Else
                        avs_script &= "Try { AVISource(""" + AviFiles(0, 0) + """,audio=false) } " & vbCrLf
                        avs_script &= "Catch(Err_Msg) { " & vbCrLf
                        avs_script &= "DirectShowSource(""" & new_path & """,audio=false) }" & vbCrLf
                    End If
                End If

                avs_script &= "ConvertToyv12()" & vbCrLf
                avs_script &= "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                avs_script &= "Overscan=0" & vbCrLf
                avs_script &= "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                avs_script &= "Width=" & opcoesDVD.width.ToString & vbCrLf

                If regiaoOutput.SelectedIndex = 0 Then
                    avs_script &= "Height=576" & vbCrLf
                Else
                    avs_script &= "Height=480" & vbCrLf
                End If

                avs_script &= "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                avs_script &= "UnDot()" & vbCrLf
                avs_script &= "aSharp(2,2,-1,false)" & vbCrLf

                avs_script &= "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf
                If opcoesDVD.cores Then
                    avs_script &= "Tweak(hue=" & opcoesDVD.i_hue & _
                                ",sat=" & opcoesDVD.i_sat & _
                                ",bright=" & opcoesDVD.i_brilho & _
                                ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If

                avs_script &= "FadeIn(50)" & vbCrLf

                If interlaced.Checked = True Then
                    avs_script &= "FieldDeinterlace()" & vbCrLf
                End If

                If opcoesDVD.widescreen < 0 Then

                    avs_script &= "Lanczos4Resize(" + "720" + "," & opcoesDVD.height.ToString & ")" & vbCrLf

                Else

                    avs_script &= "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                    avs_script &= "DivXBorders(Height, OVERSCAN)" & vbCrLf

                End If

                If ListBox2.Items.Count > 0 Then
                    If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then
                        avs_script &= "TextSub(""" & fixed_name & """)" & vbCrLf
                    End If
                End If


                If AviInfo.frameRate = 25 And StereoUpmix.Checked = True And regiaoOutput.SelectedIndex = 1 Then
                ElseIf regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then
                        avs_script &= "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else

                    If AviInfo.frameRate < 29 Then
                        avs_script &= "AssumeFPS(23.976,true)" & vbCrLf
                    ElseIf sourceAC3 = False Then
                        avs_script &= "AssumeFPS(25,true)" & vbCrLf
                    End If
                End If


                If AviMonitor.Checked = True Then
                    avs_script &= "MonitorFilter" & vbCrLf
                End If

            Else
                ' Any other template value runs Blockbuster (seed 1) and Deen before the YV12
                ' conversion, then aSharp(1,4) and UnDot, and a second Blockbuster pass (seed 2)
                ' after color correction; Overscan is fixed at 0.
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf

                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf

                avs_script &= "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

                If badResolution = True Then
                    avs_script &= JoinBadResVideos(False) & vbCrLf
                Else

                    If metodoEncoding.SelectedIndex = 1 Then 'use DirectShow
                        avs_script &= "DirectShowSource(""" & new_path & """,audio=false)" & vbCrLf
                    Else
                        avs_script &= "Try { AVISource(""" + AviFiles(0, 0) + """,audio=false) } " & vbCrLf
                        avs_script &= "Catch(Err_Msg) { " & vbCrLf
                        avs_script &= "DirectShowSource(""" & new_path & """,audio=false) }" & vbCrLf
                    End If
                End If

                avs_script &= "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                avs_script &= "Overscan=0" & vbCrLf
                avs_script &= "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                avs_script &= "Width=" & opcoesDVD.width.ToString & vbCrLf

                If regiaoOutput.SelectedIndex = 0 Then
                    avs_script &= "Height=576" & vbCrLf
                Else
                    avs_script &= "Height=480" & vbCrLf
                End If

                avs_script &= "Blockbuster(method=""noise"",detail_min=1,detail_max=3,variance=0.1,seed=1)" & vbCrLf
                avs_script &= "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                avs_script &= "ConvertToyv12()" & vbCrLf
                avs_script &= "aSharp(1,4)" & vbCrLf
                avs_script &= "UnDot()" & vbCrLf

                If opcoesDVD.cores Then
                    avs_script &= "Tweak(hue=" & opcoesDVD.i_hue & _
                                ",sat=" & opcoesDVD.i_sat & _
                                ",bright=" & opcoesDVD.i_brilho & _
                                ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If

                avs_script &= "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf
                avs_script &= "FadeIn(50)" & vbCrLf

                If interlaced.Checked = True Then
                    avs_script &= "FieldDeinterlace()" & vbCrLf
                End If

                If opcoesDVD.widescreen < 0 Then

                    avs_script &= "Lanczos4Resize(" + "720" + "," & opcoesDVD.height.ToString & ")" & vbCrLf

                Else

                    avs_script &= "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                    avs_script &= "DivXBorders(Height, OVERSCAN)" & vbCrLf

                End If

                If ListBox2.Items.Count > 0 Then
                    If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then
                        avs_script &= "TextSub(""" & fixed_name & """)" & vbCrLf
                    End If
                End If


                If AviInfo.frameRate = 25 And StereoUpmix.Checked = True And regiaoOutput.SelectedIndex = 1 Then
                ElseIf regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then
                        avs_script &= "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else

                    If AviInfo.frameRate < 29 Then
                        avs_script &= "AssumeFPS(23.976,true)" & vbCrLf
                    ElseIf sourceAC3 = False Then
                        avs_script &= "AssumeFPS(25,true)" & vbCrLf
                    End If
                End If


                If AviMonitor.Checked = True Then
                    avs_script &= "MonitorFilter" & vbCrLf
                End If

            End If

        Else

            ' With the denoiser off, the chain keeps only the source, YV12 conversion, optional
            ' color correction, deinterlacing, resize, subtitles and rate handling, with Overscan
            ' fixed at 0.
            avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
            avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf

            avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
            avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
            avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
            avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
            avs_script &= "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf


            avs_script &= "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

            If badResolution = True Then
                avs_script &= JoinBadResVideos(False) & vbCrLf
            Else

                If metodoEncoding.SelectedIndex = 1 Then 'use DirectShow
                    avs_script &= "DirectShowSource(""" & new_path & """,audio=false)" & vbCrLf
                Else
                    avs_script &= "Try { AVISource(""" + AviFiles(0, 0) + """,audio=false) } " & vbCrLf
                    avs_script &= "Catch(Err_Msg) { " & vbCrLf
                    avs_script &= "DirectShowSource(""" & new_path & """,audio=false) }" & vbCrLf
                End If
            End If


            avs_script &= "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
            avs_script &= "Overscan=0" & vbCrLf
            avs_script &= "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
            avs_script &= "Width=" & opcoesDVD.width.ToString & vbCrLf
            If regiaoOutput.SelectedIndex = 0 Then
                avs_script &= "Height=576" & vbCrLf
            Else
                avs_script &= "Height=480" & vbCrLf
            End If

            avs_script &= "ConvertToyv12()" & vbCrLf

            If opcoesDVD.cores Then
                avs_script &= "Tweak(hue=" & opcoesDVD.i_hue & _
                            ",sat=" & opcoesDVD.i_sat & _
                            ",bright=" & opcoesDVD.i_brilho & _
                            ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
            End If

            ' The leading "#" makes this an AviSynth comment, so this chain has no fade-in.
            avs_script &= "#FadeIn(50)" & vbCrLf

            If interlaced.Checked = True Then
                avs_script &= "FieldDeinterlace()" & vbCrLf
            End If

            If opcoesDVD.widescreen < 0 Then

                avs_script &= "Lanczos4Resize(" + "720" + "," & opcoesDVD.height.ToString & ")" & vbCrLf

            Else

                avs_script &= "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                avs_script &= "DivXBorders(Height, OVERSCAN)" & vbCrLf

            End If

            If ListBox2.Items.Count > 0 Then
                If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then
                    avs_script &= "TextSub(""" & fixed_name & """)" & vbCrLf
                End If
            End If

            ' StereoUpmix

            If AviInfo.frameRate = 25 And StereoUpmix.Checked = True And regiaoOutput.SelectedIndex = 1 Then
            ElseIf regiaoOutput.SelectedIndex = 0 Then
                If NTSCsource Then
                    avs_script &= "AssumeFPS(25,true)" & vbCrLf
                End If
            Else

                If AviInfo.frameRate < 29 Then
                    avs_script &= "AssumeFPS(23.976,true)" & vbCrLf
                ElseIf sourceAC3 = False Then
                    avs_script &= "AssumeFPS(25,true)" & vbCrLf
                End If
            End If


            If AviMonitor.Checked = True Then
                avs_script &= "MonitorFilter" & vbCrLf
            End If

        End If

        ' create avs & ecl files

        Try
            ' ISO-8859-1 cannot hold every character, so paths outside Latin-1 are written with
            ' replacement characters. A failure is shown to the user, and no template is
            ' written.
            Dim objWriter As New System.IO.StreamWriter(WorkingPath & "script.avs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            ' Writing overwrites any earlier script.avs, because the append flag is False.
            objWriter.Write(avs_script)
            objWriter.Close()

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Try
            Dim objWriter As New System.IO.StreamWriter(WorkingPath & "template.ecl", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            ' Trim strips leading and trailing whitespace from the filled template before it is
            ' saved as template.ecl.
            objWriter.Write(Trim(ecl_content))
            objWriter.Close()

        Catch ex As System.Exception
            ' A failure here leaves script.avs already written but no ECL file, and the method
            ' ends after showing the message.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub
End Class
