' Form1 prepares a conversion job in several steps. It picks the working folder, reads the frame
' count and frame rate of each video in ListBox1 and gathers the subtitle files in ListBox2. From
' the chosen disc size it works out a video bitrate and a quality factor. It also builds
' comma-separated lists of chapter start times, converts WMV and FLV sources to AVI by writing a
' script and a job file for an external program, and deletes temporary files. Form fields carry
' data between steps: WorkingPath (Button8 sets it with a trailing backslash), AviFiles, SubFiles,
' totalFrames, audioBitrate, qFactor and bitrate. loadLegendas must fill SubFiles before
' prepareLegendas reads it, and many methods trap their own errors instead of passing them to the
' caller.
Imports System
Imports System.IO
Imports System.IO.Directory
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


    ''' <summary>
    ''' Returns the text that GetVolumeInformation writes into its seventh-argument buffer, cut at
    ''' the first null character. Button8 compares this text with "NTFS".
    ''' </summary>
    Public Function FileSystemName(ByVal Drive As String) As String
        ' If the API call fails, the buffer keeps its 255 spaces, has no null to cut at, and those
        ' spaces are returned.
        On Error Resume Next

        Dim FileSystem As String
        Dim VolumeName As String
        Dim OldVolumeName As String
        Dim VolumeSerialNumber As Long
        Dim x As Integer
        Dim Retval As Long
        Dim Temp As String
        Dim Drvs As String
        Dim Drv As String

        Drvs = Drive
        ' The drive is turned into a root path the API accepts: "C" and "C:" both become "C:\",
        ' and "C:\" passes through unchanged.
        If Len(Drvs) = 1 Then Drvs = Drvs & ":\"
        If Len(Drvs) = 2 And Microsoft.VisualBasic.Right(Drvs, 1) = ":" Then Drvs = Drvs & "\"

        Drv = Drvs

        ' Both buffers are filled with 255 spaces first because the API writes into the string's
        ' memory and needs room matching the 255 size arguments.
        OldVolumeName = Space(255)
        VolumeName = Space(255)
        Retval = GetVolumeInformation(Drv, OldVolumeName, 255, _
                                      VolumeSerialNumber, 0, 0, VolumeName, 255)
        x = InStr(VolumeName, vbNullChar)
        If x > 0 Then VolumeName = Microsoft.VisualBasic.Left(VolumeName, x - 1)
        Temp = VolumeName
        FileSystemName = Temp
    End Function

    ''' <summary>
    ''' Lets the user choose the working folder and stores it both in TextBox1 and in WorkingPath.
    ''' WorkingPath gets a trailing backslash so the rest of the form can append file names straight
    ''' onto it.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim res As Boolean
        Dim msgTexto As String
        Dim nomeSistema As String
        Dim sair As Boolean = True
        FolderBrowserDialog1 = New FolderBrowserDialog
        Dim result As DialogResult

        Dim txtDescricao As String = ""

        If language = "english" Then
            txtDescricao = "Select a EMPTY working folder"
        Else
            txtDescricao = "Seleccione uma pasta de trabalho vazia"
        End If

        FolderBrowserDialog1.Description = txtDescricao
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        ' The dialog opens at the folder already shown in TextBox1.
        FolderBrowserDialog1.SelectedPath = TextBox1.Text
        result = FolderBrowserDialog1.ShowDialog()

        If result = DialogResult.OK Then
            TextBox1.Text = FolderBrowserDialog1.SelectedPath
            ' WorkingPath changes only on OK. If the user cancels, the previous folder stays in
            ' place.
            WorkingPath = TextBox1.Text & "\"
        Else
            sair = False
        End If

        ' With no subtitle files listed, the subtitle tab is disabled.
        If ListBox2.Items.Count <= 0 Then
            TabLegendas.Enabled = False
        End If

        ' Left(…, 3) takes the drive root from a full path, for example "D:\Work" gives "D:\".
        nomeSistema = FileSystemName(Microsoft.VisualBasic.Left(TextBox1.Text, 3))
        res = nomeSistema = "NTFS"

    End Sub


    ''' <summary>
    ''' Copies the template under dvdauthor to the avimux folder. File.Copy does not overwrite, so
    ''' if the target already exists the error jumps to the handler and the method simply ends.
    ''' </summary>
    Private Sub copiarAvimux()
        On Error GoTo Err_Handler
        File.Copy(startupfolder & "dvdauthor\avx.amg", startupfolder & "avimux\config.ini.amg")
