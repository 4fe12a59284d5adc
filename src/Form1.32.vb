' Prepares videos for DVD conversion by probing media files, writing converter settings, loading
' encoder templates and copying subtitles. Media is read through the DirectShow MediaDet object
' and through console tools (mediainfo, mkvinfo); processConsole captures each tool's output,
' which is then parsed by text search. Form fields carry state between calls: GetOtherMedia sets
' otherThanAVI and bugPlaytime, which VSOTamanhoSegmento later uses as a fallback duration.
' WorkingPath, chosen in the folder picker, is where VSOConfig points ConvertXToDVD and where
' ficheiroLegenda writes legendas.srt. The probing methods share and overwrite the processo
' description and the myProcess field.
#Region "Imports"

Imports System.IO

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'VARS
    'Processes
    'Public Properties

#Region "VSO"
    'calculate the segment size
    Private Function VSOTamanhoSegmento(ByVal filme As String) As String
        ' If a MediaDet call raises an error, that statement is skipped; a failed length read
        ' leaves duracao as Nothing, which the MKV fallback below tests for.
        On Error Resume Next

        ' MediaDet reports StreamLength in seconds for the stream chosen by CurrentStream, which
        ' here is the first stream.
        Dim detectorMedia As New DexterLib.MediaDet
        detectorMedia.Filename = GetDosPath(filme)
        detectorMedia.CurrentStream = 0

        Dim duracao As String
        ' The Double becomes text in the current culture, and either decimal separator is
        ' removed: 5400.123456 gives "5400123456".
        duracao = Replace(Replace(CStr(Math.Round(detectorMedia.StreamLength, 6)), ",", ""), ".", "")

        ' Runs only when the MediaDet read failed for a non-AVI MKV source. Example: bugPlaytime
        ' "5400123" divided by 1000 gives 5400.123, and removing separators leaves "5400123".
        If IsNothing(duracao) And otherThanAVI And VideoGen.tipo = "MKV" Then
            'deu erro, tenta fazer uma gamb com o valor do outro mediainfo
            If IsNumeric(bugPlaytime) Then
                duracao = bugPlaytime / 1000
                duracao = Replace(duracao, ",", "")
                duracao = Replace(duracao, ".", "")
            End If
        End If

        ' Zeros are appended on the right until there are at least nine characters, so "5400123"
        ' becomes "540012300" and Nothing becomes "000000000". Longer strings come back unchanged.
        Do While Len(duracao) < 9
            duracao &= "0"
        Loop

        Return duracao
        detectorMedia = Nothing
    End Function

    'configure vso, writing the registry values
    Private Sub VSOConfig()
        Dim VsoRegistry As Microsoft.Win32.RegistryKey = Nothing

        Dim min_qp, valordvd, aspectRatio As Integer, userTime As Long

        min_qp = 1
        aspectRatio = 0
        valordvd = 0

        ' A quality index of 0 gives a minimum quantizer of 1, and an index of 3 gives 4.
        min_qp = vsoQuality.SelectedIndex + 1
        ' The selected item is a count of minutes; for example, "5" gives 300000 ms, which is
        ' later stored as text in Chap_Duration_Ms.
        userTime = CInt(userTempo.Items.Item(userTempo.SelectedIndex)) * 60000 'convert minuts to ms

        ' A missing key makes OpenSubKey return Nothing and the next call throw. The Catch
        ' shows it, and values already written stay written.
        Try

            ' The key is opened for writing. The DVD output folder is WorkingPath plus "DVD", and
            ' aspectRatio, still 0, turns off both the preview and the maximized window.
            VsoRegistry = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\VSO\ConvertXToDVD", True)
            VsoRegistry.SetValue("Dvd_Folder", WorkingPath & "DVD", Microsoft.Win32.RegistryValueKind.String) '<==This Defines the DVD and ISO location
            VsoRegistry.SetValue("Dkp_Preview_Visible", aspectRatio, Microsoft.Win32.RegistryValueKind.DWord)
            VsoRegistry.SetValue("Main_Maximized", aspectRatio, Microsoft.Win32.RegistryValueKind.DWord) 'don't maximize the window

            VsoRegistry.Close()
            ' The first key is closed before the settings subkey is opened into the same variable,
            ' so Finally only has to close the key opened last.
            VsoRegistry = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\VSO\ConvertXToDVD\settings", True)
            VsoRegistry.SetValue("Enc_video_qmin", min_qp, Microsoft.Win32.RegistryValueKind.DWord) 'min qp
            VsoRegistry.SetValue("Gen_Workingfolder", WorkingPath, Microsoft.Win32.RegistryValueKind.String) '<==This Defines the Working Directory!
            ' Index 0 forces PAL, and any other index forces NTSC.
            If regiaoOutput.SelectedIndex = 0 Then
                'pal
                VsoRegistry.SetValue("TvFmt_Video_Standard", "vs_forcepal", Microsoft.Win32.RegistryValueKind.String)
            Else
                'ntsc
                VsoRegistry.SetValue("TvFmt_Video_Standard", "vs_forcentsc", Microsoft.Win32.RegistryValueKind.String)
            End If

            'Automatic burning of the dvd
            VsoRegistry.SetValue("Burn_On_Dvd", "FALSE", Microsoft.Win32.RegistryValueKind.String) 'set to True if you want VSO to burn the dvd

            'target size
            If opcoesDVD.denoiser = True And opcoesDVD.cores = True Then
                ' Denoiser with cores gives 3000 and denoiser alone gives 3500. Otherwise DVD5
                ' indexes 0 to 3 map to 4100, 4300, 4400 and 8600. Any other index writes no
                ' Enc_target_size, so the value already in the registry stays.
                valordvd = 3000
                VsoRegistry.SetValue("Enc_target_size", valordvd, Microsoft.Win32.RegistryValueKind.DWord)
            ElseIf opcoesDVD.denoiser = True And opcoesDVD.cores <> True Then
                valordvd = 3500 'in 4.7dvd
                VsoRegistry.SetValue("Enc_target_size", valordvd, Microsoft.Win32.RegistryValueKind.DWord)
            Else
                Select Case DVD5.SelectedIndex
                    Case 0
                        'ntsc
                        valordvd = 4100
                        VsoRegistry.SetValue("Enc_target_size", valordvd, Microsoft.Win32.RegistryValueKind.DWord)
                    Case 1
                        'pal
                        valordvd = 4300
                        VsoRegistry.SetValue("Enc_target_size", valordvd, Microsoft.Win32.RegistryValueKind.DWord)
                    Case 2
                        'special
                        valordvd = 4400
                        VsoRegistry.SetValue("Enc_target_size", valordvd, Microsoft.Win32.RegistryValueKind.DWord)
                    Case 3
                        'DVD-9
                        valordvd = 8600
                        VsoRegistry.SetValue("Enc_target_size", valordvd, Microsoft.Win32.RegistryValueKind.DWord)
                End Select
            End If

            ' Option 0 forces full screen, and options 1 and 2 both force widescreen. Any other
            ' value leaves TvFmt_TV_Screen as it was.
            Select Case opcoesDVD.opcao
                Case 0
                    VsoRegistry.SetValue("TvFmt_TV_Screen", "tvs_forcefull", Microsoft.Win32.RegistryValueKind.String)
                Case 1
                    VsoRegistry.SetValue("TvFmt_TV_Screen", "tvs_forcewide", Microsoft.Win32.RegistryValueKind.String)
                Case 2
                    VsoRegistry.SetValue("TvFmt_TV_Screen", "tvs_forcewide", Microsoft.Win32.RegistryValueKind.String)
            End Select

            'chapterduration
            VsoRegistry.SetValue("Chap_Duration_Ms", userTime.ToString, Microsoft.Win32.RegistryValueKind.String)

            ' The update check is switched off on every configuration.
            VsoRegistry.SetValue("Gen_CheckForUpdate", "FALSE", Microsoft.Win32.RegistryValueKind.String)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs after success and after an error, closing whichever key the variable holds at
            ' that moment.
            If VsoRegistry IsNot Nothing Then VsoRegistry.Close()
        End Try

    End Sub
