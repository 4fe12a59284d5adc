' Lets the user pick how the first video in the main form's list is fitted to a DVD frame (4:3
' letterboxed, 16:9 letterboxed or fullscreen), plus optional colour tweaks and a denoise
' template, and can write an AviSynth preview script and open a preview window for it. The
' constructor takes the main form, the shared opDVD settings, the source video description, the
' language, the working folder, the subtitle path and the overscan value. Load reads the source
' through AviInfo and VideoGen and runs the get method for the stored option. The radio handlers
' then write sizes and aspect flags into opcoesDVD, and apresentarDefs turns those flags into the
' summary text. Slider changes store strings in opcoesDVD and rerun script, which rewrites
' preview.avs in the working folder. Only OK assigns opcoesDVD back to formObj.opcoesDVD; Cancel
' just closes.
Imports System.IO

Public Class Options

    ''' <summary>
    ''' Main form that owns this dialog. ListBox1 item 0 is the source file, regiaoOutput and
    ''' metodoEncoding are read once in the constructor, startupfolder locates the plugins, and
    ''' dropBitrate, opcoesDVD and PreviewcomAudio are written back by the buttons.
    ''' </summary>
    Dim formObj As Form1
    Dim language As String
    Dim Thread1 As System.Threading.Thread
    Dim pastaTrabalho As String
    ''' <summary>
    ''' Copied from formObj.regiaoOutput.SelectedIndex in the constructor. A value of 0 selects the
    ''' 720x576 frame; any other value, including -1 when nothing is selected, selects 720x480.
    ''' </summary>
    Dim regiaoDVD As Integer = 0
    Dim metodoShow As Integer = 0
    ''' <summary>
    ''' Subtitle file path. script adds a TextSub line only when this file exists.
    ''' </summary>
    Dim legendas As String
    ''' <summary>
    ''' Source path set in Load, in 8.3 short form when GetShortPathName succeeds and otherwise as
    ''' listed. getDAR and script both read it, so Load must set it before either is called.
    ''' </summary>
    Dim filename As String

    ''' <summary>
    ''' Win32 window style bit flags for a child window and for clipping of child and sibling
    ''' windows.
    ''' </summary>
    Private Const WS_CHILD = &H40000000
    Private Const WS_CLIPCHILDREN = &H2000000
    Private Const WS_CLIPSIBLINGS = &H4000000


    Dim originalBorders As String
    Dim originalAspect As String
    Dim sugestaoBorders As String
    Dim sugestaoAspect As String
    Dim customBorders As String
    Dim customAspect As String
    Dim preview As Boolean = False
    Private suspendBarras As Boolean = False
    Private mediap As Boolean = False
    Private opcao As Integer
    ''' <summary>
    ''' Frame height reported by AviInfo.movieHeight, set in Load.
    ''' </summary>
    Dim altura As Integer = 0
    ''' <summary>
    ''' Settings edited in place by every handler. widescreen is 1 for 16:9 letterboxed, 0 for 4:3
    ''' letterboxed and -1 for fullscreen. source_widescreen is 0 or 1 from the source ratio. width
    ''' and height hold the target DVD frame. opcao is 0 to 2 for the chosen radio. The i_ colour
    ''' values are strings written straight into the script.
    ''' </summary>
    Private opcoesDVD As Form1.opDVD = Nothing
    ''' <summary>
    ''' Source video description. Width and Height are strings, used through Val and also compared
    ''' as exact text. tipo selects the "RMVB" and "AVI" branches in script.
    ''' </summary>
    Dim VideoGen As Form1.VideoGenerico = Nothing

    ''' <summary>
    ''' ANSI GetShortPathName. It returns the number of characters copied, or the buffer size needed
    ''' (terminator included) when the buffer is too small, or 0 on failure.
    ''' </summary>
    Public Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer

    ''' <summary>
    ''' Order matters here. filename is set first because getDAR reads it. The get method for the
    ''' stored option fills opcoesDVD before apresentarDefs formats it. The denoiser items are added
    ''' before SelectedIndex is set, because an index of 0 to 2 needs those items to exist.
    ''' </summary>
    Private Sub Options_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ListBox1 must hold at least one item. GetDosPath returns "" when the API reports
        ' failure, so the next line falls back to the path as listed.
        filename = GetDosPath(formObj.ListBox1.Items(0))
        If filename = "" Then filename = formObj.ListBox1.Items(0)
        ' getFrames is called for this file before AviInfo.movieHeight and frameRate are read, and
        ' that order is kept.
        Dim frames As String = AviInfo.getFrames(filename)
        altura = AviInfo.movieHeight
        fps.Text = AviInfo.frameRate
        resolution.Text = VideoGen.Width & "x" & VideoGen.Height
        ' Shows the source ratio with three decimals; for example 1280x544 gives 2.353:1.
        dar.Text = getDAR().ToString & ":1"
        ' Maps the stored option to a radio button and its get method. Setting Checked can also
        ' raise that radio's CheckedChanged handler, which runs the same get method and
        ' apresentarDefs again with the same result. For a value outside 0 to 2, no radio is set
        ' and the target sizes in opcoesDVD stay as they were.
        Select Case opcoesDVD.opcao
            Case 0
                sugestao.Checked = True
                getSugestao()
            Case 1
                anamorfico.Checked = True
                getPanoramico()
            Case 2
                automatic.Checked = True
                getAutomatico()
        End Select
        apresentarDefs()
        ' Item order matters: indices 0, 1 and 2 are the TemplateDenoiser values that script
        ' branches on.
        denoiser.Items.Add("Sharping")
        denoiser.Items.Add("BlockBuster 1")
        denoiser.Items.Add("BlockBuster 2")

        ' The stored strings use "." as the decimal mark, which Val always parses, and the sliders
        ' hold ten times the value. For example, i_sat "1.1" gives 11 and i_cont "0.9" gives 9.
        ' Each result must lie within the track bar's Minimum to Maximum, or setting Value throws.
        hue.Value = Val(opcoesDVD.i_hue) * 10
        sat.Value = Val(opcoesDVD.i_sat) * 10
        ' Brightness is stored as a whole number and is not scaled by ten.
        brilho.Value = Val(opcoesDVD.i_brilho)
        cont.Value = Val(opcoesDVD.i_cont) * 10
        activarDenoisers.Checked = opcoesDVD.denoiser
        denoiser.Enabled = activarDenoisers.Checked
        ' Must be between -1 and the last item index. Setting it raises SelectedIndexChanged,
        ' which writes the same value back into opcoesDVD.
        denoiser.SelectedIndex = opcoesDVD.TemplateDenoiser
        Label9.Enabled = activarDenoisers.Checked
        activarCores.Checked = opcoesDVD.cores
        hue.Enabled = activarCores.Checked
        sat.Enabled = activarCores.Checked
        brilho.Enabled = activarCores.Checked
        cont.Enabled = activarCores.Checked
        Label6.Enabled = activarCores.Checked
        Label7.Enabled = activarCores.Checked
        Label10.Enabled = activarCores.Checked
        Label8.Enabled = activarCores.Checked
        reset.Enabled = activarCores.Checked
        formLanguage()
    End Sub

    ''' <summary>
    ''' Divides the numeric Width by Height from VideoGen and rounds to three decimals; for example
    ''' 720x576 gives 1.25 and 1280x720 gives 1.778. Because this is Double division, a height of 0
    ''' or a non-numeric height gives Infinity (or NaN when both are 0) instead of an exception.
    ''' getPanoramico, getSugestao, getAutomatico and script all decide on this value.
    ''' </summary>
    Private Function getDAR() As Double
        Dim frames As String = AviInfo.getFrames(filename)
        Return Math.Round(Val(VideoGen.Width) / Val(VideoGen.Height), 3)
    End Function

    ''' <summary>
    ''' Only the exact string "english" selects English captions; any other language value,
    ''' including empty, gets the Portuguese ones.
    ''' </summary>
    Private Sub formLanguage()
        If language = "english" Then

            GroupBox1.Text = "Video information"
            Label1.Text = "Resolution"
            Label3.Text = "Actual definitions"
            sugestao.Text = "4:3 letterboxed (recommended)"
            anamorfico.Text = "16:9 letterboxed"
            automatic.Text = "Fullscreen"
            Button1.Text = "OK"
            Button2.Text = "Cancel"
            Me.Text = "DVD attributes"
            TabPage1.Text = "Image"
            TabPage2.Text = "Quality"
            GroupBox3.Text = "Image quality (slower, but with great results)"
            activarCores.Text = "Activate colors processing"
            Label6.Text = "Color hue"
            Label7.Text = "Color sat"
            Label10.Text = "Bright"
            Label8.Text = "Contrast"
            activarDenoisers.Text = "Activate denoisers and/or filters"
            Label9.Text = "Template to use"
            ToolTip1.SetToolTip(Button3, "Open/Close Preview")
        Else
            GroupBox1.Text = "Informação do vídeo"
            Label1.Text = "Resolução"
            Label3.Text = "Definições actuais"
            sugestao.Text = "4:3 com barras (recomendado)"
            anamorfico.Text = "16:9 com barras"
            automatic.Text = "Ecrã inteiro"
            Button1.Text = "OK"
            Button2.Text = "Cancelar"
            Me.Text = "Atributos do DVD"
            TabPage1.Text = "Imagem"
            TabPage2.Text = "Qualidade"
            GroupBox3.Text = "Qualidade da Imagem (mais lento, mas de excelentes resultados)"
            activarCores.Text = "Activar processamento das cores"
            Label6.Text = "Tonalidade da cor"
            Label7.Text = "Saturação da cor"
            Label10.Text = "Brilho"
            Label8.Text = "Contraste"
            activarDenoisers.Text = "Activar denoisers e/ou filtros"
            Label9.Text = "Template a usar"
            ToolTip1.SetToolTip(Button3, "Abrir/Fechar Preview")
        End If
    End Sub

    ''' <summary>
    ''' Fields are assigned before InitializeComponent, and the main form's regiaoOutput and
    ''' metodoEncoding must already exist because their selections are read here. tvscan is kept as
    ''' text and is written unchanged into both the summary and the AviSynth line "Overscan = ...".
    ''' That line is only valid script if the text is a valid expression.
    ''' </summary>
    Public Sub New(ByRef form As Form1, ByVal op As Form1.opDVD, ByVal VG As Form1.VideoGenerico, ByVal lang As String, ByVal pasta As String, ByVal subs As String, ByVal tvscan As String)
        MyBase.New()
        formObj = form
        opcoesDVD = op
        VideoGen = VG
        language = lang
        legendas = subs
        overscan = tvscan
        ' Adds a trailing backslash so that names can be appended directly; for example "C:\work"
        ' becomes "C:\work\" and preview.avs lands inside that folder.
        If Microsoft.VisualBasic.Right(pasta, 1) <> "\" Then pasta &= "\"
        pastaTrabalho = pasta

        regiaoDVD = formObj.regiaoOutput.SelectedIndex()
        metodoShow = formObj.metodoEncoding.SelectedIndex()
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Returns the 8.3 short form of a path using the usual two-call buffer pattern. The first call
    ''' tries a buffer one character longer than the input. If the API reports a larger size, the
    ''' buffer grows to that size and the call is repeated. Left then keeps only the characters
    ''' written. An API failure returns 0, which yields ""; a runtime error jumps to the handler,
    ''' which returns the long path unchanged.
    ''' </summary>
    Private Function GetDosPath(ByVal LongPath As String) As String
        On Error GoTo ErrorHandler
        ' The extra character makes room for the terminating null the API writes; for example a
        ' 40-character path gets a 41-character buffer.
        Dim tamanho As Long = Len(LongPath) + 1
        Dim resultado As Integer
        Dim ShortPath As String = Space(tamanho)
        resultado = GetShortPathName(LongPath, ShortPath, tamanho)
        ' A return value above the buffer size means nothing was copied and the value is the size
        ' required, so the buffer is rebuilt at that size.
        If resultado > tamanho Then
            tamanho = resultado
            ShortPath = Space(tamanho)
        End If
        resultado = GetShortPathName(LongPath, ShortPath, tamanho)
        ' Cuts off the space padding and the null after the copied characters; for example a
        ' 12-character result keeps the first 12 characters of the buffer.
        GetDosPath = Microsoft.VisualBasic.Left(ShortPath, resultado)
        Exit Function
ErrorHandler:
        GetDosPath = LongPath
    End Function

    ''' <summary>
    ''' Rebuilds the read-only summary from the current settings. The branches cover language, then
    ''' region (0 gives 720x576 PAL, anything else 720x480), then widescreen (1, 0 or negative),
    ''' followed by the overscan text and the colour and denoiser flags. The resolution comes from
    ''' regiaoDVD rather than from opcoesDVD.width and height. When widescreen is 2 or more, no
    ''' branch matches and the previous text stays. It must run after any get method or flag change
    ''' so the text matches opcoesDVD.
    ''' </summary>
    Private Sub apresentarDefs()
        Dim texto As String
        If language = "english" Then
            If regiaoDVD = 0 Then
                If opcoesDVD.widescreen = 1 Then
                    texto = "Output: DVD-PAL " & vbCrLf
                    texto &= "Resolution: 720x576" & vbCrLf
                    texto &= "Aspect: 16:9 letterboxed" & vbCrLf
                    texto &= "Overscan value:" & overscan & vbCrLf
                    If opcoesDVD.cores = True Then
                        texto &= "Colors processing: Yes" & vbCrLf
                    Else
                        texto &= "Colors processing: No" & vbCrLf
                    End If
                    If opcoesDVD.denoiser = True Then
                        texto &= "Use denoisers and/or filters: Yes"
                    Else
                        texto &= "Use denoisers and/or filters: No"
                    End If
                    suggestion.Text = texto
                ElseIf opcoesDVD.widescreen = 0 Then
                    texto = "Output: DVD-PAL" & vbCrLf
                    texto &= "Resolution: 720x576 " & vbCrLf
                    texto &= "Aspect: 4:3 letterboxed" & vbCrLf
                    texto &= "Overscan value:" & overscan & vbCrLf
                    If opcoesDVD.cores = True Then
                        texto &= "Colors processing: Yes" & vbCrLf
                    Else
                        texto &= "Colors processing: No" & vbCrLf
                    End If
                    If opcoesDVD.denoiser = True Then
                        texto &= "Use denoisers and/or filters: Yes"
                    Else
                        texto &= "Use denoisers and/or filters: No"
                    End If
                    suggestion.Text = texto
                ElseIf opcoesDVD.widescreen < 0 Then
                    texto = "Output: DVD-PAL" & vbCrLf
                    texto &= "Resolution: 720x576 " & vbCrLf
                    texto &= "Aspect: fullscreen" & vbCrLf
                    texto &= "Overscan value:" & overscan & vbCrLf
                    If opcoesDVD.cores = True Then
                        texto &= "Colors processing: Yes" & vbCrLf
                    Else
                        texto &= "Colors processing: No" & vbCrLf
                    End If
                    If opcoesDVD.denoiser = True Then
                        texto &= "Use denoisers and/or filters: Yes"
                    Else
                        texto &= "Use denoisers and/or filters: No"
                    End If
                    suggestion.Text = texto
                End If
            Else
                If opcoesDVD.widescreen = 1 Then
                    texto = "Output: DVD-NTSC/PAL-M" & vbCrLf
                    texto &= "Resolution: 720x480" & vbCrLf
                    texto &= "Aspect: 16:9 letterboxed" & vbCrLf
                    texto &= "Overscan value:" & overscan & vbCrLf
                    If opcoesDVD.cores = True Then
                        texto &= "Colors processing: Yes" & vbCrLf
                    Else
                        texto &= "Colors processing: No" & vbCrLf
                    End If
                    If opcoesDVD.denoiser = True Then
                        texto &= "Use denoisers and/or filters: Yes"
                    Else
                        texto &= "Use denoisers and/or filters: No"
                    End If
                    suggestion.Text = texto
                ElseIf opcoesDVD.widescreen = 0 Then
                    texto = "Output: DVD-NTSC/PAL-M " & vbCrLf
                    texto &= "Resolution: 720x480" & vbCrLf
                    texto &= "Aspect: 4:3 letterboxed" & vbCrLf
                    texto &= "Overscan value:" & overscan & vbCrLf
                    If opcoesDVD.cores = True Then
                        texto &= "Colors processing: Yes" & vbCrLf
                    Else
                        texto &= "Colors processing: No" & vbCrLf
                    End If
                    If opcoesDVD.denoiser = True Then
                        texto &= "Use denoisers and/or filters: Yes"
                    Else
                        texto &= "Use denoisers and/or filters: No"
                    End If
                    suggestion.Text = texto
                ElseIf opcoesDVD.widescreen < 0 Then
                    texto = "Output: DVD-NTSC/PAL-M" & vbCrLf
                    texto &= "Resolution: 720x480" & vbCrLf
                    texto &= "Aspect: fullscreen" & vbCrLf
                    texto &= "Overscan value:" & overscan & vbCrLf
                    If opcoesDVD.cores = True Then
                        texto &= "Colors processing: Yes" & vbCrLf
                    Else
                        texto &= "Colors processing: No" & vbCrLf
                    End If
                    If opcoesDVD.denoiser = True Then
                        texto &= "Use denoisers and/or filters: Yes"
                    Else
                        texto &= "Use denoisers and/or filters: No"
                    End If
                    suggestion.Text = texto
                End If
            End If
        Else
            ' The Portuguese branch has the same region and widescreen structure as the English
            ' one above.
            If regiaoDVD = 0 Then
                If opcoesDVD.widescreen = 1 Then
                    texto = "Output: DVD-PAL " & vbCrLf
                    texto &= "Resolução: 720x576" & vbCrLf
                    texto &= "Aspect: 16:9 com barras" & vbCrLf
                    texto &= "Overscan valor:" & overscan & vbCrLf
                    If opcoesDVD.cores = True Then
                        texto &= "Processamento das cores: Sim" & vbCrLf
                    Else
                        texto &= "Processamento das cores: Não" & vbCrLf
                    End If
                    If opcoesDVD.denoiser = True Then
                        texto &= "Usar denoisers e/ou filtros: Sim"
                    Else
                        texto &= "Usar denoisers e/ou filtros: Não"
                    End If
                    suggestion.Text = texto
                ElseIf opcoesDVD.widescreen = 0 Then
                    texto = "Output: DVD-PAL" & vbCrLf
                    texto &= "Resolução: 720x576 " & vbCrLf
                    texto &= "Aspect: 4:3 com barras" & vbCrLf
                    texto &= "Overscan valor:" & overscan & vbCrLf
                    If opcoesDVD.cores = True Then
                        texto &= "Processamento das cores: Sim" & vbCrLf
                    Else
                        texto &= "Processamento das cores: Não" & vbCrLf
                    End If
                    If opcoesDVD.denoiser = True Then
                        texto &= "Usar denoisers e/ou filtros: Sim"
                    Else
                        texto &= "Usar denoisers e/ou filtros: Não"
                    End If
                    suggestion.Text = texto
                ElseIf opcoesDVD.widescreen < 0 Then
                    texto = "Output: DVD-PAL" & vbCrLf
                    texto &= "Resolução: 720x576 " & vbCrLf
                    texto &= "Aspect: fullscreen" & vbCrLf
                    texto &= "Overscan valor:" & overscan & vbCrLf
                    If opcoesDVD.cores = True Then
                        texto &= "Processamento das cores: Sim" & vbCrLf
                    Else
                        texto &= "Processamento das cores: Não" & vbCrLf
                    End If
                    If opcoesDVD.denoiser = True Then
                        texto &= "Usar denoisers e/ou filtros: Sim"
                    Else
                        texto &= "Usar denoisers e/ou filtros: Não"
                    End If
                    suggestion.Text = texto
                End If
            Else
                If opcoesDVD.widescreen = 1 Then
                    texto = "Output: DVD-NTSC/PAL-M" & vbCrLf
                    texto &= "Resolução: 720x480" & vbCrLf
                    texto &= "Aspect: 16:9 com barras" & vbCrLf
                    texto &= "Overscan valor:" & overscan & vbCrLf
                    If opcoesDVD.cores = True Then
                        texto &= "Processamento das cores: Sim" & vbCrLf
                    Else
                        texto &= "Processamento das cores: Não" & vbCrLf
                    End If
                    If opcoesDVD.denoiser = True Then
                        texto &= "Usar denoisers e/ou filtros: Sim"
                    Else
                        texto &= "Usar denoisers e/ou filtros: Não"
                    End If
                    suggestion.Text = texto
                ElseIf opcoesDVD.widescreen = 0 Then
                    texto = "Output: DVD-NTSC/PAL-M " & vbCrLf
                    texto &= "Resolução: 720x480" & vbCrLf
                    texto &= "Aspect: 4:3 com barras" & vbCrLf
                    texto &= "Overscan valor:" & overscan & vbCrLf
                    If opcoesDVD.cores = True Then
                        texto &= "Processamento das cores: Sim" & vbCrLf
                    Else
                        texto &= "Processamento das cores: Não" & vbCrLf
                    End If
                    If opcoesDVD.denoiser = True Then
                        texto &= "Usar denoisers e/ou filtros: Sim"
                    Else
                        texto &= "Usar denoisers e/ou filtros: Não"
                    End If
                    suggestion.Text = texto
                ElseIf opcoesDVD.widescreen < 0 Then
                    texto = "Output: DVD-NTSC/PAL-M" & vbCrLf
                    texto &= "Resolução: 720x480" & vbCrLf
                    texto &= "Aspect: fullscreen" & vbCrLf
                    texto &= "Overscan valor:" & overscan & vbCrLf
                    If opcoesDVD.cores = True Then
                        texto &= "Processamento das cores: Sim" & vbCrLf
                    Else
                        texto &= "Processamento das cores: Não" & vbCrLf
                    End If
                    If opcoesDVD.denoiser = True Then
                        texto &= "Usar denoisers e/ou filtros: Sim"
                    Else
                        texto &= "Usar denoisers e/ou filtros: Não"
                    End If
                    suggestion.Text = texto
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Chooses 16:9 letterboxed output (widescreen 1) with the DVD frame for the region. The source
    ''' counts as widescreen when its ratio is at least 1.7: for example 1280x720 (1.778) gives 1
    ''' and 720x576 (1.25) gives 0.
    ''' </summary>
    Private Sub getPanoramico()
        If regiaoDVD = 0 Then
            opcoesDVD.width = 720
            opcoesDVD.height = 576
        Else
            opcoesDVD.width = 720
            opcoesDVD.height = 480
        End If
        Dim DARatio As Double = getDAR()
        If DARatio < 1.7 Then
            opcoesDVD.source_widescreen = 0
        Else
            opcoesDVD.source_widescreen = 1
        End If
        opcoesDVD.widescreen = 1
    End Sub


    ''' <summary>
    ''' Chooses 4:3 letterboxed output (widescreen 0). The frame size and the 1.7 source threshold
    ''' match getPanoramico, so a 1920x1080 source (1.778) is still marked source_widescreen 1.
    ''' </summary>
    Private Sub getSugestao()
        If regiaoDVD = 0 Then
            opcoesDVD.width = 720
            opcoesDVD.height = 576
        Else
            opcoesDVD.width = 720
            opcoesDVD.height = 480
        End If
        Dim DARatio As Double = getDAR()
        If DARatio < 1.7 Then
            opcoesDVD.source_widescreen = 0
        Else
            opcoesDVD.source_widescreen = 1
        End If
        opcoesDVD.widescreen = 0
    End Sub
    ''' <summary>
    ''' Chooses fullscreen output (widescreen -1) with a lower threshold of 1.4. For example,
    ''' 640x448 (1.429) counts as widescreen here but not in the other two modes. In fullscreen mode
    ''' Button3 reads source_widescreen to choose the preview width.
    ''' </summary>
    Private Sub getAutomatico()
        If regiaoDVD = 0 Then
            opcoesDVD.width = 720
            opcoesDVD.height = 576
        Else
            opcoesDVD.width = 720
            opcoesDVD.height = 480
        End If
        Dim DARatio As Double = getDAR()
        If DARatio < 1.4 Then
            opcoesDVD.source_widescreen = 0
        Else
            opcoesDVD.source_widescreen = 1
        End If
        opcoesDVD.widescreen = -1

    End Sub

    ''' <summary>
    ''' Returns 196 when widescreen is 1 and 280 for every other value, including fullscreen.
    ''' </summary>
    Private Function videoHeight() As Integer
        If opcoesDVD.widescreen = 1 Then
            Return 196
        Else
            Return 280
        End If
    End Function

    ''' <summary>
    ''' Deletes a file. On Error Resume Next means a missing, locked or empty path raises nothing to
    ''' the caller.
    ''' </summary>
    Private Sub deleteTmp(ByVal f As String)
        On Error Resume Next
        Kill(f)
    End Sub

    ''' <summary>
    ''' Overscan text from the constructor's tvscan argument. It is shown in the summary and written
    ''' unchanged into the script.
    ''' </summary>
    Private overscan As String

    ''' <summary>
    ''' Writes the AviSynth preview script to preview.avs in the working folder, replacing any
    ''' earlier one. Every branch loads the same plugins and resize.avsi from the DVDAuthor folder
    ''' under the startup folder. RMVB sources are opened through DirectShowSource without audio;
    ''' other sources get FFmpegSource video dubbed with DirectShowSource audio. Next come the
    ''' shared variables, conversion to YV12, the filter chain for the denoiser setting and
    ''' template, an optional Tweak, the resize, a warning caption and optional subtitles. If
    ''' denoisers are on but TemplateDenoiser is outside 0 to 2, filtro stays "" and an empty file
    ''' is written.
    ''' </summary>
    Private Sub script()
        Dim programa As String
        Dim filtro As String = ""
        Dim startapp As String = formObj.startupfolder
        ' Guarantees the separator so that "DVDAuthor\..." appends as a subfolder of the startup
        ' folder.
        If Microsoft.VisualBasic.Right(startapp, 1) <> "\" Then startapp &= "\"


        ' Short 8.3 paths contain no spaces, which keeps the quoted file names in the generated
        ' script simple. GetFullPath turns the short name into an absolute path, and GetDosPath is
        ' applied again where the path is written.
        Dim videofile As String = GetDosPath(filename)
        Dim f As String = GetDosPath(pastaTrabalho & "preview.srt")
        Dim teste As String
        Dim EscreverArquivo As System.IO.StreamWriter
        teste = videofile
        teste = Path.GetFullPath(teste)
        Dim resize As String = ""

        ' Computed once here; only the branch for sources wider than 1000 pixels with a ratio
        ' above 2 reads it.
        Dim DARatio As Double = getDAR()

        ' denoiser selects one of the three template chains; when it is off, the chain matches
        ' template 0 except for the error message text.
        If opcoesDVD.denoiser = True Then
            If opcoesDVD.TemplateDenoiser = 0 Then
                filtro = "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\blockbuster.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\deen.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\aSharp.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\UnDot.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\vsfilter.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\ffmpegsource.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "Import(" & ControlChars.Quote & startapp & "DVDAuthor\resize.avsi" & ControlChars.Quote & ")" & vbCrLf
                ' RMVB sources get one DirectShowSource call with audio disabled, so no AudioDub
                ' step follows. The warning caption later says so.
                If VideoGen.tipo = "RMVB" Then
                    filtro &= "DirectShowSource(" & ControlChars.Quote & GetDosPath(teste) & ControlChars.Quote & ",audio=false)" & vbCrLf
                Else
                    filtro &= "v=FFmpegSource(" & ControlChars.Quote & GetDosPath(teste) & ControlChars.Quote & ")" & vbCrLf
                    filtro &= "a=DirectShowSource(" & ControlChars.Quote & GetDosPath(teste) & ControlChars.Quote & ",video=false).EnsureVBRMP3Sync().Normalize()" & vbCrLf
                    filtro &= "AudioDub(a,v)" & vbCrLf
                End If
                ' These lines define script variables: WIDESCREEN (1, 0 or -1), Overscan,
                ' source_widescreen and the target Width and Height. The DivXResize and
                ' DivXBorders calls below take them as arguments.
                filtro &= "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                filtro &= "Overscan = " & overscan & vbCrLf
                filtro &= "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                filtro &= "Width=" & opcoesDVD.width.ToString & vbCrLf
                filtro &= "Height=" & opcoesDVD.height.ToString & vbCrLf
                ' AviSynth function names ignore case, so ConvertToyv12 resolves to ConvertToYV12.
                ' The conversion comes before all the filter calls that follow.
                filtro &= "ConvertToyv12()" & vbCrLf
                filtro &= "aSharp(2,2,-1,false)" & vbCrLf
                If opcoesDVD.cores = True Then
                    ' The colour values are inserted as stored. The scroll handlers replace ","
                    ' with ".", so a comma-decimal culture still produces one numeric argument per
                    ' parameter.
                    filtro &= "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If
                ' AVI sources take no Try/Catch. Fullscreen stretches straight to 720 by the
                ' target height; the letterboxed modes go through DivXResize and DivXBorders with
                ' Lanczos4Resize.
                If VideoGen.tipo = "AVI" Then
                    If opcoesDVD.widescreen < 0 Then
                        filtro &= "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                    Else
                        filtro &= "DivXResize(Width, Height, 0, " & ControlChars.Quote & "Lanczos4Resize" & ControlChars.Quote & ", WIDESCREEN)" & vbCrLf
                        filtro &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If
                Else
                    ' For non-AVI sources the resize is wrapped in an AviSynth try block, so a
                    ' failure shows a message clip instead of stopping the script.
                    filtro &= "Try { " & vbCrLf
                    ' The cases are tested in order, and the first match wins. opcao changes only
                    ' in Button1_Click, so this tests the option stored when the dialog opened,
                    ' not a radio choice that has not been confirmed. Sources wider than 1000
                    ' pixels use BilinearResize; others use Lanczos4Resize.
                    If opcoesDVD.opcao = 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            resize = "BilinearResize"
                        Else
                            resize = "Lanczos4Resize"
                        End If
                        filtro &= "DivXResize(Width, Height, 0, " & ControlChars.Quote & resize & ControlChars.Quote & ", WIDESCREEN)" & vbCrLf
                        filtro &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    ElseIf VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                        filtro &= "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                        filtro &= "AddBorders(0,60,0,60)" & vbCrLf
                    ElseIf Val(VideoGen.Width) > 1000 And DARatio > 2 Then
                        filtro &= "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                        filtro &= "AddBorders(0,60,0,60)" & vbCrLf
                    ElseIf opcoesDVD.widescreen < 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            filtro &= "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                        Else
                            filtro &= "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                        End If
                    Else
                        If Val(VideoGen.Width) > 1000 Then
                            resize = "BilinearResize"
                        Else
                            resize = "Lanczos4Resize"
                        End If
                        filtro &= "DivXResize(Width, Height, 0, " & ControlChars.Quote & resize & ControlChars.Quote & ", WIDESCREEN)" & vbCrLf
                        filtro &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If
                    filtro &= "} " & vbCrLf
                    filtro &= "Catch(Err_Msg) {" & vbCrLf
                    If language = "english" Then
                        ' The message clip is 720x480 in either region.
                        filtro &= "MessageClip(" & ControlChars.Quote & "ERROR: NO CODECS for this movie" & ControlChars.Quote & ",720,480) " & vbCrLf
                    Else
                        filtro &= "MessageClip(" & ControlChars.Quote & "ERRO: SEM CODECS para este filme" & ControlChars.Quote & ",720,480) " & vbCrLf
                    End If
                    filtro &= "} " & vbCrLf
                End If
                If VideoGen.tipo = "RMVB" Then
                    ' align=7 places the caption at the top left. The RMVB text matches the
                    ' audio-less source above.
                    filtro &= "Subtitle(" & ControlChars.Quote & "Audio was disabled" & ControlChars.Quote & ", Size = 45, align = 7)" & vbCrLf
                Else
                    filtro &= "Subtitle(" & ControlChars.Quote & "Audio can be out of sync in preview" & ControlChars.Quote & ", Size = 45, align = 7)" & vbCrLf
                End If
                ' File.Exists returns False for an empty or Nothing path, so no TextSub line is
                ' written in that case.
                If IO.File.Exists(legendas) Then
                    filtro &= "TextSub(" & ControlChars.Quote & legendas & ControlChars.Quote & ")" & vbCrLf
                End If
            ElseIf opcoesDVD.TemplateDenoiser = 1 Then
                filtro = "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\blockbuster.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\deen.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\aSharp.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\UnDot.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\vsfilter.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\ffmpegsource.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "Import(" & ControlChars.Quote & startapp & "DVDAuthor\resize.avsi" & ControlChars.Quote & ")" & vbCrLf
                If VideoGen.tipo = "RMVB" Then
                    filtro &= "DirectShowSource(" & ControlChars.Quote & GetDosPath(teste) & ControlChars.Quote & ",audio=false)" & vbCrLf
                Else
                    filtro &= "v=FFmpegSource(" & ControlChars.Quote & GetDosPath(teste) & ControlChars.Quote & ")" & vbCrLf
                    filtro &= "a=DirectShowSource(" & ControlChars.Quote & GetDosPath(teste) & ControlChars.Quote & ",video=false).EnsureVBRMP3Sync().Normalize()" & vbCrLf
                    filtro &= "AudioDub(a,v)" & vbCrLf
                End If
                filtro &= "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                filtro &= "Overscan = " & overscan & vbCrLf
                filtro &= "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                filtro &= "Width=" & opcoesDVD.width.ToString & vbCrLf
                filtro &= "Height=" & opcoesDVD.height.ToString & vbCrLf
                filtro &= "ConvertToyv12()" & vbCrLf
                filtro &= "Deen(" & ControlChars.Quote & "c2d" & ControlChars.Quote & ", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                filtro &= "UnDot()" & vbCrLf
                filtro &= "aSharp(2,2,-1,false)" & vbCrLf
                filtro &= "Blockbuster(method=" & ControlChars.Quote & "noise" & ControlChars.Quote & ",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf

                If opcoesDVD.cores = True Then
                    filtro &= "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If
                If VideoGen.tipo = "AVI" Then
                    If opcoesDVD.widescreen < 0 Then
                        filtro &= "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                    Else
                        filtro &= "DivXResize(Width, Height, 0, " & ControlChars.Quote & "Lanczos4Resize" & ControlChars.Quote & ", WIDESCREEN)" & vbCrLf
                        filtro &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If
                Else
                    filtro &= "Try { " & vbCrLf
                    If opcoesDVD.opcao = 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            resize = "BilinearResize"
                        Else
                            resize = "Lanczos4Resize"
                        End If
                        filtro &= "DivXResize(Width, Height, 0, " & ControlChars.Quote & resize & ControlChars.Quote & ", WIDESCREEN)" & vbCrLf
                        filtro &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    ElseIf VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                        filtro &= "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                        filtro &= "AddBorders(0,60,0,60)" & vbCrLf
                    ElseIf Val(VideoGen.Width) > 1000 And DARatio > 2 Then
                        filtro &= "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                        filtro &= "AddBorders(0,60,0,60)" & vbCrLf
                    ElseIf opcoesDVD.widescreen < 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            filtro &= "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                        Else
                            filtro &= "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                        End If
                    Else
                        If Val(VideoGen.Width) > 1000 Then
                            resize = "BilinearResize"
                        Else
                            resize = "Lanczos4Resize"
                        End If
                        filtro &= "DivXResize(Width, Height, 0, " & ControlChars.Quote & resize & ControlChars.Quote & ", WIDESCREEN)" & vbCrLf
                        filtro &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If
                    filtro &= "} " & vbCrLf
                    filtro &= "Catch(Err_Msg) {" & vbCrLf
                    If language = "english" Then
                        filtro &= "MessageClip(" & ControlChars.Quote & "Can't convert this movie" & ControlChars.Quote & ",720,480) " & vbCrLf
                    Else
                        filtro &= "MessageClip(" & ControlChars.Quote & "Não é possível converter este filme" & ControlChars.Quote & ",720,480) " & vbCrLf
                    End If
                    filtro &= "} " & vbCrLf
                End If
                If VideoGen.tipo = "RMVB" Then
                    filtro &= "Subtitle(" & ControlChars.Quote & "Audio was disabled" & ControlChars.Quote & ", Size = 45, align = 7)" & vbCrLf
                Else
                    filtro &= "Subtitle(" & ControlChars.Quote & "Audio can be out of sync in preview" & ControlChars.Quote & ", Size = 45, align = 7)" & vbCrLf
                End If
                If IO.File.Exists(legendas) Then
                    filtro &= "TextSub(" & ControlChars.Quote & legendas & ControlChars.Quote & ")" & vbCrLf
                End If
            ElseIf opcoesDVD.TemplateDenoiser = 2 Then
                filtro = "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\blockbuster.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\deen.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\aSharp.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\UnDot.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\vsfilter.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\ffmpegsource.dll" & ControlChars.Quote & ")" & vbCrLf
                filtro &= "Import(" & ControlChars.Quote & startapp & "DVDAuthor\resize.avsi" & ControlChars.Quote & ")" & vbCrLf
                If VideoGen.tipo = "RMVB" Then
                    filtro &= "DirectShowSource(" & ControlChars.Quote & GetDosPath(teste) & ControlChars.Quote & ",audio=false)" & vbCrLf
                Else
                    filtro &= "v=FFmpegSource(" & ControlChars.Quote & GetDosPath(teste) & ControlChars.Quote & ")" & vbCrLf
                    filtro &= "a=DirectShowSource(" & ControlChars.Quote & GetDosPath(teste) & ControlChars.Quote & ",video=false).EnsureVBRMP3Sync().Normalize()" & vbCrLf
                    filtro &= "AudioDub(a,v)" & vbCrLf
                End If

                filtro &= "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
                filtro &= "Overscan = " & overscan & vbCrLf
                filtro &= "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
                filtro &= "Width=" & opcoesDVD.width.ToString & vbCrLf
                filtro &= "Height=" & opcoesDVD.height.ToString & vbCrLf
                filtro &= "ConvertToyv12()" & vbCrLf
                filtro &= "Blockbuster(method=" & ControlChars.Quote & "noise" & ControlChars.Quote & ",detail_min=1,detail_max=3,variance=0.1,seed=1)" & vbCrLf
                filtro &= "Deen(" & ControlChars.Quote & "c2d" & ControlChars.Quote & ", 2, 4, 6, 4, 6, 0.5, 9)" & vbCrLf
                filtro &= "aSharp(1,4)" & vbCrLf
                filtro &= "UnDot()" & vbCrLf

                If opcoesDVD.cores = True Then
                    filtro &= "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
                End If

                filtro &= "Blockbuster(method=" & ControlChars.Quote & "noise" & ControlChars.Quote & ",detail_min=1,detail_max=10,variance=0.3,seed=2)" & vbCrLf
                If VideoGen.tipo = "AVI" Then
                    If opcoesDVD.widescreen < 0 Then
                        filtro &= "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                    Else
                        filtro &= "DivXResize(Width, Height, 0, " & ControlChars.Quote & "Lanczos4Resize" & ControlChars.Quote & ", WIDESCREEN)" & vbCrLf
                        filtro &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If
                Else
                    filtro &= "Try { " & vbCrLf
                    If opcoesDVD.opcao = 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            resize = "BilinearResize"
                        Else
                            resize = "Lanczos4Resize"
                        End If
                        filtro &= "DivXResize(Width, Height, 0, " & ControlChars.Quote & resize & ControlChars.Quote & ", WIDESCREEN)" & vbCrLf
                        filtro &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    ElseIf VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                        filtro &= "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                        filtro &= "AddBorders(0,60,0,60)" & vbCrLf
                    ElseIf Val(VideoGen.Width) > 1000 And DARatio > 2 Then
                        filtro &= "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                        filtro &= "AddBorders(0,60,0,60)" & vbCrLf
                    ElseIf opcoesDVD.widescreen < 0 Then
                        If Val(VideoGen.Width) > 1000 Then
                            filtro &= "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                        Else
                            filtro &= "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                        End If
                    Else
                        If Val(VideoGen.Width) > 1000 Then
                            resize = "BilinearResize"
                        Else
                            resize = "Lanczos4Resize"
                        End If
                        filtro &= "DivXResize(Width, Height, 0, " & ControlChars.Quote & resize & ControlChars.Quote & ", WIDESCREEN)" & vbCrLf
                        filtro &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                    End If
                    filtro &= "} " & vbCrLf
                    filtro &= "Catch(Err_Msg) {" & vbCrLf
                    If language = "english" Then
                        filtro &= "MessageClip(" & ControlChars.Quote & "Can't convert this movie" & ControlChars.Quote & ",720,480) " & vbCrLf
                    Else
                        filtro &= "MessageClip(" & ControlChars.Quote & "Não é possível converter este filme" & ControlChars.Quote & ",720,480) " & vbCrLf
                    End If
                    filtro &= "} " & vbCrLf
                End If
                If VideoGen.tipo = "RMVB" Then
                    filtro &= "Subtitle(" & ControlChars.Quote & "Audio was disabled" & ControlChars.Quote & ", Size = 45, align = 7)" & vbCrLf
                Else
                    filtro &= "Subtitle(" & ControlChars.Quote & "Audio can be out of sync in preview" & ControlChars.Quote & ", Size = 45, align = 7)" & vbCrLf
                End If
                If IO.File.Exists(legendas) Then
                    filtro &= "TextSub(" & ControlChars.Quote & legendas & ControlChars.Quote & ")" & vbCrLf
                End If
            End If
        Else
            filtro = "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\blockbuster.dll" & ControlChars.Quote & ")" & vbCrLf
            filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\deen.dll" & ControlChars.Quote & ")" & vbCrLf
            filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\aSharp.dll" & ControlChars.Quote & ")" & vbCrLf
            filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\UnDot.dll" & ControlChars.Quote & ")" & vbCrLf
            filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\vsfilter.dll" & ControlChars.Quote & ")" & vbCrLf
            filtro &= "LoadPlugin(" & ControlChars.Quote & startapp & "DVDAuthor\ffmpegsource.dll" & ControlChars.Quote & ")" & vbCrLf
            filtro &= "Import(" & ControlChars.Quote & startapp & "DVDAuthor\resize.avsi" & ControlChars.Quote & ")" & vbCrLf

            If VideoGen.tipo = "RMVB" Then
                filtro &= "DirectShowSource(" & ControlChars.Quote & GetDosPath(teste) & ControlChars.Quote & ",audio=false)" & vbCrLf
            Else
                filtro &= "v=FFmpegSource(" & ControlChars.Quote & GetDosPath(teste) & ControlChars.Quote & ")" & vbCrLf
                filtro &= "a=DirectShowSource(" & ControlChars.Quote & GetDosPath(teste) & ControlChars.Quote & ",video=false).EnsureVBRMP3Sync().Normalize()" & vbCrLf
                filtro &= "AudioDub(a,v)" & vbCrLf
            End If

            filtro &= "WIDESCREEN=" & opcoesDVD.widescreen.ToString & vbCrLf
            filtro &= "Overscan = " & overscan & vbCrLf
            filtro &= "source_widescreen=" & opcoesDVD.source_widescreen.ToString & vbCrLf
            filtro &= "Width=" & opcoesDVD.width.ToString & vbCrLf
            filtro &= "Height=" & opcoesDVD.height.ToString & vbCrLf
            filtro &= "ConvertToyv12()" & vbCrLf
            filtro &= "aSharp(2,2,-1,false)" & vbCrLf
            If opcoesDVD.cores = True Then
                filtro &= "Tweak(hue=" & opcoesDVD.i_hue & ",sat=" & opcoesDVD.i_sat & ",bright=" & opcoesDVD.i_brilho & ",cont=" & opcoesDVD.i_cont & ")" & vbCrLf
            End If
            If VideoGen.tipo = "AVI" Then
                If opcoesDVD.widescreen < 0 Then
                    filtro &= "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                Else
                    filtro &= "DivXResize(Width, Height, 0, " & ControlChars.Quote & "Lanczos4Resize" & ControlChars.Quote & ", WIDESCREEN)" & vbCrLf
                    filtro &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                End If
            Else
                filtro &= "Try { " & vbCrLf
                If opcoesDVD.opcao = 0 Then
                    If Val(VideoGen.Width) > 1000 Then
                        resize = "BilinearResize"
                    Else
                        resize = "Lanczos4Resize"
                    End If
                    filtro &= "DivXResize(Width, Height, 0, " & ControlChars.Quote & resize & ControlChars.Quote & ", WIDESCREEN)" & vbCrLf
                    filtro &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                ElseIf VideoGen.Width = "1280" And VideoGen.Height = "544" Then
                    filtro &= "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                    filtro &= "AddBorders(0,60,0,60)" & vbCrLf
                ElseIf Val(VideoGen.Width) > 1000 And DARatio > 2 Then
                    filtro &= "BilinearResize(720," & opcoesDVD.height - 120 & ")" & vbCrLf
                    filtro &= "AddBorders(0,60,0,60)" & vbCrLf
                ElseIf opcoesDVD.widescreen < 0 Then
                    If Val(VideoGen.Width) > 1000 Then
                        filtro &= "BilinearResize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                    Else
                        filtro &= "Lanczos4Resize(720," & opcoesDVD.height.ToString & ")" & vbCrLf
                    End If
                Else
                    If Val(VideoGen.Width) > 1000 Then
                        resize = "BilinearResize"
                    Else
                        resize = "Lanczos4Resize"
                    End If
                    filtro &= "DivXResize(Width, Height, 0, " & ControlChars.Quote & resize & ControlChars.Quote & ", WIDESCREEN)" & vbCrLf
                    filtro &= "DivXBorders(Height, OVERSCAN)" & vbCrLf
                End If
                filtro &= "} " & vbCrLf
                filtro &= "Catch(Err_Msg) {" & vbCrLf
                If language = "english" Then
                    filtro &= "MessageClip(" & ControlChars.Quote & "Can't convert this movie" & ControlChars.Quote & ",720,480) " & vbCrLf
                Else
                    filtro &= "MessageClip(" & ControlChars.Quote & "Não é possível converter este filme" & ControlChars.Quote & ",720,480) " & vbCrLf
                End If
                filtro &= "} " & vbCrLf
            End If
            If VideoGen.tipo = "RMVB" Then
                filtro &= "Subtitle(" & ControlChars.Quote & "Audio was disabled" & ControlChars.Quote & ", Size = 45, align = 7)" & vbCrLf
            Else
                filtro &= "Subtitle(" & ControlChars.Quote & "Audio can be out of sync in preview" & ControlChars.Quote & ", Size = 45, align = 7)" & vbCrLf
            End If
            If IO.File.Exists(legendas) Then
                filtro &= "TextSub(" & ControlChars.Quote & legendas & ControlChars.Quote & ")" & vbCrLf
            End If
        End If
        ' previewFile is updated before writing, so Button3 hands the same path to Preview. The
        ' Finally block closes the writer even if Write fails, so the file is not left open for
        ' the preview to read.
        previewFile = pastaTrabalho & "preview.avs"
        EscreverArquivo = New System.IO.StreamWriter(previewFile)
        Try
            EscreverArquivo.Write(filtro)
        Finally
            EscreverArquivo.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Closes without copying opcoesDVD to the main form. Edits already made to opcoesDVD by the
    ''' handlers are not undone here.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Options_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        On Error Resume Next

    End Sub

    Private Sub Options_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave

        On Error Resume Next

    End Sub
    'force the avisynth to create the scripts and preview output

    Private Sub hue_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles hue.Scroll
        ' The slider holds ten times the hue; for example 15 becomes 1.5. The replace turns a
        ' comma decimal such as "1,5" into "1.5" for the script, and script then rewrites
        ' preview.avs with the new value.
        Dim teste As Double = hue.Value / 10
        opcoesDVD.i_hue = Replace(teste.ToString, ",", ".")
        script()
    End Sub
    Private Sub sat_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles sat.Scroll
        Dim teste As Double = sat.Value / 10
        opcoesDVD.i_sat = Replace(teste.ToString, ",", ".")
        script()
    End Sub
    ''' <summary>
    ''' Brightness goes into the script as the slider's integer, with no scaling.
    ''' </summary>
    Private Sub brilho_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles brilho.Scroll
        opcoesDVD.i_brilho = brilho.Value.ToString
        script()
    End Sub
    ''' <summary>
    ''' Same tenfold scaling as hue; for example 9 becomes "0.9".
    ''' </summary>
    Private Sub cont_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles cont.Scroll
        Dim teste As Double = cont.Value / 10
        opcoesDVD.i_cont = Replace(teste.ToString, ",", ".")
        script()
    End Sub
    ''' <summary>
    ''' Restores hue 0, saturation 1.1, brightness 0 and contrast 0.9, then moves the sliders to
    ''' match (for example sat to 11 and cont to 9). Setting Value from code does not raise Scroll,
    ''' so script is called directly afterwards.
    ''' </summary>
    Private Sub reset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles reset.Click
        opcoesDVD.i_hue = "0"
        opcoesDVD.i_sat = "1.1"
        opcoesDVD.i_brilho = "0"
        opcoesDVD.i_cont = "0.9"
        hue.Value = Val(opcoesDVD.i_hue)
        sat.Value = Val(opcoesDVD.i_sat) * 10
        brilho.Value = Val(opcoesDVD.i_brilho)
        cont.Value = Val(opcoesDVD.i_cont) * 10
        script()
    End Sub
    ''' <summary>
    ''' Stores the flag, enables or disables the colour controls to match, and refreshes the
    ''' summary. preview.avs is rewritten only on the next script call.
    ''' </summary>
    Private Sub activarCores_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles activarCores.Click
        opcoesDVD.cores = activarCores.Checked
        hue.Enabled = activarCores.Checked
        sat.Enabled = activarCores.Checked
        brilho.Enabled = activarCores.Checked
        cont.Enabled = activarCores.Checked
        Label6.Enabled = activarCores.Checked
        Label7.Enabled = activarCores.Checked
        Label10.Enabled = activarCores.Checked
        Label8.Enabled = activarCores.Checked
        reset.Enabled = activarCores.Checked
        apresentarDefs()
    End Sub

    ''' <summary>
    ''' Stores the flag and refreshes the summary. The template combo stays selectable only while
    ''' denoisers are on.
    ''' </summary>
    Private Sub activarDenoisers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles activarDenoisers.Click
        opcoesDVD.denoiser = activarDenoisers.Checked
        Label9.Enabled = activarDenoisers.Checked
        denoiser.Enabled = activarDenoisers.Checked
        apresentarDefs()
    End Sub
    ''' <summary>
    ''' Stores the selected index, which script uses to pick the filter chain; -1 when nothing is
    ''' selected.
    ''' </summary>
    Private Sub denoiser_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles denoiser.SelectedIndexChanged
        opcoesDVD.TemplateDenoiser = denoiser.SelectedIndex
    End Sub

    ''' <summary>
    ''' Shows a warning, rebuilds preview.avs, and opens a Preview window for it at a display size
    ''' that simulates the aspect. 4:3 output keeps 720 wide. 16:9 output, or fullscreen with a
    ''' widescreen source, widens to 1024x576 for PAL (576*16/9) or to 853x480 (480*16/9 = 853.3,
    ''' truncated). If no radio is checked, the display size stays 0x0. On Error Resume Next lets
    ''' any failure pass silently.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        On Error Resume Next
        Dim PreviewPanels As Preview
        If language = "english" Then
            MessageBox.Show("The preview has some audio/video limitations", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Else
            MessageBox.Show("O preview tem algumas limitações de video/audio", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        End If
        ' script runs twice in a row; each run writes the same text to preview.avs.
        script()
        script()
        Dim height As Integer
        Dim height_ As Integer
        Dim width As Integer
        Dim width_ As Integer

        If regiaoDVD = 0 Then
            width = 720
            height = 576
            If sugestao.Checked = True Then
                width_ = 720
                height_ = 576
            Else
                If anamorfico.Checked = True Then
                    width_ = 1024
                    height_ = 576
                Else
                    If automatic.Checked = True Then
                        If opcoesDVD.source_widescreen = 1 Then
                            width_ = 1024
                            height_ = 576
                        Else
                            width_ = 720
                            height_ = 576
                        End If
                    End If
                End If
            End If
        Else
            width = 720
            height = 480
            If sugestao.Checked = True Then
                width_ = 720
                height_ = 480
            Else
                If anamorfico.Checked = True Then
                    width_ = 853
                    height_ = 480
                Else
                    If automatic.Checked = True Then
                        If opcoesDVD.source_widescreen = 1 Then
                            width_ = 853
                            height_ = 480
                        Else
                            width_ = 720
                            height_ = 480
                        End If
                    End If
                End If
            End If
        End If


        ' width_ and height_ give the display size; previewFile is the path script just wrote.
        PreviewPanels = New Preview(previewFile, width_, height_)
        PreviewPanels.Show()
        formObj.PreviewcomAudio = False
        ' Processes pending window messages so the new preview window can paint before this
        ' handler returns.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Saves the radio choice as opcao 0, 1 or 2. If colour processing or denoisers are on, the
    ''' main form's bitrate combo is set to index 0 or 3 depending on computadorFAT. Then the
    ''' settings are handed back to the main form and the dialog closes.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If sugestao.Checked = True Then
            opcoesDVD.opcao = 0
        ElseIf anamorfico.Checked = True Then
            opcoesDVD.opcao = 1
        ElseIf automatic.Checked = True Then
            opcoesDVD.opcao = 2
        End If
        If opcoesDVD.cores = True Or opcoesDVD.denoiser = True Then
            If formObj.computadorFAT Then
                formObj.dropBitrate.SelectedIndex = 0
            Else
                formObj.dropBitrate.SelectedIndex = 3
            End If
        End If

        formObj.opcoesDVD = opcoesDVD
        formObj.PreviewcomAudio = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' CheckedChanged is raised both when this radio gains the check and when it loses it, and this
    ''' handler runs getAutomatico in either case. The same holds for the two handlers below.
    ''' </summary>
    Private Sub automatic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles automatic.CheckedChanged
        Cursor.Current = Cursors.WaitCursor
        getAutomatico()
        apresentarDefs()
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub anamorfico_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles anamorfico.CheckedChanged
        Cursor.Current = Cursors.WaitCursor
        getPanoramico()
        apresentarDefs()
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub sugestao_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sugestao.CheckedChanged
        Cursor.Current = Cursors.WaitCursor
        getSugestao()
        apresentarDefs()
        Cursor.Current = Cursors.Default

    End Sub
    ''' <summary>
    ''' Path of the last script written by script; it stays "" until script has run at least once.
    ''' </summary>
    Private previewFile As String = ""

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub
End Class