Err_Handler:
    End Sub

    ''' <summary>
    ''' Writes values under HKEY_CURRENT_USER for three external tools. CreateSubKey opens each key,
    ''' or creates it if missing. Any exception stops the sequence silently, so keys after the
    ''' failing one are left unwritten.
    ''' </summary>
    Private Sub vdubConfig()
        Dim Registro As Microsoft.Win32.RegistryKey
        Dim valor As Integer = 1
        Dim valor2 As Integer = 0
        Try
            'VirtualDub
            Registro = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Freeware\VirtualDub")
            Registro.SetValue("SeenDivXWarning", valor)
            Registro.SetValue("SeenExperimental 1.6.12", valor)
            Registro.SetValue("SeenWelcome", valor)
            Registro.SetValue("VirtualDub", valor)
            Registro.Close()

            'VirtualDubMod
            Registro = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Freeware\VirtualDubMod")
            Registro.SetValue("SeenDivXWarning", valor)
            Registro.SetValue("SeenMatroskaDeprecated 1.5.10.2", valor)
            Registro.SetValue("SeenWelcome", valor)
            Registro.SetValue("VirtualDub", valor)
            Registro.Close()

            'ImgBurn
            Registro = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\ImgBurn")
            Registro.SetValue("EVENTS_CheckForProgramUpdate", valor2)
            Registro.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fills rows of AviFiles for each video: column 0 holds the path, column 1 the frame count and
    ''' column 3 the frame rate. It returns False if any frame count is not numeric or if an error
    ''' occurs, and True for an empty list.
    ''' </summary>
    Private Function getAviInfo() As Boolean
        On Error GoTo Err_Handler
        Dim fileName As String
        Dim teste As Boolean = True
        For i As Integer = 0 To ListBox1.Items.Count - 1
            ' A short (DOS) path is preferred. When GetDosPath returns an empty string, the path
            ' as listed is used instead.
            fileName = GetDosPath(ListBox1.Items(i))
            If fileName = "" Then fileName = ListBox1.Items(i)
            AviFiles(i, 0) = fileName
            AviFiles(i, 1) = AviInfo.getFrames(fileName)
            ' The frame rate is read right after getFrames runs for the same file, so each row
            ' pairs its own count and rate.
            AviFiles(i, 3) = AviInfo.frameRate
        Next i
        For i As Integer = 0 To ListBox1.Items.Count - 1
            If Not IsNumeric(AviFiles(i, 1)) Then
                teste = False
                Exit For
            End If
        Next
        Return teste
