' Prepares and runs the external tools that turn a list of source videos into a DVD-ready MPEG-2
' stream. Two conversion routines re-encode each entry of ListBox1 to one common frame size, one
' by scaling with mencoder and one by padding with ffmpeg. Each then replaces the list entry with
' the new res_N.avi in WorkingPath. threadFFMPEG builds an AviSynth script from the form controls
' and opcoesDVD, writes it to script.avs, and passes that script to ffmpeg with a bitrate and
' aspect ratio taken from the same options. Every external run goes through the shared processo
' object and startProcess, and progress text goes through DelegateRelatorio.
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Security.Principal
Imports System.Text.RegularExpressions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Re-encodes every file in ListBox1 with mencoder, one at a time in list order. Each output
    ''' replaces its source in the list and on disk.
    ''' </summary>
    Private Sub converterFilmes()
        'this function will convert the AVI resolutions to match the largest resolution

        Dim maxW As Integer = maxLargura()
        Dim maxH As Integer = maxAltura()
        ' Each file is scaled to exactly this width and height, so a source with a different shape
        ' is stretched rather than given borders as in converterResolucoes.
        Dim newRes As String = maxLargura() & ":" & maxAltura() 'ffmpeg format ex: 720:576

        For index = 0 To ListBox1.Items.Count - 1

            ' The output is res_<index>.avi in WorkingPath, so the first item becomes res_0.avi.
            ' Video is re-encoded as single-pass XviD and the audio stream is copied unchanged.
            ' The input goes through GetDosPath inside quotes, so spaces or long names in the
            ' source path do not split the argument.
            Dim encoderArgs As String = """" & GetDosPath(ListBox1.Items(index)) & """ -o """ & WorkingPath & "res_" & index & ".avi"" -ovc xvid -xvidencopts pass=1 -oac copy -vf scale=" & newRes
            ' Status text is English only when language is exactly "english". Any other value gets
            ' the Portuguese message. The number shown is index + 1, so the first file is reported
            ' as Nº1.
            If language = "english" Then
                DelegateRelatorio("Converting video Nº" & index + 1 & " resolution to " & newRes & ", using codec XviD, wait...", True)
            Else
                DelegateRelatorio("A converter resolução do vídeo Nº" & index + 1 & " para " & newRes & ", usando codec XviD, aguarde...", True)
            End If
            ' processo is a shared object: the program, arguments and hide flag are all
            ' overwritten before each run. hide keeps the encoder window out of sight.
            processo.programa = startupfolder & "DVDAuthor\mencoder.exe"
            processo.args = encoderArgs
            processo.hide = True
            startProcess(processo, False)
            ' The source is deleted right after the run, so the encoder must be done with that
            ' file by the time startProcess returns.
            deleteTmpAvi(GetDosPath(ListBox1.Items(index)))
            ' Replacing the entry in place keeps the list order, so later steps find each
            ' converted file at the position of its source.
            ListBox1.Items(index) = WorkingPath & "res_" & index & ".avi"

            If language = "english" Then
                DelegateRelatorio("(OK) Video Nº" & index + 1 & " converted to " & newRes & ", using codec XviD", False)
            Else
                DelegateRelatorio("(OK) Vídeo Nº" & index + 1 & " convertido para " & newRes & ", usando codec XviD", False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Brings every listed video to one frame size by adding borders around it instead of scaling.
    ''' Each file is re-encoded with ffmpeg's msmpeg4 codec at a forced 25 fps, and its audio is
    ''' copied. Unlike converterFilmes, the source files are left on disk.
    ''' </summary>
    Private Sub converterResolucoes()
        'this function will convert the AVI resolutions to match the largest resolution

        Dim maxW As Integer = maxLargura()
        Dim maxH As Integer = maxAltura()
        Dim newRes As String = maxLargura() & "x" & maxAltura() ' ex:720x576
        Dim vFrames As String

        For index = 0 To ListBox1.Items.Count - 1

            ' movieWidth and movieHeight are read only after getFrames has been called for the
            ' current item, so they are taken to describe that file.
            vFrames = AviInfo.getFrames(ListBox1.Items(index))
            Dim movW As Integer = AviInfo.movieWidth
            Dim movH As Integer = AviInfo.movieHeight
            Dim padT As Integer
            Dim padL As Integer

            ' Each side gets half the missing height, so the video sits centred. Math.Round rounds
            ' halves to even: maxH 576 and movH 432 give 72 top and bottom, but movH 431 gives
            ' 72.5, which rounds to 72 at the top, and the bottom takes the remaining 73.
            padT = CInt(Math.Round((maxH - movH) / 2, 0))
            ' The same halving is done across the width. For example, maxW 720 and movW 640 give
            ' 40 columns on the left and 40 on the right.
            padL = CInt(Math.Round((maxW - movW) / 2, 0))

            ' The right and bottom pads take whatever is left after the left and top pads, so the
            ' padded frame always adds up to maxW by maxH. A file already at the maximum size gets
            ' zero on all four sides.
            Dim encoderArgs As String = "-i """ & GetDosPath(ListBox1.Items(index)) & """ -f avi -vcodec msmpeg4 -padtop " & padT & " -padbottom " & (maxH - movH - padT) & " -padleft " & padL & " -padright " & (maxW - movW - padL) & " -r 25 -acodec copy -sameq """ & WorkingPath & "res_" & index & ".avi"""
            DelegateRelatorio("A converter o vídeo Nº" & index + 1 & " usando codec DivX, aguarde...", True)
            processo.programa = startupfolder & "DVDAuthor\ffmpeg.exe"
            processo.args = encoderArgs
            processo.hide = True
            startProcess(processo, False)
            ' From here on, the list points at res_<index>.avi, and later steps read that file
            ' instead of the original.
            ListBox1.Items(index) = WorkingPath & "res_" & index & ".avi"
            DelegateRelatorio("(OK) Vídeo Nº" & index + 1 & " convertido, usado codec DivX", False)
        Next

    End Sub

    ''' <summary>
    ''' Returns the full path of a file whose name matches *Logfile*.txt in the avimux folder under
    ''' startupfolder, or "" when none is found.
    ''' </summary>
    Private Function getAviMuxLog() As String
        ' Any runtime error, such as a missing avimux folder, jumps to L0, so the function returns
        ' "" instead of raising.
        On Error GoTo L0

        Dim di As New IO.DirectoryInfo(startupfolder & "\avimux")
        Dim diar1() As IO.FileInfo = di.GetFiles("*Logfile*.txt")
        Dim dra As IO.FileInfo

        ' Only the first match, in the order GetFiles yields them, is returned. With no match the
        ' loop does not run and control falls through to L0.
        For Each dra In diar1
            Return dra.FullName
        Next

