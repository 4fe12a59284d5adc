' Builds the information trees the form shows for each loaded movie and subtitle, and handles the
' buttons that add and remove subtitles. construirArvore reads frame count, size and rate through
' AviInfo, or through VideoGen when otherThanAVI is set. It also reads the audio fields the form
' already holds, so those must be filled before it is called. It records the audio description
' into tipoAudio1 or tipoAudio2 and adds one TreeView1 root per file. Button3 checks the subtitle
' limits, validates the chosen file and adds it to ListBox2 before calling construirArvoreSubs, so
' each TreeView2 root shares its index with its ListBox2 entry. Button4 relies on that shared
' index to remove both, and the language field picks English or Portuguese labels throughout.
Imports QuartzTypeLib
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "TreeViews"
    ''' <summary>
    ''' Adds one root node for a movie file to TreeView1, with "Video" and "Audio" children holding
    ''' the text lines. inx selects this file's entry in framesOthers and delaysAC3.
    ''' </summary>
    Private Sub construirArvore(ByVal filme As String, Optional ByVal inx As Integer = 0)
        ' A failure at any step jumps to FIM, which replaces whatever was built with a bare node.
        ' Form fields changed before the failure, such as tipoAudio1, keep their new values.
        On Error GoTo FIM

        Dim totalframes As String = ""
        Dim totalframes2 As String = ""
        Dim resolution As String = ""
        Dim framerate As String = ""
        Dim lenVideo As String = ""
        Dim aux As String = ""
        Dim noAdicionado As Boolean = False

        ' sourceAC3 overrides AudioCodec. Only canaisAC3 = "6ch" yields 5.1, and any other channel
        ' value is reported as stereo 2.0.
        If sourceAC3 Then
            If canaisAC3 = "6ch" Then
                aux = "Dolby AC3 5.1"
            Else
                aux = "Dolby AC3 2.0 ( Stereo )"
            End If
        Else
            aux = AudioCodec
        End If
        ' The first call fills tipoAudio1 and every later call writes tipoAudio2. A third movie
        ' therefore overwrites the second one's audio type.
        If tipoAudio1 = "" Then
            tipoAudio1 = aux
        Else
            tipoAudio2 = aux
        End If

        'ler ficheiro
        totalframes = AviInfo.getFrames(filme)
        totalframes2 = totalframes
        ' Formats the size as width x height, so 720 and 576 give "720x576".
        resolution = AviInfo.movieWidth.ToString & "x" & AviInfo.movieHeight.ToString
        framerate = AviInfo.frameRate.ToString & " FPS"
        ' InStr returns 0 when "25" is absent, and 0 equals False. So NTSCsource is True for any
        ' rate string without "25", for example "29.97", and False for "25".
        NTSCsource = InStr(AviInfo.frameRate, "25") = False
        ' The label uses a separate substring test on the text with " FPS" appended: "23.976 FPS"
        ' or "29.97 FPS" get " - NTSC". Anything lacking 23, 29 and 30, such as "25 FPS", gets " -
        ' PAL".
        If InStr(framerate, "23") <> 0 Or InStr(framerate, "29") <> 0 Or InStr(framerate, "30") <> 0 Then
            'NTSC
            framerate &= " - NTSC"
        Else
            'PAL
            framerate &= " - PAL"
        End If
        ' The value from DuracaoSegmento is rounded by CInt and taken as whole seconds, so 5405.4
        ' becomes 5405 seconds.
        Dim duracao As New TimeSpan(0, 0, CInt(DuracaoSegmento(filme)))
        ' Continuing the example, 5405 seconds gives "1H 30M 5S". TimeSpan.Hours drops whole days,
        ' so 90000 seconds would read "1H 0M 0S".
        lenVideo = (duracao.Hours.ToString + "H ") + (duracao.Minutes.ToString + "M ") + (duracao.Seconds.ToString + "S")


        ' For non-AVI sources, the frame count, size and rate computed above are replaced with
        ' VideoGen and framesOthers values. The rate then carries no NTSC/PAL suffix.
        If otherThanAVI Then
            totalframes = framesOthers(inx)
            resolution = VideoGen.VideoSize
            framerate = VideoGen.FrameRate & " FPS"
            ' otherRateINI keeps the first non-AVI rate seen, and later files never change it.
            If otherRateINI = "" Then
                otherRateINI = VideoGen.FrameRate
            End If
        End If

        ' Every later line reaches this node through GetNodeCount(False) - 1, which is the last
        ' root node. So nothing may add another root to TreeView1 while this method runs.
        TreeView1.Nodes.Add("", filme, 0)
        ' Set only once the root exists, so FIM knows whether there is a partial node to remove.
        noAdicionado = True
        TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).SelectedImageIndex = 0
        ' The English and Portuguese branches build the same keys ("Video", "Audio", "0" to "4")
        ' and differ only in the label text.
        If language = "english" Then
            'ingles
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes.Add("Video", "Video info", 1)
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes.Add("Audio", "Audio info", 2)
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").SelectedImageIndex = 1
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").SelectedImageIndex = 2

            If otherThanAVI Then
                ' WMV and FLV get three video lines (codec, length, resolution) under keys "0" to
                ' "2". Every other source gets five lines under keys "0" to "4", adding framerate
                ' and frame count.
                If VideoGen.tipo = "WMV" Or VideoGen.tipo = "FLV" Then
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("0", "Codec : " & videoCodec, 1)
                    ' The length line shows the formatted time followed by the raw seconds, for
                    ' example "1H 30M 5S (5405)".
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("1", "Length : " & lenVideo & " (" & duracao.TotalSeconds & ")", 1)
                    ' getDAR is shown as a ratio to 1, so a value of 1.78 prints "ratio = 1.78:1".
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("2", "Resolution : " & resolution & "   ratio = " & getDAR.ToString & ":1", 1)
                Else
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("0", "Codec : " & videoCodec, 1)
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("1", "Framerate : " & framerate, 1)
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("2", "FrameCount : " & totalframes, 1)
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("3", "Length : " & lenVideo & " (" & duracao.TotalSeconds & ")", 1)
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("4", "Resolution : " & resolution & "   ratio = " & getDAR.ToString & ":1", 1)
                End If
            Else
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("0", "Codec : " & videoCodec, 1)
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("1", "Framerate : " & framerate, 1)
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("2", "FrameCount : " & totalframes, 1)
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("3", "Length : " & lenVideo & " (" & duracao.TotalSeconds & ")", 1)
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("4", "Resolution : " & resolution & "   ratio = " & getDAR.ToString & ":1", 1)
            End If

            ' Always labels the stream as 1 of totalStreamsAudio, using the audio values already
            ' held by the form rather than anything read from filme.
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes.Add("1", "Stream : 1 of " & totalStreamsAudio.ToString, 2)
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes.Add("2", "Type : " & aux, 2)
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes.Add("3", "Rate : " & AudioRat & " Hz", 2)
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes.Add("4", "Bitrate : " & realAudioB & " kbps", 2)

            ' These lookups must mirror the keys added above. Asking for Nodes("3") on a WMV/FLV
            ' tree returns Nothing, and setting its property raises an error that sends control to
            ' FIM.
            If otherThanAVI Then
                If VideoGen.tipo = "WMV" Or VideoGen.tipo = "FLV" Then
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("0").SelectedImageIndex = 1
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("1").SelectedImageIndex = 1
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("2").SelectedImageIndex = 1
                Else
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("0").SelectedImageIndex = 1
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("1").SelectedImageIndex = 1
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("2").SelectedImageIndex = 1
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("3").SelectedImageIndex = 1
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("4").SelectedImageIndex = 1
                End If
            Else
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("0").SelectedImageIndex = 1
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("1").SelectedImageIndex = 1
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("2").SelectedImageIndex = 1
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("3").SelectedImageIndex = 1
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("4").SelectedImageIndex = 1
            End If

            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes("1").SelectedImageIndex = 2
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes("2").SelectedImageIndex = 2
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes("3").SelectedImageIndex = 2
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes("4").SelectedImageIndex = 2
        Else
            'portugues
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes.Add("Video", "Vídeo info", 1)
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes.Add("Audio", "Audio info", 2)
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").SelectedImageIndex = 1
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").SelectedImageIndex = 2

            If otherThanAVI Then
                ' Same structure and key rules as the English branch; only the captions are
                ' Portuguese.
                If VideoGen.tipo = "WMV" Or VideoGen.tipo = "FLV" Then
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("0", "Codec : " & videoCodec, 1)
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("1", "Duração : " & lenVideo & " (" & duracao.TotalSeconds & ")", 1)
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("2", "Resolução : " & resolution & "   ratio = " & getDAR.ToString & ":1", 1)
                Else
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("0", "Codec : " & videoCodec, 1)
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("1", "Framerate : " & framerate, 1)
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("2", "Total Frames : " & totalframes, 1)
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("3", "Duração : " & lenVideo & " (" & duracao.TotalSeconds & ")", 1)
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("4", "Resolução : " & resolution & "   ratio = " & getDAR.ToString & ":1", 1)
                End If
            Else
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("0", "Codec : " & videoCodec, 1)
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("1", "Framerate : " & framerate, 1)
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("2", "Total Frames : " & totalframes, 1)
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("3", "Duração : " & lenVideo & " (" & duracao.TotalSeconds & ")", 1)
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes.Add("4", "Resolução : " & resolution & "   ratio = " & getDAR.ToString & ":1", 1)
            End If

            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes.Add("1", "Faixa : 1 de " & totalStreamsAudio.ToString, 2)
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes.Add("2", "Tipo : " & aux, 2)
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes.Add("3", "Rate : " & AudioRat & " Hz", 2)
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes.Add("4", "Bitrate : " & realAudioB & " kbps", 2)

            If otherThanAVI Then
                If VideoGen.tipo = "WMV" Or VideoGen.tipo = "FLV" Then
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("0").SelectedImageIndex = 1
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("1").SelectedImageIndex = 1
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("2").SelectedImageIndex = 1
                Else
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("0").SelectedImageIndex = 1
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("1").SelectedImageIndex = 1
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("2").SelectedImageIndex = 1
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("3").SelectedImageIndex = 1
                    TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("4").SelectedImageIndex = 1
                End If
            Else
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("0").SelectedImageIndex = 1
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("1").SelectedImageIndex = 1
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("2").SelectedImageIndex = 1
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("3").SelectedImageIndex = 1
                TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Video").Nodes("4").SelectedImageIndex = 1
            End If

            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes("1").SelectedImageIndex = 2
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes("2").SelectedImageIndex = 2
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes("3").SelectedImageIndex = 2
            TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes("4").SelectedImageIndex = 2

        End If
        ' The delay line is added after the language branches, so it is identical in both. It has
        ' no image index argument, so it keeps the tree's default image until selected.
        TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes.Add("5", "Delay : " & delaysAC3(inx) & " ms")
        TreeView1.Nodes(TreeView1.GetNodeCount(False) - 1).Nodes("Audio").Nodes("5").SelectedImageIndex = 2
        ' Returns before the FIM label, so a successful build never reaches the cleanup.
        Exit Sub
        'nao tirar esta sub
