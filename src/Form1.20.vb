' Builds an AviSynth script for the first source file and an ffmpeg command line that encodes it
' for a PAL or NTSC DVD target, then starts ffmpeg. Trata_FFMPEG picks an ffmpeg argument template
' from the source type and audio flags. For some Matroska and RMVB sources it demuxes the audio so
' the script can read it. It then assembles the script from one of three denoiser templates or a
' plain one: load plugins, open the source, convert to YV12, filter, resize and border to the DVD
' frame, and optionally burn in subtitles. The script is saved as script.avs in WorkingPath, the
' template placeholders are filled, and ffmpeg runs with multiplex.mpg as output. Form state such
' as otherThanAVI, VideoGen, opcoesDVD, the source audio flags and the region, overscan and
' checkbox controls must be set before the call.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Imaging
Imports System.Drawing.Image
Imports System.Windows.Forms
Imports System.IO
Imports System.Text
Imports System.Management
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no parameters and reads everything from form fields and controls. It writes script.avs
    ''' and then, through ffmpeg, multiplex.mpg. The only early return is when the script cannot be
    ''' written for an MKV, RMVB or AVI source.
    ''' </summary>
    Private Sub Trata_FFMPEG()

        ' TFilters accumulates the AviSynth script text, one statement per line, each ended with
        ' vbCrLf.
        Dim TFilters As String
        Dim aux As String

        TFilters = ""
        aux = ""

        ' Paths in this method go through GetDosPath. Whenever it returns an empty string, the
        ' long path is used instead, as done here.
        VideoFile = GetDosPath(WorkingPath + "video.mpv")

        If VideoFile = "" Then VideoFile = (WorkingPath + "video.mpv")

        Dim srcfile As String
        ' Only the first entry of AviFiles is encoded. GetFullPath makes a relative entry absolute
        ' against the current directory. The AVISource lines below still use the raw AviFiles(0,
        ' 0) entry, not this absolute form.
        srcfile = AviFiles(0, 0)
        srcfile = Path.GetFullPath(srcfile)

        ' srcDos is read only by the Matroska branch of TemplateDenoiser 0. The other templates
        ' call GetDosPath(srcfile) again without this fallback.
        Dim srcDos As String = GetDosPath(srcfile)
        If srcDos = "" Then srcDos = srcfile

        TFilters = ""

        Dim args As String

        args = ""

        ' Chooses the ffmpeg argument template; the #NAME# tokens are placeholders filled in after
        ' the script is written. Non-AVI sources other than Matroska get a -sameq template with no
        ' bitrate tokens, so the bitrate replacements further down leave that template unchanged.
        If otherThanAVI And VideoGen.tipo <> "MKV" Then

            args = _
    " -i #INPUT# -target #DESTINO#" & _
    " -sameq -dc 10 -aspect #RATIO# -y" & _
    " #OUTPUT#"

        ElseIf otherThanAVI And VideoGen.tipo = "MKV" And sourceDTS Then

            ' Matroska with DTS audio: the same as the default template except for the extra -vol
            ' 190 on the AC-3 audio encode.
            args = _
" -i #INPUT# -target #DESTINO#" & _
"  -acodec ac3 -vol 190" & _
" -b #AVG_BITRATE#" & _
" -minrate 200" & _
" -maxrate #MAX_BITRATE#" & _
" -dc 10 -aspect #RATIO# -y" & _
" #OUTPUT#"

        Else

            ' Default template, used for every AVI source and for Matroska without DTS. It gives
            ' AC-3 audio, an average bitrate from txtBitrate, a maximum from maxbitrate, and
            ' -minrate 200 as the floor.
            args = _
" -i #INPUT# -target #DESTINO#" & _
"  -acodec ac3" & _
" -b #AVG_BITRATE#" & _
" -minrate 200" & _
" -maxrate #MAX_BITRATE#" & _
" -dc 10 -aspect #RATIO# -y" & _
" #OUTPUT#"

        End If

        Dim wide As String
        Dim ratio As Double
        wide = ""
        Dim legendas As String = ""

        ' The getDAR result is read only by the resize choice when opcao is not 0. There, a ratio
        ' above 2 on a source wider than 1000 pixels selects the letterboxed resize.
        ratio = getDAR()


        ' The subtitle path is shortened for the TextSub line. Whether the file exists is checked
        ' later against the long WorkingPath form.
        legendas = GetDosPath(WorkingPath + "legendas.srt")
        If legendas = "" Then legendas = (WorkingPath + "legendas.srt")

        ' When otherThanAVI is false, no demux runs and aux stays empty. None of the AVI script
        ' lines read it.
        If otherThanAVI Then

            ' aux receives the demuxed audio path that NicAC3Source, NicDTSSource and WAVSource
            ' use in the script. It is set only here, so this step must run before any template is
            ' built. A Matroska AC3 or DTS track and RMVB audio, AAC included, are demuxed.
            If Not sourceAAC Or VideoGen.tipo = "RMVB" Then

                ' For Matroska with an AC3 or DTS track, DemuxMKVMute runs first. The demuxed path
                ' is then taken from nomeAC3, or from AudioFile when nomeAC3 is empty.
                If VideoGen.tipo = "MKV" And (sourceAC3 Or sourceDTS) Then

                    DemuxMKVMute()

                    If sourceAC3 Or sourceDTS Then
                        If nomeAC3 = "" Then nomeAC3 = AudioFile
                        aux = GetDosPath(nomeAC3)
                        If aux = "" Then aux = """" + nomeAC3 & """"
                    End If

                ElseIf VideoGen.tipo = "RMVB" Then

                    ' RMVB audio is demuxed by demuxOtherMute and read back from AudioFile. Every
                    ' RMVB script opens it with WAVSource, so the RMVB script depends on this step
                    ' having produced that file.
                    demuxOtherMute()
                    aux = GetDosPath(AudioFile)
                    If aux = "" Then aux = """" & AudioFile & """"

                End If

            End If

        End If

        ' Region index 0 selects a 720x576 frame and any other index 720x480. The same index later
        ' picks 25 or 23.976 fps for DirectShowSource, and pal-dvd or ntsc-dvd for -target.
        If regiaoOutput.SelectedIndex = 0 Then
            opcoesDVD.width = 720
            opcoesDVD.height = 576
        Else
            opcoesDVD.width = 720
            opcoesDVD.height = 480
        End If

        ' With the denoiser on, TemplateDenoiser 0, 1 or 2 sets how much filtering is applied.
        ' With it off, a fixed UnDot plus Convolution3d chain is used. Each of these four paths
        ' starts from the same plugin list and resize.avsi import, so a new filter must have its
        ' DLL added in all four.
        If opcoesDVD.denoiser Then

            If opcoesDVD.TemplateDenoiser = 0 Then

                ' The folder name is appended straight onto startupfolder, so startupfolder has to
                ' end with a path separator for these plugin paths to resolve.
                TFilters = "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\Convolution3DYV12.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
                TFilters = TFilters & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\NicAudio.dll"")" & vbCrLf

                ' For a plain AVI, the script tries AVISource first. If AviSynth raises an error
                ' there, the Catch falls back to DirectShowSource on the absolute path and runs
                ' Normalize() on its audio.
                If Not otherThanAVI And VideoGen.tipo = "AVI" Then

                    TFilters = TFilters + "Try { AVISource(""" & AviFiles(0, 0) & """) } " & vbCrLf
                    TFilters = TFilters + "Catch(Err_Msg) { " & vbCrLf
                    TFilters = TFilters + "DirectShowSource(""" + srcfile + """).Normalize() }" & vbCrLf

                ElseIf VideoGen.tipo = "MKV" Then

                    ' Matroska video comes from FFmpegSource on the short path. AC3 or DTS audio
                    ' comes from the demuxed file in aux; any other audio is decoded from the
                    ' container by FFAudioSource. AudioDub then joins the video and audio clips.
                    If sourceAC3 Then
                        TFilters = TFilters + "v=FFmpegSource(""" & srcDos & """)" & vbCrLf
                        TFilters = TFilters + "a=NicAC3Source(""" & aux & """)" & vbCrLf
                        TFilters = TFilters + "AudioDub(v, a)" & vbCrLf
                    ElseIf sourceDTS Then
                        TFilters = TFilters + "v=FFmpegSource(""" & srcDos & """)" & vbCrLf
                        TFilters = TFilters + "a=NicDTSSource(""" & aux & """)" & vbCrLf
                        TFilters = TFilters + "AudioDub(v, a)" & vbCrLf
                    Else
                        TFilters = TFilters + "v=FFmpegSource(""" & srcDos & """)" & vbCrLf
                        TFilters = TFilters + "a=FFAudioSource(""" & srcDos & """)" & vbCrLf
                        TFilters = TFilters + "AudioDub(v, a)" & vbCrLf
                    End If


                ElseIf VideoGen.tipo = "RMVB" Then

                    ' RMVB video is opened without audio (audio=false). convertfps=true yields a
                    ' constant 25 or 23.976 fps matching the region, and the demuxed WAV supplies
                    ' the sound.
                    If regiaoOutput.SelectedIndex = 0 Then
                        TFilters = TFilters + "v=DirectShowSource(""" & srcfile & """,fps=25,convertfps=true,audio=false)" & vbCrLf
                    Else
                        TFilters = TFilters + "v=DirectShowSource(""" & srcfile & """,fps=23.976,convertfps=true,audio=false)" & vbCrLf
                    End If

                    TFilters = TFilters + "a=WAVSource(""" & aux & """)" & vbCrLf
                    TFilters = TFilters + "AudioDub(v, a)" & vbCrLf

                Else

                    ' Any other source type goes through DirectShowSource with its own audio, at
                    ' the region's frame rate.
                    If regiaoOutput.SelectedIndex = 0 Then
                        TFilters = TFilters + "DirectShowSource(""" & srcfile & """,fps=25,convertfps=true)" & vbCrLf
                    Else
                        TFilters = TFilters + "DirectShowSource(""" & srcfile & """,fps=23.976,convertfps=true)" & vbCrLf
                    End If

                End If

                ' Every source is converted to YV12 before filtering, whatever format its decoder
                ' produced. In this template, aSharp is the only cleanup filter.
                TFilters = TFilters + "ConvertToyv12()" & vbCrLf
                TFilters = TFilters + "aSharp(2,2,-1,false)" & vbCrLf

                If opcoesDVD.cores Then
                    ' Tweak is emitted only when colour adjustment is on. Hue, saturation,
                    ' brightness and contrast are concatenated from opcoesDVD into the script text
                    ' as they are.
                    TFilters = TFilters + "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If

                ' Deinterlacing runs after colour and sharpening and before resizing, so the
                ' fields are combined at the source height.
                If interlaced.Checked Then
                    TFilters = TFilters + "FieldDeinterlace()" & vbCrLf
                End If

                If AviMonitor.Checked Then
                    TFilters = TFilters + "MonitorFilter" & vbCrLf
                End If

                ' These script variables are the values passed to DivXResize and DivXBorders
                ' below. AviSynth names are case-insensitive, so Overscan here is the OVERSCAN
                ' argument. overscan must have a selected item, because Items with a SelectedIndex
                ' of -1 throws.
                TFilters = TFilters + "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                TFilters = TFilters + "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString() & vbCrLf
                TFilters = TFilters + "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                TFilters = TFilters + "Width=" & opcoesDVD.width.ToString & vbCrLf
                TFilters = TFilters + "Height=" & opcoesDVD.height.ToString & vbCrLf

                ' With opcao 0, resizing is always left to DivXResize with the WIDESCREEN value.
                ' Any other opcao first checks the letterbox cases.
                If opcoesDVD.opcao = 0 Then

                    ' A source width above 1000 gets BilinearResize, anything else Lanczos4Resize.
                    ' For example, "1920" gives Val 1920, so Bilinear; "720", or a non-numeric
                    ' width that Val turns into 0, gives Lanczos4Resize.
                    If Val(VideoGen.Width) > 1000 Then
                        wide = "BilinearResize"
                    Else
                        wide = "Lanczos4Resize"
                    End If

                    TFilters = TFilters + "DivXResize(Width, Height, 0, """ & wide & """, WIDESCREEN)" & vbCrLf
                    TFilters = TFilters + "DivXBorders(Height, OVERSCAN)" & vbCrLf

                Else

                    ' An exact 1280x544 source, compared as strings, is letterboxed. It is resized
                    ' to 720 wide by the DVD height minus 120, with 60 lines added above and
                    ' below. PAL: 576 - 120 = 456, plus 60 + 60 is back to 576. NTSC: 480 - 120 =
                    ' 360, which becomes 480.
                    If VideoGen.Width = "1280" And VideoGen.Height = "544" Then

                        TFilters = TFilters + "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbCrLf
                        TFilters = TFilters + "AddBorders(0,60,0,60)" & vbCrLf

                    ElseIf Val(VideoGen.Width) > 1000 And ratio > 2 Then

                        TFilters = TFilters + "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbCrLf
                        TFilters = TFilters + "AddBorders(0,60,0,60)" & vbCrLf

                    Else

                        ' A negative widescreen value resizes straight to 720 by the DVD height
                        ' with no borders. Zero or positive values go through DivXResize exactly
                        ' as with opcao 0.
                        If opcoesDVD.widescreen < 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                TFilters = TFilters + "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                            Else
                                TFilters = TFilters + "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                            End If
                        Else
                            If Val(VideoGen.Width) > 1000 Then
                                wide = "BilinearResize"
                            Else
                                wide = "Lanczos4Resize"
                            End If

                            TFilters = TFilters + "DivXResize(Width, Height, 0, """ & wide & """, WIDESCREEN)" & vbCrLf
                            TFilters = TFilters + "DivXBorders(Height, OVERSCAN)" & vbCrLf
                        End If

                    End If

                End If

                ' Subtitles are burned in by TextSub only when ListBox2 has entries, colarLegendas
                ' is set and legendas.srt exists in WorkingPath.
                If ListBox2.Items.Count > 0 Then
                    If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                        TFilters = TFilters + "TextSub(""" & legendas & """)" & vbCrLf
                    End If
                End If


            ElseIf opcoesDVD.TemplateDenoiser = 1 Then

                ' TemplateDenoiser 1 repeats template 0's plugin list and source selection. The
                ' only difference is that Matroska paths use GetDosPath(srcfile) directly, with no
                ' fallback to the long path.
                TFilters = "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\Convolution3DYV12.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
                TFilters = TFilters & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\NicAudio.dll"")" & vbCrLf

                If Not otherThanAVI And VideoGen.tipo = "AVI" Then

                    TFilters = TFilters + "Try { AVISource(""" & AviFiles(0, 0) & """) } " & vbCrLf
                    TFilters = TFilters + "Catch(Err_Msg) { " & vbCrLf
                    TFilters = TFilters + "DirectShowSource(""" + srcfile + """).Normalize() }" & vbCrLf

                ElseIf VideoGen.tipo = "MKV" Then

                    If sourceAC3 Then
                        TFilters = TFilters + "v=FFmpegSource(""" & (GetDosPath(srcfile)) & """)" & vbCrLf
                        TFilters = TFilters + "a=NicAC3Source(""" & aux & """)" & vbCrLf
                        TFilters = TFilters + "AudioDub(v, a)" & vbCrLf
                    ElseIf sourceDTS Then
                        TFilters = TFilters + "v=FFmpegSource(""" & (GetDosPath(srcfile)) & """)" & vbCrLf
                        TFilters = TFilters + "a=NicDTSSource(""" & aux & """)" & vbCrLf
                        TFilters = TFilters + "AudioDub(v, a)" & vbCrLf
                    Else
                        TFilters = TFilters + "v=FFmpegSource(""" & (GetDosPath(srcfile)) & """)" & vbCrLf
                        TFilters = TFilters + "a=FFAudioSource(""" & (GetDosPath(srcfile)) & """)" & vbCrLf
                        TFilters = TFilters + "AudioDub(v, a)" & vbCrLf
                    End If


                ElseIf VideoGen.tipo = "RMVB" Then

                    If regiaoOutput.SelectedIndex = 0 Then
                        TFilters = TFilters + "v=DirectShowSource(""" & srcfile & """,fps=25,convertfps=true,audio=false)" & vbCrLf
                    Else
                        TFilters = TFilters + "v=DirectShowSource(""" & srcfile & """,fps=23.976,convertfps=true,audio=false)" & vbCrLf
                    End If

                    TFilters = TFilters + "a=WAVSource(""" & aux & """)" & vbCrLf
                    TFilters = TFilters + "AudioDub(v, a)" & vbCrLf

                Else

                    If regiaoOutput.SelectedIndex = 0 Then
                        TFilters = TFilters + "DirectShowSource(""" & srcfile & """,fps=25,convertfps=true)" & vbCrLf
                    Else
                        TFilters = TFilters + "DirectShowSource(""" & srcfile & """,fps=23.976,convertfps=true)" & vbCrLf
                    End If

                End If

                TFilters = TFilters + "ConvertToyv12()" & vbCrLf
                ' After YV12 the cleanup order is Deen in c2d mode, UnDot, aSharp, then a
                ' Blockbuster noise pass. Colour, deinterlace, resize and subtitles then follow as
                ' in template 0.
                TFilters = TFilters + "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                TFilters = TFilters + "UnDot()" & vbCrLf
                TFilters = TFilters + "aSharp(2,2,-1,false)" & vbCrLf
                TFilters = TFilters + "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf

                If opcoesDVD.cores Then
                    TFilters = TFilters + "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If


                If interlaced.Checked Then
                    TFilters = TFilters + "FieldDeinterlace()" & vbCrLf
                End If

                If AviMonitor.Checked Then
                    TFilters = TFilters + "MonitorFilter" & vbCrLf
                End If

                ' The resize variables and the resize decision are a copy of template 0's. A
                ' change to the resize rules has to be made in each of the four copies.
                TFilters = TFilters + "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                TFilters = TFilters + "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString() & vbCrLf
                TFilters = TFilters + "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                TFilters = TFilters + "Width=" & opcoesDVD.width.ToString & vbCrLf
                TFilters = TFilters + "Height=" & opcoesDVD.height.ToString & vbCrLf

                If opcoesDVD.opcao = 0 Then

                    If Val(VideoGen.Width) > 1000 Then
                        wide = "BilinearResize"
                    Else
                        wide = "Lanczos4Resize"
                    End If

                    TFilters = TFilters + "DivXResize(Width, Height, 0, """ & wide & """, WIDESCREEN)" & vbCrLf
                    TFilters = TFilters + "DivXBorders(Height, OVERSCAN)" & vbCrLf

                Else

                    ' The same letterbox arithmetic as template 0: height minus 120, plus 60 + 60
                    ' border lines, gives the full 576 or 480.
                    If VideoGen.Width = "1280" And VideoGen.Height = "544" Then

                        TFilters = TFilters + "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbCrLf
                        TFilters = TFilters + "AddBorders(0,60,0,60)" & vbCrLf

                    ElseIf Val(VideoGen.Width) > 1000 And ratio > 2 Then

                        TFilters = TFilters + "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbCrLf
                        TFilters = TFilters + "AddBorders(0,60,0,60)" & vbCrLf

                    Else

                        If opcoesDVD.widescreen < 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                TFilters = TFilters + "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                            Else
                                TFilters = TFilters + "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                            End If
                        Else
                            If Val(VideoGen.Width) > 1000 Then
                                wide = "BilinearResize"
                            Else
                                wide = "Lanczos4Resize"
                            End If

                            TFilters = TFilters + "DivXResize(Width, Height, 0, """ & wide & """, WIDESCREEN)" & vbCrLf
                            TFilters = TFilters + "DivXBorders(Height, OVERSCAN)" & vbCrLf
                        End If

                    End If

                End If

                ' Subtitle condition identical to template 0: entries in ListBox2, colarLegendas,
                ' and the file present.
                If ListBox2.Items.Count > 0 Then
                    If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                        TFilters = TFilters + "TextSub(""" & legendas & """)" & vbCrLf
                    End If
                End If

            ElseIf opcoesDVD.TemplateDenoiser = 2 Then


                ' TemplateDenoiser 2 applies the longest filter chain. Its plugin and source setup
                ' matches template 1, with Matroska paths again taken straight from GetDosPath.
                TFilters = "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\Convolution3DYV12.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
                TFilters = TFilters & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbCrLf
                TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\NicAudio.dll"")" & vbCrLf

                If Not otherThanAVI And VideoGen.tipo = "AVI" Then

                    TFilters = TFilters + "Try { AVISource(""" & AviFiles(0, 0) & """) } " & vbCrLf
                    TFilters = TFilters + "Catch(Err_Msg) { " & vbCrLf
                    TFilters = TFilters + "DirectShowSource(""" + srcfile + """).Normalize() }" & vbCrLf

                ElseIf VideoGen.tipo = "MKV" Then

                    If sourceAC3 Then
                        TFilters = TFilters + "v=FFmpegSource(""" & (GetDosPath(srcfile)) & """)" & vbCrLf
                        TFilters = TFilters + "a=NicAC3Source(""" & aux & """)" & vbCrLf
                        TFilters = TFilters + "AudioDub(v, a)" & vbCrLf
                    ElseIf sourceDTS Then
                        TFilters = TFilters + "v=FFmpegSource(""" & (GetDosPath(srcfile)) & """)" & vbCrLf
                        TFilters = TFilters + "a=NicDTSSource(""" & aux & """)" & vbCrLf
                        TFilters = TFilters + "AudioDub(v, a)" & vbCrLf
                    Else
                        TFilters = TFilters + "v=FFmpegSource(""" & (GetDosPath(srcfile)) & """)" & vbCrLf
                        TFilters = TFilters + "a=FFAudioSource(""" & (GetDosPath(srcfile)) & """)" & vbCrLf
                        TFilters = TFilters + "AudioDub(v, a)" & vbCrLf
                    End If


                ElseIf VideoGen.tipo = "RMVB" Then

                    If regiaoOutput.SelectedIndex = 0 Then
                        TFilters = TFilters + "v=DirectShowSource(""" & srcfile & """,fps=25,convertfps=true,audio=false)" & vbCrLf
                    Else
                        TFilters = TFilters + "v=DirectShowSource(""" & srcfile & """,fps=23.976,convertfps=true,audio=false)" & vbCrLf
                    End If

                    TFilters = TFilters + "a=WAVSource(""" & aux & """)" & vbCrLf
                    TFilters = TFilters + "AudioDub(v, a)" & vbCrLf

                Else

                    If regiaoOutput.SelectedIndex = 0 Then
                        TFilters = TFilters + "DirectShowSource(""" & srcfile & """,fps=25,convertfps=true)" & vbCrLf
                    Else
                        TFilters = TFilters + "DirectShowSource(""" & srcfile & """,fps=23.976,convertfps=true)" & vbCrLf
                    End If

                End If

                TFilters = TFilters + "ConvertToyv12()" & vbCrLf
                ' The chain starts with FadeIn(50) and a light Blockbuster pass with a narrower
                ' detail range and lower variance than the later one. Deen, the stronger
                ' aSharp(1,4) and UnDot follow.
                TFilters = TFilters + "FadeIn(50)" & vbCrLf
                TFilters = TFilters + "Blockbuster(method=""noise"",detail_min=1,detail_max=3,variance=0.1,seed=1)" & vbCrLf
                TFilters = TFilters + "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                TFilters = TFilters + "aSharp(1,4)" & vbCrLf
                TFilters = TFilters + "UnDot()" & vbCrLf

                If opcoesDVD.cores Then
                    TFilters = TFilters + "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If

                ' A second Blockbuster pass, with template 1's settings, runs after the optional
                ' Tweak. Colour adjustment therefore happens before this noise is added.
                TFilters = TFilters + "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf

                If interlaced.Checked Then
                    TFilters = TFilters + "FieldDeinterlace()" & vbCrLf
                End If

                If AviMonitor.Checked Then
                    TFilters = TFilters + "MonitorFilter" & vbCrLf
                End If

                ' From here on, the resize variables, the resize choice and the subtitle step
                ' match templates 0 and 1.
                TFilters = TFilters + "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                TFilters = TFilters + "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString() & vbCrLf
                TFilters = TFilters + "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                TFilters = TFilters + "Width=" & opcoesDVD.width.ToString & vbCrLf
                TFilters = TFilters + "Height=" & opcoesDVD.height.ToString & vbCrLf

                If opcoesDVD.opcao = 0 Then

                    If Val(VideoGen.Width) > 1000 Then
                        wide = "BilinearResize"
                    Else
                        wide = "Lanczos4Resize"
                    End If

                    TFilters = TFilters + "DivXResize(Width, Height, 0, """ & wide & """, WIDESCREEN)" & vbCrLf
                    TFilters = TFilters + "DivXBorders(Height, OVERSCAN)" & vbCrLf

                Else

                    ' The 1280x544 check compares VideoGen.Width and Height as strings, so
                    ' "1280.0" or a padded value would fall through to the later cases.
                    If VideoGen.Width = "1280" And VideoGen.Height = "544" Then

                        TFilters = TFilters + "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbCrLf
                        TFilters = TFilters + "AddBorders(0,60,0,60)" & vbCrLf

                    ElseIf Val(VideoGen.Width) > 1000 And ratio > 2 Then

                        TFilters = TFilters + "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbCrLf
                        TFilters = TFilters + "AddBorders(0,60,0,60)" & vbCrLf

                    Else

                        If opcoesDVD.widescreen < 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                TFilters = TFilters + "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                            Else
                                TFilters = TFilters + "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                            End If
                        Else
                            If Val(VideoGen.Width) > 1000 Then
                                wide = "BilinearResize"
                            Else
                                wide = "Lanczos4Resize"
                            End If

                            TFilters = TFilters + "DivXResize(Width, Height, 0, """ & wide & """, WIDESCREEN)" & vbCrLf
                            TFilters = TFilters + "DivXBorders(Height, OVERSCAN)" & vbCrLf
                        End If

                    End If

                End If

                If ListBox2.Items.Count > 0 Then
                    If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                        TFilters = TFilters + "TextSub(""" & legendas & """)" & vbCrLf
                    End If
                End If

            End If

        Else


            ' Without the denoiser, the same plugins and source lines are used. Template-specific
            ' cleanup is replaced by Tweak followed by UnDot and Convolution3d.
            TFilters = "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
            TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
            TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
            TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
            TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
            TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\Convolution3DYV12.dll"")" & vbCrLf
            TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
            TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
            TFilters = TFilters & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf
            TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbCrLf
            TFilters = TFilters & "LoadPlugin(""" & startupfolder & "DVDAuthor\NicAudio.dll"")" & vbCrLf

            ' Source selection is identical to the denoiser templates. The RMVB and Matroska
            ' AC3/DTS lines rely on the aux value set by the demux step at the top.
            If Not otherThanAVI And VideoGen.tipo = "AVI" Then

                TFilters = TFilters + "Try { AVISource(""" & AviFiles(0, 0) & """) } " & vbCrLf
                TFilters = TFilters + "Catch(Err_Msg) { " & vbCrLf
                TFilters = TFilters + "DirectShowSource(""" + srcfile + """).Normalize() }" & vbCrLf

            ElseIf VideoGen.tipo = "MKV" Then

                If sourceAC3 Then
                    TFilters = TFilters + "v=FFmpegSource(""" & (GetDosPath(srcfile)) & """)" & vbCrLf
                    TFilters = TFilters + "a=NicAC3Source(""" & aux & """)" & vbCrLf
                    TFilters = TFilters + "AudioDub(v, a)" & vbCrLf
                ElseIf sourceDTS Then
                    TFilters = TFilters + "v=FFmpegSource(""" & (GetDosPath(srcfile)) & """)" & vbCrLf
                    TFilters = TFilters + "a=NicDTSSource(""" & aux & """)" & vbCrLf
                    TFilters = TFilters + "AudioDub(v, a)" & vbCrLf
                Else
                    TFilters = TFilters + "v=FFmpegSource(""" & (GetDosPath(srcfile)) & """)" & vbCrLf
                    TFilters = TFilters + "a=FFAudioSource(""" & (GetDosPath(srcfile)) & """)" & vbCrLf
                    TFilters = TFilters + "AudioDub(v, a)" & vbCrLf
                End If


            ElseIf VideoGen.tipo = "RMVB" Then

                If regiaoOutput.SelectedIndex = 0 Then
                    TFilters = TFilters + "v=DirectShowSource(""" & srcfile & """,fps=25,convertfps=true,audio=false)" & vbCrLf
                Else
                    TFilters = TFilters + "v=DirectShowSource(""" & srcfile & """,fps=23.976,convertfps=true,audio=false)" & vbCrLf
                End If

                TFilters = TFilters + "a=WAVSource(""" & aux & """)" & vbCrLf
                TFilters = TFilters + "AudioDub(v, a)" & vbCrLf

            Else

                If regiaoOutput.SelectedIndex = 0 Then
                    TFilters = TFilters + "DirectShowSource(""" & srcfile & """,fps=25,convertfps=true)" & vbCrLf
                Else
                    TFilters = TFilters + "DirectShowSource(""" & srcfile & """,fps=23.976,convertfps=true)" & vbCrLf
                End If

            End If

            ' Here Tweak comes right after the YV12 conversion and before UnDot and Convolution3d.
            ' In the denoiser templates it follows the sharpening filters.
            TFilters = TFilters + "converttoyv12()" & vbCrLf

            If opcoesDVD.cores Then
                TFilters = TFilters + "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
            End If

            TFilters = TFilters + "UnDot()" & vbCrLf
            TFilters = TFilters + "Convolution3d(0, 10, 17, 10, 13, 2.8, 0)" & vbCrLf


            If interlaced.Checked Then
                TFilters = TFilters + "FieldDeinterlace()" & vbCrLf
            End If

            If AviMonitor.Checked Then
                TFilters = TFilters + "MonitorFilter" & vbCrLf
            End If

            ' Resize variables and the resize decision are the fourth copy of the same rules. The
            ' letterbox, stretch and DivXResize cases work as described for template 0.
            TFilters = TFilters + "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
            TFilters = TFilters + "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString() & vbCrLf
            TFilters = TFilters + "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
            TFilters = TFilters + "Width=" & opcoesDVD.width.ToString & vbCrLf
            TFilters = TFilters + "Height=" & opcoesDVD.height.ToString & vbCrLf


            If opcoesDVD.opcao = 0 Then

                If Val(VideoGen.Width) > 1000 Then
                    wide = "BilinearResize"
                Else
                    wide = "Lanczos4Resize"
                End If

                TFilters = TFilters + "DivXResize(Width, Height, 0, """ & wide & """, WIDESCREEN)" & vbCrLf
                TFilters = TFilters + "DivXBorders(Height, OVERSCAN)" & vbCrLf
            Else

                If VideoGen.Width = "1280" And VideoGen.Height = "544" Then

                    TFilters = TFilters + "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbCrLf
                    TFilters = TFilters + "AddBorders(0,60,0,60)" & vbCrLf

                ElseIf Val(VideoGen.Width) > 1000 And ratio > 2 Then

                    TFilters = TFilters + "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbCrLf
                    TFilters = TFilters + "AddBorders(0,60,0,60)" & vbCrLf

                Else

                    If opcoesDVD.widescreen < 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            TFilters = TFilters + "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                        Else
                            TFilters = TFilters + "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                        End If
                    Else
                        If Val(VideoGen.Width) > 1000 Then
                            wide = "BilinearResize"
                        Else
                            wide = "Lanczos4Resize"
                        End If

                        TFilters = TFilters + "DivXResize(Width, Height, 0, """ & wide & """, WIDESCREEN)" & vbCrLf
                        TFilters = TFilters + "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If

                End If

            End If

            ' The subtitle step is again last in the script, so TextSub draws onto the already
            ' resized and bordered DVD frame.
            If ListBox2.Items.Count > 0 Then
                If colarLegendas And File.Exists(WorkingPath + "legendas.srt") Then
                    TFilters = TFilters + "TextSub(""" & legendas & """)" & vbCrLf
                End If
            End If

        End If

        ' With showScript checked, the assembled text goes to EditarScriptAVS and whatever it
        ' returns is written in its place.
        If showScript.Checked Then
            TFilters = EditarScriptAVS(TFilters)
        End If

        Try
            ' script.avs is overwritten, since append is False. It is encoded as ISO-8859-1, so
            ' path characters outside that code page do not reach the file unchanged.
            Dim _writer As New StreamWriter(WorkingPath + "script.avs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            _writer.Write(TFilters)
            _writer.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, _
                             "Error", MessageBoxButtons.OK, _
                             MessageBoxIcon.Error)
            ' A write failure ends the method only for MKV, RMVB and AVI, whose ffmpeg input is
            ' the script. Other types read the source file directly, so the encode still starts.
            If VideoGen.tipo = "MKV" Or VideoGen.tipo = "RMVB" Or VideoGen.tipo = "AVI" Then Exit Sub
        End Try

        ' #INPUT# is the quoted script path for MKV, RMVB and AVI. Any other type gets the short
        ' source path, so ffmpeg reads the file directly and the script's filters play no part.
        If VideoGen.tipo = "MKV" Or VideoGen.tipo = "RMVB" Or VideoGen.tipo = "AVI" Then
            args = Replace(args, "#INPUT#", """" + WorkingPath + "script.avs""")
        Else
            args = Replace(args, "#INPUT#", GetDosPath(srcfile))
        End If

        ' The region index becomes ffmpeg's -target preset: 0 gives pal-dvd and 1 gives ntsc-dvd,
        ' matching the 576- or 480-line frame the script produced.
        Select Case regiaoOutput.SelectedIndex
            Case 0
                args = Replace(args, "#DESTINO#", "pal-dvd")
            Case 1
                args = Replace(args, "#DESTINO#", "ntsc-dvd")
        End Select

        ' txtBitrate.Text and maxbitrate are inserted verbatim, so they must already be values
        ' ffmpeg accepts for -b and -maxrate.
        args = Replace(args, "#AVG_BITRATE#", txtBitrate.Text)
        args = Replace(args, "#MAX_BITRATE#", maxbitrate)

        ' Output always goes to multiplex.mpg in WorkingPath, quoted so a path with spaces stays
        ' one argument. The -y in every template lets ffmpeg overwrite it.
        args = Replace(args, "#OUTPUT#", """" + WorkingPath + "multiplex.mpg""")


        ' For -aspect, an FLV source is always 4:3. Otherwise widescreen 0 forces 4:3 and 1 forces
        ' 16:9, and any other value follows source_widescreen. For example, widescreen -1 with
        ' source_widescreen 1 gives 16:9.
        If otherThanAVI And VideoGen.tipo = "FLV" Then
            args = Replace(args, "#RATIO#", "4:3")
        Else
            Select Case opcoesDVD.widescreen
                Case 0
                    args = Replace(args, "#RATIO#", "4:3")
                Case 1
                    args = Replace(args, "#RATIO#", "16:9")
                Case Else

                    If opcoesDVD.source_widescreen = 0 Then
                        args = Replace(args, "#RATIO#", "4:3")
                    Else
                        args = Replace(args, "#RATIO#", "16:9")
                    End If

            End Select
        End If

        ' processo is shared form state. Its program, arguments and hide flag are all overwritten
        ' here before startProcess launches ffmpeg from the dvdauthor folder with its window
        ' shown.
        processo.programa = startupfolder + "dvdauthor\ffmpeg.exe"
        processo.args = args
        processo.hide = False

        startProcess(processo, False)


    End Sub


End Class
