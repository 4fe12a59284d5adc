' Prepares a trial encode and supports the rest of the form's work. SimularECL_SP1 fills the
' template text held in CCL with output paths, bitrates, region, aspect and pass values. It also
' writes script.avs, an AviSynth script that loads plugins, joins the sources, trims a sample
' range and applies the chosen filters, then writes template.ecl, whose #FILES# block points at
' that script. Both files go to WorkingPath and depend on shared form state such as opcoesDVD,
' startupfolder, language and the region combo. The remaining routines cancel running threads and
' processes, show notifications, and provide file helpers: short paths, recursive deletion,
' pruning extra .ac3 files, an audio delay estimate, a "?v=" id extractor and a file-size reader.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Text
Imports System.Threading
Imports System.Math
Imports System.Security.AccessControl

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    'parametros do multipass VBR usado na duas passagens de encoding

    Private Sub SimularECL_SP1(ByVal passos As Integer, ByVal tamanho As Integer)
        ' Builds the pair of files for one pass: passos picks the pass and mode values, and
        ' tamanho becomes encode_last. Each file is overwritten on every call. A failed write only
        ' shows a message box and execution continues, so template.ecl is still written even when
        ' script.avs could not be.
        Dim audio As String()

        ' Only the first ListBox1 item is used; splitting on backslash leaves the file name as the
        ' last element.
        audio = Split(CStr(ListBox1.Items.Item(0)), "\")
        Dim audio1 As String
        audio1 = ""

        Dim Mode As String
        Mode = "2"

        Dim legendas As String
        legendas = ""

        Dim temp As String
        temp = ""

        Dim fps As String
        fps = ""

        Dim Radio As String
        Radio = ""

        Dim fullPath As String

        Dim conteudoTemplate As String
        conteudoTemplate = ""

        conteudoTemplate = CCL.Text

        Dim tamanhoString As String
        tamanhoString = CStr(tamanho)

        Dim nomeVideo As String

        ' Drops the last four characters and turns the remaining dots into underscores, e.g.
        ' "C:\v\my.clip.avi" gives "my_clip".
        nomeVideo = Replace(Mid(audio((UBound(audio))), 1, Len(audio(UBound(audio))) - 4), ".", "_")


        ' passos 1 gives pass "0" and mode "0", passos 2 gives pass "1" and mode "2"; any other
        ' value leaves the pass empty and the mode at "2".
        If passos = 1 Then
            audio1 = "0"
            Mode = "0"
        End If

        If passos = 2 Then
            audio1 = "1"
            Mode = "2"
        End If

        ' Replace swaps every occurrence of a placeholder; a placeholder the template lacks is
        ' ignored, and any placeholder not handled here stays in the output literally.
        conteudoTemplate = Replace(conteudoTemplate, "#ECL_HEADER#", pathDefs.headerCCE1)
        conteudoTemplate = Replace(conteudoTemplate, "#MAIN FILE#", nomeVideo + ".avi")


        conteudoTemplate = Replace(conteudoTemplate, "#MPV_OUTPUT#", WorkingPath + "video.mpv")
        conteudoTemplate = Replace(conteudoTemplate, "#VAF_OUTPUT#", WorkingPath + nomeVideo + ".vaf")
        conteudoTemplate = Replace(conteudoTemplate, "#I32_OUTPUT#", WorkingPath + nomeVideo + ".i32")


        conteudoTemplate = Replace(conteudoTemplate, "#MPA_OUTPUT#", WorkingPath + "audio.mpa")
        conteudoTemplate = Replace(conteudoTemplate, "#EXEC_MODE#", Mode)
        conteudoTemplate = Replace(conteudoTemplate, "#ENCODING PASS#", audio1)

        conteudoTemplate = Replace(conteudoTemplate, "#BITRATE#", txtBitrate.Text)

        conteudoTemplate = Replace(conteudoTemplate, "#MIN#", minbitrate)
        conteudoTemplate = Replace(conteudoTemplate, "#MAX#", maxbitrate)

        If ajustarMatriz.Checked Then
            conteudoTemplate = Replace(conteudoTemplate, "#AJUSTAR#", "1")
        Else
            conteudoTemplate = Replace(conteudoTemplate, "#AJUSTAR#", "0")
        End If

        ' Uses the recommended Q factor only when pass1 is checked, otherwise a fixed 40.
        If pass1.Checked Then
            conteudoTemplate = Replace(conteudoTemplate, "#QFACTOR#", qfactor_recomendado.Text)
        Else
            conteudoTemplate = Replace(conteudoTemplate, "#QFACTOR#", "40")
        End If

        conteudoTemplate = Replace(conteudoTemplate, "#AUDIOINDEX#", CStr(audioIndex))

        conteudoTemplate = Replace(conteudoTemplate, "#AUDIO_OUT#", "0")


        ' Region index 0 chooses one pair of FPS/REGIAO codes (and 576 lines below); every other
        ' index, including -1 with no selection, chooses the other pair and 480.
        If regiaoOutput.SelectedIndex = 0 Then
            conteudoTemplate = Replace(conteudoTemplate, "#FPS#", "3")
            conteudoTemplate = Replace(conteudoTemplate, "#REGIAO#", "4")
        Else
            conteudoTemplate = Replace(conteudoTemplate, "#FPS#", "1")
            conteudoTemplate = Replace(conteudoTemplate, "#REGIAO#", "5")
        End If


        ' widescreen 0 maps to "2" and 1 to "3"; any other value defers to source_widescreen,
        ' where 0 gives "2" and anything else "3".
        Select Case opcoesDVD.widescreen
            Case 0
                Radio = "2"
            Case 1
                Radio = "3"
            Case Else
                If opcoesDVD.source_widescreen = 0 Then
                    Radio = "2"
                Else
                    Radio = "3"
                End If
        End Select

        conteudoTemplate = Replace(conteudoTemplate, "#MARGIN#", "0")
        conteudoTemplate = Replace(conteudoTemplate, "#RADIO#", Radio)


        If regiaoOutput.SelectedIndex = 0 Then
            conteudoTemplate = Replace(conteudoTemplate, "#ALTURA#", "576")
        Else
            conteudoTemplate = Replace(conteudoTemplate, "#ALTURA#", "480")
        End If


        conteudoTemplate = Replace(conteudoTemplate, "#FILL#", "0")

        conteudoTemplate = Replace(conteudoTemplate, "#RESIZE#", "0")

        ' Short form of the subtitle path, used by every TextSub line below so the script gets a
        ' path without spaces.
        fullPath = GetDosPath(WorkingPath + "legendas.srt")


        ' Four script variants follow. They share the plugin loads, the source join, Trim, the
        ' script variables and the whole tail from ConvertToyv12 onward; they differ only in the
        ' filter chain placed between Height= and ConvertToyv12.
        If opcoesDVD.denoiser Then
            If opcoesDVD.TemplateDenoiser = 0 Then
                temp = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" + vbCrLf
                temp = temp & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" + vbCrLf
                ' badResolution selects JoinBadResVideos(False) instead of JoinScripts to emit the
                ' lines that open and join the source clips.
                If badResolution = True Then
                    temp = temp & JoinBadResVideos(False) & vbCrLf
                Else
                    temp = temp & JoinScripts() & vbCrLf
                End If


                ' Keeps only frames 4000 to 8000 of the joined source, so the trial encodes a
                ' sample; frame numbers in the [file] block then count from the start of this
                ' trimmed clip.
                temp = temp & "Trim(4000,8000)" & vbCrLf

                ' These become script variables; the DivXResize and DivXBorders lines below read
                ' WIDESCREEN, Width, Height and OVERSCAN by name.
                temp = temp & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                temp = temp & "Overscan=0" & vbCrLf
                temp = temp & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf

                temp = temp & "Width=" & opcoesDVD.width.ToString & vbCrLf
                temp = temp & "Height=" & opcoesDVD.height.ToString & vbCrLf

                ' Template 0 adds only sharpening before the optional colour tweak.
                temp = temp & "aSharp(2,2,-1,false)" & vbCrLf
                If opcoesDVD.cores Then
                    temp = temp & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If

                temp = temp & "ConvertToyv12()" & vbCrLf
                temp = temp & "FadeIn(50)" & vbCrLf
                If interlaced.Checked Then
                    temp = temp & "FieldDeinterlace()" & vbCrLf
                End If
                ' A negative widescreen value resizes straight to 720 by opcoesDVD.height with no
                ' borders; otherwise the functions imported from resize.avsi resize and pad.
                If opcoesDVD.widescreen < 0 Then
                    temp = temp & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                Else
                    temp = temp & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                    temp = temp & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                End If

                ' Subtitles are burned in only when ListBox2 has entries, colarLegendas is set and
                ' legendas.srt exists; with VB And, both conditions are evaluated.
                If ListBox2.Items.Count > 0 Then
                    If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                        temp = temp + "TextSub(""" & fullPath & """)" & vbCrLf
                    End If
                End If


                ' For region index 0, an NTSC source is retimed to 25 fps; for other regions, a
                ' source under 29 fps (for example 25) is retimed to 23.976, while 29.97 sources
                ' are left as they are.
                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then
                        temp = temp + "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else
                    If AviInfo.frameRate < 29 Then
                        temp = temp + "AssumeFPS(23.976,true)" & vbCrLf
                    End If
                End If

            ElseIf opcoesDVD.TemplateDenoiser = 1 Then
                temp = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbCrLf
                temp = temp & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" + vbCrLf
                temp = temp & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" + vbCrLf

                If badResolution = True Then
                    temp = temp & JoinBadResVideos(False) & vbCrLf
                Else
                    temp = temp & JoinScripts() & vbCrLf
                End If

                temp = temp & "Trim(4000,8000)" & vbCrLf

                temp = temp & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                temp = temp & "Overscan=0" & vbCrLf
                temp = temp & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf

                temp = temp & "Width=" & opcoesDVD.width.ToString & vbCrLf
                temp = temp & "Height=" & opcoesDVD.height.ToString & vbCrLf


                ' Template 1 chain order: Deen, UnDot, sharpening, then Blockbuster noise, all
                ' before the optional Tweak.
                temp = temp & "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                temp = temp & "UnDot()" & vbCrLf
                temp = temp & "aSharp(2,2,-1,false)" & vbCrLf
                temp = temp & "Blockbuster(method=" & """noise""" & ",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf

                If opcoesDVD.cores Then
                    temp = temp & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If

                temp = temp & "ConvertToyv12()" & vbCrLf
                temp = temp & "FadeIn(50)" & vbCrLf
                If interlaced.Checked Then
                    temp = temp & "FieldDeinterlace()" & vbCrLf
                End If
                If opcoesDVD.widescreen < 0 Then
                    temp = temp & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                Else
                    temp = temp & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                    temp = temp & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                End If


                If ListBox2.Items.Count > 0 Then
                    If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                        temp = temp + "TextSub(""" & fullPath & """)" & vbCrLf
                    End If
                End If

                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then
                        temp = temp + "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else
                    If AviInfo.frameRate < 29 Then
                        temp = temp + "AssumeFPS(23.976,true)" & vbCrLf
                    End If
                End If

            Else
                temp = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbCrLf
                temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbCrLf
                temp = temp & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" + vbCrLf
                temp = temp & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" + vbCrLf

                If badResolution = True Then
                    temp = temp & JoinBadResVideos(False) & vbCrLf
                Else
                    temp = temp & JoinScripts() & vbCrLf
                End If


                temp = temp & "Trim(4000,8000)" & vbCrLf

                temp = temp & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                temp = temp & "Overscan=0" & vbCrLf
                temp = temp & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf

                temp = temp & "Width=" & opcoesDVD.width.ToString & vbCrLf
                temp = temp & "Height=" & opcoesDVD.height.ToString & vbCrLf


                ' Remaining templates: a light Blockbuster pass first, then Deen, a milder aSharp
                ' and UnDot, and a second, stronger Blockbuster after the colour tweak.
                temp = temp & "Blockbuster(method=" & """noise""" & ",detail_min=1,detail_max=3,variance=0.1,seed=1)" & vbCrLf
                temp = temp & "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                temp = temp & "aSharp(1,4)" & vbCrLf
                temp = temp & "UnDot()" & vbCrLf


                If opcoesDVD.cores Then
                    temp = temp & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If

                temp = temp & "Blockbuster(method=" & """noise""" & ",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf


                temp = temp & "ConvertToyv12()" & vbCrLf
                temp = temp & "FadeIn(50)" & vbCrLf
                If interlaced.Checked Then
                    temp = temp & "FieldDeinterlace()" & vbCrLf
                End If

                If opcoesDVD.widescreen < 0 Then
                    temp = temp & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                Else
                    temp = temp & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                    temp = temp & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                End If


                If ListBox2.Items.Count > 0 Then
                    If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                        temp = temp + "TextSub(""" & fullPath & """)" & vbCrLf
                    End If
                End If

                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then
                        temp = temp + "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else
                    If AviInfo.frameRate < 29 Then
                        temp = temp + "AssumeFPS(23.976,true)" & vbCrLf
                    End If
                End If
            End If
        Else

            ' Without the denoiser, the only filter before conversion is the optional Tweak.
            temp = "LoadPlugin(""" + startupfolder + "DVDAuthor\blockbuster.dll"")" + vbCrLf
            temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\deen.dll"")" + vbCrLf
            temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\aSharp.dll"")" + vbCrLf
            temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\Decomb.dll"")" + vbCrLf
            temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\UnDot.dll"")" + vbCrLf
            temp = temp + "LoadPlugin(""" + startupfolder + "DVDAuthor\vsfilter.dll"")" + vbCrLf
            temp = temp & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" + vbCrLf
            temp = temp & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" + vbCrLf


            If badResolution = True Then
                temp = temp & JoinBadResVideos(False) & vbCrLf
            Else
                temp = temp & JoinScripts() & vbCrLf
            End If

            temp = temp & "Trim(4000,8000)" & vbCrLf

            temp = temp & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
            temp = temp & "Overscan=0" & vbCrLf
            temp = temp & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf

            temp = temp & "Width=" & opcoesDVD.width.ToString & vbCrLf
            temp = temp & "Height=" & opcoesDVD.height.ToString & vbCrLf

            If opcoesDVD.cores Then
                temp = temp & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
            End If

            temp = temp & "ConvertToyv12()" & vbCrLf
            temp = temp & "FadeIn(50)" & vbCrLf
            If interlaced.Checked Then
                temp = temp & "FieldDeinterlace()" & vbCrLf
            End If
            If opcoesDVD.widescreen < 0 Then
                temp = temp & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
            Else
                temp = temp & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                temp = temp & "DivXBorders(Height, OVERSCAN)" & vbCrLf
            End If

            If ListBox2.Items.Count > 0 Then
                If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                    temp = temp + "TextSub(""" & fullPath & """)" & vbCrLf
                End If
            End If

            If regiaoOutput.SelectedIndex = 0 Then
                If NTSCsource Then
                    temp = temp + "AssumeFPS(25,true)" & vbCrLf
                End If
            Else
                If AviInfo.frameRate < 29 Then
                    temp = temp + "AssumeFPS(23.976,true)" & vbCrLf
                End If
            End If
        End If

        Try

            ' Written in ISO-8859-1, the same encoding used for template.ecl below.
            Dim sw As New StreamWriter(WorkingPath + "script.avs", False, Encoding.GetEncoding("iso-8859-1"))
            sw.Write(temp)
            sw.Close()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Dim temp2 As String

        ' Example: tamanho 4000 produces encode_last=4000 followed by a blank line, and this whole
        ' block replaces #FILES#.
        temp2 = "[file]" & vbCrLf
        temp2 &= "name=" + WorkingPath + "script.avs" + vbCrLf
        temp2 &= "stream_no=0" + vbCrLf
        temp2 &= "encode_first=0" + vbCrLf
        temp2 &= "encode_last=" + tamanhoString & vbCrLf & vbCrLf

        conteudoTemplate = Replace(conteudoTemplate, "#FILES#", temp2)

        Try
            Dim sw2 As New StreamWriter(WorkingPath + "template.ecl", False, Encoding.GetEncoding("iso-8859-1"))
            ' Trim strips leading and trailing spaces from the finished template before it is
            ' saved.
            sw2.Write(Trim(conteudoTemplate))
            sw2.Close()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels the running work after confirmation, then resets the frame counters and re-runs
    ''' protegerEncoder.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        ' With Resume Next, a failing step is skipped and the rest still runs, for example when
        ' Kill hits a process that has already exited.
        On Error Resume Next

        Dim answer As Integer

        ' Only when Button5 is disabled does the handler prompt and tear down work; otherwise it
        ' goes straight to the counter reset at the end.
        If Not Button5.Enabled Then

            If language = "english" Then
                answer = MessageBox.Show("Are you sure you want to cancel ?", "Warning !", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            Else
                answer = MessageBox.Show("Deseja mesmo cancelar ?", "Atenção !", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            End If

            ' The dialog defaults to its second button, so pressing Enter answers No and leaves
            ' everything running.
            If answer = vbNo Then Exit Sub

            frameCount = 0

            TabProgramMain.SelectedTab = TabProgramMain.TabPages(0)
            ' Each worker thread is aborted only if it exists and is still alive.
            If Not IsNothing(Thread1) Then
                If Thread1.IsAlive = True Then
                    Thread1.Abort()

                End If
            End If
            If Not IsNothing(Thread2) Then
                If Thread2.IsAlive = True Then
                    Thread2.Abort()
                End If
            End If
            If Not IsNothing(Thread3) Then
                If Thread3.IsAlive = True Then
                    Thread3.Abort()
                End If
            End If
            ' Processes are killed without an alive check; any error is absorbed by Resume Next.
            If Not IsNothing(myProcess) Then
                myProcess.Kill()
                myProcess.Dispose()
                myProcess.Close()
            End If

            If Not IsNothing(myProcess2) Then
                myProcess2.Kill()
                myProcess2.Dispose()
                myProcess2.Close()
            End If

            ' Restores the idle UI: clears the status list, shows ListBox1 again and re-enables
            ' the first tab.
            statusLista.Items.Clear()
            UserBox.Visible = False
            ListBox1.Visible = True
            TabProgramMain.TabPages(0).Enabled = True
            desproteger()

        End If

        ' Runs on both paths, whether or not anything was cancelled.
        totalFrames = 0
        frameCount = 0
        protegerEncoder()
        Application.DoEvents()
    End Sub


    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim credits As New frmCreditos(language)
        credits.Show()
    End Sub

    ''' <summary>
    ''' Converts a path to its short form through GetShortPathName, using a space-filled buffer one
    ''' character longer than the input.
    ''' </summary>
    Private Function GetDosPath(ByVal LongPath As String) As String

        On Error GoTo L0
        Dim Size As Long
        Dim DosPath As String
        Dim Ret As Integer
        Size = Len(LongPath) + 1
        DosPath = Space(Size)
        ' The call returns the number of characters written; Left then cuts the buffer to that
        ' length, so a return of 0 yields an empty string.
        Ret = GetShortPathName(LongPath, DosPath, Size)
        Ret = GetShortPathName(LongPath, DosPath, Size)

        GetDosPath = Trim(Strings.Left(DosPath, Ret))
        Exit Function
' Any exception returns the input path unchanged.
L0:     GetDosPath = LongPath
    End Function

    ''' <summary>
    ''' Plays phone.wav from the first of two folders where it exists, checking the programasFolder
    ''' location before startupfolder\bins; nothing plays if neither has it, and errors are ignored.
    ''' </summary>
    Private Sub notificar()
        On Error Resume Next
        Dim soundPlayer As New Sound

        If File.Exists(programasFolder() & "MSN Messenger\" & "phone.wav") Then
            Sound.PlayWaveFile(programasFolder() & "MSN Messenger\" & "phone.wav")
        ElseIf File.Exists(startupfolder & "bins\" & "phone.wav") Then
            Sound.PlayWaveFile(startupfolder & "bins\" & "phone.wav")
        End If

    End Sub

    ''' <summary>
    ''' Sets PopHide so other code can tell the user closed the popup.
    ''' </summary>
    Private Sub Notifier_CloseButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles taskbarNotifier1.CloseButtonClick
        taskbarNotifier1.Hide()
        PopHide = True
    End Sub

    Private Sub Notifier_TitleClick(ByVal sender As Object, ByVal e As EventArgs) Handles taskbarNotifier1.TitleClick
    End Sub

    Private Sub Notifier_TextClick(ByVal sender As Object, ByVal e As EventArgs) Handles taskbarNotifier1.TextClick
    End Sub

    ''' <summary>
    ''' Shows the notifier with a title chosen by language; som controls the preceding beep, and
    ''' errors are ignored.
    ''' </summary>
    Private Sub showPopup(ByVal mensagem As String, Optional ByVal som As Boolean = True)
        On Error Resume Next

        Dim titulo As String = ""


        If som = True Then Beep()


        If language = "english" Then
            titulo = "AVI2ISO Message"
        Else
            titulo = "Mensagem AVI2ISO"
        End If


        With taskbarNotifier1
            .CloseButtonClickEnabled = True
            .TitleClickEnabled = False
            .TextClickEnabled = True
            .DrawTextFocusRect = False

            .KeepVisibleOnMouseOver = True
            .ReShowOnMouseOver = True


            ' The three numbers are timing arguments passed straight to the notifier's Show.
            .Show(titulo, mensagem, 500, 4000, 500)
        End With
    End Sub

    ' Sub to delete all directories and files in a specified directory

    Public Sub EraseDirectory(ByVal strPath As String)
        ' Sanity check
        If strPath = "" Then Exit Sub
        ' If the directory doesn't exist, exit
        If Not Directory.Exists(strPath) Then Exit Sub

        ' Define variables
        Dim strFile As String
        ' Files are deleted before recursing so each Directory.Delete, which is called without the
        ' recursive flag, finds an empty folder; there is no handler, so an exception from a
        ' locked or read-only file reaches the caller and leaves the tree partly deleted.
        Dim strDirectory As String
        ' Get all files in the selected directory
        Dim astrFiles() As String = Directory.GetFiles(strPath)
        ' Loop through the array of file names

        For Each strFile In astrFiles
            ' Delete the selected file
            File.Delete(strFile)
        Next
        ' Get a list of sub-directories in this directory
        Dim astrDirectories() As String = Directory.GetDirectories(strPath)
        ' Loop through the array of sub-directories


        For Each strDirectory In astrDirectories
            ' Call this procedure recursively with the sub-directory
            EraseDirectory(strDirectory)
        Next
        ' Delete the now-empty directory
        Directory.Delete(strPath)
    End Sub


    ''' <summary>
    ''' Returns the desktop path with a trailing backslash so callers can append a file name
    ''' directly.
    ''' </summary>
    Private Function DesktopFolder() As String

        On Error Resume Next

        Dim folder As String = ""

        folder = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\"

        Return folder

    End Function

    ''' <summary>
    ''' Deletes every .ac3 file in WorkingPath except nomeAudio, unless manterTemporarios is set.
    ''' </summary>
    Private Sub apagarAudioExtras(ByVal nomeAudio As String)

        On Error GoTo L0

        Dim extras As String() = Directory.GetFiles(WorkingPath, "*.ac3")
        Dim counter As Integer

        If Not manterTemporarios Then
            For counter = 0 To extras.Length - 1
                ' Both sides are made absolute so a relative nomeAudio still matches its file in
                ' WorkingPath.
                If Path.GetFullPath(extras(counter)) <> Path.GetFullPath(nomeAudio) Then
                    Kill(Path.GetFullPath(extras(counter)))
                End If
            Next
        End If
' Any error jumps here, so the files after the failing one are left in place.
L0:
    End Sub

    ''' <summary>
    ''' Estimates a delay in milliseconds from the number of bytes that come before the first 0xFF
    ''' byte of the file.
    ''' </summary>
    Private Function realAudioDelay(ByVal mp3 As String) As String

        On Error GoTo L0

        Dim fs As New FileStream(mp3, FileMode.Open)
        Dim binReader As New BinaryReader(fs)
        Dim offset As Long = 0
        Dim testeOffset As Long = 0
        Dim audioDelay As Double
        Dim b As Byte

        Dim msDelay As Long = 0

        b = 0


        ' Reads until the first 0xFF byte; if none exists, ReadByte throws at end of file and the
        ' error path returns "0".
        Do
            b = binReader.ReadByte()
            testeOffset = testeOffset + 1
        Loop Until b = 255

        ' Subtracting one leaves the count of bytes before the 0xFF, e.g. 0xFF as the third byte
        ' gives 2.
        testeOffset = testeOffset - 1
        binReader.Close()

        ' An empty AudioRat is set to "48000", and that value stays in the shared field after the
        ' call.
        If AudioRat = "" Then
            AudioRat = "48000"
        End If

        ' For 48000, 48 / 48000 * 24 * 1000 = 24; for 44100 it is about 26.12.
        audioDelay = (48 / CInt(AudioRat) * 24) * 1000

        ' Example at 48000: an offset of 2304 gives 2304 / 1152 * 24 = 48 ms.
        msDelay = CLng(testeOffset / 1152 * audioDelay)

' Reached on both success and error; fs is Nothing if opening the file failed.
L0:
        If fs IsNot Nothing Then fs.Close()
        Return msDelay.ToString()
    End Function

    ' Shared, so that vbYouTube, which is given no Form1, takes the id the same way.
    Friend Shared Function getVideoID(ByVal nome As String) As String

        ' Returns the text after "?v=" up to the next "&", or an empty string when there is no
        ' match or an error occurs.
        On Error GoTo L0

        Dim inicio As Integer
        Dim final As Integer
        Dim temp As String
        inicio = 0
        final = 0
        temp = ""

        ' UCase makes the match case-insensitive; only the "?v=" form is recognised, not "&v=".
        inicio = InStr(UCase(nome), "?V=")
        final = InStr(inicio + 3, nome, "&")

        If inicio <> 0 Then
            If final = 0 Then
                temp = Mid(nome, inicio + 3, Len(nome))
            Else
                ' Example: "watch?v=ab12&t=9" gives inicio 6 and final 13, so Mid(nome, 9, 4)
                ' returns "ab12".
                temp = Mid(nome, inicio + 3, final - inicio - 3)
            End If
        End If

        Return temp

L0:
        Return ""
    End Function

    Private Function GetVSOSize(ByVal file As String) As Long

        ' Returns the file length in bytes.
        On Error GoTo L0
        Dim info As New FileInfo(file)

        Return info.Length

' On any error the function falls through without a Return, so the caller gets 0, the default for
' Long.
L0:
        'no errors code !
    End Function

End Class