#End Region

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' Shows the stored image path in a message box.
        MsgBox(jobsMenuDefs.pathImagem)
    End Sub

    Private Sub TextBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        ' The picker opens only while Button5 is enabled.
        If Button5.Enabled = False Then Exit Sub

        Dim dResult As DialogResult

        ' A new dialog replaces the form's FolderBrowserDialog1 on each click.
        FolderBrowserDialog1 = New FolderBrowserDialog()
        ' Descrição a mostrar
        FolderBrowserDialog1.Description = "Select the working directory for outputs."
        ' Pasta inicial onde o utilizador começa a navegar
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        dResult = FolderBrowserDialog1.ShowDialog()

        If dResult = DialogResult.OK Then
            TextBox1.Text = FolderBrowserDialog1.SelectedPath
            ' A trailing backslash is added because other code appends file names directly, as in
            ' WorkingPath & "legendas.srt". Cancelling leaves both the text box and WorkingPath
            ' unchanged.
            WorkingPath = TextBox1.Text & "\"
        End If
    End Sub

    'gives total number of files in the folder
    Private Function totalFicheiros(ByVal folder As String) As Integer
        ' Any error, such as a missing folder, jumps to the end and returns the count reached so
        ' far, which is 0 if the listing itself failed.
        On Error GoTo other

        Dim fileName As String
        Dim total As Integer = 0
        Dim myList As ListViewItem
        Dim files As String = System.IO.Path.GetFullPath(folder)

        Dim fi As String, fullDirList As String()
        ' GetFiles lists only the top level of the folder; subfolders are not counted.
        fullDirList = Directory.GetFiles(files)
        For Each fi In fullDirList
            myList = New ListViewItem
            fileName = UCase(Path.GetFileName(fi))
            ' The comparison is done in upper case, so it ignores case. Example: a.vob, b.TXT and
            ' Thumbs.db give a count of 1.
            If (fileName <> "THUMBS.DB" And Path.GetExtension(fileName) <> ".TXT") Then
                total += 1
            End If
        Next
