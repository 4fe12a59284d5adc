' Builds the two files that drive one encode of the first listed video: an AviSynth script
' (script.avs) and an encoder control file (template.ecl), both in WorkingPath. The control file
' starts as the text of CCL, and its #NAME# placeholders are filled in turn with bitrates, pass
' settings, frame-rate and duration strings, an estimated output size, the results of getCLSID_1
' and getCLSID_2, and the script path. The script is built up in a string from plugin loads, a
' source line, optional filters and a guarded resize, and can be passed to EditarScriptAVS before
' it is saved. The script is written first and the control file second; the control file's #PATH#
' names that script. The method also changes shared state: it sets maxbitrate, minbitrate,
' bitrate, qchar and opcoesDVD.width and height.
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Management
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every path built here is WorkingPath or startupfolder joined directly to a file name, so
    ''' both must already end with a path separator. Most values come from controls and shared
    ''' fields, so any of them that is unset or non-numeric can make a CInt or an index lookup throw
    ''' before either file is written.
    ''' </summary>
    Private Sub prepareECL_SP2_MKV()
        ' Only the first entry of ListBox1 names the output files and gives the duration.
        ' Splitting on backslash with a limit of -1 keeps every part, so the last element is the
        ' bare file name.
        Dim NumPartes() As String = Split(ListBox1.Items(0), "\", -1)
        Dim streamW As StreamWriter
        Dim fstring As String
        Dim pass As String = ""
        Dim pass_mode As String = "2"
        Dim style As String = ""
        Dim style_ratio As String = ""
        Dim DAR As Double
        Dim dtotalsec As Long
        Dim medialength As TimeSpan
        Dim FrameRateRatio As String = ""
        Dim VideoDuration As String = ""
        Dim template As String = CCL.Text
        Dim doubledtotal As Integer
        Dim videoFrames As Double
        Dim tamanho As Long
        Dim clsid1 As String
        Dim clsid2 As String
        Dim numFrames As String

        ' A frameCount of zero means no count is available, so totalFrames is used instead. The
        ' value is kept as a string and converted with CInt later, when the output size is
        ' estimated.
        If frameCount = 0 Then
            numFrames = totalFrames
        Else
            numFrames = frameCount
        End If

        ' Scales the shared maxbitrate in place by 22500/9000, which is a factor of 2.5; for
        ' example, 3600 becomes 9000. Nothing here resets it, so a second call applies the factor
        ' to the value that is already scaled.
        maxbitrate = (CInt(maxbitrate) * 22500) / 9000
        minbitrate = (500)

        ' And does not short-circuit, but CInt(txtBitrateJobs.Text) only runs inside the job
        ' branch, and that branch is reached only when the box is not empty. Either way the same
        ' 2.5 factor applies; for example, 4000 becomes 10000.
        If jobsList.Items.Count > 0 And JuntarJobs.Checked = True And Not txtBitrateJobs.Text = "" Then
            bitrate = (CInt(txtBitrateJobs.Text) * 22500) / 9000
        Else
            bitrate = (CInt(txtBitrate.Text) * 22500) / 9000
        End If

        ' Takes the last path part, drops its last four characters and turns every remaining dot
        ' into an underscore. For example, C:\v\my.film.avi gives my.film and then my_film. The
        ' step assumes a three-letter extension.
        fstring = Replace(Mid(NumPartes(UBound(NumPartes, 1)), 1, Len(NumPartes(UBound(NumPartes, 1))) - 4), ".", "_", 1)

        ' The four checks run in order, so if more than one box were checked the last one wins. If
        ' none is checked, pass stays empty and the execution mode stays "2". Pass 1 alone uses
        ' mode "0"; passes 2 to 4 use mode "2" with pass numbers "1" to "3".
        If pass1.Checked Then
            pass = "0"
            pass_mode = "0"
        End If

        If pass2.Checked Then
            pass = "1"
            pass_mode = "2"
        End If

        If pass3.Checked Then
            pass = "2"
            pass_mode = "2"
        End If

        If pass4.Checked Then
            pass = "3"
            pass_mode = "2"
        End If

        ' Replace swaps every occurrence of a placeholder, so a token repeated in the template
        ' text is filled everywhere it appears. The .avi, .vaf and .i32 names follow fstring,
        ' while video.mpv and audio.mpa are fixed names.
        template = Replace(template, "#ECL_HEADER#", pathDefs.headerCCE2)
        template = Replace(template, "#MAIN FILE#", fstring & ".avi")
        template = Replace(template, "#MPV_OUTPUT#", WorkingPath & "video.mpv")
        template = Replace(template, "#VAF_OUTPUT#", WorkingPath & fstring & ".vaf")
        template = Replace(template, "#I32_OUTPUT#", WorkingPath & fstring & ".i32")
        template = Replace(template, "#MPA_OUTPUT#", WorkingPath & "audio.mpa")
        template = Replace(template, "#EXEC_MODE#", pass_mode)
        template = Replace(template, "#ENCODING PASS#", pass)
        ' Reads the selected item into the shared qchar. The call throws if QuantCHAR has no
        ' selection.
        qchar = QuantCHAR.SelectedItem.ToString
        template = Replace(template, "#QCHAR#", qchar)

        ' Writes 1 or 0 for the matrix option into the template.
        If ajustarMatriz.Checked Then
            template = Replace(template, "#AJUSTAR#", "1")
        Else
            template = Replace(template, "#AJUSTAR#", "0")
        End If

        If ajustarMatriz.Checked Then
            template = Replace(template, "#AJUSTAR#", "1")
        Else
            template = Replace(template, "#AJUSTAR#", "0")
        End If

        ' This is the same three-part test as the bitrate step. When it holds, the scaled job
        ' bitrate computed there is written.
        If jobsList.Items.Count > 0 And JuntarJobs.Checked = True And Not txtBitrateJobs.Text = "" Then
            template = Replace(template, "#BITRATE#", bitrate)
        Else
            template = Replace(template, "#BITRATE#", bitrate)
        End If

        ' minbitrate is fixed at 500 here, and #MAX# gets the value of maxbitrate after the 2.5
        ' scaling above.
        template = Replace(template, "#MIN#", minbitrate)
        template = Replace(template, "#MAX#", maxbitrate)
        ' There are four outcomes for the quality factor. In job mode, pass 1 uses
        ' getJobsQFactor() and any other pass uses 15. Outside job mode, pass 1 uses the
        ' recommended value in qfactor_recomendado and any other pass uses 40.
        If jobsList.Items.Count > 0 And JuntarJobs.Checked = True And Not txtBitrateJobs.Text = "" Then
            If pass1.Checked = True Then
                template = Replace(template, "#QFACTOR#", getJobsQFactor())
            Else
                template = Replace(template, "#QFACTOR#", "15")
            End If
        Else
            If pass1.Checked = True Then
                template = Replace(template, "#QFACTOR#", qfactor_recomendado.Text)
            Else
                template = Replace(template, "#QFACTOR#", "40")
            End If
        End If
        ' #PULL# is always 0 in this template.
        template = Replace(template, "#PULL#", "0")


        ' DURAÇÃO,FRAMERATE,FRAMERATE_RATIO e Aspect Ratio 

        If AviInfo.frameRate > 29 Then
            ' A source above 29 fps is tested first and takes this branch whatever region is
            ' chosen; the region tests come after it. If no branch matches, for example when no
            ' region is selected, VideoDuration and FrameRateRatio stay empty and the #FPS# and
            ' #REGIAO# placeholders are left unfilled.
            template = Replace(template, "#FPS#", "4")
            template = Replace(template, "#REGIAO#", "4")
            ' The duration of only the first list entry is rounded to whole seconds before use.
            ' Math.Round uses banker's rounding, so 60.5 becomes 60 and 61.5 becomes 62.
            medialength = New TimeSpan(0, 0, System.Math.Round(DuracaoSegmento(ListBox1.Items(0)), 0))
            ' The duration is written as a fraction. For example, 90 seconds gives 90 × 2997 =
            ' 269730, so the string is "269730/2997".
            videoFrames = medialength.TotalSeconds * 2997
            VideoDuration = videoFrames.ToString & "/2997"
            FrameRateRatio = "1000000/33367"
        ElseIf regiaoOutput.SelectedIndex = 0 And NTSCsource = True Then
            template = Replace(template, "#FPS#", "1")
            template = Replace(template, "#REGIAO#", "3")
            medialength = New TimeSpan(0, 0, System.Math.Round(DuracaoSegmento(ListBox1.Items(0)), 0))
            videoFrames = medialength.TotalSeconds * 2997
            VideoDuration = videoFrames.ToString & "/2997"
            FrameRateRatio = "2997/125"
        ElseIf regiaoOutput.SelectedIndex = 0 And NTSCsource = False Then
            template = Replace(template, "#FPS#", "3")
            template = Replace(template, "#REGIAO#", "3")
            medialength = New TimeSpan(0, 0, System.Math.Round(DuracaoSegmento(ListBox1.Items(0)), 0))
            ' This branch uses whole frames at 25 per second. For example, 90 seconds gives 2250,
            ' so the string is "2250/25".
            videoFrames = medialength.TotalSeconds * 25
            VideoDuration = videoFrames.ToString & "/25"
            FrameRateRatio = "25/1"
        ElseIf regiaoOutput.SelectedIndex = 1 Then
            template = Replace(template, "#FPS#", "1")
            template = Replace(template, "#REGIAO#", "3")
            medialength = New TimeSpan(0, 0, System.Math.Round(DuracaoSegmento(ListBox1.Items(0)), 0))
            videoFrames = medialength.TotalSeconds * 2997
            VideoDuration = videoFrames.ToString & "/2997"
            FrameRateRatio = "2997/125"
        End If

        template = Replace(template, "#VIDDURATION#", VideoDuration)
        ' The template must contain the two tokens joined by a slash exactly like this, because
        ' the pair is replaced as one string by FrameRateRatio.
        template = Replace(template, "#FRAMERATE#/#FRAMERATE_RATIO#", FrameRateRatio)

        ' TAMANHO 

        If regiaoOutput.SelectedIndex = 0 And NTSCsource = True Then
            ' The size estimate is dtotalsec × frames ÷ doubledtotal. The product is computed as a
            ' Long, so large frame counts do not overflow Integer. For example, 1000 frames gives
            ' 36005941000 ÷ 7194 ≈ 5004995.97, which is stored as 5004996.
            dtotalsec = 36005941
            doubledtotal = 7194
            tamanho = (dtotalsec * CInt(numFrames)) / doubledtotal
        ElseIf regiaoOutput.SelectedIndex = 0 And NTSCsource = False Then
            dtotalsec = 36163200
            doubledtotal = 7534
            tamanho = (dtotalsec * CInt(numFrames)) / doubledtotal
        ElseIf regiaoOutput.SelectedIndex = 1 Then
            If AviInfo.frameRate > 29 Then
                dtotalsec = 6518577
                doubledtotal = 1628
                tamanho = (dtotalsec * CInt(numFrames)) / doubledtotal
            Else
                dtotalsec = 36005941
                doubledtotal = 7194
                tamanho = (dtotalsec * CInt(numFrames)) / doubledtotal
            End If
        End If

        template = Replace(template, "#TAMANHO_OUTPUT#", System.Math.Round(tamanho, 0))
        ' The two identifiers are fetched and placed into the template as returned. #PATH# then
        ' points at the script.avs file that this method writes further down.
        clsid1 = getCLSID_1()
        clsid2 = getCLSID_2()
        template = Replace(template, "#CLSID1#", clsid1)
        template = Replace(template, "#CLSID2#", clsid2)
        template = Replace(template, "#PATH#", WorkingPath & "script.avs")

        ' A widescreen value of 0 maps to "2" and 1 maps to "3". Any other value falls back to
        ' source_widescreen, where 0 gives "2" and anything else gives "3". For example,
        ' widescreen -1 with source_widescreen 1 gives "3".
        Select Case opcoesDVD.widescreen
            Case 0
                style_ratio = "2"
            Case 1
                style_ratio = "3"
            Case Else
                If opcoesDVD.source_widescreen = 0 Then
                    style_ratio = "2"
                Else
                    style_ratio = "3"
                End If
        End Select
        template = Replace(template, "#RADIO#", style_ratio)
        ' #ALTURA# is 576 for region index 0 and 480 otherwise, the same heights that are written
        ' into the script below.
        If regiaoOutput.SelectedIndex = 0 Then
            template = Replace(template, "#ALTURA#", "576")
        Else
            template = Replace(template, "#ALTURA#", "480")
        End If
        Dim filename As String
        Dim file_to_import As String

        ' The subtitle path is prepared once here and used only by the TextSub lines. Those lines
        ' are added only when the file exists at that point.
        filename = GetDosPath(WorkingPath & "legendas.srt")

        ' GetFullPath resolves a relative entry against the process's current directory.
        file_to_import = AviFiles(0, 0)
        file_to_import = Path.GetFullPath(file_to_import)


        ' DAR is used only in the resize choice below, where a wide source (width above 1000) with
        ' DAR above 2 gets fixed letterboxing.
        DAR = getDAR()

        ' These shared width and height values are read back below, both as the script's Width and
        ' in the letterbox arithmetic.
        If regiaoOutput.SelectedIndex = 0 Then
            opcoesDVD.width = 720
            opcoesDVD.height = 576
        Else
            opcoesDVD.width = 720
            opcoesDVD.height = 480
        End If
        Dim Resizer As String = ""

        ' There are four script variants. With the denoiser off, no cleanup filters are added.
        ' Template 0 adds only aSharp. Template 1 adds Deen, UnDot, aSharp and Blockbuster. Any
        ' other template value adds a longer chain. Every variant shares the same plugin loads,
        ' source choice, variables, fade, optional deinterlace, guarded resize, subtitles and
        ' monitor steps.
        If opcoesDVD.denoiser = True Then
            If opcoesDVD.TemplateDenoiser = 0 Then
                ' Every variant loads the same eight plugins and imports resize.avsi before
                ' anything else, so the functions used below are defined before the script calls
                ' them.
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbCrLf
                style &= "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

                ' The order of the source tests matters. badResolution wins even when several
                ' files are listed. Only a single entry that is not a bad-resolution source is
                ' opened directly with FFmpegSource.
                If badResolution Then
                    style &= JoinBadResVideos(False) & vbCrLf
                ElseIf ListBox1.Items.Count > 1 Then
                    style &= JoinScripts() & vbCrLf
                Else
                    style &= "FFmpegSource(""" & GetDosPath(file_to_import) & """)" & vbCrLf
                End If




                ' These script variables are read later by DivXResize and DivXBorders, so they
                ' must be set before the Try block. The overscan lookup throws if nothing is
                ' selected in that list.
                style &= "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                style &= "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbCrLf
                style &= "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                style &= "Width=" & opcoesDVD.width.ToString & vbCrLf
                If regiaoOutput.SelectedIndex = 0 Then
                    style &= "Height=576" & vbCrLf
                Else
                    style &= "Height=480" & vbCrLf
                End If
                style &= "ConvertToyv12()" & vbCrLf
                style &= "aSharp(2,2,-1,false)" & vbCrLf


                ' Tweak is added only when colour correction is on, using the four stored values
                ' as they convert to text.
                If opcoesDVD.cores = True Then
                    style &= "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If

                style &= "FadeIn(50)" & vbCrLf

                If interlaced.Checked = True Then
                    style &= "FieldDeinterlace()" & vbCrLf
                End If

                ' The resize runs inside an AviSynth Try block. If it fails, the script produces a
                ' 720x480 message clip in the chosen language instead of failing to open.
                style &= "Try { " & vbCrLf

                ' The resize is chosen in order. With opcao 0, DivXResize is always used.
                ' Otherwise an exact 1280x544 source, or any source wider than 1000 with DAR above
                ' 2, is letterboxed. Any other source falls through to the widescreen test.
                ' Sources wider than 1000 use BilinearResize; the rest use Lanczos4Resize.
                If opcoesDVD.opcao = 0 Then
                    If Val(VideoGen.Width) > 1000 Then
                        Resizer = "BilinearResize"
                    Else
                        Resizer = "Lanczos4Resize"
                    End If
                    style &= "DivXResize(Width, Height, 0, """ & Resizer & """, WIDESCREEN)" & vbCrLf
                    style &= "DivXBorders(Height, OVERSCAN)" & vbCrLf

                ElseIf VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                    ' The frame is shrunk by 120 lines and then 60 black lines are added above and
                    ' below, which restores the full height. For example, 576 − 120 = 456, and 456
                    ' + 60 + 60 = 576; for 480, the same steps give 360 and then 480.
                    style &= "BilinearResize(" & 720 & "," & opcoesDVD.height - 120 & ")" & vbCrLf
                    style &= "AddBorders(0,60,0,60)" & vbCrLf
                ElseIf Val(VideoGen.Width) > 1000 And DAR > 2 Then
                    style &= "BilinearResize(" & 720 & "," & opcoesDVD.height - 120 & ")" & vbCrLf
                    style &= "AddBorders(0,60,0,60)" & vbCrLf
                Else
                    ' A negative widescreen value means a plain stretch to 720 by the region
                    ' height, with no borders. Any other value goes through DivXResize and
                    ' DivXBorders.
                    If opcoesDVD.widescreen < 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            style &= "BilinearResize(" & 720 & "," & opcoesDVD.height.ToString & ")" & vbCrLf
                        Else
                            style &= "Lanczos4Resize(" & 720 & "," & opcoesDVD.height.ToString & ")" & vbCrLf
                        End If
                    Else
                        If Val(VideoGen.Width) > 1000 Then
                            Resizer = "BilinearResize"
                        Else
                            Resizer = "Lanczos4Resize"
                        End If
                        style &= "DivXResize(Width, Height, 0, """ & Resizer & """, WIDESCREEN)" & vbCrLf
                        style &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If
                End If
                style &= "} " & vbCrLf
                style &= "Catch(Err_Msg) {" & vbCrLf
                If language = "english" Then
                    style &= "MessageClip(""Can't convert this movie"",720,480) " & vbCrLf
                Else
                    style &= "MessageClip(""Não é possível converter este filme"",720,480) " & vbCrLf
                End If
                style &= "} " & vbCrLf

                ' Subtitles are drawn after the resize so they land on the final frame. They need
                ' an entry in ListBox2, the colarLegendas flag, and legendas.srt present in
                ' WorkingPath.
                If ListBox2.Items.Count > 0 Then
                    If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                        style &= "TextSub(""" & filename & """)" & vbCrLf
                    End If
                End If
                ' MonitorFilter is always the last line of the script, so it sees the finished
                ' output.
                If AviMonitor.Checked = True Then
                    style &= "MonitorFilter" & vbCrLf
                End If
            ElseIf opcoesDVD.TemplateDenoiser = 1 Then
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbCrLf
                style &= "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

                If badResolution Then
                    style &= JoinBadResVideos(False) & vbCrLf
                ElseIf ListBox1.Items.Count > 1 Then
                    style &= JoinScripts() & vbCrLf
                Else
                    style &= "FFmpegSource(""" & GetDosPath(file_to_import) & """)" & vbCrLf
                End If


                ' In this variant the colour space is converted before the variables are set and
                ' before the denoise chain. The order of the filters is Deen, UnDot, aSharp, then
                ' Blockbuster.
                style &= "ConvertToyv12()" & vbCrLf
                style &= "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                style &= "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbCrLf
                style &= "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                style &= "Width=" & opcoesDVD.width.ToString & vbCrLf
                If regiaoOutput.SelectedIndex = 0 Then
                    style &= "Height=576" & vbCrLf
                Else
                    style &= "Height=480" & vbCrLf
                End If
                ' This chain uses the same filter parameters as the later variant's Deen and
                ' second Blockbuster. Only the order and the aSharp arguments differ.
                style &= "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                style &= "UnDot()" & vbCrLf
                style &= "aSharp(2,2,-1,false)" & vbCrLf
                style &= "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf
                If opcoesDVD.cores = True Then
                    style &= "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If

                style &= "FadeIn(50)" & vbCrLf

                If interlaced.Checked = True Then
                    style &= "FieldDeinterlace()" & vbCrLf
                End If

                style &= "Try { " & vbCrLf

                If opcoesDVD.opcao = 0 Then
                    If Val(VideoGen.Width) > 1000 Then
                        Resizer = "BilinearResize"
                    Else
                        Resizer = "Lanczos4Resize"
                    End If
                    style &= "DivXResize(Width, Height, 0, """ & Resizer & """, WIDESCREEN)" & vbCrLf
                    style &= "DivXBorders(Height, OVERSCAN)" & vbCrLf

                ElseIf VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                    style &= "BilinearResize(" & 720 & "," & opcoesDVD.height - 120 & ")" & vbCrLf
                    style &= "AddBorders(0,60,0,60)" & vbCrLf
                ElseIf Val(VideoGen.Width) > 1000 And DAR > 2 Then
                    style &= "BilinearResize(" & 720 & "," & opcoesDVD.height - 120 & ")" & vbCrLf
                    style &= "AddBorders(0,60,0,60)" & vbCrLf
                Else
                    If opcoesDVD.widescreen < 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            style &= "BilinearResize(" & 720 & "," & opcoesDVD.height.ToString & ")" & vbCrLf
                        Else
                            style &= "Lanczos4Resize(" & 720 & "," & opcoesDVD.height.ToString & ")" & vbCrLf
                        End If
                    Else
                        If Val(VideoGen.Width) > 1000 Then
                            Resizer = "BilinearResize"
                        Else
                            Resizer = "Lanczos4Resize"
                        End If
                        style &= "DivXResize(Width, Height, 0, """ & Resizer & """, WIDESCREEN)" & vbCrLf
                        style &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If
                End If
                style &= "} " & vbCrLf
                style &= "Catch(Err_Msg) {" & vbCrLf
                If language = "english" Then
                    style &= "MessageClip(""Can't convert this movie"",720,480) " & vbCrLf
                Else
                    style &= "MessageClip(""Não é possível converter este filme"",720,480) " & vbCrLf
                End If
                style &= "} " & vbCrLf

                If ListBox2.Items.Count > 0 Then
                    If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                        style &= "TextSub(""" & filename & """)" & vbCrLf
                    End If
                End If
                If AviMonitor.Checked = True Then
                    style &= "MonitorFilter" & vbCrLf
                End If
            Else
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
                style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbCrLf
                style &= "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

                If badResolution Then
                    style &= JoinBadResVideos(False) & vbCrLf
                ElseIf ListBox1.Items.Count > 1 Then
                    style &= JoinScripts() & vbCrLf
                Else
                    style &= "FFmpegSource(""" & GetDosPath(file_to_import) & """)" & vbCrLf
                End If

                style &= "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                style &= "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbCrLf
                style &= "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                style &= "Width=" & opcoesDVD.width.ToString & vbCrLf
                If regiaoOutput.SelectedIndex = 0 Then
                    style &= "Height=576" & vbCrLf
                Else
                    style &= "Height=480" & vbCrLf
                End If
                ' This variant adds a light Blockbuster pass before Deen, uses aSharp(1,4) instead
                ' of aSharp(2,2,-1,false), and converts the colour space only after UnDot. After
                ' Tweak it adds a stronger Blockbuster pass.
                style &= "Blockbuster(method=""noise"",detail_min=1,detail_max=3,variance=0.1,seed=1)" & vbCrLf
                style &= "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                style &= "aSharp(1,4)" & vbCrLf
                style &= "UnDot()" & vbCrLf
                style &= "ConvertToyv12()" & vbCrLf
                If opcoesDVD.cores = True Then
                    style &= "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If
                style &= "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf
                style &= "FadeIn(50)" & vbCrLf

                If interlaced.Checked = True Then
                    style &= "FieldDeinterlace()" & vbCrLf
                End If

                style &= "Try { " & vbCrLf

                If opcoesDVD.opcao = 0 Then
                    If Val(VideoGen.Width) > 1000 Then
                        Resizer = "BilinearResize"
                    Else
                        Resizer = "Lanczos4Resize"
                    End If

                    style &= "DivXResize(Width, Height, 0, """ & Resizer & """, WIDESCREEN)" & vbCrLf
                    style &= "DivXBorders(Height, OVERSCAN)" & vbCrLf

                ElseIf VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                    style &= "BilinearResize(" & 720 & "," & opcoesDVD.height - 120 & ")" & vbCrLf
                    style &= "AddBorders(0,60,0,60)" & vbCrLf
                ElseIf Val(VideoGen.Width) > 1000 And DAR > 2 Then
                    style &= "BilinearResize(" & 720 & "," & opcoesDVD.height - 120 & ")" & vbCrLf
                    style &= "AddBorders(0,60,0,60)" & vbCrLf
                Else
                    If opcoesDVD.widescreen < 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            style &= "BilinearResize(" & 720 & "," & opcoesDVD.height.ToString & ")" & vbCrLf
                        Else
                            style &= "Lanczos4Resize(" & 720 & "," & opcoesDVD.height.ToString & ")" & vbCrLf
                        End If
                    Else
                        If Val(VideoGen.Width) > 1000 Then
                            Resizer = "BilinearResize"
                        Else
                            Resizer = "Lanczos4Resize"
                        End If
                        style &= "DivXResize(Width, Height, 0, """ & Resizer & """, WIDESCREEN)" & vbCrLf
                        style &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If
                End If
                style &= "} " & vbCrLf
                style &= "Catch(Err_Msg) {" & vbCrLf
                If language = "english" Then
                    style &= "MessageClip(""Can't convert this movie"",720,480) " & vbCrLf
                Else
                    style &= "MessageClip(""Não é possível converter este filme"",720,480) " & vbCrLf
                End If
                style &= "} " & vbCrLf

                If ListBox2.Items.Count > 0 Then
                    If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                        style &= "TextSub(""" & filename & """)" & vbCrLf
                    End If
                End If
                If AviMonitor.Checked = True Then
                    style &= "MonitorFilter" & vbCrLf
                End If
            End If
        Else
            ' With the denoiser off, the script keeps only the shared steps: conversion, optional
            ' Tweak, fade, optional deinterlace, the guarded resize, subtitles and the monitor.
            style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
            style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
            style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
            style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
            style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
            style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
            style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
            style &= "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbCrLf
            style &= "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

            If badResolution Then
                style &= JoinBadResVideos(False) & vbCrLf
            ElseIf ListBox1.Items.Count > 1 Then
                style &= JoinScripts() & vbCrLf
            Else
                style &= "FFmpegSource(""" & GetDosPath(file_to_import) & """)" & vbCrLf
            End If

            style &= "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
            style &= "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbCrLf
            style &= "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
            style &= "Width=" & opcoesDVD.width.ToString & vbCrLf
            If regiaoOutput.SelectedIndex = 0 Then
                style &= "Height=576" & vbCrLf
            Else
                style &= "Height=480" & vbCrLf
            End If
            style &= "ConvertToyv12()" & vbCrLf
            If opcoesDVD.cores = True Then
                style &= "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
            End If

            style &= "FadeIn(50)" & vbCrLf

            If interlaced.Checked = True Then
                style &= "FieldDeinterlace()" & vbCrLf
            End If

            style &= "Try { " & vbCrLf

            ' The same resize choice is used as in the denoiser variants, so the output frame size
            ' does not depend on whether filtering is on.
            If opcoesDVD.opcao = 0 Then
                If Val(VideoGen.Width) > 1000 Then
                    Resizer = "BilinearResize"
                Else
                    Resizer = "Lanczos4Resize"
                End If
                style &= "DivXResize(Width, Height, 0, """ & Resizer & """, WIDESCREEN)" & vbCrLf
                style &= "DivXBorders(Height, OVERSCAN)" & vbCrLf

            ElseIf VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                style &= "BilinearResize(" & 720 & "," & opcoesDVD.height - 120 & ")" & vbCrLf
                style &= "AddBorders(0,60,0,60)" & vbCrLf
            ElseIf Val(VideoGen.Width) > 1000 And DAR > 2 Then
                style &= "BilinearResize(" & 720 & "," & opcoesDVD.height - 120 & ")" & vbCrLf
                style &= "AddBorders(0,60,0,60)" & vbCrLf
            Else
                If opcoesDVD.widescreen < 0 Then
                    If Val(VideoGen.Width) > 1000 Then
                        style &= "BilinearResize(" & 720 & "," & opcoesDVD.height.ToString & ")" & vbCrLf
                    Else
                        style &= "Lanczos4Resize(" & 720 & "," & opcoesDVD.height.ToString & ")" & vbCrLf
                    End If
                Else
                    If Val(VideoGen.Width) > 1000 Then
                        Resizer = "BilinearResize"
                    Else
                        Resizer = "Lanczos4Resize"
                    End If
                    style &= "DivXResize(Width, Height, 0, """ & Resizer & """, WIDESCREEN)" & vbCrLf
                    style &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                End If
            End If
            style &= "} " & vbCrLf
            style &= "Catch(Err_Msg) {" & vbCrLf
            If language = "english" Then
                style &= "MessageClip(""Can't convert this movie"",720,480) " & vbCrLf
            Else
                style &= "MessageClip(""Não é possível converter este filme"",720,480) " & vbCrLf
            End If
            style &= "} " & vbCrLf

            If ListBox2.Items.Count > 0 Then
                If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                    style &= "TextSub(""" & filename & """)" & vbCrLf
                End If
            End If
            If AviMonitor.Checked = True Then
                style &= "MonitorFilter" & vbCrLf
            End If
        End If

        ' When showScript is checked, whatever EditarScriptAVS returns replaces the generated
        ' script completely before it is saved.
        If showScript.Checked = True Then
            style = EditarScriptAVS(style)
        End If


        Try
            ' Passing False overwrites any earlier script.avs. ISO-8859-1 stores the Portuguese
            ' message text with one byte per character. If writing fails, the error is shown and
            ' the method still goes on to write the control file.
            streamW = New StreamWriter(WorkingPath & "script.avs", False, Encoding.GetEncoding("iso-8859-1"))
            streamW.Write(style)
            streamW.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        'Final ESCRITA DO SCRIPT AVS

        'ESCRITA DO ECL FILE
        Try
            ' template.ecl is also overwritten. Trim removes only leading and trailing white
            ' space, so the filled-in lines inside the template are written unchanged.
            streamW = New StreamWriter(WorkingPath & "template.ecl", False, Encoding.GetEncoding("iso-8859-1"))
            streamW.Write(Trim(template))
            streamW.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