L0:
        Return ""
    End Function

    ''' <summary>
    ''' Builds the AviSynth script, writes it to script.avs and runs ffmpeg on it to produce
    ''' video.m2v in WorkingPath. The filter chain depends on the source type, the denoiser
    ''' template, the region, widescreen and subtitle options. Thread1 stays suspended at lowest
    ''' priority until this method resumes it at one of its two exits.
    ''' </summary>
    Private Sub threadFFMPEG()

        Dim scriptAvs As String = ""
        Dim firstAviFile As String
        Dim srtFile As String = ""

        ' Thread1 is resumed and set back to Normal only at the bitrate parse failure and at the
        ' end of the method. Any new early exit must do the same, or Thread1 stays suspended.
        Thread1.Suspend()
        Thread1.Priority = ThreadPriority.Lowest

        ' Timer2 is stopped here and is not restarted anywhere in this method.
        Timer2.Stop()

        ' The short path is used when GetDosPath gives one. Otherwise the full path is used, such
        ' as when video.m2v does not exist yet.
        VideoFile = GetDosPath(WorkingPath & "video.m2v")
        If VideoFile = "" Then VideoFile = WorkingPath & "video.m2v"

        ' The first entry of AviFiles is made absolute, so the DirectShowSource line in the script
        ' does not depend on the current directory.
        firstAviFile = AviFiles(0, 0)
        firstAviFile = System.IO.Path.GetFullPath(firstAviFile)

        If dualcore.Checked = False Then
            If language = "english" Then
                DelegateRelatorio("Starting FFMPEG to encode, wait ( 1 Hour +/- ) ...", True)
            Else
                DelegateRelatorio("A iniciar o FFMPEG para codificação, aguarde ( 1 Hora +/- ) ...", True)
            End If
        End If


        scriptAvs = ""
        ' The subtitle path gets the same fallback as VideoFile. The file's existence is checked
        ' separately before TextSub is added.
        srtFile = GetDosPath(WorkingPath & "legendas.srt")
        If srtFile = "" Then srtFile = WorkingPath & "legendas.srt"

        ' Non-AVI sources get one fixed chain with Convolution3d and type-specific resizing. AVI
        ' sources go through the denoiser templates in the Else part.
        If otherThanAVI Then
            scriptAvs = "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
            scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
            scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\Convolution3DYV12.dll"")" & vbCrLf
            scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
            scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
            scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
            scriptAvs = scriptAvs & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

            ' With mixed resolutions, the text from JoinBadResVideos replaces the single-file
            ' DirectShowSource line.
            If badResolution = True Then
                scriptAvs = scriptAvs & JoinBadResVideos(False) & vbCrLf
            Else
                scriptAvs = scriptAvs & "DirectShowSource(""" & firstAviFile & """,audio=false)" & vbCrLf
            End If

            ' The YV12 build of Convolution3D is the one loaded, so the clip is converted to YV12
            ' before Convolution3d runs.
            scriptAvs = scriptAvs & "converttoyv12()" & vbCrLf
            ' Lines starting with # are AviSynth comments, so UnDot is loaded but not applied.
            scriptAvs = scriptAvs & "#UnDot()" & vbCrLf

            scriptAvs = scriptAvs & "Convolution3d(0, 10, 17, 10, 13, 2.8, 0)" & vbCrLf

            ' Region index 0 gives 720x576, and any other index gives 720x480. Only this branch
            ' sets opcoesDVD.width and height, so the AVI branches use whatever opcoesDVD already
            ' holds.
            If regiaoOutput.SelectedIndex = 0 Then
                opcoesDVD.width = 720
                opcoesDVD.height = 576
            Else
                opcoesDVD.width = 720
                opcoesDVD.height = 480
            End If

            ' These lines define script variables that the DivXResize and DivXBorders calls from
            ' resize.avsi read. They must come before those calls in the script.
            scriptAvs = scriptAvs & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
            scriptAvs = scriptAvs & "Overscan=0" & vbCrLf
            scriptAvs = scriptAvs & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
            scriptAvs = scriptAvs & "Width=" & opcoesDVD.width.ToString & vbCrLf
            scriptAvs = scriptAvs & "Height=" & opcoesDVD.height.ToString & vbCrLf

            ' DAR is used only in the MKV test below.
            Dim DAR As Double = getDAR()

            If VideoGen.tipo = "MKV" Then
                ' For the PAL height, 576 - 120 gives a 456-line picture plus 60 lines of border
                ' top and bottom, which makes 576 again. NTSC gives 360 + 120 = 480.
                If VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                    scriptAvs = scriptAvs & "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                    scriptAvs = scriptAvs & "AddBorders(0,60,0,60)" & vbCrLf
                ElseIf Val(VideoGen.Width) > 1000 And DAR > 2.0 Then
                    scriptAvs = scriptAvs & "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                    scriptAvs = scriptAvs & "AddBorders(0,60,0,60)" & vbCrLf
                ElseIf opcoesDVD.widescreen < 0 Then
                    scriptAvs = scriptAvs & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                Else
                    scriptAvs = scriptAvs & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                    scriptAvs = scriptAvs & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                End If
            ElseIf VideoGen.tipo = "WMV" Or VideoGen.tipo = "FLV" Then

                If regiaoOutput.SelectedIndex = 0 Then
                    scriptAvs = scriptAvs & "Lanczos4Resize(720,576)" & vbCrLf
                Else
                    scriptAvs = scriptAvs & "Lanczos4Resize(720,480)" & vbCrLf
                End If
            Else
                If opcoesDVD.widescreen < 0 Then
                    scriptAvs = scriptAvs & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                Else
                    scriptAvs = scriptAvs & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                    scriptAvs = scriptAvs & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                End If
            End If

            ' MonitorFilter comes from the avsmon25a plugin loaded above and is added only when
            ' AviMonitor is ticked.
            If AviMonitor.Checked Then
                scriptAvs = scriptAvs & "MonitorFilter" & vbCrLf
            End If

            scriptAvs = scriptAvs & "converttoyv12()" & vbCrLf
            scriptAvs = scriptAvs & "FadeIn(50)" & vbCrLf

            ' Subtitles are burned in only when ListBox2 has entries, colarLegendas is set and
            ' legendas.srt exists in WorkingPath. All three conditions must hold.
            If Not ListBox2.Items.Count <= 0 Then
                If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                    scriptAvs = scriptAvs & "TextSub(""" & srtFile & """)" & vbCrLf
                End If
            End If

            ' Among non-AVI sources, only MKV is retimed. For the region at index 0, it is set to
            ' 25 fps only when NTSCsource is set.
            If VideoGen.tipo = "MKV" Then
                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource = True Then
                        scriptAvs = scriptAvs & "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else
                    ' Any other region forces 23.976 fps on MKV, whatever the source rate.
                    scriptAvs = scriptAvs & "AssumeFPS(23.976,true)" & vbCrLf
                End If
            End If
        Else
            ' Templates 0, 1 and 2 each build a full script. With the denoiser on, any other
            ' template value matches no branch, so scriptAvs stays empty.
            If opcoesDVD.denoiser Then
                If opcoesDVD.TemplateDenoiser = 0 Then

                    ' Template 0 loads the same plugins as the others but applies only aSharp
                    ' sharpening, plus the optional Tweak.
                    scriptAvs = "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

                    If badResolution = True Then
                        scriptAvs = scriptAvs & JoinBadResVideos(False) & vbCrLf
                    Else
                        scriptAvs = scriptAvs & "DirectShowSource(""" & firstAviFile & """,audio=false)" & vbCrLf
                    End If

                    scriptAvs = scriptAvs & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                    scriptAvs = scriptAvs & "Overscan=0" & vbCrLf
                    scriptAvs = scriptAvs & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf

                    scriptAvs = scriptAvs & "Width=" & opcoesDVD.width.ToString & vbCrLf
                    scriptAvs = scriptAvs & "Height=" & opcoesDVD.height.ToString & vbCrLf
                    scriptAvs = scriptAvs & "ConvertToyv12()" & vbCrLf
                    scriptAvs = scriptAvs & "FadeIn(50)" & vbCrLf
                    scriptAvs = scriptAvs & "aSharp(2,2,-1,false)" & vbCrLf

                    ' Tweak is added only when opcoesDVD.cores is set, using the stored hue,
                    ' saturation, brightness and contrast values.
                    If opcoesDVD.cores = True Then
                        scriptAvs = scriptAvs & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                    End If

                    ' Deinterlacing comes before the resize, so fields are combined at the source
                    ' size.
                    If interlaced.Checked = True Then
                        scriptAvs = scriptAvs & "FieldDeinterlace()" & vbCrLf
                    End If

                    If opcoesDVD.widescreen < 0 Then
                        scriptAvs = scriptAvs & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                    Else
                        scriptAvs = scriptAvs & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                        scriptAvs = scriptAvs & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If

                    If AviMonitor.Checked Then
                        scriptAvs = scriptAvs & "MonitorFilter" & vbCrLf
                    End If

                    If Not ListBox2.Items.Count <= 0 Then
                        If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                            scriptAvs = scriptAvs & "TextSub(""" & srtFile & """)" & vbCrLf
                        End If
                    End If
                    If regiaoOutput.SelectedIndex = 0 Then
                        If NTSCsource = True Then
                            scriptAvs = scriptAvs & "AssumeFPS(25,true)" & vbCrLf
                        End If
                    Else
                        ' For example, a 25 fps AVI is below 29 and is retimed to 23.976, while a
                        ' 29.97 fps AVI is left as it is.
                        If AviInfo.frameRate < 29 Then
                            scriptAvs = scriptAvs & "AssumeFPS(23.976,true)" & vbCrLf
                        End If
                    End If

                ElseIf opcoesDVD.TemplateDenoiser = 1 Then

                    ' Template 1 runs Deen, then aSharp, then Blockbuster noise. It adds a denoise
                    ' pass that template 0 does not have.
                    scriptAvs = "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

                    If badResolution = True Then
                        scriptAvs = scriptAvs & JoinBadResVideos(False) & vbCrLf
                    Else
                        scriptAvs = scriptAvs & "DirectShowSource(""" & firstAviFile & """,audio=false)" & vbCrLf
                    End If

                    scriptAvs = scriptAvs & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                    scriptAvs = scriptAvs & "Overscan=0" & vbCrLf
                    scriptAvs = scriptAvs & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                    scriptAvs = scriptAvs & "Width=" & opcoesDVD.width.ToString & vbCrLf
                    scriptAvs = scriptAvs & "Height=" & opcoesDVD.height.ToString & vbCrLf
                    scriptAvs = scriptAvs & "ConvertToyv12()" & vbCrLf
                    scriptAvs = scriptAvs & "FadeIn(50)" & vbCrLf
                    scriptAvs = scriptAvs & "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                    scriptAvs = scriptAvs & "#UnDot()" & vbCrLf
                    scriptAvs = scriptAvs & "aSharp(2,2,-1,false)" & vbCrLf
                    scriptAvs = scriptAvs & "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf

                    If opcoesDVD.cores = True Then
                        scriptAvs = scriptAvs & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                    End If
                    If interlaced.Checked = True Then
                        scriptAvs = scriptAvs & "FieldDeinterlace()" & vbCrLf
                    End If


                    If opcoesDVD.widescreen < 0 Then
                        scriptAvs = scriptAvs & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                    Else
                        scriptAvs = scriptAvs & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                        scriptAvs = scriptAvs & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If

                    If AviMonitor.Checked Then
                        scriptAvs = scriptAvs & "MonitorFilter" & vbCrLf
                    End If

                    If Not ListBox2.Items.Count <= 0 Then
                        If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                            scriptAvs = scriptAvs & "TextSub(""" & srtFile & """)" & vbCrLf
                        End If
                    End If
                    If regiaoOutput.SelectedIndex = 0 Then
                        If NTSCsource = True Then
                            scriptAvs = scriptAvs & "AssumeFPS(25,true)" & vbCrLf
                        End If
                    Else
                        If AviInfo.frameRate < 29 Then
                            scriptAvs = scriptAvs & "AssumeFPS(23.976,true)" & vbCrLf
                        End If
                    End If

                ElseIf opcoesDVD.TemplateDenoiser = 2 Then

                    ' Template 2 applies a light Blockbuster first, then Deen and a milder
                    ' aSharp(1,4). After Tweak, it adds a second, stronger Blockbuster.
                    scriptAvs = "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
                    scriptAvs = scriptAvs & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

                    If badResolution = True Then
                        scriptAvs = scriptAvs & JoinBadResVideos(False) & vbCrLf
                    Else
                        scriptAvs = scriptAvs & "DirectShowSource(""" & firstAviFile & """,audio=false)" & vbCrLf
                    End If

                    scriptAvs = scriptAvs & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                    scriptAvs = scriptAvs & "Overscan=0" & vbCrLf
                    scriptAvs = scriptAvs & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf

                    scriptAvs = scriptAvs & "Width=" & opcoesDVD.width.ToString & vbCrLf
                    scriptAvs = scriptAvs & "Height=" & opcoesDVD.height.ToString & vbCrLf
                    scriptAvs = scriptAvs & "ConvertToyv12()" & vbCrLf
                    scriptAvs = scriptAvs & "FadeIn(50)" & vbCrLf
                    scriptAvs = scriptAvs & "Blockbuster(method=""noise"",detail_min=1,detail_max=3,variance=0.1,seed=1)" & vbCrLf
                    scriptAvs = scriptAvs & "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                    scriptAvs = scriptAvs & "aSharp(1,4)" & vbCrLf
                    scriptAvs = scriptAvs & "#UnDot()" & vbCrLf
                    If opcoesDVD.cores = True Then
                        scriptAvs = scriptAvs & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                    End If

                    scriptAvs = scriptAvs & "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf

                    If interlaced.Checked = True Then
                        scriptAvs = scriptAvs & "FieldDeinterlace()" & vbCrLf
                    End If


                    If opcoesDVD.widescreen < 0 Then
                        scriptAvs = scriptAvs & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                    Else
                        scriptAvs = scriptAvs & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                        scriptAvs = scriptAvs & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If

                    If AviMonitor.Checked Then
                        scriptAvs = scriptAvs & "MonitorFilter" & vbCrLf
                    End If

                    If Not ListBox2.Items.Count <= 0 Then
                        If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                            scriptAvs = scriptAvs & "TextSub(""" & srtFile & """)" & vbCrLf
                        End If
                    End If
                    If regiaoOutput.SelectedIndex = 0 Then
                        If NTSCsource = True Then
                            scriptAvs = scriptAvs & "AssumeFPS(25,true)" & vbCrLf
                        End If
                    Else
                        If AviInfo.frameRate < 29 Then
                            scriptAvs = scriptAvs & "AssumeFPS(23.976,true)" & vbCrLf
                        End If
                    End If
                End If
            Else
                'no denoiser

                scriptAvs = "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbCrLf
                ' With no denoiser, Convolution3d is the only smoothing step. Tweak is applied
                ' before FadeIn and before the script variables are defined.
                scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbCrLf
                scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbCrLf
                scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\Convolution3DYV12.dll"")" & vbCrLf
                scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbCrLf
                scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbCrLf
                scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbCrLf
                scriptAvs = scriptAvs & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbCrLf
                scriptAvs = scriptAvs & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbCrLf

                If badResolution = True Then
                    scriptAvs = scriptAvs & JoinBadResVideos(False) & vbCrLf
                Else
                    scriptAvs = scriptAvs & "DirectShowSource(""" & firstAviFile & """,audio=false)" & vbCrLf
                End If

                scriptAvs = scriptAvs & "converttoyv12()" & vbCrLf
                If opcoesDVD.cores = True Then
                    scriptAvs = scriptAvs & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If
                scriptAvs = scriptAvs & "FadeIn(50)" & vbCrLf

                scriptAvs = scriptAvs & "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                scriptAvs = scriptAvs & "Overscan=0" & vbCrLf
                scriptAvs = scriptAvs & "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf

                scriptAvs = scriptAvs & "Width=" & opcoesDVD.width.ToString & vbCrLf
                scriptAvs = scriptAvs & "Height=" & opcoesDVD.height.ToString & vbCrLf

                ' Tweak may change the colour format, so the clip is converted back to YV12 before
                ' Convolution3d.
                scriptAvs = scriptAvs & "converttoyv12()" & vbCrLf
                scriptAvs = scriptAvs & "#UnDot()" & vbCrLf
                scriptAvs = scriptAvs & "Convolution3d(0, 10, 17, 10, 13, 2.8, 0)" & vbCrLf

                If interlaced.Checked = True Then
                    scriptAvs = scriptAvs & "FieldDeinterlace()" & vbCrLf
                End If


                If opcoesDVD.widescreen < 0 Then
                    scriptAvs = scriptAvs & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                Else
                    scriptAvs = scriptAvs & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbCrLf
                    scriptAvs = scriptAvs & "DivXBorders(Height, OVERSCAN)" & vbCrLf
                End If

                If AviMonitor.Checked Then
                    scriptAvs = scriptAvs & "MonitorFilter" & vbCrLf
                End If

                ' A second conversion to YV12 follows the resize and MonitorFilter, before
                ' subtitles are drawn.
                scriptAvs = scriptAvs & "converttoyv12()" & vbCrLf

                If Not ListBox2.Items.Count <= 0 Then
                    If colarLegendas = True And File.Exists(WorkingPath & "legendas.srt") Then
                        scriptAvs = scriptAvs & "TextSub(""" & srtFile & """)" & vbCrLf
                    End If
                End If

                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource = True Then
                        scriptAvs = scriptAvs & "AssumeFPS(25,true)" & vbCrLf
                    End If
                Else
                    If AviInfo.frameRate < 29 Then
                        scriptAvs = scriptAvs & "AssumeFPS(23.976,true)" & vbCrLf
                    End If
                End If
            End If
        End If

        ' When showScript is ticked, the text returned by EditarScriptAVS replaces the generated
        ' script, so whatever is edited there is what gets written.
        If showScript.Checked Then
            scriptAvs = EditarScriptAVS(scriptAvs)
        End If

        Try
            Dim xd As StreamWriter
            ' The file is overwritten, not appended to, using single-byte ISO-8859-1 so that
            ' accented characters in paths are written one byte each. If writing fails, a message
            ' is shown and the encode still runs on whatever script.avs already exists.
            xd = New StreamWriter(WorkingPath & "script.avs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            xd.Write(scriptAvs)
            xd.Close()
        Catch e As Exception
            MessageBox.Show(e.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        Dim MyVar As String
        MyVar = ""

        If interlaced.Checked Then
            ' The interlaced option also adds -deinterlace to ffmpeg. The #...# markers are
            ' placeholders that the following Replace calls fill in.
            MyVar = " -i #AVS# -vcodec mpeg2video -vtag MPG2 -deinterlace -dc 10 -g 12 -b #BITRATE# -minrate 2000 -maxrate 9800 -bufsize 10240 -aspect #RATIO# #OUTPUT#"
        Else
            MyVar = " -i #AVS# -vcodec mpeg2video -vtag MPG2 -dc 10 -g 12 -b #BITRATE# -minrate 2000 -maxrate 9800 -bufsize 10240 -aspect #RATIO# #OUTPUT#"
        End If

        ' Both paths are wrapped in quotes so that spaces in WorkingPath or VideoFile stay in one
        ' argument.
        MyVar = Replace(MyVar, "#AVS#", """" & WorkingPath & "script.avs""")
        MyVar = Replace(MyVar, "#OUTPUT#", """" & VideoFile & """")
        Dim bitrate As Integer
        Try
            ' txtBitrate must parse as an integer even when the jobs bitrate is used below. A
            ' failure resumes Thread1 and leaves without encoding.
            bitrate = CInt(txtBitrate.Text.ToString)
        Catch ex As Exception
            Thread1.Resume()
            Thread1.Priority = ThreadPriority.Normal
            Exit Sub
        End Try

        ' Values above 8000 are reset to 5000, not capped at 8000: 9000 becomes 5000. An empty
        ' or non-numeric box skips the encode, and Thread1 is resumed before leaving.
        If bitrate > 8000 Then bitrate = 5000

        ' In jobs mode the raw text of txtBitrateJobs is used as it stands, so it is not checked
        ' as a number and is not reset by the 8000 rule.
        If jobsList.Items.Count > 0 And JuntarJobs.Checked = True And txtBitrateJobs.Text <> "" Then
            MyVar = Replace(MyVar, "#BITRATE#", txtBitrateJobs.Text)
        Else
            MyVar = Replace(MyVar, "#BITRATE#", bitrate.ToString)
        End If

        ' widescreen 0 gives 4:3 and 1 gives 16:9. Any other value, such as the negative value
        ' that chose plain Lanczos4Resize above, follows source_widescreen: 0 gives 4:3 and
        ' anything else gives 16:9.
        Select Case opcoesDVD.widescreen
            Case 0
                MyVar = Replace(MyVar, "#RATIO#", "4:3")
            Case 1
                MyVar = Replace(MyVar, "#RATIO#", "16:9")
            Case Else
                If opcoesDVD.source_widescreen = 0 Then
                    MyVar = Replace(MyVar, "#RATIO#", "4:3")
                Else
                    MyVar = Replace(MyVar, "#RATIO#", "16:9")
                End If
        End Select

        processo.programa = startupfolder & "dvdauthor\ffmpeg.exe"
        processo.args = MyVar
        ' Unlike the conversion runs, the main encode keeps the ffmpeg window visible.
        processo.hide = False
        startProcess(processo, False)

        ' The completion message appears only when dualcore is unticked, which matches the start
        ' message above.
        If dualcore.Checked = False Then

            If language = "english" Then
                DelegateRelatorio("(OK) Encode complete", False)
            Else
                DelegateRelatorio("(OK) Codificação completa", False)
            End If

        End If


        ' Resuming Thread1 here is the normal exit, pairing with the Suspend at the start.
        Thread1.Resume()
        Thread1.Priority = ThreadPriority.Normal

    End Sub

End Class