FIM:
        ' Removes the partly built root, which is still the last one, so no half-filled tree
        ' remains.
        If noAdicionado Then
            TreeView1.Nodes.RemoveAt(TreeView1.GetNodeCount(False) - 1)
        End If
        ' Whether or not a root had been added, the file ends up with exactly one root node
        ' showing only its name.
        TreeView1.Nodes.Add(filme)

    End Sub

    ''' <summary>
    ''' Adds one TreeView2 root per subtitle file, with format and charset lines under keys "1" and
    ''' "2".
    ''' </summary>
    Private Sub construirArvoreSubs(ByVal legenda As String)
        On Error GoTo FIM

        Dim tipo As String = ""

        ' The extension test ignores case, so "movie.srt" gives SubRip. Any other extension leaves
        ' tipo empty and the line reads "Format : ".
        If Strings.Right(UCase(legenda), 4) = ".SRT" Then
            tipo = "SRT (SubRip)"
        End If
        If Strings.Right(UCase(legenda), 4) = ".SUB" Then
            tipo = "SUB (MicroDVD)"
        End If

        TreeView2.Nodes.Add("", legenda, 0)
        TreeView2.Nodes(TreeView2.GetNodeCount(False) - 1).SelectedImageIndex = 0
        If language = "english" Then
            'ingles
            TreeView2.Nodes(TreeView2.GetNodeCount(False) - 1).Nodes.Add("1", "Format : " & tipo, 3)
            TreeView2.Nodes(TreeView2.GetNodeCount(False) - 1).Nodes.Add("2", "CharSet : By user choice", 3)
            TreeView2.Nodes(TreeView2.GetNodeCount(False) - 1).Nodes("1").SelectedImageIndex = 3
            TreeView2.Nodes(TreeView2.GetNodeCount(False) - 1).Nodes("2").SelectedImageIndex = 3
        Else
            'portugues
            TreeView2.Nodes(TreeView2.GetNodeCount(False) - 1).Nodes.Add("1", "Formato : " & tipo, 3)
            TreeView2.Nodes(TreeView2.GetNodeCount(False) - 1).Nodes.Add("2", "CharSet : Por escolha do utilizador", 3)
            TreeView2.Nodes(TreeView2.GetNodeCount(False) - 1).Nodes("1").SelectedImageIndex = 3
            TreeView2.Nodes(TreeView2.GetNodeCount(False) - 1).Nodes("2").SelectedImageIndex = 3
        End If

        Exit Sub
