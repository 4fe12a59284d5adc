' Converts the queued source videos in ListBox1 into AVI files and rebuilds a single AC3 track
' from them. It does this by writing script and batch files into WorkingPath and launching
' VirtualDub, VirtualDubMod, BeSplit and delaycut on them. ListBox1 is the shared work list: the
' conversion routines replace entries with the paths they produced, adicionarSegmentos appends
' numbered AVI segments, and extrairAC3 reads whatever the list holds. Every launch reuses the
' form-level processo descriptor, and the job files vdub.jobs, script.avs and BES.BAT have fixed
' names, so each is overwritten before its tool runs. The size helpers return 0 when the file
' can't be read.
#Region "Imports"

Imports System.IO
Imports System.Management
Imports System.Net.Sockets
Imports Microsoft.Win32
Imports System.Text

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Functions"

    ''' <summary>
    ''' Converts a Real Media video to an AVI
    ''' </summary>
    ''' <remarks>Used vdub and x.library</remarks>
    Private Sub convertRealMedia()

        Dim t As Integer = 0

        Dim DestFile As String

        Dim TempString As String

        Dim escape As String

        Dim CodePath() As String

        Dim f As String

        For t = 0 To ListBox1.Items.Count - 1

            ' Upper-casing makes the ".RMVB" and ".RM" tests below match any letter case, and the
            ' upper-cased full path is also what DirectShowSource receives.
            f = UCase(ListBox1.Items.Item(t))

            f = Path.GetFullPath(f)

            CodePath = Split(f, "\")

            If InStr(f, ".RMVB") Then

                ' The RMVB test comes first because ".RM" is also the start of ".RMVB";
                ' "CLIP.RMVB" becomes "CLIP.AVI" here rather than "CLIP.AVIVB".
                DestFile = WorkingPath & Replace( _
                                        CodePath(UBound(CodePath)), ".RMVB", ".AVI")

            Else

                DestFile = WorkingPath & Replace( _
                                        CodePath(UBound(CodePath)), ".RM", ".AVI")

            End If

            ' Each item is converted to its own WorkingPath\conversionN.avi, numbered by its
            ' position in the list.
            DestFile = WorkingPath & "conversion" & t & ".avi"

            ' Backslashes are doubled because the path sits inside a quoted string in the
            ' VirtualDub job script, so "C:\W\conversion0.avi" becomes "C:\\W\\conversion0.avi".
            escape = Replace(DestFile, "\", "\\")

            '' Include the AUTOCROP plugin to crop the movie
            Dim myscript As String = "LoadPlugin(""" & startupfolder & "DGMpeg\AutoCrop.dll"")" _
            & vbNewLine _
            & "DirectShowSource(""" & f & """, fps=25, convertfps=true)" _
            & vbNewLine _
            & "Autocrop(mode=0,wMultOf=16,hMultOf=16)" _
            & vbNewLine _
            & "Tweak(hue=1,sat=0.8,bright=0,cont=0.8)"

            ' script.avs is rewritten on every pass of the loop, and VirtualDub opens this
            ' AviSynth script rather than the source, so the crop and colour tweak are applied
            ' while saving.
            Using sw As New StreamWriter(WorkingPath & "script.avs")
                sw.Write(myscript)
            End Using

            Dim escape_script As String = Replace(WorkingPath & "script.avs", "\", "\\")

            ' The first element of WorkingPath split on backslashes is its drive, so with
            ' WorkingPath "D:\temp\" the pass file is copied to "D:\video.pass", replacing any
            ' existing copy.
            File.Copy(startupfolder & "virtualdub\video.pass", _
                                          Split(WorkingPath, "\")(0) & "\video.pass", True)

            TempString = "VirtualDub.Open(""" & escape_script & """);" & vbNewLine & _
                          "VirtualDub.video.SetMode(1);" & vbNewLine & _
                          "VirtualDub.video.SetCompression(0x78766964,0,10000,0);" & vbNewLine & _
                          "VirtualDub.SaveAVI(""" & escape & """);" & vbNewLine & _
                          "VirtualDub.Close();"

            Using sw As New StreamWriter(WorkingPath & "vdub.jobs")
                sw.Write(TempString)
            End Using

            ' The program path is wrapped in quotes so spaces in startupfolder survive. /s names
            ' the job script to run and /x closes VirtualDub afterwards.
            processo.programa = """" & startupfolder & "virtualdub\virtualdub.exe"""

            processo.args = "/s """ & WorkingPath & "vdub.jobs"" /x"

            startProcess(processo, False)

            ' Replacing the list entry makes later steps read the new AVI instead of the RealMedia
            ' source.
            ListBox1.Items.Item(t) = DestFile

        Next

    End Sub

    ''' <summary>
    ''' Converts a MPEG2 video to an AVI
    ''' </summary>
    ''' <remarks>Used vdub and x.library</remarks>
    Private Sub convertMPEG()

        Dim path, Out As String

        Dim TEMP As String

        Dim Efile As String

        Dim CodePath() As String

        Dim f As String

        ' Only the first list entry is converted; any other entries are left as they are.
        f = UCase(ListBox1.Items.Item(0))

        path = Replace(f, "\", "\\")

        CodePath = Split(f, "\")

        Out = ""

        Out = WorkingPath & "converted.avi"

        Efile = Replace(Out, "\", "\\")

        ' This short open-and-close job goes to vdub.jobs but is replaced by the template written
        ' below before VirtualDub is launched.
        TEMP = "VirtualDub.Open(""" & path & """);" & vbNewLine & _
                       "VirtualDub.video.SetMode(0);" & vbNewLine & _
                       "VirtualDub.Close();"

        Using sw As New StreamWriter(WorkingPath & "vdub.jobs")
            sw.Write(TEMP)
        End Using

        ' MPEG is a control holding a job template whose #AUDIO#, #SOURCE# and #TARGET# markers
        ' are filled with 1, the escaped source path and the escaped output path.
        TEMP = MPEG.Text

        TEMP = Replace(TEMP, "#AUDIO#", "1")

        TEMP = Replace(TEMP, "#SOURCE#", path)

        TEMP = Replace(TEMP, "#TARGET#", Efile)

        Using sw As New StreamWriter(WorkingPath & "vdub.jobs")
            sw.Write(TEMP)
        End Using

        processo.programa = """" & startupfolder & "virtualdub\virtualdub.exe"""

        processo.args = "/s """ & WorkingPath & "vdub.jobs"" /x"

        startProcess(processo, False)

        ' The list entry now points to converted.avi for the following steps.
        ListBox1.Items.Item(0) = Out

    End Sub

    ''' <summary>
    ''' Length / 1024 yields a Double that is rounded to the nearest Long with ties going to even,
    ''' so 1536 bytes gives 2 and 2560 bytes also gives 2. Any error jumps to label 10 and the
    ''' function returns 0.
    ''' </summary>
    Private Function GetSize(ByVal file As String) As Long
        On Error GoTo 10
        Dim file_Inf As New FileInfo(file)
        Dim fsize As Long
        fsize = file_Inf.Length / 1024
        Return fsize
10:
    End Function

    ''' <summary>
    ''' Returns the length in bytes, or 0 if the file can't be read.
    ''' </summary>
    Private Function streamSize(ByVal file As String) As Long
        On Error GoTo 10
        Dim file_Inf As New FileInfo(file)
        Dim fsize As Long
        fsize = file_Inf.Length
        Return fsize
10:
    End Function

    ''' <summary>
    ''' Returns the byte size of Muxed_File_subbed.mpg in WorkingPath, or 0 if it can't be read.
    ''' </summary>
    Private Function subsFileSize() As Long
        On Error GoTo 10
        Dim subs_Inf As New FileInfo(WorkingPath & "Muxed_File_subbed.mpg")
        Dim fsize As Long
        fsize = subs_Inf.Length
        Return fsize
10:
    End Function

    ''' <summary>
    ''' For inx 3 the file read is Muxed_File_subbed_3.mpg; any error returns 0.
    ''' </summary>
    Private Function subsJobsFileSize(ByVal inx As Integer) As Long
        On Error GoTo 10
        Dim subs_Inf As New FileInfo(WorkingPath & "Muxed_File_subbed_" + Trim(inx.ToString) + ".mpg")
        Dim fsize As Long
        fsize = subs_Inf.Length
        Return fsize
10:
    End Function

    ''' <summary>
    ''' Appends every file directly in WorkingPath whose name ends, in any case, in .00.AVI through
    ''' .15.AVI, so "movie.07.avi" is added and "movie.16.avi" is not. Subfolders aren't searched,
    ''' and nothing happens if the folder doesn't exist.
    ''' </summary>
    Private Sub adicionarSegmentos()

        Dim Pasta As New DirectoryInfo(WorkingPath)

        If Pasta.Exists = True Then

            Dim ObjArq As System.IO.FileSystemInfo()

            ' ObjArq will contain an array of files and subfolders
            Try
                ' If listing fails the user is told and the list is left unchanged.
                ObjArq = Pasta.GetFileSystemInfos
            Catch ex As Exception
                MsgBox("You do not have permission to list this directory")
                Exit Sub
            End Try

            Dim arq As FileSystemInfo
            Dim Nome As String
            ' Loops through all the files and folders in the array
            For Each arq In ObjArq
                ' Determine whether this is a subfolder
                If (arq.Attributes And FileAttributes.Directory) Then
                Else
                    Nome = arq.Name

                    If UCase(Strings.Right(Nome, 7)) = ".00.AVI" Or UCase(Strings.Right(Nome, 7)) = ".01.AVI" Or UCase(Strings.Right(Nome, 7)) = ".02.AVI" Or UCase(Strings.Right(Nome, 7)) = ".03.AVI" Or UCase(Strings.Right(Nome, 7)) = ".04.AVI" Or UCase(Strings.Right(Nome, 7)) = ".05.AVI" Or UCase(Strings.Right(Nome, 7)) = ".06.AVI" Or UCase(Strings.Right(Nome, 7)) = ".07.AVI" Or UCase(Strings.Right(Nome, 7)) = ".08.AVI" Or UCase(Strings.Right(Nome, 7)) = ".09.AVI" Or UCase(Strings.Right(Nome, 7)) = ".10.AVI" Or UCase(Strings.Right(Nome, 7)) = ".11.AVI" Or UCase(Strings.Right(Nome, 7)) = ".12.AVI" Or UCase(Strings.Right(Nome, 7)) = ".13.AVI" Or UCase(Strings.Right(Nome, 7)) = ".14.AVI" Or UCase(Strings.Right(Nome, 7)) = ".15.AVI" Then

                        ListBox1.Items.Add(WorkingPath & Nome)

                    End If

                End If
            Next arq

        End If

    End Sub

    ''' <summary>
    ''' For each list entry, the first audio stream is demuxed, run through a BeSplit fix and
    ''' shifted by its delay. All results are then joined into one audio_joined.ac3 whose path is
    ''' stored in nomeAC3.
    ''' </summary>
    Private Sub extrairAC3()

        Dim s, t, h As String

        Dim a, a1, crc, files As String

        files = ""

        crc = ""

        t = ""

        h = ""

        a = ""

        a1 = ""

        s = ""

        Dim delay As Integer

        Dim comandoCorrigir As String

        If language = "english" Then
            DelegateRelatorio("Extracting and checking audio, wait...", True)
        Else

            DelegateRelatorio("A extrair e a verificar o audio, aguarde...", True)
        End If

        For i = 0 To ListBox1.Items.Count - 1

            crc = GetDosPath(ListBox1.Items.Item(i))

            t = Replace(crc, "\", "\\")

            h = GetDosPath(WorkingPath) & "audio" & i & ".ac3"

            If h = "" Then h = WorkingPath & "audio" & i & ".ac3"

            h = Replace(h, "\", "\\")

            ' stream[0].Demux writes the opened file's first audio stream to audioN.ac3, where N
            ' is the entry's list index.
            a = "VirtualDub.Open(""" & t & """,0,0);" & vbNewLine & _
                   "VirtualDub.stream[0].Demux(""" & h & """);" & vbNewLine & _
                   "VirtualDub.Close();"

            Try
                Dim sw As New StreamWriter(WorkingPath & "vdub.jobs", False, Encoding.GetEncoding("iso-8859-1"))
                sw.Write(a)
                sw.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            processo.programa = """" & startupfolder & "VirtualDubMod\VirtualDubMod.exe"""

            processo.args = "/s""" & WorkingPath & "vdub.jobs"" /x"

            processo.hide = True

            AudioProcess(processo)

            a1 = GetDosPath(WorkingPath) & "audio_crc" & i & ".ac3"

            If a1 = "" Then a1 = """" & WorkingPath & "audio_crc" & i & ".ac3"""

            ' BeSplit's -fix step reads audioN.ac3 and writes to a1 (audio_crcN.ac3); the command
            ' is saved as BES.BAT and that batch file is run.
            s = " -core( -input " & GetDosPath(WorkingPath & "audio" & i & ".ac3") & " -output " & a1 & _
                        "  -type ac3 -fix )"

            comandoCorrigir = """" & startupfolder & "Besweet\besplit.exe""" & s

            Try
                Dim sw As New StreamWriter(WorkingPath & "BES.BAT", False, Encoding.GetEncoding("iso-8859-1"))
                sw.Write(comandoCorrigir)
                sw.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            processo.programa = WorkingPath & "BES.BAT"

            processo.args = ""

            processo.hide = False

            AudioProcess(processo)

            ' The raw demuxed track is removed once the fix step has been launched.
            deleteTmpAC3(GetDosPath(WorkingPath & "audio" & i & ".ac3"))

            Dim a2 As String


            ' a2, the _fixed variant of a1's name, is the path recorded for joining, not a1
            ' itself.
            a2 = GetDosPath(WorkingPath) & "audio_crc" & i & "_fixed.ac3"

            If a2 = "" Then a2 = """" & WorkingPath & "audio_crc" & i & "_fixed.ac3"""

            delay = 0

            delay = delaysAC3(i)


            ' Entry 0 uses its delay unchanged; for entry 2 with delaysAC3(2) = 40 the start
            ' offset becomes 40 × 3 = 120.
            If i > 0 Then

                delay = delay * (i + 1)

            End If

            Dim comandoDelaycut As String


            ' delaycut is given the offset through -start and works on a1 with the -same option.
            comandoDelaycut = """" & startupfolder & "delaycut.exe"" -start " & delay.ToString & " -same " & a1

            Try
                Dim sw As New StreamWriter(WorkingPath & "ac3delay.BAT", False, Encoding.GetEncoding("iso-8859-1"))
                sw.Write(comandoDelaycut)
                sw.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            processo.programa = WorkingPath & "ac3delay.BAT"

            processo.args = ""

            processo.hide = True

            AudioProcess(processo)

            ' files gains one path per line in list order, so the join follows ListBox1's order.
            files = files & a2 & vbNewLine

            deleteTmpAC3(a1)

        Next

        Try
            Dim sw As New StreamWriter(WorkingPath & "segments.lst", False, Encoding.GetEncoding("iso-8859-1"))
            sw.Write(files)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        ' The joined track's name is passed to BeSplit as -prefix together with segments.lst and
        ' -join.
        a = GetDosPath(WorkingPath) & "audio_joined.ac3"

        If a = "" Then a = """" & WorkingPath & "audio_joined.ac3"""

        s = " -core( -input " & GetDosPath(WorkingPath & "segments.lst") & " -prefix " & a & " -type ac3 -join )"

        Dim comandoJuntar As String

        comandoJuntar = """" & startupfolder & "Besweet\besplit.exe""" & s

        Try
            Dim sw As New StreamWriter(WorkingPath & "BES.BAT", False, Encoding.GetEncoding("iso-8859-1"))
            sw.Write(comandoJuntar)
            sw.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' The join runs besplit.exe directly with s as its arguments; the BES.BAT written just
        ' above is removed by the *.bat cleanup.
        processo.programa = startupfolder & "Besweet\besplit.exe"

        processo.args = s

        processo.hide = True

        AudioProcess(processo)

        ' nomeAC3 keeps the joined track's path for later steps.
        nomeAC3 = a

        ' deleteTmpAC3 is given wildcard patterns covering the audio_crc files and every .bat and
        ' .txt file in WorkingPath.
        deleteTmpAC3(WorkingPath & "audio_crc*.ac3")

        deleteTmpAC3(WorkingPath & "*.bat")

        deleteTmpAC3(WorkingPath & "*.txt")

        If language = "english" Then
            DelegateRelatorio("(OK) Audio extracted and fixed", False)
        Else
            DelegateRelatorio("(OK) Audio extraído e corrigido", False)
        End If


    End Sub

#End Region

End Class
