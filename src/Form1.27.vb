' Builds the two files an encode job needs from the current form state: an AviSynth script
' (script.avs) and a filled-in copy of the CCL.Text template (template.ecl), both in WorkingPath.
' prepareECL_SP2_MKV_AC3 reads pass radio buttons, bitrate boxes, regiaoOutput, checkboxes and
' shared fields such as opcoesDVD, VideoGen, AviInfo, frameCount and totalFrames. It scales the
' bitrates, derives a duration string, a frame rate and a size figure, and substitutes them into
' the template's #...# placeholders. It then assembles the script from one of four filter layouts,
' chosen by opcoesDVD.denoiser and opcoesDVD.TemplateDenoiser. The template's #PATH# points at
' WorkingPath & "script.avs", so both outputs are written in turn, each inside its own Try, and a
' failure in one does not stop the other.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Management
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Besides writing the two files, this changes shared state: maxbitrate, minbitrate, bitrate
    ''' and qchar are reassigned, and opcoesDVD.width and opcoesDVD.height are overwritten.
    ''' maxbitrate is multiplied in place, so each call scales whatever value it holds at that
    ''' moment.
    ''' </summary>
    Private Sub prepareECL_SP2_MKV_AC3()
    ' Starts as the raw template text. Every later Replace call returns a new string with all
    ' occurrences of one placeholder swapped, so the order of substitutions matters only where one
    ' placeholder's text contains another's.
    Dim ECL_Texto As String
    Dim m_framesize As Long
    Dim tam_img As Long
    Dim TimeInSeconds As Double
    Dim WIDESCREEN As String = ""
    Dim vfr As String = ""
    Dim minseclimit As Integer
    ' Accumulates the AviSynth script one line at a time, each line ending in vbCrLf. It starts
    ' empty, so the first LoadPlugin line opens the file.
    Dim scriptFile As String = ""
    Dim vidDuration As String
    Dim myJobTS As TimeSpan

    ' The first ListBox1 entry must exist, or Items.Item(0) throws. Splitting the path on "\"
    ' leaves the bare file name as the last element.
    Dim a = Split(ListBox1.Items.Item(0), "\")
    Dim a1 As String

    ' Defaults used when none of pass1 to pass4 is checked: pass stays "2" and pass_type stays
    ' empty, so #ENCODING PASS# is replaced with nothing.
    Dim pass As String = "2"

    Dim pass_type As String = ""

    Dim njobfiles As String = ""

        ECL_Texto = CCL.Text


        ' A frameCount of zero means no count was set, so the job length falls back to
        ' totalFrames. The value is kept as a string and converted back with CInt when the size
        ' figure is computed below.
        If frameCount = 0 Then
            njobfiles = totalFrames
        Else
            njobfiles = frameCount
        End If

        ' Multiplying by 22500 and dividing by 9000 scales by 2.5. For example, 2000 becomes 5000.
        ' VB's "/" yields a Double before it is stored back into the field.
        maxbitrate = CInt(maxbitrate) * 22500 / 9000
        minbitrate = 500

        ' The job-list bitrate is used only when jobs exist, JuntarJobs is checked and
        ' txtBitrateJobs is not empty. Otherwise txtBitrate must hold a number, or CInt throws.
        If jobsList.Items.Count > 0 And JuntarJobs.Checked = True And txtBitrateJobs.Text <> "" Then
            bitrate = CInt(txtBitrateJobs.Text) * 22500 / 9000
        Else
            bitrate = CInt(txtBitrate.Text) * 22500 / 9000
        End If

        ' Drops the last four characters (the extension and its dot) and turns the remaining dots
        ' into underscores. For example, "my.movie.avi" becomes "my_movie". A name shorter than
        ' four characters gives Mid a negative length, which throws.
        a1 = Replace(Mid(a(UBound(a)), 1, Len(a(UBound(a))) - 4), ".", "_")

        ' The checks run in sequence, so if several boxes were checked the last one wins. pass1
        ' maps to exec mode "0" and pass type "0". pass2, pass3 and pass4 all use exec mode "2",
        ' with pass types "1", "2" and "3".
        If pass1.Checked = True Then
            pass_type = "0"
            pass = "0"
        End If
        If pass2.Checked = True Then
            pass_type = "1"
            pass = "2"
        End If
        If pass3.Checked = True Then
            pass_type = "2"
            pass = "2"
        End If
        If pass4.Checked = True Then
            pass_type = "3"
            pass = "2"
        End If
        ' The main-file entry is the cleaned name with ".avi". The .vaf and .i32 outputs also use
        ' the cleaned name, while video.mpv and audio.mpa use fixed names in WorkingPath.
        ECL_Texto = Replace(ECL_Texto, "#ECL_HEADER#", pathDefs.headerCCE2)
        ECL_Texto = Replace(ECL_Texto, "#MAIN FILE#", a1 & ".avi")
        ECL_Texto = Replace(ECL_Texto, "#MPV_OUTPUT#", WorkingPath & "video.mpv")
        ECL_Texto = Replace(ECL_Texto, "#VAF_OUTPUT#", WorkingPath & a1 & ".vaf")
        ECL_Texto = Replace(ECL_Texto, "#I32_OUTPUT#", WorkingPath & a1 & ".i32")

        ECL_Texto = Replace(ECL_Texto, "#MPA_OUTPUT#", WorkingPath & "audio.mpa")

        ECL_Texto = Replace(ECL_Texto, "#EXEC_MODE#", pass)
        ECL_Texto = Replace(ECL_Texto, "#ENCODING PASS#", pass_type)
        ' QuantCHAR must have a selection, since ToString on a missing SelectedItem throws. The
        ' value is also kept in the shared qchar field.
        qchar = QuantCHAR.SelectedItem.ToString
        ECL_Texto = Replace(ECL_Texto, "#QCHAR#", qchar)
        If ajustarMatriz.Checked = True Then
            ECL_Texto = Replace(ECL_Texto, "#AJUSTAR#", "1")
        Else
            ECL_Texto = Replace(ECL_Texto, "#AJUSTAR#", "0")
        End If

        If ajustarMatriz.Checked = True Then
            ECL_Texto = Replace(ECL_Texto, "#AJUSTAR#", "1")
        Else
            ECL_Texto = Replace(ECL_Texto, "#AJUSTAR#", "0")
        End If
        ' The scaled bitrate from above is written, with or without a joined job list.
        If jobsList.Items.Count > 0 And JuntarJobs.Checked = True And txtBitrateJobs.Text <> "" Then
            ECL_Texto = Replace(ECL_Texto, "#BITRATE#", bitrate)
        Else
            ECL_Texto = Replace(ECL_Texto, "#BITRATE#", bitrate)
        End If

        ECL_Texto = Replace(ECL_Texto, "#MIN#", minbitrate)
        ECL_Texto = Replace(ECL_Texto, "#MAX#", maxbitrate)

        ' The Q factor follows the same job-list test as the bitrate. A single pass (pass1) takes
        ' getJobsQFactor() for joined jobs or the qfactor_recomendado text otherwise. Any other
        ' pass uses the fixed "15" for joined jobs or "40" for a single job.
        If jobsList.Items.Count > 0 And JuntarJobs.Checked = True And txtBitrateJobs.Text <> "" Then
            If pass1.Checked = True Then
                ECL_Texto = Replace(ECL_Texto, "#QFACTOR#", getJobsQFactor())
            Else
                ECL_Texto = Replace(ECL_Texto, "#QFACTOR#", "15")
            End If
        Else
            If pass1.Checked = True Then
                ECL_Texto = Replace(ECL_Texto, "#QFACTOR#", qfactor_recomendado.Text)
            Else
                ECL_Texto = Replace(ECL_Texto, "#QFACTOR#", "40")
            End If
        End If
        ' Index 0 of regiaoOutput selects the 576-line setup with 25 fps timing. Any other index
        ' selects the 480-line setup with 2997-based timing. The same index drives the height, the
        ' size figure and the frame-rate fixes further down.
        If regiaoOutput.SelectedIndex = 0 Then
            ECL_Texto = Replace(ECL_Texto, "#FPS#", "3")
            ECL_Texto = Replace(ECL_Texto, "#REGIAO#", "3")
            ' The segment length is rounded to whole seconds (Math.Round rounds halves to even)
            ' and handed to TimeSpan as an Integer. Example: 5400.4 s becomes 5400, times 25 gives
            ' 135000, written as "135000/25".
            myJobTS = New TimeSpan(0, 0, Math.Round(DuracaoSegmento(ListBox1.Items.Item(0)), 0))
            TimeInSeconds = myJobTS.TotalSeconds * 25
            vidDuration = TimeInSeconds.ToString & "/25"
            vfr = "25/1"
        Else
            ECL_Texto = Replace(ECL_Texto, "#FPS#", "1")
            ECL_Texto = Replace(ECL_Texto, "#REGIAO#", "4")
            myJobTS = New TimeSpan(0, 0, Math.Round(DuracaoSegmento(ListBox1.Items.Item(0)), 0))
            ' Here the seconds are multiplied by 2997 and written over 2997. For example, 60 s
            ' gives "179820/2997", and the frame rate is the fraction "2997/125".
            TimeInSeconds = myJobTS.TotalSeconds * 2997
            vidDuration = TimeInSeconds.ToString & "/2997"
            vfr = "2997/125"
        End If
        ECL_Texto = Replace(ECL_Texto, "#VIDDURATION#", vidDuration)

        ' The template is expected to hold this exact three-part sequence. A lone #FRAMERATE# or
        ' #FRAMERATE_RATIO# elsewhere is left unreplaced.
        ECL_Texto = Replace(ECL_Texto, "#FRAMERATE#/#FRAMERATE_RATIO#", vfr)


        ' The size figure is tam_img times the frame count divided by minseclimit. With index 0
        ' the ratio is exactly 4800 per frame, so 1000 frames give 4,800,000. With the other index
        ' 1000 frames give about 5,004,996. The Double quotient is stored in a Long before
        ' rounding.
        If regiaoOutput.SelectedIndex = 0 Then
            tam_img = 36163200
            minseclimit = 7534
            m_framesize = (tam_img * CInt(njobfiles)) / minseclimit
        Else
            tam_img = 36005941
            minseclimit = 7194
            m_framesize = (tam_img * CInt(njobfiles)) / minseclimit
        End If
        ECL_Texto = Replace(ECL_Texto, "#TAMANHO_OUTPUT#", Math.Round(m_framesize, 0))

        Dim ecl_clsid_1 As String = getCLSID_1()
        Dim ecl_clsid_2 As String = getCLSID_2()
        ECL_Texto = Replace(ECL_Texto, "#CLSID1#", ecl_clsid_1)
        ECL_Texto = Replace(ECL_Texto, "#CLSID2#", ecl_clsid_2)

        ECL_Texto = Replace(ECL_Texto, "#PATH#", WorkingPath & "script.avs")

        ' A widescreen setting of 0 writes "2" and 1 writes "3". Any other value defers to
        ' source_widescreen, where 0 gives "2" and anything else gives "3".
        Select Case opcoesDVD.widescreen
            Case 0
                WIDESCREEN = "2"
            Case 1
                WIDESCREEN = "3"
            Case Else
                If opcoesDVD.source_widescreen = 0 Then
                    WIDESCREEN = "2"
                Else
                    WIDESCREEN = "3"
                End If
        End Select

        ECL_Texto = Replace(ECL_Texto, "#RADIO#", WIDESCREEN)

        'TESTE DE RESOLUCOES

        If regiaoOutput.SelectedIndex = 0 Then
            ECL_Texto = Replace(ECL_Texto, "#ALTURA#", "576")
        Else
            ECL_Texto = Replace(ECL_Texto, "#ALTURA#", "480")
        End If
        ' Computed once and shared by all four script layouts below, whether or not legendas.srt
        ' exists yet. The file's existence is checked only when the TextSub line is about to be
        ' added.
        Dim subSRT As String = GetDosPath(WorkingPath & "legendas.srt")
        ' Only the first AviFiles entry is used, and only when a single source is loaded.
        ' Multi-file and bad-resolution jobs take their source lines from JoinScripts or
        ' JoinBadResVideos instead.
        Dim sourceFile As String = AviFiles(0, 0)

        Dim targetFile As String = Path.GetFullPath(sourceFile)

        Dim DAR As Double


        ' The display aspect ratio is consulted only in the resize choice, where widths above 1000
        ' with a DAR over 2.0 get the letterboxed resize.
        DAR = getDAR()

        ' The output frame is always 720 wide. The height set here is reused by the script's plain
        ' resize lines and, less 120, by the letterbox lines.
        If regiaoOutput.SelectedIndex = 0 Then
            opcoesDVD.width = 720
            opcoesDVD.height = 576
        Else
            opcoesDVD.width = 720
            opcoesDVD.height = 480
        End If
        Dim resizer As String = ""
        ' Four script layouts follow: denoiser template 0, template 1, any other template, and no
        ' denoiser. They share the plugin loads, the source selection, the script variables, the
        ' guarded resize block, subtitles, frame-rate fixes and the optional monitor. They differ
        ' only in the filter chain applied before FadeIn.
        If opcoesDVD.denoiser = True Then
            If opcoesDVD.TemplateDenoiser = 0 Then

                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "Import(""" & startupfolder & "DVDAuthor\resize.avsi" & """)" & vbCrLf

                ' Source selection runs in this order: a bad-resolution job uses
                ' JoinBadResVideos(False), more than one ListBox1 entry uses JoinScripts(), and
                ' otherwise FFmpegSource opens the single file by its GetDosPath form.
                If badResolution = True Then
                    scriptFile = scriptFile & JoinBadResVideos(False) & vbCrLf
                Else
                    If ListBox1.Items.Count > 1 Then
                        scriptFile = scriptFile & JoinScripts() & vbCrLf
                    Else
                        scriptFile = scriptFile & "FFmpegSource(""" & GetDosPath(targetFile) & """)" & vbCrLf
                    End If
                End If

                ' These assignments define script variables that the DivXResize and DivXBorders
                ' calls below read. Because AviSynth names are case-insensitive, "Overscan" here
                ' is the OVERSCAN passed later. overscan needs a selected item, or Items(-1)
                ' throws.
                scriptFile = scriptFile & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                scriptFile = scriptFile & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbCrLf
                scriptFile = scriptFile & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                scriptFile = scriptFile & "Width=" & opcoesDVD.width.ToString & vbCrLf
                If regiaoOutput.SelectedIndex = 0 Then
                    scriptFile = scriptFile & "Height=576" & vbCrLf
                Else
                    scriptFile = scriptFile & "Height=480" & vbCrLf
                End If
                ' In template 0 the clip is converted to YV12 and then sharpened with aSharp only,
                ' with no Deen, UnDot or Blockbuster.
                scriptFile = scriptFile & "ConvertToyv12()" & vbCrLf
                scriptFile = scriptFile & "aSharp(2,2,-1,false)" & vbCrLf
                If opcoesDVD.cores = True Then
                    scriptFile = scriptFile & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If
                scriptFile = scriptFile & "FadeIn(50)" & vbCrLf
                If interlaced.Checked = True Then
                    scriptFile = scriptFile & "FieldDeinterlace()" & vbCrLf
                End If

                ' The resize is wrapped in an AviSynth Try. If it fails when the script is loaded,
                ' the Catch replaces the clip with a 720x480 message in the selected language, so
                ' the encode still gets a video instead of a script error.
                scriptFile = scriptFile & "Try { " & vbCrLf

                ' An opcao of 0 always uses DivXResize. The resizer is chosen by source width:
                ' above 1000 gets BilinearResize and anything else, including a non-numeric width
                ' that Val reads as 0, gets Lanczos4Resize.
                If opcoesDVD.opcao = 0 Then
                    If Val(VideoGen.Width) > 1000 Then
                        resizer = "BilinearResize"
                    Else
                        resizer = "Lanczos4Resize"
                    End If
                    scriptFile = scriptFile & "DivXResize(Width, Height, 0, """ & resizer & """, WIDESCREEN)" & vbCrLf
                    scriptFile = scriptFile & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                Else
                    ' The 1280x544 match is an exact string comparison. Such sources, and any
                    ' other source wider than 1000 with a DAR over 2.0, are scaled to 720 by
                    ' height-120 and padded with 60 lines top and bottom. For example, 576 becomes
                    ' 456 plus 120, giving back 576.
                    If VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                        ' The subtraction runs before the string concatenation because & has lower
                        ' precedence than arithmetic, so a height of 576 writes
                        ' "BilinearResize(720,456)".
                        scriptFile = scriptFile & "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                        scriptFile = scriptFile & "AddBorders(0,60,0,60)" & vbCrLf
                    ElseIf Val(VideoGen.Width) > 1000 And DAR > 2.0 Then
                        scriptFile = scriptFile & "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                        scriptFile = scriptFile & "AddBorders(0,60,0,60)" & vbCrLf
                    Else
                        ' A negative widescreen value means a plain stretch to 720 by the output
                        ' height with no borders. Otherwise DivXResize and DivXBorders handle the
                        ' aspect ratio using the WIDESCREEN and OVERSCAN variables.
                        If opcoesDVD.widescreen < 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                scriptFile = scriptFile & "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                            Else
                                scriptFile = scriptFile & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                            End If
                        Else
                            If Val(VideoGen.Width) > 1000 Then
                                resizer = "BilinearResize"
                            Else
                                resizer = "Lanczos4Resize"
                            End If
                            scriptFile = scriptFile & "DivXResize(Width, Height, 0, """ & resizer & """, WIDESCREEN)" & vbCrLf
                            scriptFile = scriptFile & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                        End If
                    End If
                End If

                scriptFile = scriptFile & "} " & vbCrLf
                scriptFile = scriptFile & "Catch(Err_Msg) {" & vbCrLf

                If language = "english" Then
                    scriptFile = scriptFile & "MessageClip(""Can't convert this movie"",720,480) " & vbCrLf
                Else
                    scriptFile = scriptFile & "MessageClip(""Não é possível converter este filme"",720,480) " & vbCrLf
                End If

                scriptFile = scriptFile & "} " & vbCrLf

                ' Subtitles are burned in only when ListBox2 has entries, colarLegendas is set and
                ' legendas.srt exists in WorkingPath. TextSub comes after the resize block, so it
                ' draws on the resized frame.
                If ListBox2.Items.Count > 0 Then
                    If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                        scriptFile = scriptFile & "TextSub(""" & subSRT & """)" & vbCrLf
                    End If
                End If

                ' The empty first branch adds no AssumeFPS when the source runs at 25 fps,
                ' sourceAAC is set and output index 1 is chosen. With index 0, a source flagged
                ' NTSCsource is retimed to 25 fps. With any other index, sources below 29 fps are
                ' retimed to 23.976. The true argument makes AssumeFPS resample the audio to
                ' match.
                If AviInfo.frameRate = 25 And sourceAAC = True And regiaoOutput.SelectedIndex = 1 Then
                ElseIf regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource = True Then
                        scriptFile = scriptFile & "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else
                    If AviInfo.frameRate < 29 Then
                        scriptFile = scriptFile & "AssumeFPS(23.976,true)" & vbCrLf
                    End If
                End If

                ' MonitorFilter is appended last, so it sees the final clip after all other
                ' filters.
                If AviMonitor.Checked = True Then
                    scriptFile = scriptFile & "MonitorFilter" & vbCrLf
                End If

            ElseIf opcoesDVD.TemplateDenoiser = 1 Then
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "Import(""" & startupfolder & "DVDAuthor\resize.avsi" & """)" & vbCrLf
                If badResolution = True Then
                    scriptFile = scriptFile & JoinBadResVideos(False) & vbCrLf
                Else
                    If ListBox1.Items.Count > 1 Then
                        scriptFile = scriptFile & JoinScripts() & vbCrLf
                    Else
                        scriptFile = scriptFile & "FFmpegSource(""" & GetDosPath(targetFile) & """)" & vbCrLf
                    End If
                End If
                scriptFile = scriptFile & "ConvertToyv12()" & vbCrLf
                scriptFile = scriptFile & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                scriptFile = scriptFile & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbCrLf
                scriptFile = scriptFile & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                scriptFile = scriptFile & "Width=" & opcoesDVD.width.ToString & vbCrLf
                If regiaoOutput.SelectedIndex = 0 Then
                    scriptFile = scriptFile & "Height=576" & vbCrLf
                Else
                    scriptFile = scriptFile & "Height=480" & vbCrLf
                End If
                scriptFile = scriptFile & "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                scriptFile = scriptFile & "UnDot()" & vbCrLf
                scriptFile = scriptFile & "aSharp(2,2,-1,false)" & vbCrLf
                scriptFile = scriptFile & "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf
                If opcoesDVD.cores = True Then
                    scriptFile = scriptFile & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If
                scriptFile = scriptFile & "FadeIn(50)" & vbCrLf
                If interlaced.Checked = True Then
                    scriptFile = scriptFile & "FieldDeinterlace()" & vbCrLf
                End If

                scriptFile = scriptFile & "Try { " & vbCrLf

                If opcoesDVD.opcao = 0 Then
                    If Val(VideoGen.Width) > 1000 Then
                        resizer = "BilinearResize"
                    Else
                        resizer = "Lanczos4Resize"
                    End If
                    scriptFile = scriptFile & "DivXResize(Width, Height, 0, """ & resizer & """, WIDESCREEN)" & vbCrLf
                    scriptFile = scriptFile & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                Else
                    If VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                        scriptFile = scriptFile & "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                        scriptFile = scriptFile & "AddBorders(0,60,0,60)" & vbCrLf
                    ElseIf Val(VideoGen.Width) > 1000 And DAR > 2.0 Then
                        scriptFile = scriptFile & "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                        scriptFile = scriptFile & "AddBorders(0,60,0,60)" & vbCrLf
                    Else
                        If opcoesDVD.widescreen < 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                scriptFile = scriptFile & "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                            Else
                                scriptFile = scriptFile & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                            End If
                        Else
                            If Val(VideoGen.Width) > 1000 Then
                                resizer = "BilinearResize"
                            Else
                                resizer = "Lanczos4Resize"
                            End If
                            scriptFile = scriptFile & "DivXResize(Width, Height, 0, """ & resizer & """, WIDESCREEN)" & vbCrLf
                            scriptFile = scriptFile & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                        End If
                    End If
                End If

                scriptFile = scriptFile & "} " & vbCrLf
                scriptFile = scriptFile & "Catch(Err_Msg) {" & vbCrLf

                If language = "english" Then
                    scriptFile = scriptFile & "MessageClip(""Can't convert this movie"",720,480) " & vbCrLf
                Else
                    scriptFile = scriptFile & "MessageClip(""Não é possível converter este filme"",720,480) " & vbCrLf
                End If

                scriptFile = scriptFile & "} " & vbCrLf

                If ListBox2.Items.Count > 0 Then
                    If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                        scriptFile = scriptFile & "TextSub(""" & subSRT & """)" & vbCrLf
                    End If
                End If

                If AviInfo.frameRate = 25 And sourceAAC = True And regiaoOutput.SelectedIndex = 1 Then
                ElseIf regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource = True Then
                        scriptFile = scriptFile & "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else
                    If AviInfo.frameRate < 29 Then
                        scriptFile = scriptFile & "AssumeFPS(23.976,true)" & vbCrLf
                    End If
                End If

                If AviMonitor.Checked = True Then
                    scriptFile = scriptFile & "MonitorFilter" & vbCrLf
                End If
            Else

                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll" & """)" & vbCrLf
                scriptFile = scriptFile & "Import(""" & startupfolder & "DVDAuthor\resize.avsi" & """)" & vbCrLf
                If badResolution = True Then
                    scriptFile = scriptFile & JoinBadResVideos(False) & vbCrLf
                Else
                    If ListBox1.Items.Count > 1 Then
                        scriptFile = scriptFile & JoinScripts() & vbCrLf
                    Else
                        scriptFile = scriptFile & "FFmpegSource(""" & GetDosPath(targetFile) & """)" & vbCrLf
                    End If
                End If
                scriptFile = scriptFile & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                scriptFile = scriptFile & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbCrLf
                scriptFile = scriptFile & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                scriptFile = scriptFile & "Width=" & opcoesDVD.width.ToString & vbCrLf
                If regiaoOutput.SelectedIndex = 0 Then
                    scriptFile = scriptFile & "Height=576" & vbCrLf
                Else
                    scriptFile = scriptFile & "Height=480" & vbCrLf
                End If
                ' The remaining template uses two Blockbuster passes. A light one (detail_max 3,
                ' variance 0.1) runs before Deen, aSharp(1,4) and UnDot, and a stronger one
                ' (detail_max 10, variance 0.3) runs after the color tweak. ConvertToyv12 sits in
                ' the middle of this chain.
                scriptFile = scriptFile & "Blockbuster(method=""noise"",detail_min=1,detail_max=3,variance=0.1,seed=1)" & vbCrLf
                scriptFile = scriptFile & "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                scriptFile = scriptFile & "aSharp(1,4)" & vbCrLf
                scriptFile = scriptFile & "UnDot()" & vbCrLf
                scriptFile = scriptFile & "ConvertToyv12()" & vbCrLf
                If opcoesDVD.cores = True Then
                    scriptFile = scriptFile & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If
                scriptFile = scriptFile & "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf
                scriptFile = scriptFile & "FadeIn(50)" & vbCrLf
                If interlaced.Checked = True Then
                    scriptFile = scriptFile & "FieldDeinterlace()" & vbCrLf
                End If

                scriptFile = scriptFile & "Try { " & vbCrLf

                If opcoesDVD.opcao = 0 Then
                    If Val(VideoGen.Width) > 1000 Then
                        resizer = "BilinearResize"
                    Else
                        resizer = "Lanczos4Resize"
                    End If
                    scriptFile = scriptFile & "DivXResize(Width, Height, 0, """ & resizer & """, WIDESCREEN)" & vbCrLf
                    scriptFile = scriptFile & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                Else
                    If VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                        scriptFile = scriptFile & "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                        scriptFile = scriptFile & "AddBorders(0,60,0,60)" & vbCrLf
                    ElseIf Val(VideoGen.Width) > 1000 And DAR > 2.0 Then
                        scriptFile = scriptFile & "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                        scriptFile = scriptFile & "AddBorders(0,60,0,60)" & vbCrLf
                    Else
                        If opcoesDVD.widescreen < 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                scriptFile = scriptFile & "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                            Else
                                scriptFile = scriptFile & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                            End If
                        Else
                            If Val(VideoGen.Width) > 1000 Then
                                resizer = "BilinearResize"
                            Else
                                resizer = "Lanczos4Resize"
                            End If
                            scriptFile = scriptFile & "DivXResize(Width, Height, 0, """ & resizer & """, WIDESCREEN)" & vbCrLf
                            scriptFile = scriptFile & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                        End If
                    End If
                End If

                scriptFile = scriptFile & "} " & vbCrLf
                scriptFile = scriptFile & "Catch(Err_Msg) {" & vbCrLf

                If language = "english" Then
                    scriptFile = scriptFile & "MessageClip(""Can't convert this movie"",720,480) " & vbCrLf
                Else
                    scriptFile = scriptFile & "MessageClip(""Não é possível converter este filme"",720,480) " & vbCrLf
                End If

                scriptFile = scriptFile & "} " & vbCrLf

                If ListBox2.Items.Count > 0 Then
                    If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                        scriptFile = scriptFile & "TextSub(""" & subSRT & """)" & vbCrLf
                    End If
                End If

                If AviInfo.frameRate = 25 And sourceAAC = True And regiaoOutput.SelectedIndex = 1 Then
                ElseIf regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource = True Then
                        scriptFile = scriptFile & "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else
                    If AviInfo.frameRate < 29 Then
                        scriptFile = scriptFile & "AssumeFPS(23.976,true)" & vbCrLf
                    End If
                End If

                If AviMonitor.Checked = True Then
                    scriptFile = scriptFile & "MonitorFilter" & vbCrLf
                End If
            End If
        Else

            scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll" & """)" & vbCrLf
            scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll" & """)" & vbCrLf
            scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll" & """)" & vbCrLf
            scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll" & """)" & vbCrLf
            scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll" & """)" & vbCrLf
            scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll" & """)" & vbCrLf
            scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll" & """)" & vbCrLf
            scriptFile = scriptFile & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll" & """)" & vbCrLf
            scriptFile = scriptFile & "Import(""" & startupfolder & "DVDAuthor\resize.avsi" & """)" & vbCrLf
            If badResolution = True Then
                scriptFile = scriptFile & JoinBadResVideos(False) & vbCrLf
            Else
                If ListBox1.Items.Count > 1 Then
                    scriptFile = scriptFile & JoinScripts() & vbCrLf
                Else
                    scriptFile = scriptFile & "FFmpegSource(""" & GetDosPath(targetFile) & """)" & vbCrLf
                End If
            End If
            scriptFile = scriptFile & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
            scriptFile = scriptFile & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbCrLf
            scriptFile = scriptFile & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
            scriptFile = scriptFile & "Width=" & opcoesDVD.width.ToString & vbCrLf
            If regiaoOutput.SelectedIndex = 0 Then
                scriptFile = scriptFile & "Height=576" & vbCrLf
            Else
                scriptFile = scriptFile & "Height=480" & vbCrLf
            End If
            scriptFile = scriptFile & "ConvertToyv12()" & vbCrLf
            If opcoesDVD.cores = True Then
                scriptFile = scriptFile & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
            End If
            scriptFile = scriptFile & "FadeIn(50)" & vbCrLf
            If interlaced.Checked = True Then
                scriptFile = scriptFile & "FieldDeinterlace()" & vbCrLf
            End If

            scriptFile = scriptFile & "Try { " & vbCrLf

            If opcoesDVD.opcao = 0 Then
                If Val(VideoGen.Width) > 1000 Then
                    resizer = "BilinearResize"
                Else
                    resizer = "Lanczos4Resize"
                End If
                scriptFile = scriptFile & "DivXResize(Width, Height, 0, """ & resizer & """, WIDESCREEN)" & vbCrLf
                scriptFile = scriptFile & "DivXBorders(Height, OVERSCAN)" & vbCrLf
            Else
                If VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                    scriptFile = scriptFile & "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                    scriptFile = scriptFile & "AddBorders(0,60,0,60)" & vbCrLf
                ElseIf Val(VideoGen.Width) > 1000 And DAR > 2.0 Then
                    scriptFile = scriptFile & "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                    scriptFile = scriptFile & "AddBorders(0,60,0,60)" & vbCrLf
                Else
                    If opcoesDVD.widescreen < 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            scriptFile = scriptFile & "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                        Else
                            scriptFile = scriptFile & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                        End If
                    Else
                        If Val(VideoGen.Width) > 1000 Then
                            resizer = "BilinearResize"
                        Else
                            resizer = "Lanczos4Resize"
                        End If
                        scriptFile = scriptFile & "DivXResize(Width, Height, 0, """ & resizer & """, WIDESCREEN)" & vbCrLf
                        scriptFile = scriptFile & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If
                End If
            End If

            scriptFile = scriptFile & "} " & vbCrLf
            scriptFile = scriptFile & "Catch(Err_Msg) {" & vbCrLf

            If language = "english" Then
                scriptFile = scriptFile & "MessageClip(""Can't convert this movie"",720,480) " & vbCrLf
            Else
                scriptFile = scriptFile & "MessageClip(""Não é possível converter este filme"",720,480) " & vbCrLf
            End If

            scriptFile = scriptFile & "} " & vbCrLf

            If ListBox2.Items.Count > 0 Then
                If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                    scriptFile = scriptFile & "TextSub(""" & subSRT & """)" & vbCrLf
                End If
            End If

            If AviInfo.frameRate = 25 And sourceAAC = True And regiaoOutput.SelectedIndex = 1 Then
            ElseIf regiaoOutput.SelectedIndex = 0 Then
                If NTSCsource = True Then
                    scriptFile = scriptFile & "AssumeFPS(25,true)" & vbCrLf
                End If
            Else
                If AviInfo.frameRate < 29 Then
                    scriptFile = scriptFile & "AssumeFPS(23.976,true)" & vbCrLf
                End If
            End If

            If AviMonitor.Checked = True Then
                scriptFile = scriptFile & "MonitorFilter" & vbCrLf
            End If
        End If
        Try
            ' The script is written as ISO-8859-1 and overwritten each call (append is False).
            ' That encoding stores the accented characters of the Portuguese message as single
            ' bytes. A write failure only shows a message box, and the method goes on to write the
            ' template.
            Using outScript As New StreamWriter(WorkingPath & "script.avs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
                outScript.Write(scriptFile)
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, _
                 MessageBoxIcon.Error)

        End Try


        Try
            ' The ECL text is trimmed of leading and trailing whitespace and also written as
            ' ISO-8859-1, replacing any earlier template.ecl. Errors are reported the same way as
            ' for the script.
            Dim outFile As New StreamWriter(WorkingPath & "template.ecl", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            outFile.Write(Trim(ECL_Texto))
            outFile.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, _
                 MessageBoxIcon.Error)

        End Try
    End Sub

End Class