FIM:
        ' Unlike construirArvore, a failure here adds no fallback node; it only shows the error
        ' text.
        MessageBox.Show(Err.Description, "ERROR (construirArvoreSubs) !", MessageBoxButtons.OK, _
                        MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

    End Sub
#End Region

    ''' <summary>
    ''' Adds one subtitle file to ListBox2 and TreeView2 after checking that another subtitle is
    ''' allowed.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' With Resume Next, a failing statement is skipped and execution continues with the
        ' following one.
        On Error Resume Next

        Dim legendaAdd As Boolean = False

        ' Equal counts mean every movie already has a subtitle. With both lists empty the counts
        ' are also equal (0 = 0), so the warning also appears before any movie is loaded.
        If ListBox1.Items.Count = ListBox2.Items.Count Then

            If language = "english" Then
                'ingles 
                MessageBox.Show("Only 1 subtitle per movie are supported", "Warning", MessageBoxButtons.OK, _
                                 MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else
                'portugues 
                MessageBox.Show("Apenas 1 legenda por filme é suportado", "Aviso", MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

            End If
            Exit Sub
        End If

        If ListBox2.Items.Count >= 1 Then
            ' Only the first subtitle's extension is checked. Once a MicroDVD file is the first
            ' entry, no further subtitle can be added.
            If UCase(Strings.Right(ListBox2.Items(0), 4)) = ".SUB" Then
                'avisar 
                'nao juntar 
                If language = "english" Then
                    'ingles
                    MessageBox.Show("Cannot join subtitles MicroDVD (SUB)", _
                                 "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                 MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                Else
                    'portugues
                    MessageBox.Show("Não é possível juntar legendas MicroDVD (SUB)", _
                                 "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                 MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                End If
                Exit Sub
            End If
        End If

        ' In recover mode, meaning the first movie's path contains MULTIPLEX.MPG
        ' (case-insensitive), only a single subtitle is allowed.
        If InStr(UCase(ListBox1.Items(0)), "MULTIPLEX.MPG") <> 0 And ListBox2.Items.Count = 1 Then
            'Existe o múltiplex.MPG e já existe uma legenda adicionada
            'nao juntar mais

            If language = "english" Then
                'ingles
                MessageBox.Show("Cannot use more than 1 subtitle in recover mode", _
                             "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                             MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else            'portugues
                MessageBox.Show("Não é possível mais do que 1 legendas em recuperações" & vbCrLf & vbCrLf & _
                             "Use o programa de Legendas do GALLEVIA", "Aviso", MessageBoxButtons.OK, _
                              MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If
            Exit Sub
        End If

        Dim openFileDialog1 As New OpenFileDialog
        Dim titleFilter As String = ""
        Dim titleName As String = ""

        If language = "english" Then
            titleFilter = "Subtitles SubRip/MicroDVD (*.SRT;*.SUB) |*.SRT;*.SUB"
            titleName = "Open subtitles"
        Else            'portugues
            titleFilter = "Legendas SubRip/MicroDVD (*.SRT;*.SUB) |*.SRT;*.SUB"
            titleName = "Abrir legendas"
        End If
        openFileDialog1.Title = titleName
        openFileDialog1.Filter = titleFilter
        openFileDialog1.FilterIndex = 2
        openFileDialog1.RestoreDirectory = False

        ' When the dialog is cancelled, legendaAdd stays False, so nothing is added to ListBox2 or
        ' TreeView2.
        If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            legendaAdd = True
            ' The upper-cased extension is passed along with the path so legendaFormatoValido can
            ' check the content against the format the name claims. A rejected file is added to
            ' neither list nor tree.
            If legendaFormatoValido(openFileDialog1.FileName, UCase(Path.GetExtension(openFileDialog1.FileName))) Then
                ListBox2.Items.Add(openFileDialog1.FileName)
            Else
                'abortar 
                If language = "english" Then
                    'ingles
                    MessageBox.Show("Subtitle not in format " & UCase(Path.GetExtension(openFileDialog1.FileName)), _
                                      "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                      MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                Else
                    'portugues
                    MessageBox.Show("A legenda foi adulterada, não está no formato " & UCase(Path.GetExtension(openFileDialog1.FileName)), _
                                    "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
                                    MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                End If
                Exit Sub
            End If
        End If

        ' The subtitle tab is only enabled once at least one subtitle is listed.
        If ListBox2.Items.Count > 0 Then
            TabLegendas.Enabled = True
        End If

        openFileDialog1.RestoreDirectory = False

        ' The tree node is added after the ListBox2 entry, so both lists grow together and Button4
        ' can remove them by the same index.
        If legendaAdd Then
            construirArvoreSubs(openFileDialog1.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Removes the selected subtitle. The subtitle node's Index is used as the position in both
    ''' TreeView2 and ListBox2, so the two must stay in step.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' With Resume Next, a failure in one RemoveAt does not stop the other from running.
        On Error Resume Next
        If TreeView2.SelectedNode Is Nothing Then
            Exit Sub
        End If
        Dim index As Integer = TreeView2.SelectedNode.Index
        ' A selected detail line ("Format" or "CharSet") belongs to a root node, so its parent's
        ' index is the position of the subtitle.
        If TreeView2.SelectedNode.Parent IsNot Nothing Then
            index = TreeView2.SelectedNode.Parent.Index
        End If

        ' Stops on an empty tree or a negative index, so RemoveAt is never reached with no
        ' subtitle to remove.
        If TreeView2.GetNodeCount(False) = 0 Or index < 0 Then
            Exit Sub
        End If

        TreeView2.Nodes.RemoveAt(index)
        ListBox2.Items.RemoveAt(index)
    End Sub


End Class