other:
        totalFicheiros = total
    End Function

    'check if the subtitle file doesn't have corrupted data
    Private Function legendaFormatoValido(ByVal leg As String, ByVal formato As String) As Boolean
        ' A read error jumps to the end and returns False; a format other than ".SRT" or
        ' ".SUB" returns True. The format must be upper case with its dot.
        On Error GoTo labela
        Dim readerSrt As New StreamReader(leg, System.Text.Encoding.GetEncoding("iso-8859-1"))

        ' The file text is placed in the legenda text box, so the control keeps the subtitle
        ' contents after the check.
        legenda.Text = readerSrt.ReadToEnd
        readerSrt.Close()
        readerSrt = Nothing

        If formato = ".SRT" Then
            ' An SRT file passes if " --> " appears anywhere in its text.
            If InStr(UCase(legenda.Text), " --> ") = 0 Then
                Return False
            Else
                Return True
            End If
        ElseIf formato = ".SUB" Then
            ' A SUB file fails only when it has neither brace, so one "{" or "}" is enough. For
            ' example, "{1}{50}text" passes.
            If InStr(UCase(legenda.Text), "{") = 0 And InStr(UCase(legenda.Text), "}") = 0 Then
                Return False
            Else
                Return True
            End If
        End If
        Return True
labela:
        If readerSrt IsNot Nothing Then readerSrt.Close()
        Return False
    End Function

    ''' <summary>
    ''' Fills the EclCCE template with the executable path of the selected CCE version and saves the
    ''' result next to it as EclCCE.ini. An exception from loadEclCCE is not caught here and goes to
    ''' the caller.
    ''' </summary>
    Private Sub prepareEclCCE()
        Dim buff As String = ""

        buff = loadEclCCE()

        ' Every #PATH# is replaced. An encoder index other than 0 or 1 leaves the placeholder in
        ' the text that is written.
        Select Case Encoder.SelectedIndex
            Case 0
                buff = Replace(buff, "#PATH#", pathDefs.CCE1_exec)
            Case 1
                buff = Replace(buff, "#PATH#", pathDefs.CCE2_exec)
        End Select

        'escreve ficheiro
        Try
            ' False means the ini file is overwritten rather than appended to.
            Dim fileWriter As New StreamWriter(startupfolder & "EclCCE\EclCCE.ini", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            fileWriter.Write(buff)
            fileWriter.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole template using StreamReader's default encoding detection. Unlike the
    ''' subtitle code, it does not use ISO-8859-1.
    ''' </summary>
    Private Function loadEclCCE() As String
        Dim readerHC As New StreamReader(startupfolder & "EclCCE\EclCCE.eci")
        Dim allData As String = readerHC.ReadToEnd

        readerHC.Close()
        readerHC = Nothing

        Return allData
    End Function

    'to load the right template for Avisynth transformation
    Private Function loadHCtemplate() As String

        Dim file As String
        ' Indexes 0 to 4 choose a matrix-specific template. Any other index, including -1 when
        ' nothing is selected, falls back to HC.ini.
        Select Case matrixHCEnc.SelectedIndex
            Case 0
                file = "HC_DVD.ini"
            Case 1
                file = "HC_V3EHR.ini"
            Case 2
                file = "HC_FOX.ini"
            Case 3
                file = "HC_STD.ini"
            Case 4
                file = "HC_BVCD.ini"
            Case Else
                file = "HC.ini"
        End Select

        Dim readerHC As New StreamReader(startupfolder & "HCEnc\" & file)
        Dim allData As String = readerHC.ReadToEnd
        readerHC.Close()
        readerHC = Nothing

        Return allData
    End Function

    'load the CCE template
    Private Sub loadCCEVersionECL()
        Dim swrite As StreamReader
        Dim buffer As String = ""

        ' When EclCCE is checked, every matrix index from 0 to 4 loads the same ECL list for the
        ' encoder version. When it is unchecked, each matrix index has its own list.
        If EclCCE.Checked = True Then
            If Encoder.SelectedIndex = 0 Then
                Select Case matrix.SelectedIndex
                    Case 0
                        buffer = "CCE_encoder/SP1_Encoder_Control_List_ECL.txt"
                    Case 1
                        buffer = "CCE_encoder/SP1_Encoder_Control_List_ECL.txt"
                    Case 2
                        buffer = "CCE_encoder/SP1_Encoder_Control_List_ECL.txt"
                    Case 3
                        buffer = "CCE_encoder/SP1_Encoder_Control_List_ECL.txt"
                    Case 4
                        buffer = "CCE_encoder/SP1_Encoder_Control_List_ECL.txt"
                End Select
            ElseIf Encoder.SelectedIndex = 1 Then
                Select Case matrix.SelectedIndex
                    Case 0
                        buffer = "CCE_encoder/SP2_Encoder_Control_List_ECL.txt"
                    Case 1
                        buffer = "CCE_encoder/SP2_Encoder_Control_List_ECL.txt"
                    Case 2
                        buffer = "CCE_encoder/SP2_Encoder_Control_List_ECL.txt"
                    Case 3
                        buffer = "CCE_encoder/SP2_Encoder_Control_List_ECL.txt"
                    Case 4
                        buffer = "CCE_encoder/SP2_Encoder_Control_List_ECL.txt"
                End Select
            Else
                ' An encoder index other than 0 or 1 returns without touching CCL.
                Exit Sub
            End If
        Else
            If Encoder.SelectedIndex = 0 Then
                Select Case matrix.SelectedIndex
                    Case 0
                        buffer = "CCE_encoder/SP1_Encoder_Control_List_DVD.txt"
                    Case 1
                        buffer = "CCE_encoder/SP1_Encoder_Control_List_V3EHR.txt"
                    Case 2
                        buffer = "CCE_encoder/SP1_Encoder_Control_List_FOX.txt"
                    Case 3
                        buffer = "CCE_encoder/SP1_Encoder_Control_List_STD.txt"
                    Case 4
                        buffer = "CCE_encoder/SP1_Encoder_Control_List_BVCD.txt"
                End Select
            ElseIf Encoder.SelectedIndex = 1 Then
                Select Case matrix.SelectedIndex
                    Case 0
                        buffer = "CCE_encoder/SP2_Encoder_Control_List_DVD.txt"
                    Case 1
                        buffer = "CCE_encoder/SP2_Encoder_Control_List_V3EHR.txt"
                    Case 2
                        buffer = "CCE_encoder/SP2_Encoder_Control_List_FOX.txt"
                    Case 3
                        buffer = "CCE_encoder/SP2_Encoder_Control_List_STD.txt"
                    Case 4
                        buffer = "CCE_encoder/SP2_Encoder_Control_List_BVCD.txt"
                End Select
            Else
                Exit Sub
            End If
        End If

        swrite = New StreamReader(startupfolder & buffer)
        ' The chosen control list ends up in the CCL text box.
        CCL.Text = swrite.ReadToEnd
        swrite.Close()
        swrite = Nothing
    End Sub

    'copy the first subtitle file to the working folder
    Private Function ficheiroLegenda() As String
        Dim file As String

        ' The returned name is whatever GetDosPath gives for legendas.srt. If that is an empty
        ' string, the long path in quotes is returned instead.
        file = GetDosPath(WorkingPath & "legendas.srt") 'cria diretamente no workingpath
        If file = "" Then
            file = """" & WorkingPath & "legendas.srt"""
        End If

        Try
            ' If this read fails, legenda.Text is cleared, so no earlier content gets written
            ' below.
            Dim readerSrt As New StreamReader(SubFiles(0), System.Text.Encoding.GetEncoding("iso-8859-1"))
            legenda.Text = readerSrt.ReadToEnd
            readerSrt.Close()
        Catch ex As Exception
            legenda.Text = ""
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        End Try

        'create a srt file
        Dim sw As New StreamWriter(WorkingPath & "legendas.srt", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        ' The writer overwrites any earlier legendas.srt, and Finally closes it even if Write
        ' fails.
        Try
            sw.Write(legenda.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Finally
            sw.Close()
        End Try

        Return file
    End Function

    'wrtie a (batch) file
    Private Function escreveBAT(ByVal batch As String, ByVal file As String) As Boolean
        'writes the batch file
        Dim result As Boolean = True

        ' Opening the file happens outside the Try, so a failure to create it raises an exception
        ' to the caller. Only a failed Write returns False.
        Dim write As New StreamWriter(file, False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            write.Write(batch)
        Catch ex As Exception
            result = False
        Finally
            write.Close()
        End Try

        Return result
    End Function

    'run a process
    Private Function processConsole(ByVal proc As Form1.rsProc, Optional ByVal wait As Boolean = False) As String
        ' The result stays empty unless output is read or a Win32 error message replaces it.
        processConsole = ""
        'redirect the out put
        myProcess = New Process
        Dim myStreamReader As StreamReader

        'Start the process
        Try
            ' Callers pass the program path already wrapped in quotes.
            myProcess.StartInfo.FileName = proc.programa
            myProcess.StartInfo.Arguments = proc.args
            comandoWindows(myProcess.StartInfo)
            myProcess.StartInfo.CreateNoWindow = True
            ' Redirecting standard output requires UseShellExecute to be False.
            myProcess.StartInfo.UseShellExecute = False
            myProcess.StartInfo.RedirectStandardOutput = True
            myProcess.Start()

            ' Without wait, ReadToEnd still blocks until the process closes its output.
            'Get the output stream
            myStreamReader = myProcess.StandardOutput
            'Read the standard output of the spawned process.
            processConsole = myStreamReader.ReadToEnd()

            ' ReadToEnd has already waited for the output stream to close, so wait only adds a
            ' wait for the process itself to exit.
            If wait = True Then
                myProcess.WaitForExit()
            End If
            myProcess.Dispose()
            myProcess.Close()
        Catch e As System.ComponentModel.Win32Exception
            processConsole = e.Message
        End Try
    End Function

    'delete multimda
    Private Sub deleteMedia(ByVal f As String)
        ' Errors such as a missing or locked file are ignored. Kill also accepts wildcard
        ' patterns.
        On Error Resume Next
        Kill(f)
    End Sub

    Private Sub GetOtherMedia(ByVal item As String)
        'it will get the movie info with mediainfo
        'using the right parameters!

        On Error Resume Next
        ' Runs mediainfo on the file and, for non-AVI sources, reads the size, frame rate and play
        ' time into VideoGen and form fields. Errors are skipped statement by statement, so a
        ' missing label leaves earlier values in place.
        Dim pos1, pos0, pos3, pos2, pos7, pos8 As Integer
        Dim exten As String

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        exten = UCase(Path.GetExtension(item))

        If exten <> ".AVI" Then
            ' The flag is only ever set here, never cleared, so it stays True for later files once
            ' any non-AVI file has been probed.
            otherThanAVI = True
        End If

        GSPOT.Text = ""
        ' The shared startupfolder is changed in place to end with a backslash, which later path
        ' joins rely on.
        If Microsoft.VisualBasic.Right(startupfolder, 1) <> "\" Then startupfolder &= "\"

        processo.programa = """" & startupfolder & "DVDAuthor\mediainfo.exe"""
        processo.args = "-f " & GetDosPath(item)
        processo.hide = True

        ' If the first run returns no text, the tool is run again with wait enabled.
        GSPOT.Text = processConsole(processo)
        If GSPOT.Text = "" Then
            GSPOT.Text = processConsole(processo, True)
        End If

        If otherThanAVI = True Then

            ' Width, height and frame rate are searched only from the "Video #0" section onward.
            pos0 = InStr(GSPOT.Text, "Video #0")

            If pos0 > 0 Then
                pos3 = InStr(pos0, GSPOT.Text, "Width")
                pos7 = InStr(pos0, GSPOT.Text, "Height")

                pos2 = InStr(pos3, GSPOT.Text, vbCrLf)
                pos8 = InStr(pos7, GSPOT.Text, vbCrLf)
                ' The length pos2-pos3-1 leaves out the last character before the line break.
                ' Split keeps the text after the first colon, which Trim then cleans.
                Dim mystring As String = Mid(GSPOT.Text, pos3, pos2 - pos3 - 1)
                Dim mystring2 As String
                '------height---------------
                mystring2 = Mid(GSPOT.Text, pos7, pos8 - pos7 - 1)
                '------end height---------------
                Dim words() As String = Split(mystring, ":")
                Dim words2() As String = Split(mystring2, ":")

                VideoGen.Width = Trim(words(1))
                VideoGen.Height = Trim(words2(1))
                ' Val reads the leading digits, so the maximum width and height are tracked across
                ' every probed file.
                If VideoGen.maxWidth < Val(VideoGen.Width) Then VideoGen.maxWidth = Val(VideoGen.Width)
                If VideoGen.maxHeight < Val(VideoGen.Height) Then VideoGen.maxHeight = Val(VideoGen.Height)

                VideoGen.VideoSize = Trim(words(1)) & "x" & Trim(words2(1))

                ' resINI keeps the size of the first file probed and is not overwritten
                ' afterwards.
                If resINI = "" Then
                    resINI = VideoGen.VideoSize
                End If

                ' This file's frame rate, for the join check that follows; the first file's is
                ' kept in otherRateINI.
                pos1 = InStr(pos0, GSPOT.Text, "Frame rate")
                pos2 = InStr(pos1, GSPOT.Text, vbCrLf)
                VideoGen.FrameRate = Trim(Split(Mid(GSPOT.Text, pos1, pos2 - pos1 - 1), ":")(1))
                If otherRateINI = "" Then otherRateINI = VideoGen.FrameRate

                'for error 55
                pos1 = InStr(1, GSPOT.Text, "PlayTime")
                pos2 = InStr(pos1, GSPOT.Text, vbCrLf)
                bugPlaytime = Mid(GSPOT.Text, pos1, pos2 - pos1 - 1)

                pos8 = InStr(bugPlaytime, ":")
                pos7 = InStr(bugPlaytime, ".")

                ' Keeps the text between the first colon and the first dot. For example, "PlayTime
                ' : 5400123.000" gives "5400123".
                bugPlaytime = Trim(Mid(bugPlaytime, pos8 + 1, pos7 - pos8 - 1))

            End If
        End If
    End Sub

    '---------------
    Private Function getTrack(ByVal item As String, ByVal inx As Integer) As String
        'Get the audio track of the mkv file
        On Error GoTo exitTrack

        Dim pos0 As Integer
        Dim result, track As String
        ' "2" is returned when no usable digit is found, and also on any error.
        Dim trackID As String = "2"
        result = ""

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        mkvINFO.Text = ""

        If Microsoft.VisualBasic.Right(startupfolder, 1) <> "\" Then startupfolder &= "\"

        '----------------MKVNG --------------'----------------MKVNG --------------
        'needs quote in the 08/04/2006
        result = GetDosPath(item)
        ' If GetDosPath gives an empty string, the original path in quotes is passed to mkvinfo
        ' instead.
        If result = "" Then result = """" & item & """"

        processo.programa = """" & startupfolder & "Matroska\mkvinfo.exe"""
        processo.args = result
        processo.hide = True

        mkvINFO.Text = processConsole(processo)
        If mkvINFO.Text = "" Then
            mkvINFO.Text = processConsole(processo, True)
        End If

        ' Only the first audio track listed is used.
        pos0 = InStr(mkvINFO.Text, "Track type: audio")

        'try to get the track number before that location!
        track = Microsoft.VisualBasic.Right(Mid(mkvINFO.Text, pos0 - 51, 16), 1)

        ' Only a numeric character replaces the default track ID.
        If IsNumeric(track) Then
            trackID = track
        End If

        Return trackID
exitTrack:
        Return "2"
    End Function

#Region " Windows Form Designer generated code "

#End Region
End Class