' This label is reached only through On Error, because the normal path returns above it. It shows
' a localised error message and reports failure.
Err_Handler:
        If language = "english" Then
            MessageBox.Show(Err.Description, "Cannot get video information", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Else
            MessageBox.Show(Err.Description, "Erro crítico ao obter informação do Filme", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Fills SubFiles with the same index order as ListBox2. It stores the short path when there is
    ''' one, otherwise the listed path wrapped in double quotes so that spaces survive on a command
    ''' line.
    ''' </summary>
    Private Sub loadLegendas()
        On Error Resume Next
        Dim fileName As String = ""
        For i As Integer = 0 To ListBox2.Items.Count - 1
            fileName = GetDosPath(ListBox2.Items(i))
            If fileName <> "" Then
                SubFiles(i) = fileName
            Else
                SubFiles(i) = Chr(34) & ListBox2.Items(i) & Chr(34)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes WorkingPath & "legendas.srt" from the subtitle files loadLegendas put in SubFiles,
    ''' through SubsClass, which also applies the custom dictionary when useDic is checked. One
    ''' file is copied. With two, for the two parts of a film, the second follows the first with
    ''' its times moved on by the length of the first video; SubsClass joins two, so a third file
    ''' is left out. fixas: the subtitles are burned into the picture (legendasColadas), and
    ''' SubsClass then writes the file as UTF-8.
    ''' </summary>
    Private Sub prepareLegendas(ByVal fixas As Boolean)
        On Error Resume Next
        Dim legendas As SubsClass
        If ListBox2.Items.Count > 1 Then
            legendas = New SubsClass(Me, New String() {SubFiles(0), SubFiles(1)}, WorkingPath, fixas, getDuracao(0))
            legendas.loadLegendas()
            legendas.Join()
        Else
            legendas = New SubsClass(Me, New String() {SubFiles(0)}, WorkingPath, fixas, 0)
            legendas.loadLegendas()
            legendas.Copiar()
        End If
    End Sub

    ''' <summary>
    ''' f is a name relative to WorkingPath. The empty-path check stops Kill from resolving f
    ''' against the current directory. Files are kept when manterTemporarios is set.
    ''' </summary>
    Private Sub deleteTmp(ByVal f As String)
        On Error Resume Next
        If WorkingPath = "" Then Exit Sub
        If manterTemporarios = False Then
            Kill(WorkingPath & f)
        End If
    End Sub

    Private Sub deleteTmpMKV()
        ' Reading ListBox1.Items(0) happens outside the Try, so an empty list raises an error to
        ' the caller. Kill raises an error when no file matches, and that error is swallowed.
        Dim mpath As String = Path.GetDirectoryName(ListBox1.Items(0)) & "\"
        Try
            Kill(mpath & "*.*cache")
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Unlike deleteTmp, f here is a full path and is not prefixed with WorkingPath.
    ''' </summary>
    Private Sub deleteTmpAvi(ByVal f As String)
        On Error Resume Next
        If manterTemporarios = False Then Kill(f)
    End Sub

    Private Sub deleteTmpAC3(ByVal f As String)
        On Error Resume Next
        If manterTemporarios = False Then Kill(f)
    End Sub


    ''' <summary>
    ''' Removes preview files from the working folder whether or not manterTemporarios is set.
    ''' Because of Resume Next, a pattern with no matching files does not stop the later deletions.
    ''' </summary>
    Private Sub limparPreviews()
        On Error Resume Next
        Dim desktopPath As String
        Dim previewsPath As String
        If WorkingPath = "" Then Exit Sub
        Kill(WorkingPath & "*.srt")
        Kill(WorkingPath & "*.style")
        Kill(WorkingPath & "*.avs")
        Kill(WorkingPath & "*.txt")
    End Sub

    ''' <summary>
    ''' Sets qFactor from the total frame count and the audio bitrate, then nudges it for options.
    ''' For example, one file with 100000 frames at 128 kbps gives CInt(100000/1500000*128) = 9;
    ''' matrix index 2 then subtracts 9, giving 0, which is raised to 1.
    ''' </summary>
    Private Sub calcQfact()
        On Error Resume Next
        Dim totalFramesTemp As Integer
        Dim j As Integer
        Dim tempFrames As String = ""
        ' For AVI sources, the frames are estimated as the duration times the frame rate for each
        ' file. totalFrames is replaced only if nothing has set it yet (it is still 0).
        If otherThanAVI = False Then
            totalFramesTemp = 0
            For i As Integer = 0 To ListBox1.Items.Count - 1
                tempFrames = AviInfo.getFrames(ListBox1.Items(i))
                totalFramesTemp += CInt(Math.Round(getDuracao(i) * AviInfo.frameRate, 0))
            Next i
            If totalFrames = 0 Then totalFrames = totalFramesTemp
        End If

        ' The base rule gives, for example, 150000 frames at 192 kbps: 150000/1200000*192 = 24.
        qFactor = CInt((totalFrames / 1200000) * audioBitrate)

        If (ListBox1.Items.Count = 1) And (totalFrames < 140000) Then
            qFactor = CInt((totalFrames / 1500000) * audioBitrate)
        End If

        If (totalFrames > 190000) And (sourceAC3 = True) Then
            qFactor = qFactor + 5
        End If

        ' Encoding method index 1 adds 5, and so does a source with AC3 audio and more than 190000
        ' frames.
        If metodoEncoding.SelectedIndex = 1 Then
            qFactor = qFactor + 5
        End If

        ' The matrix corrections apply only when ajustarMatriz is unchecked.
        If Not ajustarMatriz.Checked Then
            If matrix.SelectedIndex = 2 Then
                qFactor = qFactor - 9
            ElseIf matrix.SelectedIndex = 4 Then
                qFactor = qFactor - 11
            End If
        End If

        ' qFactor is never allowed below 1.
        If qFactor < 1 Then qFactor = 1
        qfactor_recomendado.Text = qFactor.ToString
    End Sub

    ''' <summary>
    ''' Total length of all videos in ListBox1 as the sum of getDuracao, or 0 for an empty list.
    ''' </summary>
    Private Function tempoCapitulos() As Double
        On Error Resume Next
        Dim j As Integer
        Dim duraTotal As Double = 0
        For i As Integer = 0 To ListBox1.Items.Count - 1
            duraTotal += getDuracao(i)
        Next i
        Return duraTotal
    End Function


    ''' <summary>
    ''' Computes the video bitrate that fills the chosen disc after the audio track is taken out,
    ''' and stores it in bitrate and txtBitrate. On any error it skips to the end, leaving the
    ''' fields as they were.
    ''' </summary>
    Private Sub calcBitrate()
        On Error GoTo Err_Handler
        Dim audio As Integer = 32
        If ListBox1.Items.Count = 0 Then Exit Sub
        If frameCount < totalFrames Then frameCount = totalFrames
        Dim audioSize As Long
        Dim dvdSize As Long = CLng(DVD5.SelectedItem) * 1024
        Dim duracao As Double = getDuracaoTotal()

        ' The duration comes from the frame count: 25 fps for output region index 0, otherwise the
        ' source frame rate. This replaces the value from getDuracaoTotal.
        If regiaoOutput.SelectedIndex = 0 Then
            duracao = totalFrames / 25
        Else
            duracao = totalFrames / AviInfo.frameRate
        End If
        If Not IsNothing(dropABit.SelectedItem) Then audioBitrate = CInt(dropABit.SelectedItem)
        ' Worked example: DVD5 item 4300 gives 4403200. 135000 frames at 25 fps is 5400 s. With
        ' 192 kbps audio, (4403200 − 5400·24)/5400 = 791.4, which CLng rounds to 791, and ×8 gives
        ' 6328. When totalFrames is 0 the division yields infinity and CLng raises an error.
        audioSize = CLng((dvdSize - duracao * (audioBitrate / 8)) / duracao) * 8
        maxbitrate = dropBitrate.SelectedItem.ToString
        duracaoFilme = duracao
        ' The result is capped 500 below the selected maximum, and a negative result (audio larger
        ' than the disc) falls back to 2000.
        If audioSize >= maxbitrate Then
            audioSize = maxbitrate - 500
        End If
        If audioSize < 0 Then
            audioSize = 2000
        End If

        If matrix.SelectedIndex = 2 Or matrix.SelectedIndex = 4 Then
            audioSize = audioSize + 10
        End If

        bitrate = audioSize
        minbitrate = 200

        qFactor = CInt((totalFrames / 1200000) * audioBitrate)

        ' The later, smaller thresholds override the earlier ones. For example, 135000 frames at
        ' 192 kbps uses 1400000 and gives CInt(18.51) = 19.
        If totalFrames < 140000 Then qFactor = CInt((totalFrames / 1400000) * audioBitrate)
        If totalFrames < 130000 Then qFactor = CInt((totalFrames / 1500000) * audioBitrate)
        txtBitrate.Text = bitrate
Err_Handler:
    End Sub

    ''' <summary>
    ''' Returns, as a string, the same bitrate as calcBitrate but without the matrix +10. It sets
    ''' frameCount, maxbitrate and audioBitrate, but not bitrate. On error it returns audioSize as
    ''' it stood, which is initially 5000.
    ''' </summary>
    Private Function opvBitrate() As String
        Dim dvdSize As Long
        On Error GoTo Err_Handler
        Dim audio As Integer = 32
        Dim audioSize As Long = 5000
        If ListBox1.Items.Count = 0 Then Return CStr(0)
        If frameCount < totalFrames Then frameCount = totalFrames
        maxbitrate = dropBitrate.SelectedItem.ToString
        ' With several videos, the disc size depends on the matrix index rather than on DVD5. An
        ' index outside 0–4 leaves dvdSize at 0. The formula then gives −audioBitrate, for example
        ' −192, which the negative check turns into 2000.
        If ListBox1.Items.Count < 2 Then
            dvdSize = CLng(DVD5.SelectedItem) * 1024
        Else
            Select Case matrix.SelectedIndex
                Case 0
                    dvdSize = 2969600
                Case 1
                    dvdSize = 3993600
                Case 2
                    dvdSize = 3993600
                Case 3
                    dvdSize = 4096000
                Case 4
                    dvdSize = 4198400
            End Select
        End If

        Dim duracao As Double
        If regiaoOutput.SelectedIndex = 0 Then
            duracao = totalFrames / 25
        Else
            duracao = totalFrames / AviInfo.frameRate

        End If
        If Not IsNothing(dropABit.SelectedItem) Then audioBitrate = CInt(dropABit.SelectedItem)
        audioSize = CLng((dvdSize - duracao * (audioBitrate / 8)) / duracao) * 8
        If audioSize >= maxbitrate Then
            audioSize = maxbitrate - 500
        End If
        If audioSize < 0 Then
            audioSize = 2000
        End If

' The normal path also falls through this label, so both paths return audioSize.
Err_Handler:
        Return CStr(audioSize)
    End Function


    ''' <summary>
    ''' Chapter starts for the DVD chapters menu (RadioButton4), whose nine chapter buttons need
    ''' nine entries: the total length split evenly, the first at 00:00:00. For example, 5400 s
    ''' gives 00:00:00,00:10:00,00:20:00 up to 01:20:00.
    ''' </summary>
    Private Function capitulos() As String
        On Error GoTo Err_Handler
        Dim duraTotal As Double = tempoCapitulos()
        Dim inicio As TimeSpan
        Dim temp As String = ""
        For i As Integer = 0 To 8
            ' Whole seconds, rounded down, so no start lies past the end.
            inicio = New TimeSpan(0, 0, CInt(Int(duraTotal * i / 9)))
            temp = temp & formataTempo(inicio.Hours.ToString) & ":" & formataTempo(inicio.Minutes.ToString) & ":" & formataTempo(inicio.Seconds.ToString)
            If i <> 8 Then temp = temp & ","
        Next
        Return temp
' Any error gives a single start time instead of nine.
Err_Handler:
        Return "00:00:00"
    End Function

    ''' <summary>
    ''' Chapter starts where each episode in duracoes (seconds) begins, padded to nine entries for
    ''' the menu. For example, {1200, 1300} gives 00:00:00,00:20:00 and then 00:20:01 through
    ''' 00:20:07, one second apart after the last start.
    ''' </summary>
    Private Function capsMenuSeries() As String
        On Error GoTo Err_Handler
        Dim duracao() As TimeSpan
        Dim temp As String = ""
        Dim tempCorrige As String
        Dim horasT As Integer
        Dim minutosT As Integer
        Dim segundosT As Integer
        Dim tempSoma As String
        Dim totalTime As String = "00:00:00"
        ReDim duracao(8)

        Dim tempoAcum As TimeSpan
        Dim timeAux As TimeSpan
        Dim mytemp As New TimeSpan(0, 0, 0)
        Dim tempi As Integer
        Dim items() As String
        Dim startTempo As Integer
        For i As Integer = 0 To UBound(duracoes)
            ' The start of entry i is the sum of all earlier durations. mytemp is reset after each
            ' entry so the sums do not build on one another.
            For j As Integer = 0 To i - 1
                timeAux = New TimeSpan(0, 0, CInt(duracoes(j)))
                mytemp = mytemp.Add(timeAux)
            Next
            tempoAcum = New TimeSpan(Convert.ToInt64(mytemp.Ticks))
            tempSoma = formataTempo(tempoAcum.Hours.ToString) & ":" & formataTempo(tempoAcum.Minutes.ToString) & ":" & formataTempo(tempoAcum.Seconds.ToString)
            temp = temp & tempSoma
            If i <> UBound(duracoes) Then
                temp = temp & ","
            Else
                ' totalTime keeps the start of the last episode, and the padding entries count on
                ' from there.
                totalTime = tempSoma
            End If
            mytemp = New TimeSpan(0, 0, 0)
        Next
        If UBound(duracoes) = 8 Then
            Return temp
        End If
        items = Split(totalTime, ":")
        ' TimeSpan carries seconds above 59 into minutes, so a start such as 00:20:59 plus one
        ' second gives 00:21:00.
        startTempo = CInt(items(2)) + 1
        temp = temp & ","
        For i As Integer = UBound(duracoes) + 1 To 8
            timeAux = New TimeSpan(CInt(items(0)), CInt(items(1)), startTempo)
            temp = temp & formataTempo(timeAux.Hours.ToString) & ":" & formataTempo(timeAux.Minutes.ToString) & ":" & formataTempo(timeAux.Seconds.ToString)
            If i <> 8 Then
                temp = temp & ","
            Else
                Exit For
            End If
            startTempo += 1
        Next
        Return temp
Err_Handler:
        Return "00:00:00"
    End Function

    ''' <summary>
    ''' Same cumulative episode starts as capsMenuSeries, with one entry per element of duracoes and
    ''' no padding to nine.
    ''' </summary>
    Private Function capsSeries() As String
        On Error GoTo Err_Handler
        Dim duracao() As TimeSpan
        Dim temp As String = ""
        Dim tempCorrige As String
        Dim horasT As Integer
        Dim minutosT As Integer
        Dim segundosT As Integer
        Dim tempoAcum As TimeSpan
        Dim timeAux As TimeSpan
        Dim mytemp As New TimeSpan(0, 0, 0)
        Dim tempi As Integer
        ReDim duracao(8)

        'formatando string da duracao dos videos
        For i As Integer = 0 To UBound(duracoes)
            For j As Integer = 0 To i - 1
                timeAux = New TimeSpan(0, 0, CInt(duracoes(j)))
                mytemp = mytemp.Add(timeAux)
            Next
            tempoAcum = New TimeSpan(Convert.ToInt64(mytemp.Ticks))
            temp = temp & formataTempo(tempoAcum.Hours.ToString) & ":" & formataTempo(tempoAcum.Minutes.ToString) & ":" & formataTempo(tempoAcum.Seconds.ToString)
            If i <> UBound(duracoes) Then temp = temp & ","
            mytemp = New TimeSpan(0, 0, 0)
        Next
        Return temp
Err_Handler:
        Return "00:00:00"
    End Function

    ''' <summary>
    ''' Chapter starts at a fixed interval of userTempo minutes, from 00:00:00 up to and including
    ''' the total length. For example, 2500 s at 10 minutes gives
    ''' 00:00:00,00:10:00,00:20:00,00:30:00,00:40:00. With no item selected, the list index fails
    ''' and the handler returns 00:00:00.
    ''' </summary>
    Private Function UserCaps() As String
        On Error GoTo Err_Handler
        Dim intervaloTempo As Integer
        Dim intervaloTempoTimeSpan As TimeSpan
        Dim intervaloTempoCapitulos As Double
        Dim intervaloTempoCapitulosTimeSpan As TimeSpan
        Dim temp As TimeSpan
        Dim horas As String = ""
        Dim minutos As String = ""
        Dim segundos As String = ""
        Dim inc As TimeSpan
        Dim resultado As String

        intervaloTempoCapitulos = tempoCapitulos()

        intervaloTempo = userTempo.Items(userTempo.SelectedIndex)
        intervaloTempoTimeSpan = New TimeSpan(0, 0, intervaloTempo, 0, 0)
        resultado = ""
        intervaloTempoCapitulosTimeSpan = New TimeSpan(0, 0, 0, CInt(intervaloTempoCapitulos), 0)
        temp = New TimeSpan(0, 0, 0)
        While temp.Ticks <= intervaloTempoCapitulosTimeSpan.Ticks
            horas = temp.Hours.ToString
            If Len(horas) = 1 Then horas = "0" & horas
            minutos = temp.Minutes.ToString
            If Len(minutos) = 1 Then minutos = "0" & minutos
            segundos = temp.Seconds.ToString
            If Len(segundos) = 1 Then segundos = "0" & segundos
            resultado = resultado & horas & ":" & minutos & ":" & segundos & ","
            temp = temp.Add(intervaloTempoTimeSpan)
        End While
        ' Every entry was followed by a comma, so the last character is dropped.
        Return Microsoft.VisualBasic.Left(resultado, Len(resultado) - 1)
Err_Handler:
        Return "00:00:00"
    End Function

    ''' <summary>
    ''' Pads a one-character number to two characters, for example "5" becomes "05" while "12" stays
    ''' unchanged.
    ''' </summary>
    Private Function formataTempo(ByVal t As String) As String
        If Len(t) = 1 Then Return "0" & t Else Return t
    End Function

    'Converte um ficheiro de wmv para avi
    Private Sub convertWMV()
        Dim temp_avi As String = ""
        Dim s As String
        Dim avisaux As String
        Dim res As String
        Dim script As String
        Dim destinoEscapado As String
        Dim vdubjobs As String
        Dim items() As String
        Dim temp_path As String

        ' obtem nome do conversion.avi
        For i As Integer = 0 To ListBox1.Items.Count - 1
            ' The path is upper-cased so the ".WMV" test matches any case.
            avisaux = UCase(ListBox1.Items(i))

            temp_path = Path.GetFullPath(avisaux)

            items = Split(temp_path, "\")
            If InStr(temp_path, ".WMV") <> 0 Then
                temp_avi = WorkingPath & Replace(items(UBound(items)), ".WMV", ".AVI")
            End If

            ' gerar avi
            temp_avi = WorkingPath & "conversion" & If(i = 0, "", CStr(i)) & ".avi"
            ' Backslashes are doubled because the paths go inside string literals in the job
            ' script.
            destinoEscapado = Replace(temp_avi, "\", "\\")

            ' copiar template para pasta de trabalho
            Dim script_start As String = "LoadPlugin(" & Chr(34) & startupfolder & "DGMpeg\AutoCrop.dll" & Chr(34) & ")" & vbCrLf
            script = script_start
            ' The source is read at a forced 25 fps, cropped to a multiple of 16 in each
            ' dimension, and colour-adjusted.
            script = script & "DirectShowSource(" & Chr(34) & temp_path & Chr(34) & ", fps=25, convertfps=true)" & vbCrLf
            script = script & "Autocrop(mode=0,wMultOf=16,hMultOf=16)" & vbCrLf
            script = script & "Tweak(hue=1,sat=0.8,bright=0,cont=0.8)"

            ' script.avs and vdub.jobs are rewritten on every pass. The program started for one
            ' item therefore has to read them before the next pass writes them again.
            Dim sw As New StreamWriter(WorkingPath & "script.avs")
            Try
                sw.Write(script)
            Finally
                sw.Close()
            End Try
            res = Replace(WorkingPath & "script.avs", "\", "\\")

            ' Split(WorkingPath, "\")(0) is the drive, for example "D:" for "D:\work\", so
            ' video.pass is copied to that drive's root, overwriting any existing copy.
            File.Copy(startupfolder & "virtualdub\video.pass", Split(WorkingPath, "\")(0) & "\video.pass", True)
            ' copiar template para pasta de trabalho

            vdubjobs = "VirtualDub.Open(" & Chr(34) & res & Chr(34) & ");" & vbCrLf & _
                        "VirtualDub.video.SetMode(1);" & vbCrLf & _
                        "VirtualDub.video.SetCompression(0x78766964,0,10000,0);" & vbCrLf & _
                        "VirtualDub.SaveAVI(" & Chr(34) & destinoEscapado & Chr(34) & ");" & vbCrLf & _
                        "VirtualDub.Close();"


            Dim sw2 As New StreamWriter(WorkingPath & "vdub.jobs")
            Try
                sw2.Write(vdubjobs)
            Finally
                sw2.Close()
            End Try

            processo.programa = Chr(34) & startupfolder & "virtualdub\virtualdub.exe" & Chr(34)
            processo.args = "/s " & Chr(34) & WorkingPath & "vdub.jobs" & Chr(34) & " /x"
            startProcess(processo, False)

            ' The list entry is replaced by the new AVI so that later steps work on the converted
            ' file.
            ListBox1.Items.Item(i) = temp_avi
        Next
    End Sub


    'Converte um ficheiro de flv para avi
    Private Sub convertFLV()
        Dim temp_avi As String = ""
        Dim s As String
        Dim avisaux As String
        Dim res As String
        Dim script As String
        Dim destinoEscapado As String
        Dim vdubjobs As String
        Dim items() As String
        Dim temp_path As String

        ' obtem nome do conversion.avi
        For i As Integer = 0 To ListBox1.Items.Count - 1
            avisaux = UCase(ListBox1.Items(i))

            temp_path = Path.GetFullPath(avisaux)

            items = Split(temp_path, "\")
            If InStr(temp_path, ".FLV") <> 0 Then
                temp_avi = WorkingPath & Replace(items(UBound(items)), ".FLV", ".AVI")
            End If

            ' gerar avi
            temp_avi = WorkingPath & "conversion" & If(i = 0, "", CStr(i)) & ".avi"
            destinoEscapado = Replace(temp_avi, "\", "\\")

            ' copiar template para pasta de trabalho

            script = "DirectShowSource(" & Chr(34) & temp_path & Chr(34) & ", fps=25, convertfps=true)" & vbCrLf
            script = script & "AssumeFPS(25,true)" & vbCrLf

            Dim sw As New StreamWriter(WorkingPath & "script.avs")
            Try
                sw.Write(script)
            Finally
                sw.Close()
            End Try

            res = Replace(WorkingPath & "script.avs", "\", "\\")

            File.Copy(startupfolder & "virtualdub\video.pass", Split(WorkingPath, "\")(0) & "\video.pass", True)
            ' copiar template para pasta de trabalho
            vdubjobs = MPEG.Text
            vdubjobs = Replace(vdubjobs, "#AUDIO#", "1") ' só pode ser AUDIO = 1 1.MPA
            vdubjobs = Replace(vdubjobs, "#SOURCE#", res)
            vdubjobs = Replace(vdubjobs, "#TARGET#", destinoEscapado)

            Dim sw2 As New StreamWriter(WorkingPath & "vdub.jobs")
            Try
                sw2.Write(vdubjobs)
            Finally
                sw2.Close()
            End Try

            processo.programa = Chr(34) & startupfolder & "virtualdub\virtualdub.exe" & Chr(34)
            processo.args = "/s " & Chr(34) & WorkingPath & "vdub.jobs" & Chr(34) & " /x"
            startProcess(processo, False)

            ' As in convertWMV, later steps see conversion.avi, conversion1.avi and so on in place
            ' of the FLV files.
            ListBox1.Items.Item(i) = temp_avi
        Next
    End Sub

End Class
