' Builds an AviSynth script and an encoder job template for the first source in ListBox1, and
' writes both into WorkingPath. Placeholders in the CCL.Text template are filled from form
' controls and shared fields: frame count, pass, bitrate, quantizer, region and aspect. The script
' is built as plain text. Its cleanup filters depend on opcoesDVD.denoiser and TemplateDenoiser,
' and its resize step depends on opcoesDVD.opcao, the VideoGen source size and getDAR(). The
' method also overwrites opcoesDVD.width and height with the DVD frame size. It writes script.avs
' first and template.ecl second.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no parameters and returns nothing; its results are the two files and the changed
    ''' opcoesDVD size. ListBox1 must hold an item, QuantCHAR must have a selection and
    ''' AviFiles(0,0) must hold a path. Otherwise Items(0), SelectedItem.ToString or
    ''' Path.GetFullPath throws before any file is written.
    ''' </summary>
    Private Sub prepareECL_SP1_MKV_AC3()

        Dim ListeDeFicheirs As String()
        ' Splitting on backslash leaves the file name as the last element. For example,
        ' C:\videos\my.movie.mkv gives C:, videos and my.movie.mkv.
        ListeDeFicheirs = Split(ListBox1.Items(0), "\")
        Dim baseName As String
        ' Drops the last four characters, which assumes a dot plus a three-letter extension, then
        ' turns any remaining dots into underscores. my.movie.mkv (12 characters) keeps Mid 1..8 =
        ' my.movie and becomes my_movie. A name shorter than four characters gives Mid a negative
        ' length, which raises an ArgumentException.
        baseName = Replace(Mid(ListeDeFicheirs(UBound(ListeDeFicheirs)), 1, Len(ListeDeFicheirs(UBound(ListeDeFicheirs))) - 4), ".", "_")
        ' Pass number written to #ENCODING PASS#. It stays empty if no pass button is checked.
        Dim framesatual As String = ""

        ' With no pass button checked, this default of 2 is what reaches #EXEC_MODE#.
        Dim jobmode As String = "2"
        Dim capacity As String
        Dim addfiles As String = ""

        Dim myTemp As String = ""
        Dim txtRadio As String = ""

        Dim matte As String = ""

        Dim cclString As String
        cclString = CCL.Text

        ' When frameCount is 0, totalFrames is used instead. The chosen value later becomes
        ' encode_last in the files section.
        If frameCount = 0 Then
            capacity = totalFrames
        Else
            capacity = frameCount
        End If

        ' Each pass check overwrites the previous one, so if several were checked, the last in
        ' pass1..pass4 order wins. Pass 1 alone gets job mode 0; passes 2 to 4 get mode 2 with
        ' pass numbers 1 to 3.
        If pass1.Checked = True Then
            framesatual = "0"
            jobmode = "0"
        End If

        If pass2.Checked = True Then
            framesatual = "1"
            jobmode = "2"
        End If

        If pass3.Checked = True Then
            framesatual = "2"
            jobmode = "2"
        End If

        If pass4.Checked = True Then
            framesatual = "3"
            jobmode = "2"
        End If

        ' The header is inserted first, so any placeholders inside it are also filled by the
        ' replacements that follow.
        cclString = Replace(cclString, "#ECL_HEADER#", pathDefs.headerCCE1)
        cclString = Replace(cclString, "#MAIN FILE#", baseName + ".avi")

        ' WorkingPath is concatenated with no separator, so it must already end in a backslash.
        ' The video and audio outputs use fixed names, while the .vaf and .i32 outputs carry
        ' baseName.
        cclString = Replace(cclString, "#MPV_OUTPUT#", WorkingPath & "video.mpv")

        cclString = Replace(cclString, "#VAF_OUTPUT#", WorkingPath & baseName & ".vaf")
        cclString = Replace(cclString, "#I32_OUTPUT#", WorkingPath & baseName & ".i32")
        cclString = Replace(cclString, "#MPA_OUTPUT#", WorkingPath & "audio.mpa")

        cclString = Replace(cclString, "#EXEC_MODE#", jobmode)

        cclString = Replace(cclString, "#ENCODING PASS#", framesatual)

        ' qchar is a shared field, so this also updates it for other code. With nothing selected,
        ' SelectedItem is Nothing and the ToString call throws.
        qchar = QuantCHAR.SelectedItem.ToString
        cclString = Replace(cclString, "#QCHAR#", qchar)

        ' The matrix option maps straight to 1 or 0 in the template.
        If ajustarMatriz.Checked = True Then
            cclString = Replace(cclString, "#AJUSTAR#", "1")
        Else
            cclString = Replace(cclString, "#AJUSTAR#", "0")
        End If


        ' And does not short-circuit, so all three conditions are always evaluated. The job
        ' bitrate is used only when jobs exist, joining is on and a job bitrate was typed. Min and
        ' max come from the same shared fields in both branches.
        If (jobsList.Items.Count > 0) And (JuntarJobs.Checked) And (txtBitrateJobs.Text <> "") Then
            cclString = Replace(cclString, "#BITRATE#", txtBitrateJobs.Text)
            cclString = Replace(cclString, "#MIN#", minbitrate)
            cclString = Replace(cclString, "#MAX#", maxbitrate)

            If pass1.Checked = True Then
                ' Only the first pass gets a computed quantizer factor. Later passes get a fixed
                ' 15 in this branch and a fixed 40 in the single-job branch.
                cclString = Replace(cclString, "#QFACTOR#", getJobsQFactor())
            Else
                cclString = Replace(cclString, "#QFACTOR#", "15")
            End If

        Else
            ' Single-job path: the bitrate comes from txtBitrate as typed, with no check for empty
            ' text.
            cclString = Replace(cclString, "#BITRATE#", txtBitrate.Text)
            cclString = Replace(cclString, "#MIN#", minbitrate)
            cclString = Replace(cclString, "#MAX#", maxbitrate)

            If pass1.Checked = True Then
                cclString = Replace(cclString, "#QFACTOR#", qfactor_recomendado.Text)
            Else
                cclString = Replace(cclString, "#QFACTOR#", "40")
            End If

        End If

        ' The audio stream index comes from the shared audioIndex; the audio output flag is always
        ' 0.
        cclString = Replace(cclString, "#AUDIOINDEX#", audioIndex)
        cclString = Replace(cclString, "#AUDIO_OUT#", "0")

        ' Index 0 is the 576-line output and any other index the 480-line one. The FPS and region
        ' codes are tied to that choice, so they must change together with the heights set further
        ' down.
        If regiaoOutput.SelectedIndex = 0 Then
            cclString = Replace(cclString, "#FPS#", "3")
            cclString = Replace(cclString, "#REGIAO#", "4")
        Else
            cclString = Replace(cclString, "#FPS#", "1")
            cclString = Replace(cclString, "#REGIAO#", "5")
        End If


        ' Any value other than 0 or 1 follows source_widescreen: 0 gives 2, anything else 3. A
        ' negative widescreen also changes the resize step below, which then stretches without
        ' borders.
        Select Case opcoesDVD.widescreen
            Case 0 ' 4/3
                txtRadio = "2"
            Case 1 ' 16/9
                txtRadio = "3"
            Case Else ' conforme a source, sem barras
                If opcoesDVD.source_widescreen = 0 Then
                    txtRadio = "2"
                Else
                    txtRadio = "3"
                End If
        End Select

        ' Margin, fill and resize are always written as 0. Only the aspect code and the height
        ' vary.
        cclString = Replace(cclString, "#MARGIN#", "0")
        cclString = Replace(cclString, "#RADIO#", txtRadio)
        If regiaoOutput.SelectedIndex = 0 Then
            cclString = Replace(cclString, "#ALTURA#", "576")
        Else
            cclString = Replace(cclString, "#ALTURA#", "480")
        End If

        cclString = Replace(cclString, "#FILL#", "0")
        cclString = Replace(cclString, "#RESIZE#", "0")


        ' Computed every time but used only when subtitles are burned in. This is the form of the
        ' path that is quoted into TextSub.
        Dim myLegendas = GetDosPath(WorkingPath & "legendas.srt")
        Dim ourAvs As String
        '------ actual file ------
        ourAvs = AviFiles(0, 0)

        ' GetFullPath resolves a relative entry against the current directory. The result is used
        ' only by the single-file FFmpegSource line.
        ourAvs = Path.GetFullPath(ourAvs)
        ' se nao mudar nada, vai com esta altura e largura . 
        Dim DAR As Double
        ' DAR is read only by the wide-source test in the resize tree, where a value above 2
        ' selects letterboxing.
        DAR = getDAR()

        ' Overwrites the shared frame size. The Width script variable and the height-minus-120
        ' letterbox sums read these values. For example, 576 - 120 = 456 plus AddBorders 60 + 60
        ' gives back 576, and 480 - 120 = 360 gives back 480.
        If regiaoOutput.SelectedIndex = 0 Then
            opcoesDVD.width = 720
            opcoesDVD.height = 576
        Else
            opcoesDVD.width = 720
            opcoesDVD.height = 480
        End If

        ' Set again before each DivXResize line, so its value never carries over between branches.
        Dim resize_type As String = ""


        ' There are four script variants. With the denoiser on, template 0 sharpens only, template
        ' 1 adds Deen, UnDot and Blockbuster, and any other template adds an extra light
        ' Blockbuster pass and uses aSharp(1,4). With the denoiser off, no cleanup filters are
        ' used. All four repeat the same source, resize, subtitle and frame-rate steps, so a
        ' change to any of those must be made four times.
        If opcoesDVD.denoiser = True Then
            If (opcoesDVD.TemplateDenoiser = 0) Then
                ' startupfolder is joined directly to DVDAuthor\, so it must end in a separator.
                ' Plugins and resize.avsi are loaded before any filter that needs them.
                myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbNewLine
                myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
                myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbNewLine
                myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
                myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
                myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
                myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine
                myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbNewLine
                myTemp &= "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine

                ' badResolution takes precedence over a multi-file list. Only a single file at
                ' normal resolution opens ourAvs directly with FFmpegSource.
                If badResolution Then
                    myTemp = myTemp & JoinBadResVideos(False) & vbNewLine
                Else
                    If ListBox1.Items.Count > 1 Then
                        myTemp = myTemp & JoinScripts() & vbNewLine
                    Else
                        myTemp = myTemp & "FFmpegSource(""" & GetDosPath(ourAvs) & """)" & vbNewLine
                    End If
                End If

                ' These lines set AviSynth script variables that the DivXResize and DivXBorders
                ' calls below read. AviSynth names are case-insensitive, so OVERSCAN there reads
                ' the Overscan set here.
                myTemp = myTemp & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbNewLine
                myTemp = myTemp & "Overscan=0" & vbNewLine
                myTemp = myTemp & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbNewLine
                myTemp = myTemp & "Width=" & opcoesDVD.width.ToString & vbNewLine
                ' Written as a literal, but it matches the opcoesDVD.height set above for the same
                ' region index.
                If regiaoOutput.SelectedIndex = 0 Then
                    myTemp = myTemp & "Height=576" & vbNewLine
                Else
                    myTemp = myTemp & "Height=480" & vbNewLine
                End If
                ' Colour conversion comes before sharpening, so aSharp receives YV12 input.
                myTemp = myTemp & "ConvertToyv12()" & vbNewLine
                myTemp = myTemp & "aSharp(2,2,-1,false)" & vbNewLine
                If opcoesDVD.cores = True Then
                    ' The hue, saturation, brightness and contrast values are inserted as their
                    ' text form, without range checks.
                    myTemp = myTemp & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbNewLine
                End If

                myTemp = myTemp & "FadeIn(50)" & vbNewLine
                ' Deinterlacing runs before the resize, so fields are handled at source height.
                ' FieldDeinterlace comes from the Decomb plugin loaded above.
                If interlaced.Checked = True Then
                    myTemp = myTemp & "FieldDeinterlace()" & vbNewLine
                End If
                ' The resize sits inside an AviSynth try block, so a failing resize gives a
                ' message clip instead of a script error.
                myTemp = myTemp & "Try { " & vbNewLine
                If opcoesDVD.opcao = 0 Then
                    ' Val reads the leading number of the width text and gives 0 for non-numeric
                    ' text, so an unknown width falls to Lanczos4Resize. Widths above 1000 use
                    ' BilinearResize.
                    If Val(VideoGen.Width) > 1000 Then
                        resize_type = "BilinearResize"
                    Else
                        resize_type = "Lanczos4Resize"
                    End If
                    myTemp = myTemp & "DivXResize(Width, Height, 0, """ & resize_type & """, WIDESCREEN)" & vbNewLine
                    myTemp = myTemp & "DivXBorders(Height, OVERSCAN)" & vbNewLine
                Else
                    ' Width and Height are compared as text, so only exactly 1280 and 544 match.
                    ' That size, and any source wider than 1000 with DAR above 2, is scaled to 720
                    ' by height minus 120 and padded with 60 lines top and bottom. For example,
                    ' 1280x544 to the 576-line region gives BilinearResize(720,456), then 720x576.
                    If (VideoGen.Width = "1280") And (VideoGen.Height = "544") Then
                        myTemp = myTemp & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                        myTemp = myTemp & "AddBorders(0,60,0,60)" & vbNewLine
                    Else
                        If (Val(VideoGen.Width) > 1000) And (DAR > 2) Then
                            myTemp = myTemp & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                            myTemp = myTemp & "AddBorders(0,60,0,60)" & vbNewLine
                        Else

                            ' A negative widescreen skips DivXResize and stretches straight to 720
                            ' by the output height, with no borders.
                            If opcoesDVD.widescreen < 0 Then
                                If Val(VideoGen.Width) > 1000 Then
                                    myTemp = myTemp & "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                                Else
                                    myTemp = myTemp & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                                End If
                            Else
                                If Val(VideoGen.Width) > 1000 Then
                                    resize_type = "BilinearResize"
                                Else
                                    resize_type = "Lanczos4Resize"
                                End If
                                myTemp = myTemp & "DivXResize(Width, Height, 0, """ & resize_type & """, WIDESCREEN)" & vbNewLine
                                myTemp = myTemp & "DivXBorders(Height, OVERSCAN)" & vbNewLine
                            End If
                        End If
                    End If
                End If
                myTemp = myTemp & "} " & vbNewLine
                ' On failure the clip becomes a 720x480 message in English or Portuguese,
                ' depending on language. That size is fixed even for the 576-line region.
                myTemp = myTemp & "Catch(Err_Msg) {" & vbNewLine

                If language = "english" Then
                    myTemp = myTemp & "MessageClip(""Can't convert this movie"",720,480) " & vbNewLine
                Else
                    myTemp = myTemp & "MessageClip(""Não é possível converter este filme"",720,480) " & vbNewLine
                End If

                myTemp = myTemp & "} " & vbNewLine

                ' Subtitles are burned in only when ListBox2 lists something, colarLegendas is set
                ' and legendas.srt exists in WorkingPath. TextSub comes from vsfilter and follows
                ' the resize, so it draws on the output frame.
                If ListBox2.Items.Count > 0 Then
                    If (colarLegendas And File.Exists(WorkingPath & "legendas.srt")) Then
                        myTemp &= "TextSub(""" & myLegendas & """)" & vbNewLine
                    End If
                End If

                ' The empty Then leaves the rate alone for a 25 fps AAC source going to index 1.
                ' Otherwise, a 576-line output with NTSCsource set is retimed to 25, and a
                ' 480-line output from a source below 29 fps to 23.976. Passing true makes
                ' AssumeFPS adjust the audio to keep sync. For example, a 25 fps non-AAC source to
                ' index 1 becomes 23.976, while a 29.97 source is left unchanged.
                If AviInfo.frameRate = 25 And sourceAAC And regiaoOutput.SelectedIndex = 1 Then
                Else
                    If regiaoOutput.SelectedIndex = 0 Then
                        ' PAL

                        If NTSCsource = True Then
                            myTemp &= "AssumeFPS(25,true)" & vbNewLine
                        End If
                    Else
                        ' NTSC
                        If AviInfo.frameRate < 29 Then
                            myTemp &= "AssumeFPS(23.976,true)" & vbNewLine
                        End If
                    End If
                End If

                ' Appended last, so the monitor sees the finished output of every filter above.
                If AviMonitor.Checked = True Then
                    myTemp &= "MonitorFilter" & vbNewLine
                End If

            Else
                'Normal
                If (opcoesDVD.TemplateDenoiser = 1) Then
                    ' Same steps as template 0, except that ConvertToyv12 comes straight after the
                    ' source, before the variables.
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbNewLine
                    myTemp &= "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine

                    If badResolution Then
                        myTemp = myTemp & JoinBadResVideos(False) & vbNewLine
                    Else
                        If ListBox1.Items.Count > 1 Then
                            myTemp = myTemp & JoinScripts() & vbNewLine
                        Else
                            myTemp = myTemp & "FFmpegSource(""" & GetDosPath(ourAvs) & """)" & vbNewLine
                        End If
                    End If

                    myTemp &= "ConvertToyv12()" & vbNewLine
                    myTemp = myTemp & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbNewLine
                    myTemp = myTemp & "Overscan=0" & vbNewLine
                    myTemp = myTemp & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbNewLine
                    myTemp = myTemp & "Width=" & opcoesDVD.width.ToString & vbNewLine
                    If regiaoOutput.SelectedIndex = 0 Then
                        myTemp = myTemp & "Height=576" & vbNewLine
                    Else
                        myTemp = myTemp & "Height=480" & vbNewLine
                    End If
                    ' Cleanup order is Deen, UnDot, aSharp, then Blockbuster with seed 2, which
                    ' adds noise after sharpening. All of it runs before colour, fade and resize.
                    myTemp &= "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbNewLine
                    myTemp &= "UnDot()" & vbNewLine
                    myTemp &= "aSharp(2,2,-1,false)" & vbNewLine
                    myTemp &= "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbNewLine
                    If opcoesDVD.cores = True Then
                        myTemp = myTemp & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbNewLine
                    End If
                    myTemp &= "FadeIn(50)" & vbNewLine
                    If interlaced.Checked = True Then
                        myTemp &= "FieldDeinterlace()" & vbNewLine
                    End If
                    myTemp = myTemp & "Try { " & vbNewLine
                    ' Same resize decision tree as the template 0 branch; edits must be mirrored
                    ' in all four copies.
                    If opcoesDVD.opcao = 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            resize_type = "BilinearResize"
                        Else
                            resize_type = "Lanczos4Resize"
                        End If
                        myTemp = myTemp & "DivXResize(Width, Height, 0, """ & resize_type & """, WIDESCREEN)" & vbNewLine
                        myTemp = myTemp & "DivXBorders(Height, OVERSCAN)" & vbNewLine
                    Else

                        If (VideoGen.Width = "1280") And (VideoGen.Height = "544") Then
                            myTemp = myTemp & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                            myTemp = myTemp & "AddBorders(0,60,0,60)" & vbNewLine
                        Else
                            If (Val(VideoGen.Width) > 1000) And (DAR > 2) Then
                                myTemp = myTemp & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                                myTemp = myTemp & "AddBorders(0,60,0,60)" & vbNewLine
                            Else
                                If opcoesDVD.widescreen < 0 Then
                                    If Val(VideoGen.Width) > 1000 Then
                                        myTemp = myTemp & "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                                    Else
                                        myTemp = myTemp & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                                    End If
                                Else


                                    If Val(VideoGen.Width) > 1000 Then
                                        resize_type = "BilinearResize"
                                    Else
                                        resize_type = "Lanczos4Resize"
                                    End If
                                    myTemp = myTemp & "DivXResize(Width, Height, 0, """ & resize_type & """, WIDESCREEN)" & vbNewLine
                                    myTemp = myTemp & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                                End If
                            End If
                        End If
                    End If
                    myTemp = myTemp & "} " & vbNewLine
                    myTemp = myTemp & "Catch(Err_Msg) {" & vbNewLine

                    If language = "english" Then
                        myTemp = myTemp & "MessageClip(""Can't convert this movie"",720,480) " & vbNewLine
                    Else
                        myTemp = myTemp & "MessageClip(""Não é possível converter este filme"",720,480) " & vbNewLine
                    End If

                    myTemp = myTemp & "} " & vbNewLine

                    ' Same subtitle conditions as the template 0 branch.
                    If ListBox2.Items.Count > 0 Then
                        If (colarLegendas And File.Exists(WorkingPath & "legendas.srt")) Then
                            myTemp &= "TextSub(""" & myLegendas & """)" & vbNewLine
                        End If
                    End If

                    ' Same frame-rate rules as the template 0 branch. The empty Then covers the 25
                    ' fps AAC source going to index 1.
                    If AviInfo.frameRate = 25 And sourceAAC And regiaoOutput.SelectedIndex = 1 Then
                    Else
                        If regiaoOutput.SelectedIndex = 0 Then
                            ' PAL

                            If NTSCsource = True Then
                                myTemp &= "AssumeFPS(25,true)" & vbNewLine
                            End If
                        Else
                            ' NTSC
                            If AviInfo.frameRate < 29 Then
                                myTemp &= "AssumeFPS(23.976,true)" & vbNewLine
                            End If
                        End If
                    End If


                    If AviMonitor.Checked = True Then
                        myTemp &= "MonitorFilter" & vbNewLine
                    End If


                Else
                    ' Any TemplateDenoiser value other than 0 or 1 lands here. A light Blockbuster
                    ' pass (detail_max=3, variance=0.1, seed 1) runs before Deen and the colour
                    ' conversion. A stronger one (detail_max=10, variance=0.3, seed 2) follows
                    ' Tweak.
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine
                    myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbNewLine
                    myTemp &= "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine

                    If badResolution Then
                        myTemp = myTemp & JoinBadResVideos(False) & vbNewLine
                    Else
                        If ListBox1.Items.Count > 1 Then
                            myTemp = myTemp & JoinScripts() & vbNewLine
                        Else
                            myTemp = myTemp & "FFmpegSource(""" & GetDosPath(ourAvs) & """)" & vbNewLine
                        End If
                    End If

                    myTemp = myTemp & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbNewLine
                    myTemp = myTemp & "Overscan=0" & vbNewLine
                    myTemp = myTemp & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbNewLine
                    myTemp = myTemp & "Width=" & opcoesDVD.width.ToString & vbNewLine
                    If regiaoOutput.SelectedIndex = 0 Then
                        myTemp = myTemp & "Height=576" & vbNewLine
                    Else
                        myTemp = myTemp & "Height=480" & vbNewLine
                    End If
                    ' Runs before ConvertToyv12, so this first Blockbuster pass sees the clip in
                    ' whatever colour format the source step delivered.
                    myTemp &= "Blockbuster(method=""noise"",detail_min=1,detail_max=3,variance=0.1,seed=1)" & vbNewLine
                    myTemp &= "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbNewLine
                    myTemp &= "ConvertToyv12()" & vbNewLine
                    ' aSharp gets two arguments here instead of the four used in the other
                    ' templates.
                    myTemp &= "aSharp(1,4)" & vbNewLine
                    myTemp &= "UnDot()" & vbNewLine
                    If opcoesDVD.cores = True Then
                        myTemp = myTemp & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbNewLine
                    End If
                    myTemp &= "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbNewLine
                    myTemp &= "FadeIn(50)" & vbNewLine
                    If interlaced.Checked = True Then
                        myTemp &= "FieldDeinterlace()" & vbNewLine
                    End If
                    myTemp = myTemp & "Try { " & vbNewLine
                    ' Same resize decision tree as the other denoiser branches.
                    If opcoesDVD.opcao = 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            resize_type = "BilinearResize"
                        Else
                            resize_type = "Lanczos4Resize"
                        End If
                        myTemp = myTemp & "DivXResize(Width, Height, 0, """ & resize_type & """, WIDESCREEN)" & vbNewLine
                        myTemp = myTemp & "DivXBorders(Height, OVERSCAN)" & vbNewLine
                    Else

                        If (VideoGen.Width = "1280") And (VideoGen.Height = "544") Then
                            myTemp = myTemp & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                            myTemp = myTemp & "AddBorders(0,60,0,60)" & vbNewLine
                        Else
                            If (Val(VideoGen.Width) > 1000) And (DAR > 2) Then
                                myTemp = myTemp & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                                myTemp = myTemp & "AddBorders(0,60,0,60)" & vbNewLine
                            Else
                                If opcoesDVD.widescreen < 0 Then
                                    If Val(VideoGen.Width) > 1000 Then
                                        myTemp = myTemp & "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                                    Else
                                        myTemp = myTemp & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                                    End If
                                Else


                                    If Val(VideoGen.Width) > 1000 Then
                                        resize_type = "BilinearResize"
                                    Else
                                        resize_type = "Lanczos4Resize"
                                    End If
                                    myTemp = myTemp & "DivXResize(Width, Height, 0, """ & resize_type & """, WIDESCREEN)" & vbNewLine
                                    myTemp = myTemp & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                                End If
                            End If
                        End If
                    End If
                    myTemp = myTemp & "} " & vbNewLine
                    myTemp = myTemp & "Catch(Err_Msg) {" & vbNewLine

                    If language = "english" Then
                        myTemp = myTemp & "MessageClip(""Can't convert this movie"",720,480) " & vbNewLine
                    Else
                        myTemp = myTemp & "MessageClip(""Não é possível converter este filme"",720,480) " & vbNewLine
                    End If

                    myTemp = myTemp & "} " & vbNewLine

                    ' Same subtitle conditions as the other branches.
                    If ListBox2.Items.Count > 0 Then
                        If (colarLegendas And File.Exists(WorkingPath & "legendas.srt")) Then
                            myTemp &= "TextSub(""" & myLegendas & """)" & vbNewLine
                        End If
                    End If

                    ' Same frame-rate rules as the other branches.
                    If AviInfo.frameRate = 25 And sourceAAC And regiaoOutput.SelectedIndex = 1 Then
                    Else
                        If regiaoOutput.SelectedIndex = 0 Then
                            ' PAL

                            If NTSCsource = True Then
                                myTemp &= "AssumeFPS(25,true)" & vbNewLine
                            End If
                        Else
                            ' NTSC
                            If AviInfo.frameRate < 29 Then
                                myTemp &= "AssumeFPS(23.976,true)" & vbNewLine
                            End If
                        End If
                    End If


                    If AviMonitor.Checked = True Then
                        myTemp &= "MonitorFilter" & vbNewLine
                    End If

                End If


            End If
        Else
            ' Denoiser off: no Deen, UnDot, aSharp or Blockbuster calls are emitted, although the
            ' same plugins are still loaded.
            myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbNewLine
            myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
            myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbNewLine
            myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
            myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
            myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
            myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine
            myTemp &= "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbNewLine
            myTemp &= "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine

            ' Source selection matches the other branches: badResolution first, then several
            ' files, then the single FFmpegSource file.
            If badResolution Then
                myTemp = myTemp & JoinBadResVideos(False) & vbNewLine
            Else
                If ListBox1.Items.Count > 1 Then
                    myTemp = myTemp & JoinScripts() & vbNewLine
                Else
                    myTemp = myTemp & "FFmpegSource(""" & GetDosPath(ourAvs) & """)" & vbNewLine
                End If
            End If

            myTemp = myTemp & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbNewLine
            myTemp = myTemp & "Overscan=0" & vbNewLine
            myTemp = myTemp & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbNewLine
            myTemp = myTemp & "Width=" & opcoesDVD.width.ToString & vbNewLine
            If regiaoOutput.SelectedIndex = 0 Then
                myTemp = myTemp & "Height=576" & vbNewLine
            Else
                myTemp = myTemp & "Height=480" & vbNewLine
            End If
            ' Conversion to YV12 is the only processing before colour and fade in this variant.
            myTemp &= "ConvertToyv12()" & vbNewLine
            If opcoesDVD.cores = True Then
                myTemp = myTemp & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbNewLine
            End If

            myTemp &= "FadeIn(50)" & vbNewLine
            If interlaced.Checked = True Then
                myTemp &= "FieldDeinterlace()" & vbNewLine
            End If
            myTemp = myTemp & "Try { " & vbNewLine
            ' Same resize decision tree as the denoiser branches.
            If opcoesDVD.opcao = 0 Then
                If Val(VideoGen.Width) > 1000 Then
                    resize_type = "BilinearResize"
                Else
                    resize_type = "Lanczos4Resize"
                End If
                myTemp = myTemp & "DivXResize(Width, Height, 0, """ & resize_type & """, WIDESCREEN)" & vbNewLine
                myTemp = myTemp & "DivXBorders(Height, OVERSCAN)" & vbNewLine
            Else
                ' An exact 1280x544 source or a wide source with DAR above 2 is letterboxed. For
                ' example, with 480 lines, BilinearResize(720,360) plus 60 + 60 borders gives
                ' 720x480.
                If (VideoGen.Width = "1280") And (VideoGen.Height = "544") Then
                    myTemp = myTemp & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                    myTemp = myTemp & "AddBorders(0,60,0,60)" & vbNewLine
                Else
                    If (Val(VideoGen.Width) > 1000) And (DAR > 2) Then
                        myTemp = myTemp & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                        myTemp = myTemp & "AddBorders(0,60,0,60)" & vbNewLine
                    Else
                        If opcoesDVD.widescreen < 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                myTemp = myTemp & "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                            Else
                                myTemp = myTemp & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                            End If
                        Else

                            If Val(VideoGen.Width) > 1000 Then
                                resize_type = "BilinearResize"
                            Else
                                resize_type = "Lanczos4Resize"
                            End If
                            myTemp = myTemp & "DivXResize(Width, Height, 0, """ & resize_type & """, WIDESCREEN)" & vbNewLine
                            myTemp = myTemp & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                        End If
                    End If
                End If
            End If
            myTemp = myTemp & "} " & vbNewLine
            myTemp = myTemp & "Catch(Err_Msg) {" & vbNewLine

            ' The failure message follows language, and its size is fixed at 720x480.
            If language = "english" Then
                myTemp = myTemp & "MessageClip(""Can't convert this movie"",720,480) " & vbNewLine
            Else
                myTemp = myTemp & "MessageClip(""Não é possível converter este filme"",720,480) " & vbNewLine
            End If

            myTemp = myTemp & "} " & vbNewLine

            ' Same subtitle conditions as the denoiser branches.
            If ListBox2.Items.Count > 0 Then
                If (colarLegendas And File.Exists(WorkingPath & "legendas.srt")) Then
                    myTemp &= "TextSub(""" & myLegendas & """)" & vbNewLine
                End If
            End If

            ' Same frame-rate rules as the denoiser branches.
            If AviInfo.frameRate = 25 And sourceAAC And regiaoOutput.SelectedIndex = 1 Then
            Else
                If regiaoOutput.SelectedIndex = 0 Then
                    ' PAL

                    If NTSCsource = True Then
                        myTemp &= "AssumeFPS(25,true)" & vbNewLine
                    End If
                Else
                    ' NTSC
                    If AviInfo.frameRate < 29 Then
                        myTemp &= "AssumeFPS(23.976,true)" & vbNewLine
                    End If
                End If
            End If


            ' MonitorFilter stays the last line of the script in every variant.
            If AviMonitor.Checked = True Then
                myTemp &= "MonitorFilter" & vbNewLine
            End If

        End If


        ' If the write fails, the error is shown and no template.ecl is written, so none points at
        ' a script.avs that was not updated. Characters outside Latin-1 in paths or messages are
        ' written as replacement characters.
        Dim myStream As StreamWriter = Nothing
        Try
            ' False truncates any existing script.avs instead of appending. The same Latin-1
            ' encoding is used for template.ecl.
            myStream = New StreamWriter(WorkingPath & "script.avs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            myStream.Write(myTemp)
        Catch objError As Exception
            MessageBox.Show(objError.Message(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Finally still runs after Exit Sub, so a writer that was created is closed.
            Exit Sub
        Finally
            ' Closing the writer flushes the buffered text to disk.
            If myStream IsNot Nothing Then myStream.Close()
        End Try

        ' generate the files section


        addfiles = addfiles & "[file]" & vbNewLine
        ' The single [file] entry points at the script just written and covers frames 0 to
        ' capacity. For example, a capacity of 1500 gives encode_first=0 and encode_last=1500. The
        ' trailing blank line ends the section.
        addfiles = addfiles & "name=" & WorkingPath & "script.avs" & vbNewLine
        addfiles = addfiles & "stream_no=0" & vbNewLine
        addfiles = addfiles & "encode_first=0" & vbNewLine
        addfiles = addfiles & "encode_last=" & capacity & vbNewLine & vbNewLine

        ' #FILES# is filled only after the script exists on disk; it is the last placeholder
        ' replaced.
        cclString = Replace(cclString, "#FILES#", addfiles)

        Dim myStream2 As StreamWriter = Nothing
        Try
            ' A failure here is reported, but script.avs stays on disk. Trim removes leading and
            ' trailing spaces from the filled template before it is written.
            myStream2 = New StreamWriter(WorkingPath & "template.ecl", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            myStream2.Write(Trim(cclString))
        Catch objError As Exception
            MessageBox.Show(objError.Message(), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If myStream2 IsNot Nothing Then myStream2.Close()
        End Try

    End Sub

End Class
