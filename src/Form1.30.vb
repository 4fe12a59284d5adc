' Prepares a short trial encode by building two files in WorkingPath. The ECL template text from
' CCL.Text gets its placeholders filled with paths, bitrates, pass mode, region, frame count, size
' target, CLSIDs and aspect. The AviSynth script loads plugins, joins the source clips, keeps
' frames 4000 to 8000, and applies the chosen denoise, color, resize, subtitle and frame-rate
' steps. The template's #PATH# names that script, and the script is written before the template.
' The method reads form controls and the fields opcoesDVD, AviInfo, NTSCsource and badResolution,
' and overwrites the shared minbitrate and bitrate fields.
Imports System.IO
Imports System.Math
Imports ShellContextMenu

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' passos picks the pass mode written into #EXEC_MODE# and #ENCODING PASS#. tamanho is scaled
    ''' by a region-dependent ratio into #TAMANHO_OUTPUT#.
    ''' </summary>
    Private Sub SimularECL_SP2(ByVal passos As Integer, ByVal tamanho As Integer)

        ' Splits the first ListBox1 entry on backslashes so its last element is the bare file
        ' name. ListBox1 must hold at least one item, or this indexing throws.
        Dim listaFile() As String = Split(ListBox1.Items(0), "\")
        Dim pass As String = ""
        Dim timestartMax, duracao, FPS_RATIO, temp, temp2, head, wr, fsrc, txt As String
        Dim bTotal As Int64
        Dim bTotal2 As Integer
        Dim B As Double

        ' head starts at "2" so a passos value outside 1 to 3 keeps exec mode "2" with an empty
        ' pass string.
        head = "2"
        txt = ""
        wr = ""
        FPS_RATIO = ""

        temp = CCL.Text
        ' tamanho is kept as text here and turned back into a number with CInt in the size
        ' calculation.
        temp2 = tamanho

        ' Both rates are multiplied by 22500/9000, which is 2.5. A maxbitrate of 8000 gives
        ' "20000", and a txtBitrate of 4000 gives 10000.
        timestartMax = (CInt(maxbitrate) * 22500) / 9000
        ' The shared minbitrate and bitrate fields are overwritten on every call, so other code
        ' reading them afterwards sees these values.
        minbitrate = (500)
        bitrate = (CInt(txtBitrate.Text) * 22500) / 9000

        ' Drops the last four characters of the file name and turns the remaining dots into
        ' underscores. For example, "my.film.avi" becomes "my_film", which names the .avi, .vaf
        ' and .i32 entries. Names shorter than four characters make Mid fail.
        fsrc = Replace(Mid(listaFile(UBound(listaFile)), 1, Len(listaFile(UBound(listaFile))) - 4), ".", "_")

        ' Mapping: 1 gives pass "0" and mode "0", 2 gives "2"/"2", and 3 gives "3"/"2".
        If passos = 1 Then
            pass = "0"
            head = "0"
        End If

        If passos = 2 Then
            pass = "2"
            head = "2"
        End If

        If passos = 3 Then
            pass = "3"
            head = "2"
        End If


        ' Replace changes every occurrence of a placeholder and leaves the text unchanged when the
        ' placeholder is absent. Each substitution is independent of the others.
        temp = Replace(temp, "#ECL_HEADER#", pathDefs.headerCCE2)
        temp = Replace(temp, "#MAIN FILE#", fsrc & ".avi")
        temp = Replace(temp, "#MPV_OUTPUT#", WorkingPath & "video.mpv")
        temp = Replace(temp, "#VAF_OUTPUT#", WorkingPath & fsrc & ".vaf")
        temp = Replace(temp, "#I32_OUTPUT#", WorkingPath & fsrc & ".i32")
        temp = Replace(temp, "#MPA_OUTPUT#", WorkingPath & "audio.mpa")
        temp = Replace(temp, "#EXEC_MODE#", head)
        temp = Replace(temp, "#ENCODING PASS#", pass)
        temp = Replace(temp, "#BITRATE#", bitrate)

        temp = Replace(temp, "#MIN#", minbitrate)
        temp = Replace(temp, "#MAX#", timestartMax)

        ' The matrix flag is written as "1" or "0".
        If ajustarMatriz.Checked Then
            temp = Replace(temp, "#AJUSTAR#", "1")
        Else
            temp = Replace(temp, "#AJUSTAR#", "0")
        End If

        ' Without pass1 the quality factor is fixed at "40" instead of the recommended value shown
        ' on the form.
        If pass1.Checked Then
            temp = Replace(temp, "#QFACTOR#", qfactor_recomendado.Text)

        Else
            temp = Replace(temp, "#QFACTOR#", "40")

        End If


        ' Index 0 is the 25 fps, 576-line setting; the other index uses 2997/125 and 480 lines.
        ' The duration is whole seconds times the numerator, written as a fraction. For example,
        ' 120.4 s rounds to 120, giving "3000/25" here or "359640/2997" in the other case.
        If regiaoOutput.SelectedIndex = 0 Then
            temp = Replace(temp, "#FPS#", "3")
            temp = Replace(temp, "#REGIAO#", "3")
            Dim t As New TimeSpan(0, 0, Math.Round(DuracaoSegmento(ListBox1.Items(0)), 0))
            B = (t.TotalSeconds * 25)
            duracao = B.ToString & "/25"
            FPS_RATIO = "25" & "/" & "1"
        Else
            temp = Replace(temp, "#FPS#", "1")
            temp = Replace(temp, "#REGIAO#", "4")
            Dim t As New TimeSpan(0, 0, Math.Round(DuracaoSegmento(ListBox1.Items(0)), 0))
            B = (t.TotalSeconds * 2997)
            duracao = B.ToString & "/2997"
            FPS_RATIO = "2997" & "/" & "125"
        End If

        temp = Replace(temp, "#VIDDURATION#", duracao)
        ' This replaces the whole literal "#FRAMERATE#/#FRAMERATE_RATIO#" as one string, so the
        ' template must contain exactly that sequence.
        temp = Replace(temp, "#FRAMERATE#/#FRAMERATE_RATIO#", FPS_RATIO)

        ' The size is tamanho times a fixed ratio, stored in an Int64. With tamanho 100, index 0
        ' gives 36163200*100/7534 = 480000. The other index gives about 500499.6, which the Int64
        ' conversion rounds to 500500.
        If regiaoOutput.SelectedIndex = 0 Then


            bTotal = 36163200
            bTotal2 = 7534

            bTotal = (bTotal * CInt(temp2)) / bTotal2
        Else

            bTotal = 36005941
            bTotal2 = 7194

            bTotal = (bTotal * CInt(temp2)) / bTotal2
        End If

        ' bTotal is already a whole number, so this rounding does not change it.
        temp = Replace(temp, "#TAMANHO_OUTPUT#", CStr(Math.Round(CDec(bTotal), 0)))


        Dim CLSID1, CLSID2 As String

        ' Both CLSID strings come from helper methods and are inserted verbatim.
        CLSID1 = getCLSID_1()
        CLSID2 = getCLSID_2()

        temp = Replace(temp, "#CLSID1#", CLSID1)
        temp = Replace(temp, "#CLSID2#", CLSID2)

        temp = Replace(temp, "#PATH#", WorkingPath & "script.avs")


        ' widescreen 0 maps to "2" and 1 maps to "3". Any other value defers to source_widescreen:
        ' 0 gives "2", and anything else gives "3".
        Select Case opcoesDVD.widescreen
            Case 0
                wr = "2"
            Case 1
                wr = "3"
            Case Else
                If opcoesDVD.source_widescreen = 0 Then
                    wr = "2"
                Else
                    wr = "3"
                End If
        End Select

        temp = Replace(temp, "#RADIO#", wr)

        If regiaoOutput.SelectedIndex = 0 Then
            temp = Replace(temp, "#ALTURA#", "576")
        Else
            temp = Replace(temp, "#ALTURA#", "480")
        End If

        ' The short path is computed once and is used only by the TextSub lines below.
        Dim f3 As String = GetDosPath(WorkingPath & "legendas.srt")


        ' There are four script chains: template 0, template 1, any other template, and no
        ' denoiser. They share the plugin loads, source, trim, variables, resize, subtitle and
        ' frame-rate tail, so an edit to one shared step must be repeated in all four.
        If opcoesDVD.denoiser Then
            If opcoesDVD.TemplateDenoiser = 0 Then
                ' Plugins and resize.avsi are loaded from startupfolder's DVDAuthor folder, so
                ' those files must exist there when the script runs.
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll""" & ")" & vbCrLf
                txt = txt & "Import(""" & startupfolder & "DVDAuthor\resize.avsi" & """)" & vbCrLf

                ' The source comes from JoinBadResVideos(False) when badResolution is set,
                ' otherwise from JoinScripts(). The returned text is inserted as script lines.
                If badResolution Then
                    txt = txt & JoinBadResVideos(False) & vbCrLf
                Else
                    txt = txt & JoinScripts() & vbCrLf
                End If

                ' Only frames 4000 through 8000 are kept, so the trial encode covers a slice of
                ' the source rather than the whole clip.
                txt = txt & "Trim(4000,8000)" & vbCrLf
                ' These script variables feed the DivXResize and DivXBorders calls below. AviSynth
                ' names are case-insensitive, so "Overscan" here matches "OVERSCAN" there.
                txt = txt & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                txt = txt & "Overscan=" & "0" & vbCrLf
                txt = txt & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                txt = txt & "Width=" & opcoesDVD.width.ToString & vbCrLf
                txt = txt & "Height=" & opcoesDVD.height.ToString & vbCrLf
                txt = txt & "ConvertToyv12()" & vbCrLf

                ' Template 0 applies only sharpening, with no denoise filters.
                txt = txt & "aSharp(2,2,-1,false)" & vbCrLf

                ' Color adjustment is added only when opcoesDVD.cores is set. The four values are
                ' concatenated as text.
                If opcoesDVD.cores Then txt = txt & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf

                txt = txt & "FadeIn(50)" & vbCrLf
                ' Deinterlacing comes before the resize, so fields are combined at the source
                ' height.
                If interlaced.Checked Then txt = txt & "FieldDeinterlace()" & vbCrLf


                ' A negative widescreen value skips the aspect-aware resize and borders and scales
                ' straight to 720 wide at opcoesDVD.height.
                If opcoesDVD.widescreen < 0 Then
                    txt = txt & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                Else
                    txt = txt & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                    txt = txt & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                End If

                ' Subtitles are burned in only when ListBox2 has entries, colarLegendas is set and
                ' legendas.srt exists in WorkingPath. VB's And evaluates both operands.
                If ListBox2.Items.Count > 0 Then

                    If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then
                        txt = txt & "TextSub(""" & f3 & """)" & vbCrLf
                    End If
                End If

                ' Index 0 speeds an NTSC source up to 25 fps. The other index retimes sources
                ' below 29 fps to 23.976. The true argument makes AviSynth adjust the audio rate
                ' along with the video.
                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then txt = txt & "AssumeFPS(25,true)" & vbCrLf
                Else
                    If AviInfo.frameRate < 29.0 Then txt = txt & "AssumeFPS(23.976,true)" & vbCrLf

                End If


            ElseIf opcoesDVD.TemplateDenoiser = 1 Then

                ' Template 1 denoises with Deen and UnDot before converting to YV12, then sharpens
                ' and adds noise with Blockbuster.
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll""" & ")" & vbCrLf
                txt = txt & "Import(""" & startupfolder & "DVDAuthor\resize.avsi" & """)" & vbCrLf

                If badResolution Then
                    txt = txt & JoinBadResVideos(False) & vbCrLf
                Else
                    txt = txt & JoinScripts() & vbCrLf
                End If

                txt = txt & "Trim(4000,8000)" & vbCrLf
                txt = txt & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                txt = txt & "Overscan=" & "0" & vbCrLf
                txt = txt & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                txt = txt & "Width=" & opcoesDVD.width.ToString & vbCrLf
                txt = txt & "Height=" & opcoesDVD.height.ToString & vbCrLf


                txt = txt & "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                txt = txt & "UnDot()" & vbCrLf
                txt = txt & "ConvertToyv12()" & vbCrLf

                txt = txt & "aSharp(2,2,-1,false)" & vbCrLf

                txt = txt & "Blockbuster(method=" & """" & "noise" & """" & ",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf

                If opcoesDVD.cores Then txt = txt & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf

                txt = txt & "FadeIn(50)" & vbCrLf
                If interlaced.Checked Then txt = txt & "FieldDeinterlace()" & vbCrLf


                If opcoesDVD.widescreen < 0 Then
                    txt = txt & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                Else
                    txt = txt & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                    txt = txt & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                End If

                If ListBox2.Items.Count > 0 Then

                    If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then
                        txt = txt & "TextSub(""" & f3 & """)" & vbCrLf
                    End If
                End If

                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then txt = txt & "AssumeFPS(25,true)" & vbCrLf
                Else
                    If AviInfo.frameRate < 29.0 Then txt = txt & "AssumeFPS(23.976,true)" & vbCrLf

                End If

            Else
                ' This template adds light noise first, then denoises and sharpens with different
                ' aSharp settings, and adds stronger noise after the color adjustment.
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll""" & ")" & vbCrLf
                txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll""" & ")" & vbCrLf
                txt = txt & "Import(""" & startupfolder & "DVDAuthor\resize.avsi" & """)" & vbCrLf

                If badResolution Then
                    txt = txt & JoinBadResVideos(False) & vbCrLf
                Else
                    txt = txt & JoinScripts() & vbCrLf
                End If

                txt = txt & "Trim(4000,8000)" & vbCrLf
                txt = txt & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                txt = txt & "Overscan=" & "0" & vbCrLf
                txt = txt & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                txt = txt & "Width=" & opcoesDVD.width.ToString & vbCrLf
                txt = txt & "Height=" & opcoesDVD.height.ToString & vbCrLf

                txt = txt & "Blockbuster(method=" & """" & "noise" & """" & ",detail_min=1,detail_max=3,variance=0.1,seed=1)" & vbCrLf

                txt = txt & "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                txt = txt & "ConvertToyv12()" & vbCrLf
                txt = txt & "aSharp(1,4)" & vbCrLf
                txt = txt & "UnDot()" & vbCrLf

                If opcoesDVD.cores Then txt = txt & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf

                txt = txt & "Blockbuster(method=" & """" & "noise" & """" & ",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf

                txt = txt & "FadeIn(50)" & vbCrLf
                If interlaced.Checked Then txt = txt & "FieldDeinterlace()" & vbCrLf


                If opcoesDVD.widescreen < 0 Then
                    txt = txt & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                Else
                    txt = txt & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                    txt = txt & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                End If

                If ListBox2.Items.Count > 0 Then

                    If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then
                        txt = txt & "TextSub(""" & f3 & """)" & vbCrLf
                    End If
                End If

                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then txt = txt & "AssumeFPS(25,true)" & vbCrLf
                Else
                    If AviInfo.frameRate < 29.0 Then txt = txt & "AssumeFPS(23.976,true)" & vbCrLf

                End If

            End If
        Else

            ' Without a denoiser the chain goes straight from YV12 conversion to color, fade,
            ' deinterlace and resize.
            txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll""" & ")" & vbCrLf
            txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll""" & ")" & vbCrLf
            txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll""" & ")" & vbCrLf
            txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll""" & ")" & vbCrLf
            txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll""" & ")" & vbCrLf
            txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll""" & ")" & vbCrLf
            txt = txt & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll""" & ")" & vbCrLf
            txt = txt & "Import(""" & startupfolder & "DVDAuthor\resize.avsi" & """)" & vbCrLf

            If badResolution Then
                txt = txt & JoinBadResVideos(False) & vbCrLf
            Else
                txt = txt & JoinScripts() & vbCrLf
            End If

            txt = txt & "Trim(4000,8000)" & vbCrLf
            txt = txt & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
            txt = txt & "Overscan=" & "0" & vbCrLf
            txt = txt & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
            txt = txt & "Width=" & opcoesDVD.width.ToString & vbCrLf
            txt = txt & "Height=" & opcoesDVD.height.ToString & vbCrLf
            txt = txt & "ConvertToyv12()" & vbCrLf
            If opcoesDVD.cores Then txt = txt & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
            txt = txt & "FadeIn(50)" & vbCrLf
            If interlaced.Checked Then txt = txt & "FieldDeinterlace()" & vbCrLf


            If opcoesDVD.widescreen < 0 Then
                txt = txt & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
            Else
                txt = txt & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                txt = txt & "DivXBorders(Height, OVERSCAN)" & vbCrLf
            End If

            If ListBox2.Items.Count > 0 Then

                If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then
                    txt = txt & "TextSub(""" & f3 & """)" & vbCrLf
                End If
            End If

            If regiaoOutput.SelectedIndex = 0 Then
                If NTSCsource Then txt = txt & "AssumeFPS(25,true)" & vbCrLf
            Else
                If AviInfo.frameRate < 29.0 Then txt = txt & "AssumeFPS(23.976,true)" & vbCrLf

            End If
        End If


        ' A failed script write is shown and no template is written. Errors only show a message box,
        ' and the caller is not told. ISO-8859-1 cannot hold every character a path may contain.
        Try
            ' False overwrites any existing script.avs instead of appending.
            Using SW As StreamWriter = New StreamWriter(WorkingPath & "script.avs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
                SW.Write(txt)
                SW.Close()
            End Using

        Catch e As Exception
            MessageBox.Show(e.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Try
            ' The template is written with leading and trailing spaces trimmed. An existing
            ' template.ecl is overwritten.
            Dim sw2 As New StreamWriter(WorkingPath & "template.ecl", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            sw2.Write(Trim(temp))
            sw2.Close()

        Catch e2 As Exception
            MessageBox.Show(e2.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub


End Class
