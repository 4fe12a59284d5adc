' Turns the first source video into an AviSynth script and starts an external MPEG-2 encoder on
' it, producing a video-only stream in WorkingPath. Trata_QuENC picks the switch syntax and
' quality switches from the form, calls criarScriptAVS to write script.avs, then fills the
' placeholders in its command template. It fills them with the script path, output path, bitrate,
' maximum bitrate and aspect ratio before handing everything to startProcess. criarScriptAVS picks
' one of three routes by source kind, and within each route a denoise template or a plain filter
' chain. Both methods share form-level state (WorkingPath, startupfolder, opcoesDVD, VideoGen,
' processo and the form controls), and criarScriptAVS writes opcoesDVD.width and height, which the
' script text and resize lines read right after.
#Region "Imports"

Imports System
Imports System.Management
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Convert
Imports AVI2ISO.DirectShowLib.DES
#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Declarations"


    ''' <summary>
    ''' Writes script.avs through criarScriptAVS, then starts QuEnc to encode it to video.mpv. The
    ''' encoder gets -mpeg2mux noaudio, so only video is produced here. FreeEnc (encoder 3) is run
    ''' from here too, with its switches written with a slash.
    ''' </summary>
    Private Sub Trata_QuENC()
        ' opt holds the encoder command line as a template; the #AVS#, #OUTPUT#, #BITRATE#, #MAXB#
        ' and #RATIO# markers are filled only after the switch syntax is final.
        Dim opt As String

        ' Each fragment starts and ends with a space so the fragments can be joined straight into
        ' the template; the trailing space of the last fragment is what separates it from the
        ' fixed "-tff" that follows.
        Dim OptionInterlace, OptionTrellis, OptionBQ, OptionEQ As String
        OptionInterlace = ""
        OptionTrellis = ""
        OptionBQ = ""
        OptionEQ = ""

        ' VideoFile is form-level state. When GetDosPath yields an empty string, the plain path is
        ' used instead, so the #OUTPUT# marker never gets an empty value. WorkingPath is joined by
        ' plain concatenation, so it must already end with a path separator.
        VideoFile = GetDosPath(WorkingPath & "video.mpv")
        If VideoFile = ("") Then VideoFile = WorkingPath & "video.mpv"

        ' Index 3 selects slash-style switches and every other index selects dash-style ones. The
        ' switch names are the same in both branches, so a switch added to one branch has to be
        ' added to the other as well.
        If Encoder.SelectedIndex = 3 Then

            ' Interlacing is always switched off for the encoder. The interlaced check box acts
            ' only inside the script, where it adds FieldDeinterlace ahead of the resize.
            OptionInterlace = " /nointerlaced "

            ' Each quality box maps to an explicit on/off pair, so the encoder always receives a
            ' value for trellis, high quality and extreme quality rather than falling back on its
            ' own defaults.
            If trellis.Checked Then
                OptionTrellis = " /trell "
            Else
                OptionTrellis = " /notrell "
            End If

            If bestQuality.Checked Then
                OptionBQ = " /hq "
            Else
                OptionBQ = " /nohq "
            End If

            If extremeQ.Checked Then
                OptionEQ = " /extreme "
            Else
                OptionEQ = " /noextreme "
            End If

        Else

            ' Same mapping as the slash branch above, with dash-style switches; the two branches
            ' must stay in step.
            OptionInterlace = " -nointerlaced "

            If trellis.Checked Then
                OptionTrellis = " -trell "
            Else
                OptionTrellis = " -notrell "
            End If

            If bestQuality.Checked Then
                OptionBQ = " -hq "
            Else
                OptionBQ = " -nohq "
            End If

            If extremeQ.Checked Then
                OptionEQ = " -extreme "
            Else
                OptionEQ = " -noextreme "
            End If

        End If

        ' The script has to be written before the encoder starts, because the command line points
        ' at WorkingPath\script.avs. This call also sets opcoesDVD.width and height for the
        ' selected region.
        criarScriptAVS()

        ' Reset so that nothing from an earlier call is carried into this command line.
        opt = ""

        ' The two templates differ only in the value after -vbr (-1 when pass1 is checked, -2
        ' otherwise). Any other change to the switches has to be made in both strings.
        If (pass1.Checked) Then
            ' With every quality box unchecked and dash syntax, the middle of the line reads
            ' "-mpeg2mux noaudio -nointerlaced  -notrell  -nohq  -noextreme -tff"; the doubled
            ' spaces between fragments are harmless to argument splitting.
            opt = " -i #AVS# -o #OUTPUT# -b #BITRATE# -maxbitrate #MAXB# -priority 3 -dc 10 -vbr -1 -mpeg2mux noaudio" & OptionInterlace & OptionTrellis & OptionBQ & OptionEQ & "-tff -noscene -aspectratio #RATIO# -auto -close"
        Else
            opt = " -i #AVS# -o #OUTPUT# -b #BITRATE# -maxbitrate #MAXB# -priority 3 -dc 10 -vbr -2 -mpeg2mux noaudio" & OptionInterlace & OptionTrellis & OptionBQ & OptionEQ & "-tff -noscene -aspectratio #RATIO# -auto -close"
        End If
        ' FreeEnc takes the same switches, written with a slash like the options above; the
        ' values (-1, -2) keep their sign.
        If Encoder.SelectedIndex = 3 Then opt = System.Text.RegularExpressions.Regex.Replace(opt, " -([a-z])", " /$1")

        ' The slash rewrite just above runs before any marker is filled, so dashes inside paths or
        ' bitrate text are never touched. For example " -maxbitrate #MAXB#" becomes " /maxbitrate
        ' #MAXB#", but a dash followed by a digit is left alone. Paths are wrapped in double
        ' quotes so that spaces in WorkingPath stay inside one argument.
        opt = Replace(opt, "#AVS#", """" & WorkingPath & "script.avs" & """")
        opt = Replace(opt, "#OUTPUT#", """" & VideoFile & """")
        ' The joined-jobs bitrate is used only when three conditions hold: the jobs list has at
        ' least one item, JuntarJobs is checked, and txtBitrateJobs is not empty. With two jobs,
        ' the box checked and "4500" typed, the line gets 4500. If the jobs box is empty,
        ' txtBitrate is used. The text goes in as typed, with no numeric check here.
        If jobsList.Items.Count > 0 And JuntarJobs.Checked And Not txtBitrateJobs.Text = "" Then
            opt = Replace(opt, "#BITRATE#", txtBitrateJobs.Text)
        Else
            opt = Replace(opt, "#BITRATE#", txtBitrate.Text)
        End If
        ' maxbitrate is a form-level value inserted as text, the same as the bitrate.
        opt = Replace(opt, "#MAXB#", maxbitrate)
        ' widescreen 0 gives 4:3 and 1 gives 16:9. Any other value, such as the negative value the
        ' script builder treats as a widescreen source, defers to source_widescreen.
        Select Case opcoesDVD.widescreen  ', 4:3, 16:9 ou Source
            Case 0
                opt = Replace(opt, "#RATIO#", "4:3")
            Case 1
                opt = Replace(opt, "#RATIO#", "16:9")
            Case Else 'source
                ' Only a source_widescreen of exactly 0 gives 4:3; 1, -1 or any other non-zero
                ' value gives 16:9.
                If opcoesDVD.source_widescreen = 0 Then

                    opt = Replace(opt, "#RATIO#", "4:3")
                Else
                    opt = Replace(opt, "#RATIO#", "16:9")
                End If

        End Select
        ' QuEnc.exe and FreeEnc.exe are expected in the FreeEnc folder under startupfolder.
        ' Setting hide to False leaves the encoder window visible.
        If Encoder.SelectedIndex = 3 Then
            ' The encoder path is built by concatenation, so startupfolder must end with a
            ' backslash; without it the executable path runs the folder name into "FreeEnc".
            processo.programa = startupfolder & "FreeEnc\FreeEnc.exe"
        Else
            processo.programa = startupfolder & "FreeEnc\QuEnc.exe"
        End If
        ' processo is a shared form-level object, so every field used here is overwritten on each
        ' call and nothing from an earlier launch carries over.
        processo.args = opt
        processo.hide = False
        ' The launch happens only after every processo field is set. This method neither checks
        ' nor returns the result of the encoder run.
        startProcess(processo, False)

    End Sub

    ''' <summary>
    ''' Builds script.avs in WorkingPath for the current source type, region, template and picture
    ''' settings: the script that QuEnc, FreeEnc, HCEnc and the CCE job lists read. Every direct
    ''' source call below passes audio=false.
    ''' </summary>
    Private Sub criarScriptAVS()
        ' All four locals start empty so each route appends to a known starting value. The AVI
        ' route reassigns AVSScript from its first plugin line instead of appending.
        Dim AviFullpath As String = ""
        Dim AVSScript As String = ""
        Dim Descarga As String = ""
        Dim ResizeMethod As String = ""

        ' Only the first entry of AviFiles feeds the single-file source lines. Multi-file and
        ' bad-resolution cases take their source text from JoinScripts or JoinBadResVideos.
        ' GetFullPath resolves a relative entry against the current directory, and it throws
        ' before any script is written if the entry is empty or invalid.
        AviFullpath = AviFiles(0, 0)
        AviFullpath = System.IO.Path.GetFullPath(AviFullpath)


        AVSScript = ""
        ' This is the subtitle path written into TextSub lines. It falls back to the plain path
        ' when GetDosPath yields an empty string, the same pattern used for the output video file.
        Descarga = GetDosPath(WorkingPath & "legendas.srt")
        If Descarga = "" Then Descarga = WorkingPath & "legendas.srt"
        ResizeMethod = ""

        ' proporcao is used only in the letterbox test, which requires a source wider than 1000
        ' pixels and a ratio above 2. If getDAR returns 2.4 for a 1920-pixel source, the letterbox
        ' lines are written; a 1.78 source of the same width is not letterboxed.
        Dim proporcao As Double = getDAR()


        ' Index 0 gives 720x576 and any other index gives 720x480. These values go into opcoesDVD,
        ' shared state that the Width and Height script variables and the explicit resize heights
        ' read below, so this must run before either is written.
        If regiaoOutput.SelectedIndex = 0 Then 'Output DVD Pal
            opcoesDVD.width = 720
            opcoesDVD.height = 576
        Else  'Output DVD NTSC
            opcoesDVD.width = 720
            opcoesDVD.height = 480

        End If


        'Other Input Formats (apart from AVI)
        If otherThanAVI And Not VideoGen.tipo = "MKV" Then
            ' Plugins are loaded by full path under startupfolder\DVDAuthor, so the script does
            ' not depend on the working directory of whatever process opens it, provided
            ' startupfolder is absolute.
            AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
            AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
            AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\Convolution3DYV12.dll"")" & vbNewLine
            AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
            AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
            AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine

            ' The Import sits after the plugin loads and before the source, so whatever
            ' resize.avsi defines exists before the DivXResize and DivXBorders calls further down.
            AVSScript = AVSScript & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine
            ' In this route JoinScripts supplies the source even for a single file; only the
            ' bad-resolution case switches to JoinBadResVideos, called with False.
            If badResolution Then
                AVSScript = AVSScript & JoinBadResVideos(False) & vbNewLine
            Else
                AVSScript = AVSScript & JoinScripts() & vbNewLine
            End If
            ' The conversion comes before the filters, so Convolution3d and the rest of the chain
            ' receive YV12 frames.
            AVSScript = AVSScript + "converttoyv12()" & vbNewLine

            ' The leading # makes this an AviSynth comment, so on this route UnDot's plugin is
            ' loaded but the filter is never applied.
            AVSScript = AVSScript & "#UnDot()" & vbNewLine
            ' The seven numbers are passed to the filter unchanged; this is the only denoising
            ' step on this route.
            AVSScript = AVSScript & "Convolution3d(0, 10, 17, 10, 13, 2.8, 0)" & vbNewLine

            ' Assignments in the script do not change the current clip, so these lines can sit
            ' between filters. They expose the settings to the resize calls, and because AviSynth
            ' names are case-insensitive, OVERSCAN later reads Overscan. For PAL output the lines
            ' read "Width=720" and "Height=576".
            AVSScript = AVSScript & "WIDESCREEN=" & opcoesDVD.widescreen.ToString() & vbNewLine
            ' This needs an item selected in the overscan list; a SelectedIndex of -1 would throw
            ' while the script is being built.
            AVSScript = AVSScript & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbNewLine
            AVSScript = AVSScript & "source_widescreen=" & opcoesDVD.source_widescreen.ToString() & vbNewLine
            AVSScript = AVSScript & "Width=" & opcoesDVD.width & vbNewLine
            AVSScript = AVSScript & "Height=" & opcoesDVD.height & vbNewLine

            If VideoGen.tipo = "MKV" Then ' Para vídeos com resoluções maiores que as do DVD
                If VideoGen.Width = "1280" And VideoGen.Height = "544" Then 'Especial para filme PhonoGram (cortar preto no topo e base)

                    AVSScript = AVSScript & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                    AVSScript = AVSScript & "AddBorders(0,60,0,60)" ' preenche com preto (60+60 no topo e base)
                ElseIf Val(VideoGen.Width) > 1000 And proporcao > 2 Then

                    AVSScript = AVSScript & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                    AVSScript = AVSScript & "AddBorders(0,60,0,60)" ' preenche com preto (60+60 no topo e base)

                ElseIf opcoesDVD.widescreen < 0 Then 'source is widescreen
                    AVSScript = AVSScript & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                Else  'native
                    AVSScript = AVSScript & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbNewLine
                    AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                End If
            Else  'Outros formatos
                ' WMV and FLV sources are stretched to the full DVD frame with no borders: 720x576
                ' when region index 0 is selected, 720x480 otherwise. The aspect ratio is then
                ' carried only by the encoder's aspect switch.
                If VideoGen.tipo = "WMV" Or VideoGen.tipo = "FLV" Then
                    If regiaoOutput.SelectedIndex = 0 Then
                        AVSScript = AVSScript & "Lanczos4Resize(720,576)" & vbNewLine
                    Else
                        AVSScript = AVSScript & "Lanczos4Resize(720,480)" & vbNewLine
                    End If
                Else
                    ' A negative widescreen value skips borders and resizes straight to 720 by the
                    ' region height, for example Lanczos4Resize(720,480) for NTSC. Zero or
                    ' positive values pass to DivXResize and DivXBorders through the Width,
                    ' Height, WIDESCREEN and OVERSCAN variables.
                    If opcoesDVD.widescreen < 0 Then 'source is widescreen
                        AVSScript = AVSScript & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                    Else  'native
                        AVSScript = AVSScript & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbNewLine
                        AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                    End If
                End If

            End If

            ' MonitorFilter goes in only when AviMonitor is checked, and at the point it is placed
            ' it sees the clip after resizing and before the final fade.
            If AviMonitor.Checked Then AVSScript = AVSScript & "MonitorFilter" & vbNewLine

            ' A second conversion after the resize and monitor lines makes sure the frames handed
            ' to FadeIn and then to the encoder are YV12 again.
            AVSScript = AVSScript + "converttoyv12()" & vbNewLine
            ''derivado da script de Divx
            AVSScript = AVSScript & "FadeIn(50)" & vbNewLine
            ' Subtitles are burned in only when all three hold: ListBox2 has at least one item,
            ' colarLegendas is set, and legendas.srt exists in WorkingPath. The existence test
            ' uses the plain path, while the script gets Descarga.
            If ListBox2.Items.Count > 0 Then

                If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then 'legendas directorias 

                    AVSScript = AVSScript & "TextSub(""" & Descarga & """)" & vbNewLine

                End If
            End If

            If VideoGen.tipo = "MKV" Then ' Para vídeos com resoluções maiores que as do DVD
                If regiaoOutput.SelectedIndex = 0 Then
                    If NTSCsource Then
                        AVSScript = AVSScript & "AssumeFPS(25,true)" & vbNewLine
                    End If
                Else
                    AVSScript = AVSScript & "AssumeFPS(23.976,true)" & vbNewLine
                End If
            End If

        Else 'outros formatos igual a fonte
            ' This is the MKV route. With denoising on, TemplateDenoiser 0, 1 or 2 selects a
            ' template. Any other value matches no branch, which leaves AVSScript empty, so an
            ' empty script.avs is written. No AssumeFPS line is added on this route.
            If otherThanAVI And VideoGen.tipo = "MKV" Then
                'MKV ou RM
                If opcoesDVD.denoiser Then 'denoising actived

                    If opcoesDVD.TemplateDenoiser = 0 Then 'default template

                        ' All three MKV templates load the same plugin set, including
                        ' ffmpegsource.dll, which provides FFmpegSource for the single-file case
                        ' below.
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbNewLine

                        AVSScript = AVSScript & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine
                        If badResolution Then
                            AVSScript = AVSScript & JoinBadResVideos(False) & vbNewLine
                        Else
                            ' More than one file in ListBox1 goes through JoinScripts. One file,
                            ' or an empty list, makes the script open AviFullpath directly with
                            ' FFmpegSource, using its GetDosPath form.
                            If ListBox1.Items.Count > 1 Then
                                AVSScript = AVSScript & JoinScripts() & vbNewLine
                            Else
                                AVSScript = AVSScript & "FFmpegSource(""" & GetDosPath(AviFullpath) & """)" & vbNewLine  ' avs sem audio (wav falhar)
                            End If

                        End If

                        ' These are the same script variables as on the other routes, placed after
                        ' the source so the resize calls inside the Try block can read them.
                        AVSScript = AVSScript & "WIDESCREEN=" & opcoesDVD.widescreen.ToString() & vbNewLine
                        AVSScript = AVSScript & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbNewLine
                        AVSScript = AVSScript & "source_widescreen=" & opcoesDVD.source_widescreen.ToString() & vbNewLine
                        AVSScript = AVSScript & "Width=" & opcoesDVD.width.ToString() & vbNewLine
                        AVSScript = AVSScript & "Height=" & opcoesDVD.height.ToString() & vbNewLine
                        'legacy template
                        AVSScript = AVSScript & "ConvertToyv12()" & vbNewLine

                        ' FadeIn(50) fades the clip in from black over its opening frames; the 50
                        ' is passed unchanged.
                        AVSScript = AVSScript & "FadeIn(50)" & vbNewLine
                        ' Default template: aSharp is the only filter applied between the fade and
                        ' the optional colour adjustment.
                        AVSScript = AVSScript & "aSharp(2,2,-1,false)" & vbNewLine

                        ' The colour values from opcoesDVD are concatenated into the Tweak call as
                        ' text, with no range check here.
                        If opcoesDVD.cores Then

                            AVSScript = AVSScript & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbNewLine
                        End If

                        ' Deinterlacing comes before any resize, so it works on the source's
                        ' original lines rather than on rescaled, mixed fields.
                        If interlaced.Checked Then AVSScript = AVSScript & "FieldDeinterlace()" & vbNewLine
                        ' The resize lines sit inside a script-level Try. If they fail when the
                        ' script is opened, the Catch replaces the clip with a 720x480
                        ' MessageClip. The encoder then receives a clip carrying the error text
                        ' instead of a script that does not open, and this size is used whatever
                        ' region is selected.
                        AVSScript = AVSScript & "Try { " & vbNewLine
                        ' With opcao 0, DivXResize with borders is always used and only the kernel
                        ' varies. Val("1920") is 1920, which gives BilinearResize; "720" gives
                        ' Lanczos4Resize. A non-numeric width gives 0, so Lanczos4Resize.
                        If opcoesDVD.opcao = 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                ResizeMethod = "BilinearResize"
                            Else
                                ResizeMethod = "Lanczos4Resize"
                            End If

                            AVSScript = AVSScript & "DivXResize(Width, Height, 0, """ & ResizeMethod & """, WIDESCREEN)" & vbNewLine
                            AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine
                        Else
                            ' The first test is an exact string match on 1280 by 544. Both
                            ' letterbox branches shrink the picture by 120 lines and add 60 black
                            ' lines above and below. For PAL that is BilinearResize(720,456) plus
                            ' 120, back to 576; for NTSC it is 360 plus 120, back to 480.
                            If VideoGen.Width = "1280" And VideoGen.Height = "544" Then 'Especial para filme PhonoGram (cortar preto no topo e base)

                                AVSScript = AVSScript & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                                AVSScript = AVSScript & "AddBorders(0,60,0,60)" & vbNewLine ' preenche com preto (60+60 no topo e base)
                            ElseIf Val(VideoGen.Width) > 1000 And proporcao > 2 Then

                                AVSScript = AVSScript & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                                AVSScript = AVSScript & "AddBorders(0,60,0,60)" & vbNewLine ' preenche com preto (60+60 no topo e base)

                            Else
                                ' Without letterboxing, a negative widescreen value fills the
                                ' whole 720 by region-height frame. The width threshold picks the
                                ' kernel: BilinearResize above 1000 pixels, Lanczos4Resize
                                ' otherwise.
                                If opcoesDVD.widescreen < 0 Then 'source is widescreen

                                    If Val(VideoGen.Width) > 1000 Then 'widescreen source with >1000 pixels width
                                        AVSScript = AVSScript & "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbNewLine

                                    Else
                                        AVSScript = AVSScript & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                                    End If
                                Else  'native
                                    ' A zero or positive widescreen value uses DivXResize and
                                    ' DivXBorders, with the kernel chosen by the same 1000-pixel
                                    ' threshold.
                                    If Val(VideoGen.Width) > 1000 Then 'source w/ >1000 pixels width
                                        ResizeMethod = "BilinearResize"
                                    Else
                                        ResizeMethod = "Lanczos4Resize"
                                    End If

                                    AVSScript = AVSScript & "DivXResize(Width, Height, 0, """ & ResizeMethod & """, WIDESCREEN)" & vbNewLine
                                    AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                                End If
                            End If
                        End If
                        AVSScript = AVSScript & "} " & vbNewLine
                        AVSScript = AVSScript & "Catch(Err_Msg) {" & vbNewLine
                        ' Only the exact value "english" gives the English message; any other
                        ' language value gets the Portuguese text.
                        If language = "english" Then
                            AVSScript = AVSScript & "MessageClip(""Can't convert this movie"",720,480) " & vbNewLine
                        Else
                            AVSScript = AVSScript & "MessageClip(""Não é possível converter este filme"",720,480) " & vbNewLine
                        End If
                        AVSScript = AVSScript & "} " & vbNewLine

                        ' The subtitle line comes after the Try/Catch, so the text is drawn onto
                        ' the frame that has already been resized to DVD size.
                        If ListBox2.Items.Count > 0 Then

                            If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then 'legendas directorias 

                                'SERVE PARA DIRECT SHOW SOURCE
                                AVSScript = AVSScript & "TextSub(""" & Descarga & """)" & vbNewLine

                            End If
                        End If


                        ' In the denoise templates MonitorFilter is appended after the subtitle
                        ' line, so it sees the frames with subtitles burned in.
                        If AviMonitor.Checked = True Then
                            AVSScript = AVSScript & "MonitorFilter" & vbNewLine
                        End If

                    ElseIf opcoesDVD.TemplateDenoiser = 1 Then 'FULL DENOISE TEMPLATE
                        ' The full denoise template uses the same plugins, source choice and
                        ' resize logic as the default template. It adds Deen, UnDot and a
                        ' Blockbuster noise pass after the fade, so a change to the resize or
                        ' subtitle logic has to be repeated in every copy.
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbNewLine


                        AVSScript = AVSScript & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine
                        If badResolution Then
                            AVSScript = AVSScript & JoinBadResVideos(False) & vbNewLine
                        Else

                            If ListBox1.Items.Count > 1 Then
                                AVSScript = AVSScript & JoinScripts() & vbNewLine
                            Else
                                ' As in the default template, a single file, or an empty ListBox1,
                                ' makes the script open AviFullpath directly with FFmpegSource.
                                AVSScript = AVSScript & "FFmpegSource(""" & GetDosPath(AviFullpath) & """)" & vbNewLine  ' avs sem audio (wav falhar)
                            End If

                        End If

                        AVSScript = AVSScript & "WIDESCREEN=" & opcoesDVD.widescreen.ToString() & vbNewLine
                        AVSScript = AVSScript & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbNewLine
                        AVSScript = AVSScript & "source_widescreen=" & opcoesDVD.source_widescreen.ToString() & vbNewLine
                        AVSScript = AVSScript & "Width=" & opcoesDVD.width.ToString() & vbNewLine
                        AVSScript = AVSScript & "Height=" & opcoesDVD.height.ToString() & vbNewLine

                        AVSScript = AVSScript & "ConvertToyv12()" & vbNewLine
                        AVSScript = AVSScript & "FadeIn(50)" & vbNewLine

                        ' This is the order of the filters: Deen, then UnDot, then aSharp, so the
                        ' sharpening works on frames that have already been smoothed.
                        AVSScript = AVSScript & "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbNewLine
                        AVSScript = AVSScript & "UnDot()" & vbNewLine

                        AVSScript = AVSScript & "aSharp(2,2,-1,false)" & vbNewLine
                        ' Blockbuster adds noise with a fixed seed, so two runs on the same source
                        ' give the same added noise.
                        AVSScript = AVSScript & "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbNewLine

                        If opcoesDVD.cores Then

                            ' Colour correction comes after the noise pass here; in the new
                            ' template it comes between the two Blockbuster passes.
                            AVSScript = AVSScript & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbNewLine
                        End If

                        If interlaced.Checked Then AVSScript = AVSScript & "FieldDeinterlace()" & vbNewLine
                        AVSScript = AVSScript & "Try { " & vbNewLine
                        ' This resize and letterbox block is the same as in the default template,
                        ' including the 60-line borders and the 1000-pixel kernel threshold.
                        If opcoesDVD.opcao = 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                ResizeMethod = "BilinearResize"
                            Else
                                ResizeMethod = "Lanczos4Resize"
                            End If

                            AVSScript = AVSScript & "DivXResize(Width, Height, 0, """ & ResizeMethod & """, WIDESCREEN)" & vbNewLine
                            AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine
                        Else
                            If VideoGen.Width = "1280" And VideoGen.Height = "544" Then 'Especial para filme PhonoGram (cortar preto no topo e base)

                                AVSScript = AVSScript & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                                AVSScript = AVSScript & "AddBorders(0,60,0,60)" & vbNewLine ' preenche com preto (60+60 no topo e base)
                            ElseIf Val(VideoGen.Width) > 1000 And proporcao > 2 Then

                                AVSScript = AVSScript & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                                AVSScript = AVSScript & "AddBorders(0,60,0,60)" & vbNewLine ' preenche com preto (60+60 no topo e base)

                            Else
                                If opcoesDVD.widescreen < 0 Then 'source is widescreen

                                    If Val(VideoGen.Width) > 1000 Then 'widescreen source with >1000 pixels width
                                        AVSScript = AVSScript & "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbNewLine

                                    Else
                                        AVSScript = AVSScript & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                                    End If
                                Else  'native
                                    If Val(VideoGen.Width) > 1000 Then 'source w/ >1000 pixels width
                                        ResizeMethod = "BilinearResize"
                                    Else
                                        ResizeMethod = "Lanczos4Resize"
                                    End If

                                    AVSScript = AVSScript & "DivXResize(Width, Height, 0, """ & ResizeMethod & """, WIDESCREEN)" & vbNewLine
                                    AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                                End If
                            End If
                        End If
                        AVSScript = AVSScript & "} " & vbNewLine
                        AVSScript = AVSScript & "Catch(Err_Msg) {" & vbNewLine
                        ' Same language choice for the error clip as in the default template.
                        If language = "english" Then
                            AVSScript = AVSScript & "MessageClip(""Can't convert this movie"",720,480) " & vbNewLine
                        Else
                            AVSScript = AVSScript & "MessageClip(""Não é possível converter este filme"",720,480) " & vbNewLine
                        End If
                        AVSScript = AVSScript & "} " & vbNewLine

                        If ListBox2.Items.Count > 0 Then

                            If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then 'legendas directorias 

                                'SERVE PARA DIRECT SHOW SOURCE
                                AVSScript = AVSScript & "TextSub(""" & Descarga & """)" & vbNewLine

                            End If
                        End If


                        If AviMonitor.Checked = True Then
                            AVSScript = AVSScript & "MonitorFilter" & vbNewLine
                        End If


                    ElseIf opcoesDVD.TemplateDenoiser = 2 Then 'new template
                        ' The new template loads the same plugins as the other two. Its filter
                        ' order differs: a light Blockbuster pass, Deen, aSharp(1,4), UnDot,
                        ' optional Tweak, then a stronger Blockbuster pass.
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbNewLine

                        AVSScript = AVSScript & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine

                        If badResolution Then
                            AVSScript = AVSScript & JoinBadResVideos(False) & vbNewLine
                        Else

                            If ListBox1.Items.Count > 1 Then
                                AVSScript = AVSScript & JoinScripts() & vbNewLine
                            Else
                                ' A single file, or an empty ListBox1, again makes the script open
                                ' AviFullpath with FFmpegSource.
                                AVSScript = AVSScript & "FFmpegSource(""" & GetDosPath(AviFullpath) & """)" & vbNewLine

                            End If
                        End If

                        AVSScript = AVSScript & "WIDESCREEN=" & opcoesDVD.widescreen.ToString() & vbNewLine
                        AVSScript = AVSScript & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbNewLine
                        AVSScript = AVSScript & "source_widescreen=" & opcoesDVD.source_widescreen.ToString() & vbNewLine
                        AVSScript = AVSScript & "Width=" & opcoesDVD.width.ToString() & vbNewLine
                        AVSScript = AVSScript & "Height=" & opcoesDVD.height.ToString() & vbNewLine

                        AVSScript = AVSScript & "ConvertToyv12()" & vbNewLine
                        AVSScript = AVSScript & "FadeIn(50)" & vbNewLine
                        ' The first Blockbuster pass uses detail_max 3, variance 0.1 and seed 1.
                        ' The second, after colour correction, uses detail_max 10, variance 0.3
                        ' and seed 2, the same settings the full template uses.
                        AVSScript = AVSScript & "Blockbuster(method=""noise"",detail_min=1,detail_max=3,variance=0.1,seed=1)" & vbNewLine
                        AVSScript = AVSScript & "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbNewLine
                        ' aSharp here gets two arguments instead of the four used by the other
                        ' templates.
                        AVSScript = AVSScript & "aSharp(1,4)" & vbNewLine
                        AVSScript = AVSScript & "UnDot()" & vbNewLine

                        If opcoesDVD.cores Then

                            AVSScript = AVSScript & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbNewLine
                        End If
                        AVSScript = AVSScript & "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbNewLine

                        If interlaced.Checked Then AVSScript = AVSScript & "FieldDeinterlace()" & vbNewLine
                        AVSScript = AVSScript & "Try { " & vbNewLine
                        ' The resize block is the same as in the other MKV templates; the three
                        ' copies need to stay in step.
                        If opcoesDVD.opcao = 0 Then
                            If Val(VideoGen.Width) > 1000 Then
                                ResizeMethod = "BilinearResize"
                            Else
                                ResizeMethod = "Lanczos4Resize"
                            End If

                            AVSScript = AVSScript & "DivXResize(Width, Height, 0, """ & ResizeMethod & """, WIDESCREEN)" & vbNewLine
                            AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine
                        Else
                            If VideoGen.Width = "1280" And VideoGen.Height = "544" Then 'Especial para filme PhonoGram (cortar preto no topo e base)

                                AVSScript = AVSScript & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                                AVSScript = AVSScript & "AddBorders(0,60,0,60)" & vbNewLine ' preenche com preto (60+60 no topo e base)
                            ElseIf Val(VideoGen.Width) > 1000 And proporcao > 2 Then
                                AVSScript = AVSScript & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                                AVSScript = AVSScript & "AddBorders(0,60,0,60)" & vbNewLine ' preenche com preto (60+60 no topo e base)

                            Else
                                If opcoesDVD.widescreen < 0 Then 'source is widescreen

                                    If Val(VideoGen.Width) > 1000 Then 'widescreen source with >1000 pixels width
                                        AVSScript = AVSScript & "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbNewLine

                                    Else
                                        AVSScript = AVSScript & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                                    End If
                                Else  'native
                                    If Val(VideoGen.Width) > 1000 Then 'source w/ >1000 pixels width
                                        ResizeMethod = "BilinearResize"
                                    Else
                                        ResizeMethod = "Lanczos4Resize"
                                    End If

                                    AVSScript = AVSScript & "DivXResize(Width, Height, 0, """ & ResizeMethod & """, WIDESCREEN)" & vbNewLine
                                    AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                                End If
                            End If
                        End If
                        AVSScript = AVSScript & "} " & vbNewLine
                        AVSScript = AVSScript & "Catch(Err_Msg) {" & vbNewLine
                        If language = "english" Then
                            AVSScript = AVSScript & "MessageClip(""Can't convert this movie"",720,480) " & vbNewLine
                        Else
                            AVSScript = AVSScript & "MessageClip(""Não é possível converter este filme"",720,480) " & vbNewLine
                        End If
                        AVSScript = AVSScript & "} " & vbNewLine

                        If ListBox2.Items.Count > 0 Then

                            If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then 'legendas directorias 

                                'SERVE PARA DIRECT SHOW SOURCE
                                AVSScript = AVSScript & "TextSub(""" & Descarga & """)" & vbNewLine

                            End If
                        End If


                        If AviMonitor.Checked = True Then
                            AVSScript = AVSScript & "MonitorFilter" & vbNewLine
                        End If


                    End If
                Else 'without denoising
                    ' Without denoising, this route also loads the Convolution3DYV12 plugin, which
                    ' the denoise templates do not load, for the Convolution3d call below.
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\Convolution3DYV12.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\ffmpegsource.dll"")" & vbNewLine
                    AVSScript = AVSScript & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine
                    If badResolution = True Then
                        AVSScript = AVSScript & JoinBadResVideos(False) & vbNewLine
                    Else
                        If ListBox1.Items.Count > 1 Then
                            AVSScript = AVSScript & JoinScripts() & vbNewLine
                        Else
                            ' A single file, or an empty ListBox1, makes the script open
                            ' AviFullpath with FFmpegSource.
                            AVSScript = AVSScript & "FFmpegSource(""" & GetDosPath(AviFullpath) & """)" & vbNewLine

                        End If
                    End If
                    ' Here the YV12 conversion and the fade come straight after the source, before
                    ' the script variables and colour correction.
                    AVSScript = AVSScript & "converttoyv12()" & vbNewLine
                    AVSScript = AVSScript & "FadeIn(50)" & vbNewLine

                    AVSScript = AVSScript & "WIDESCREEN=" & opcoesDVD.widescreen.ToString() & vbNewLine
                    AVSScript = AVSScript & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbNewLine
                    AVSScript = AVSScript & "source_widescreen=" & opcoesDVD.source_widescreen.ToString() & vbNewLine
                    AVSScript = AVSScript & "Width=" & opcoesDVD.width.ToString() & vbNewLine
                    AVSScript = AVSScript & "Height=" & opcoesDVD.height.ToString() & vbNewLine

                    If opcoesDVD.cores Then

                        AVSScript = AVSScript & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbNewLine
                    End If

                    ' UnDot and Convolution3d are the whole cleanup on this path; they run before
                    ' deinterlacing and the resize.
                    AVSScript = AVSScript & "UnDot()" & vbNewLine
                    AVSScript = AVSScript & "Convolution3d(0, 10, 17, 10, 13, 2.8, 0)" & vbNewLine

                    If interlaced.Checked Then AVSScript = AVSScript & "FieldDeinterlace()" & vbNewLine

                    ' The same Try/Catch resize block as in the denoise templates, with the same
                    ' letterbox arithmetic and kernel choice.
                    AVSScript = AVSScript & "Try { " & vbNewLine
                    If opcoesDVD.opcao = 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            ResizeMethod = "BilinearResize"
                        Else
                            ResizeMethod = "Lanczos4Resize"
                        End If

                        AVSScript = AVSScript & "DivXResize(Width, Height, 0, """ & ResizeMethod & """, WIDESCREEN)" & vbNewLine
                        AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine
                    Else
                        If VideoGen.Width = "1280" And VideoGen.Height = "544" Then 'Especial para filme PhonoGram (cortar preto no topo e base)

                            AVSScript = AVSScript & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                            AVSScript = AVSScript & "AddBorders(0,60,0,60)" & vbNewLine ' preenche com preto (60+60 no topo e base)
                        ElseIf Val(VideoGen.Width) > 1000 And proporcao > 2 Then

                            AVSScript = AVSScript & "BilinearResize(720," & (opcoesDVD.height - 120) & ")" & vbNewLine
                            AVSScript = AVSScript & "AddBorders(0,60,0,60)" & vbNewLine ' preenche com preto (60+60 no topo e base)

                        Else
                            If opcoesDVD.widescreen < 0 Then 'source is widescreen

                                If Val(VideoGen.Width) > 1000 Then 'widescreen source with >1000 pixels width
                                    AVSScript = AVSScript & "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbNewLine

                                Else
                                    AVSScript = AVSScript & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                                End If
                            Else  'native
                                If Val(VideoGen.Width) > 1000 Then 'source w/ >1000 pixels width
                                    ResizeMethod = "BilinearResize"
                                Else
                                    ResizeMethod = "Lanczos4Resize"
                                End If

                                AVSScript = AVSScript & "DivXResize(Width, Height, 0, """ & ResizeMethod & """, WIDESCREEN)" & vbNewLine
                                AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                            End If
                        End If
                    End If
                    AVSScript = AVSScript & "} " & vbNewLine
                    AVSScript = AVSScript & "Catch(Err_Msg) {" & vbNewLine
                    If language = "english" Then
                        AVSScript = AVSScript & "MessageClip(""Can't convert this movie"",720,480) " & vbNewLine
                    Else
                        AVSScript = AVSScript & "MessageClip(""Não é possível converter este filme"",720,480) " & vbNewLine
                    End If
                    AVSScript = AVSScript & "} " & vbNewLine


                    ' On this path MonitorFilter is placed before TextSub, so the monitor sees
                    ' frames without the burned-in subtitles, unlike in the denoise templates.
                    If AviMonitor.Checked = True Then
                        AVSScript = AVSScript & "MonitorFilter" & vbNewLine
                    End If


                    If ListBox2.Items.Count > 0 Then
                        If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then 'legendas directorias
                            'SERVE PARA DIRECT SHOW SOURCE
                            AVSScript = AVSScript & "TextSub(""" & Descarga & """)" & vbNewLine

                        End If
                    End If
                End If

            Else
                ' Videos AVI

                If opcoesDVD.denoiser Then

                    ' This is the AVI route. With denoising on, only TemplateDenoiser 0, 1 or 2
                    ' write anything, so another value leaves the script empty. Each template
                    ' starts a new string rather than appending. vbCrLf and vbNewLine give the
                    ' same line break on Windows.
                    If opcoesDVD.TemplateDenoiser = 0 Then 'default template
                        AVSScript = "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine
                        AVSScript = AVSScript & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine
                        ' The bad-resolution case uses JoinBadResVideos(False), as on the other
                        ' routes. Otherwise only the first AVI is opened directly; JoinScripts is
                        ' not used on this route.
                        If badResolution Then
                            AVSScript = AVSScript & JoinBadResVideos(False) & vbNewLine
                        Else
                            ' When metodoEncoding index 1 is selected, only DirectShowSource is
                            ' used. Otherwise AVISource is tried first inside a script-level Try,
                            ' and DirectShowSource runs only if it fails when the script is
                            ' opened.
                            If metodoEncoding.SelectedIndex = 1 Then
                                AVSScript = AVSScript & "DirectShowSource(""" & AviFullpath & """,audio=false)" & vbCrLf
                            Else
                                AVSScript = AVSScript & "Try { AVISource(""" & AviFiles(0, 0) & """,audio=false) } " & vbNewLine
                                AVSScript = AVSScript & "Catch(Err_Msg) { " & vbNewLine
                                AVSScript = AVSScript & "DirectShowSource(""" & AviFullpath & """,audio=false) }" & vbNewLine ' avs sem audio (wav falhar)
                            End If

                        End If

                        ' These variables feed DivXResize and DivXBorders in the same way as on
                        ' the other routes.
                        AVSScript = AVSScript & "WIDESCREEN=" & opcoesDVD.widescreen.ToString() & vbNewLine
                        AVSScript = AVSScript & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbNewLine
                        AVSScript = AVSScript & "source_widescreen=" & opcoesDVD.source_widescreen.ToString() & vbNewLine
                        AVSScript = AVSScript & "Width=" & opcoesDVD.width.ToString() & vbNewLine
                        AVSScript = AVSScript & "Height=" & opcoesDVD.height.ToString() & vbNewLine

                        '<-LEGACY TEMPLATE
                        AVSScript = AVSScript & "ConvertToyv12()" & vbNewLine

                        AVSScript = AVSScript & "FadeIn(50)" & vbNewLine
                        AVSScript = AVSScript & "aSharp(2,2,-1,false)" & vbNewLine

                        If opcoesDVD.cores Then

                            AVSScript = AVSScript & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbNewLine
                        End If

                        ' Deinterlacing, when checked, again runs before the resize.
                        If interlaced.Checked Then AVSScript = AVSScript & "FieldDeinterlace()" & vbNewLine
                        ' The AVI route has no letterbox tests and no Try around the resize. The
                        ' result depends only on the sign of widescreen, and the kernel is always
                        ' Lanczos4Resize.
                        If opcoesDVD.widescreen < 0 Then 'source is widescreen
                            AVSScript = AVSScript & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                        Else  'native
                            AVSScript = AVSScript & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbNewLine
                            AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                        End If

                        If AviMonitor.Checked = True Then
                            AVSScript = AVSScript & "MonitorFilter" & vbNewLine
                        End If

                        ' Subtitles again need all three conditions: items in ListBox2,
                        ' colarLegendas set, and legendas.srt present in WorkingPath.
                        If ListBox2.Items.Count > 0 Then
                            If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then 'legendas directorias
                                'SERVE PARA DIRECT SHOW SOURCE
                                AVSScript = AVSScript & "TextSub(""" & Descarga & """)" & vbNewLine

                            End If
                        End If


                        ' The frame rate is conformed only when StereoUpmix is unchecked. With
                        ' region index 0, only an NTSCsource gets AssumeFPS(25,true). With region
                        ' index 1, a rate below 29 gets 23.976, so a 25 fps AVI is slowed to
                        ' 23.976 while a 29.97 fps AVI is left unchanged.
                        If Not StereoUpmix.Checked Then

                            If AviInfo.frameRate = 25 And StereoUpmix.Checked And regiaoOutput.SelectedIndex = 1 Then
                                '-- não faço nada é de propósito !
                            ElseIf regiaoOutput.SelectedIndex = 0 Then
                                If NTSCsource Then
                                    ' AssumeFPS changes the declared frame rate without adding or
                                    ' dropping frames. The true argument asks AviSynth to adjust
                                    ' any audio to match, and these source lines open the video
                                    ' with audio=false.
                                    AVSScript = AVSScript & "AssumeFPS(25,true)" & vbNewLine
                                End If
                            ElseIf AviInfo.frameRate < 29 Then
                                AVSScript = AVSScript & "AssumeFPS(23.976,true)" & vbNewLine
                            End If

                        End If

                    ElseIf opcoesDVD.TemplateDenoiser = 1 Then 'FULL DENOISE
                        ' The full denoise AVI template matches the default AVI template except
                        ' for the Deen, UnDot and Blockbuster lines after the fade. The source
                        ' choice, the resize by widescreen sign and the frame-rate block are the
                        ' same.
                        AVSScript = "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine
                        AVSScript = AVSScript & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine

                        If badResolution Then
                            AVSScript = AVSScript & JoinBadResVideos(False) & vbNewLine
                        Else
                            ' The same source choice as in the default AVI template:
                            ' DirectShowSource alone for index 1, otherwise AVISource with a
                            ' DirectShowSource fallback.
                            If metodoEncoding.SelectedIndex = 1 Then
                                AVSScript = AVSScript & "DirectShowSource(""" & AviFullpath & """,audio=false)" & vbCrLf
                            Else
                                AVSScript = AVSScript & "Try { AVISource(""" & AviFiles(0, 0) & """,audio=false) } " & vbNewLine
                                AVSScript = AVSScript & "Catch(Err_Msg) { " & vbNewLine

                                AVSScript = AVSScript & "DirectShowSource(""" & AviFullpath & """,audio=false) }" & vbNewLine ' avs sem audio (wav falhar)
                            End If

                        End If


                        AVSScript = AVSScript & "WIDESCREEN=" & opcoesDVD.widescreen.ToString() & vbNewLine
                        AVSScript = AVSScript & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbNewLine
                        AVSScript = AVSScript & "source_widescreen=" & opcoesDVD.source_widescreen.ToString() & vbNewLine
                        AVSScript = AVSScript & "Width=" & opcoesDVD.width.ToString() & vbNewLine
                        AVSScript = AVSScript & "Height=" & opcoesDVD.height.ToString() & vbNewLine

                        AVSScript = AVSScript & "ConvertToyv12()" & vbNewLine
                        AVSScript = AVSScript & "FadeIn(50)" & vbNewLine
                        ' Deen, UnDot, aSharp and Blockbuster are in the same order as in the full
                        ' MKV template.
                        AVSScript = AVSScript & "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbNewLine
                        AVSScript = AVSScript & "UnDot()" & vbNewLine

                        AVSScript = AVSScript & "aSharp(2,2,-1,false)" & vbNewLine
                        AVSScript = AVSScript & "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbNewLine

                        If opcoesDVD.cores Then

                            AVSScript = AVSScript & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbNewLine
                        End If

                        If interlaced.Checked Then AVSScript = AVSScript & "FieldDeinterlace()" & vbNewLine
                        ' The resize depends only on the sign of widescreen, with no letterbox
                        ' path, as in the other AVI templates.
                        If opcoesDVD.widescreen < 0 Then 'source is widescreen
                            AVSScript = AVSScript & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                        Else  'native
                            AVSScript = AVSScript & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbNewLine
                            AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                        End If


                        If AviMonitor.Checked = True Then
                            AVSScript = AVSScript & "MonitorFilter" & vbNewLine
                        End If

                        If ListBox2.Items.Count > 0 Then
                            If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then 'legendas directorias
                                'SERVE PARA DIRECT SHOW SOURCE
                                AVSScript = AVSScript & "TextSub(""" & Descarga & """)" & vbNewLine

                            End If
                        End If

                        ' The frame-rate rules are the same as in the default AVI template: 25 fps
                        ' for an NTSCsource going to region 0, and 23.976 for rates below 29 going
                        ' to region 1.
                        If Not StereoUpmix.Checked Then

                            If AviInfo.frameRate = 25 And StereoUpmix.Checked And regiaoOutput.SelectedIndex = 1 Then
                                '-- não faço nada é de propósito !
                            ElseIf regiaoOutput.SelectedIndex = 0 Then
                                If NTSCsource Then
                                    AVSScript = AVSScript & "AssumeFPS(25,true)" & vbNewLine
                                End If
                            ElseIf AviInfo.frameRate < 29 Then
                                AVSScript = AVSScript & "AssumeFPS(23.976,true)" & vbNewLine
                            End If

                        End If
                    ElseIf opcoesDVD.TemplateDenoiser = 2 Then 'new template

                        ' The new AVI template uses the same filter order as the new MKV template,
                        ' with the two Blockbuster passes around the optional Tweak.
                        AVSScript = "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
                        AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine
                        AVSScript = AVSScript & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine
                        If badResolution Then
                            AVSScript = AVSScript & JoinBadResVideos(False) & vbNewLine
                        Else
                            ' Same source choice as in the other AVI templates.
                            If metodoEncoding.SelectedIndex = 1 Then
                                AVSScript = AVSScript & "DirectShowSource(""" & AviFullpath & """,audio=false)" & vbCrLf
                            Else
                                AVSScript = AVSScript & "Try { AVISource(""" & AviFiles(0, 0) & """,audio=false) } " & vbNewLine
                                AVSScript = AVSScript & "Catch(Err_Msg) { " & vbNewLine

                                AVSScript = AVSScript & "DirectShowSource(""" & AviFullpath & """,audio=false) }" & vbNewLine ' avs sem audio (wav falhar)
                            End If

                        End If

                        AVSScript = AVSScript & "WIDESCREEN=" & opcoesDVD.widescreen.ToString() & vbNewLine
                        AVSScript = AVSScript & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbNewLine
                        AVSScript = AVSScript & "source_widescreen=" & opcoesDVD.source_widescreen.ToString() & vbNewLine
                        AVSScript = AVSScript & "Width=" & opcoesDVD.width.ToString() & vbNewLine
                        AVSScript = AVSScript & "Height=" & opcoesDVD.height.ToString() & vbNewLine

                        AVSScript = AVSScript & "ConvertToyv12()" & vbNewLine
                        AVSScript = AVSScript & "FadeIn(50)" & vbNewLine
                        ' The light Blockbuster pass comes before Deen; the stronger pass, with
                        ' seed 2, comes after the colour correction.
                        AVSScript = AVSScript & "Blockbuster(method=""noise"",detail_min=1,detail_max=3,variance=0.1,seed=1)" & vbNewLine
                        AVSScript = AVSScript & "Deen(""c2d"", 2, 4, 6, 4, 6, 0.5, 9)" & vbNewLine
                        AVSScript = AVSScript & "aSharp(1,4)" & vbNewLine
                        AVSScript = AVSScript & "UnDot()" & vbNewLine
                        If opcoesDVD.cores Then

                            AVSScript = AVSScript & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbNewLine
                        End If
                        AVSScript = AVSScript & "Blockbuster(method=""noise"",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbNewLine

                        If interlaced.Checked Then AVSScript = AVSScript & "FieldDeinterlace()" & vbNewLine
                        ' The resize follows the widescreen sign only, as in the other AVI
                        ' templates.
                        If opcoesDVD.widescreen < 0 Then 'source is widescreen
                            AVSScript = AVSScript & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                        Else  'native
                            AVSScript = AVSScript & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbNewLine
                            AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                        End If


                        If AviMonitor.Checked = True Then
                            AVSScript = AVSScript & "MonitorFilter" & vbNewLine
                        End If

                        If ListBox2.Items.Count > 0 Then
                            If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then 'legendas directorias
                                'SERVE PARA DIRECT SHOW SOURCE
                                AVSScript = AVSScript & "TextSub(""" & Descarga & """)" & vbNewLine

                            End If
                        End If

                        ' Same frame-rate block as the other AVI templates; it is skipped entirely
                        ' when StereoUpmix is checked.
                        If Not StereoUpmix.Checked Then

                            If AviInfo.frameRate = 25 And StereoUpmix.Checked And regiaoOutput.SelectedIndex = 1 Then
                                '-- não faço nada é de propósito !
                            ElseIf regiaoOutput.SelectedIndex = 0 Then
                                If NTSCsource Then
                                    AVSScript = AVSScript & "AssumeFPS(25,true)" & vbNewLine
                                End If
                            ElseIf AviInfo.frameRate < 29 Then
                                AVSScript = AVSScript & "AssumeFPS(23.976,true)" & vbNewLine
                            End If

                        End If

                    End If

                Else
                    'Without denoising
                    AVSScript = "LoadPlugin(""" & startupfolder & "DVDAuthor\blockbuster.dll"")" & vbNewLine
                    ' The plain AVI chain, without denoising, also loads Convolution3DYV12, which
                    ' its Convolution3d call needs, the same as the plain MKV chain.
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\deen.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\aSharp.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\Convolution3DYV12.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\Decomb.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\UnDot.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\vsfilter.dll"")" & vbNewLine
                    AVSScript = AVSScript & "LoadPlugin(""" & startupfolder & "DVDAuthor\avsmon25a.dll"")" & vbNewLine
                    AVSScript = AVSScript & "Import(""" & startupfolder & "DVDAuthor\resize.avsi"")" & vbNewLine
                    If badResolution Then
                        AVSScript = AVSScript & JoinBadResVideos(False) & vbNewLine
                    Else
                        ' Same source choice as in the denoise AVI templates: DirectShowSource
                        ' alone for index 1, otherwise AVISource with a DirectShowSource fallback.
                        If metodoEncoding.SelectedIndex = 1 Then

                            AVSScript = AVSScript & "DirectShowSource(""" & AviFullpath & """,audio=false)" & vbCrLf
                        Else
                            AVSScript = AVSScript & "Try { AVISource(""" & AviFiles(0, 0) & """,audio=false) } " & vbNewLine
                            AVSScript = AVSScript & "Catch(Err_Msg) { " & vbNewLine
                            AVSScript = AVSScript & "DirectShowSource(""" & AviFullpath & """,audio=false) }" & vbNewLine ' avs sem audio (wav falhar)
                        End If

                    End If

                    ' As in the plain MKV chain, conversion and fade come right after the source,
                    ' before the variables and colour correction.
                    AVSScript = AVSScript & "converttoyv12()" & vbNewLine
                    AVSScript = AVSScript & "FadeIn(50)" & vbNewLine

                    AVSScript = AVSScript & "WIDESCREEN=" & opcoesDVD.widescreen.ToString() & vbNewLine
                    AVSScript = AVSScript & "Overscan=" & overscan.Items(overscan.SelectedIndex).ToString & vbNewLine
                    AVSScript = AVSScript & "source_widescreen=" & opcoesDVD.source_widescreen.ToString() & vbNewLine
                    AVSScript = AVSScript & "Width=" & opcoesDVD.width.ToString() & vbNewLine
                    AVSScript = AVSScript & "Height=" & opcoesDVD.height.ToString() & vbNewLine

                    If opcoesDVD.cores Then

                        AVSScript = AVSScript & "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbNewLine
                    End If


                    ' UnDot and Convolution3d are the only cleanup filters on this path, ahead of
                    ' deinterlacing and the resize.
                    AVSScript = AVSScript & "UnDot()" & vbNewLine
                    AVSScript = AVSScript & "Convolution3d(0, 10, 17, 10, 13, 2.8, 0)" & vbNewLine

                    If interlaced.Checked Then AVSScript = AVSScript & "FieldDeinterlace()" & vbNewLine

                    ' The resize is chosen by the sign of widescreen alone: 720 by the region
                    ' height for negative values, DivXResize and DivXBorders otherwise.
                    If opcoesDVD.widescreen < 0 Then 'source is widescreen
                        AVSScript = AVSScript & "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbNewLine
                    Else  'native
                        AVSScript = AVSScript & "DivXResize(Width, Height, 0, ""Lanczos4Resize"", WIDESCREEN)" & vbNewLine
                        AVSScript = AVSScript & "DivXBorders(Height, OVERSCAN)" & vbNewLine

                    End If

                    ' Here MonitorFilter precedes TextSub, so the monitor sees frames without
                    ' subtitles.
                    If AviMonitor.Checked = True Then
                        AVSScript = AVSScript & "MonitorFilter" & vbNewLine
                    End If


                    If ListBox2.Items.Count > 0 Then
                        If colarLegendas And File.Exists(WorkingPath & "legendas.srt") Then 'legendas directorias
                            'SERVE PARA DIRECT SHOW SOURCE
                            AVSScript = AVSScript & "TextSub(""" & Descarga & """)" & vbNewLine

                        End If
                    End If

                    ' The same frame-rate rules as the denoise AVI templates. For example, an
                    ' NTSCsource going to region 0 gets AssumeFPS(25,true), and a 23.976 or 25 fps
                    ' AVI going to region 1 gets AssumeFPS(23.976,true).
                    If Not StereoUpmix.Checked Then

                        If AviInfo.frameRate = 25 And StereoUpmix.Checked And regiaoOutput.SelectedIndex = 1 Then
                            '-- não faço nada é de propósito !
                        ElseIf regiaoOutput.SelectedIndex = 0 Then
                            If NTSCsource Then
                                AVSScript = AVSScript & "AssumeFPS(25,true)" & vbNewLine
                            End If
                        ElseIf AviInfo.frameRate < 29 Then
                            AVSScript = AVSScript & "AssumeFPS(23.976,true)" & vbNewLine
                        End If

                    End If
                End If
            End If

        End If

        ' When showScript is checked, the text returned by EditarScriptAvs replaces the generated
        ' script completely, so edits made there are what the encoder reads.
        If showScript.Checked Then
            AVSScript = EditarScriptAvs(AVSScript)
        End If

        ' The file is created with append set to False, so an existing script.avs in WorkingPath
        ' is overwritten on every call.
        Try
            ' Latin-1 stores each character as a single byte, so accented characters in paths and
            ' the Portuguese error message are written without UTF-8 multibyte sequences.
            ' Characters outside Latin-1 are written as '?' by the encoding's default fallback.
            Dim scriptFile As New System.IO.StreamWriter(WorkingPath & "script.avs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            scriptFile.Write(AVSScript)
            scriptFile.Close()
        Catch ex As Exception
            ' A write failure is shown in a message box and not rethrown, so the caller goes on
            ' and starts the encoder after this method returns.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
