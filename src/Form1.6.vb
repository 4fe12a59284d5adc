' Adds one video to the join list (ListBox1) and then adjusts the form to suit the files now
' listed. The first listed file decides which container types may follow. Each chosen file is
' probed, and it is turned away if its frame rate does not match the files already listed. A file
' that gets through is appended and drives the audio, chapter, upmix and bitrate set-up. After
' that a subtitle with the same name is attached and container-specific locks are applied through
' protegerOutros. lerInfoOthers and VSODuration are helpers for frame totals and duration text.
' Every routine runs under On Error Resume Next or an error jump, so a failed call lets the steps
' after it go on.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim IsOpened As Boolean
        Dim videoFilter As String = "Video (AVI;MPG;MPEG;MP4;RM;RMVB;WMV;MKV;FLV)|*.AVI;*.MPG;*.MPEG;*.MP4;*.RM;*.RMVB;*.WMV;*.MKV;*FLV"

        Dim sbFilename As String
        Dim sbFolder As String
        Dim openDialog As OpenFileDialog


        ' Failures do not throw from here on, so each probe below reads Err.Number or a sentinel
        ' value to find out whether it worked.
        On Error Resume Next

        Dim dur As String
        Dim fps As String
        Dim tamHn As String = ""

        IsOpened = False
        ' The warning fires only when exactly five files are already listed, that is, just before
        ' a sixth is added. It is advisory and does not stop the add.
        If ((ListBox1.Items.Count = 5)) Then
            If language = "english" Then
                showPopup("WARNING : JOIN more than 5 files is very BAD", True)
            Else
                showPopup("AVISO : JUNTAR mais do que 5 ficheiros é péssimo", True)
            End If
        End If

        ' The add buttons are disabled for the length of the operation, and each early exit below
        ' turns Button1 and Button21 back on.
        Button1.Enabled = False
        Button21.Enabled = False
        Button2.Enabled = False


        If ListBox1.Items.Count >= 1 Then
            ' Only the first listed file is tested here, so an FLV or WMV at the head of the list
            ' blocks every later add.
            If UCase(Microsoft.VisualBasic.Strings.Right(ListBox1.Items(0), 4)) = ".FLV" Or UCase(Microsoft.VisualBasic.Strings.Right(ListBox1.Items(0), 4)) = ".WMV" Then
                If language = "english" Then
                    MessageBox.Show("Cannot join this video type", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                Else
                    MessageBox.Show("Não é possível juntar este tipo de vídeo", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                End If
                Button1.Enabled = True
                Button21.Enabled = True
                Exit Sub
            End If

            If otherThanAVI = True Then
                If VideoGen.tipo = "MPEG2" Then
                    If language = "english" Then
                        MessageBox.Show("Cannot join this video type", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                    Else
                        MessageBox.Show("Não é possível juntar este tipo de vídeo", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                    End If
                    Button1.Enabled = True
                    Button21.Enabled = True
                    Exit Sub
                End If
            End If


            ' The dialog filter is narrowed to the first file's extension, so later picks share
            ' its container. ".RM" is checked with three characters because its extension is one
            ' character shorter than the others.
            If UCase(Microsoft.VisualBasic.Strings.Right(ListBox1.Items(0), 5)) = ".RMVB" Or UCase(Microsoft.VisualBasic.Strings.Right(ListBox1.Items(0), 3)) = ".RM" Then
                videoFilter = "Video (RM;RMVB)|*.RM;*.RMVB"
            End If
            If UCase(Microsoft.VisualBasic.Strings.Right(ListBox1.Items(0), 4)) = ".WMV" Then
                videoFilter = "Video (WMV)|*.WMV"
            End If
            If UCase(Microsoft.VisualBasic.Strings.Right(ListBox1.Items(0), 4)) = ".MKV" Then
                videoFilter = "Video (MKV)|*.MKV"
            End If
            If UCase(Microsoft.VisualBasic.Strings.Right(ListBox1.Items(0), 4)) = ".MP4" Then
                videoFilter = "Video (MP4)|*.MP4"
            End If
            If UCase(Microsoft.VisualBasic.Strings.Right(ListBox1.Items(0), 4)) = ".FLV" Then
                videoFilter = "Video (FLV)|*.FLV"
            End If
            If UCase(Microsoft.VisualBasic.Strings.Right(ListBox1.Items(0), 4)) = ".AVI" Then
                videoFilter = "Video (AVI)|*.AVI"
            End If

        Else
            ' An empty list offers every supported extension.
            videoFilter = "Video (AVI;MPG;MPEG;MP4;RM;RMVB;WMV;MKV;FLV)|*.AVI;*.MPG;*.MPEG;*.MP4;*.RM;*.RMVB;*.WMV;*.MKV;*FLV"
        End If
        Dim mens As String = ""
        If language = "english" Then
            mens = "Open video files"
        Else
            mens = "Abrir ficheiros de vídeo"
        End If

        openDialog = New OpenFileDialog()
        openDialog.Title = mens
        openDialog.Filter = videoFilter
        openDialog.FilterIndex = 2
        openDialog.RestoreDirectory = False
        ' A cancelled dialog skips everything up to the IsOpened test, and IsOpened stays False.
        If (openDialog.ShowDialog = DialogResult.OK) Then
            If UCase(Microsoft.VisualBasic.Strings.Right(openDialog.FileName, 4)) = ".FLV" Then
                ' The codec check is advisory: the popup re-enables the buttons, but the add goes
                ' on.
                If (Not File.Exists((programasFolder() & "ffdshow\libavcodec.dll"))) And (Not File.Exists((programasFolder() & "Combined Community Codec Pack\Filters\FFDShow\libavcodec.dll"))) Then
                    If language = "english" Then
                        showPopup("WARNING : You need FFDSHOW to Decode FLV (Flash Video)", True)
                    Else
                        showPopup("AVISO : É necessário o FFDSHOW para FLV (Flash Video)", True)
                    End If
                    Button1.Enabled = True
                    Button21.Enabled = True
                End If
            End If
            IsOpened = True
            Dim sourcefile As String = openDialog.FileName
            ' Err is cleared first so that Err.Number below reflects only getFrames and the
            ' property reads after it.
            Err.Clear()
            dur = getFrames(sourcefile)
            fps = CStr(frameRate)
            tamHn = CStr(movieWidth) & "x" & CStr(movieHeight)
            ' Only AVI files are rejected at this point, when the frame rate reads back as "0" or
            ' "#Error#" or an error was raised. Other containers are probed by GetOtherMedia
            ' below.
            If ((fps = "0" Or fps = "#Error#" Or Err.Number <> 0) And UCase(Microsoft.VisualBasic.Strings.Right(openDialog.FileName, 4)) = ".AVI") Then
                If language = "english" Then
                    showPopup("ERROR : Bad video filename or format", True)
                Else
                    showPopup("ERRO : Nome do ficheiro ou formato inválido", True)
                End If
                Button1.Enabled = True
                Button21.Enabled = True
                Exit Sub
            End If
            If fps = "23" And UCase(Microsoft.VisualBasic.Strings.Right(openDialog.FileName, 4)) = ".AVI" Then
                Label2.Enabled = False
                Encoder.SelectedIndex = 6
                Encoder.Enabled = False
            End If
            ' This compares substrings, not exact values. "29.97" contains "29" and leaves the
            ' encoder free, while "24" or "15" matches none of the four and locks Encoder to index
            ' 6.
            If InStr(fps, "25") = 0 And InStr(fps, "23") = 0 And InStr(fps, "29") = 0 And InStr(fps, "30") = 0 And UCase(Microsoft.VisualBasic.Strings.Right(openDialog.FileName, 4)) = ".AVI" Then
                Label2.Enabled = False
                Encoder.SelectedIndex = 6
                Encoder.Enabled = False
            End If
            If UCase(Microsoft.VisualBasic.Strings.Right(openDialog.FileName, 4)) <> ".AVI" Then
                Err.Clear()
                GetOtherMedia(openDialog.FileName)
                ' Err was cleared just before the call, so any nonzero number here means
                ' GetOtherMedia failed on this file.
                If Err.Number <> 0 Then
                    If language = "english" Then
                        showPopup("ERROR : Bad video filename or format", True)
                    Else
                        showPopup("ERRO : Nome do ficheiro ou formato inválido", True)
                    End If
                    Button1.Enabled = True
                    Button21.Enabled = True
                    Exit Sub
                End If
            End If
            If otherThanAVI Then
                ' A resolution mismatch only sets badResolution. It does not reject the file.
                If VideoGen.VideoSize <> resINI Then
                    badResolution = True
                End If
            End If
            If otherThanAVI Then
                ' Non-AVI files must match otherRateINI exactly, or the add stops with a pointer
                ' to the join-jobs feature.
                If VideoGen.FrameRate <> otherRateINI Then
                    If language = "english" Then
                        MessageBox.Show("To join different types use JOIN JOBS option. Read tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        MessageBox.Show("Para juntar diferentes tipos use JOIN JOBS. Leia o tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    Button1.Enabled = True
                    Button21.Enabled = True
                    Exit Sub
                End If
            Else
                ' For AVI, the first file stores its rate text in rateINI, and every later file
                ' must match it as a string. For example, "25" against "25" passes, while "23.976"
                ' against "25" aborts.
                If rateINI = "" Then
                    rateINI = fps
                Else
                    If (fps <> rateINI) Then
                        If language = "english" Then
                            MessageBox.Show("To join different types use JOIN JOBS option. Read tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            MessageBox.Show("Para juntar diferentes tipos use JOIN JOBS. Leia o tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                        Button1.Enabled = True
                        Button21.Enabled = True
                        Exit Sub
                    End If
                End If
            End If

            ' The file is appended only after every check above has passed. DoEvents lets the list
            ' repaint before the slower probes that follow.
            ListBox1.Items.Add(openDialog.FileName)
            Application.DoEvents()
            GroupBox2.Enabled = True

            TabCodificacao1.Enabled = True
            TabLog.Enabled = True
            TabAuthoring.Enabled = True
            TabMenus.Enabled = True
            TabCodificacao2.Enabled = True
        End If

        If IsOpened = False Then

        Else


            If ListBox1.Items.Count > 0 Then
                actualDelay = 0

                ' The audio probe and the MKV track lookup both receive the newest item and its
                ' index, Count - 1.
                mediaInfoAC3(ListBox1.Items(ListBox1.Items.Count - 1), ListBox1.Items.Count - 1)
                If otherThanAVI Then
                    If VideoGen.tipo = "MKV" Then
                        trackMKV = getTrack(ListBox1.Items(ListBox1.Items.Count - 1), ListBox1.Items.Count - 1)
                    End If
                End If
            End If

            If ListBox1.Items.Count >= 1 Then
                Dim generic As String = ListBox1.Items(0)
                Dim framesTotais As String = AviInfo.getFrames(generic)
                defaults()
            End If


            ' The first file records its audio rate in tmpAudioRat, and each later file must equal
            ' it. On a mismatch the file just added is removed again. The jump skips the chapter,
            ' upmix and bitrate set-up but still runs the subtitle and preset steps.
            If ListBox1.Items.Count > 1 Then
                If tmpAudioRat <> AudioRat Then
                    If language = "english" Then
                        MessageBox.Show("To join different types use JOIN JOBS option. Read tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        MessageBox.Show("Para juntar diferentes tipos use JOIN JOBS. Leia o tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    ListBox1.Items.RemoveAt(ListBox1.Items.Count - 1)
                    GoTo Legendas
                End If
            Else
                tmpAudioRat = AudioRat
            End If

            If (((IsOpened = True))) And (ListBox1.Items.Count > 0) Then
                ' Chapters are reloaded, and the tree is extended with only the newest file and
                ' its index.
                loadCapitulos()
                construirArvore(ListBox1.Items(ListBox1.Items.Count - 1), ListBox1.Items.Count - 1)
            End If
            ' Stereo upmix is offered only for sources whose rate text contains "23" or "25".
            ' Among those, it is offered for a plain 48000 Hz AVI that is not mono, has no AC3 or
            ' DTS and no serious MP3 delay, or for a two-channel AC3 AVI that is not mono. Every
            ' other case both disables and unchecks it, so an earlier tick cannot carry over.
            If ((InStr(fps, "23") <> 0)) Or ((InStr(fps, "25") <> 0)) Then
                If mp3AudioDelayGrave = False And sourceAC3 = False And sourceDTS = False And otherThanAVI = False And AudioRat = "48000" And monoSource = False Then
                    StereoUpmix.Enabled = True
                Else
                    If sourceAC3 = True Then
                        If canaisAC3 = "2ch" Then
                            If otherThanAVI = False Then
                                If monoSource = False Then
                                    StereoUpmix.Enabled = True
                                Else
                                    StereoUpmix.Enabled = False
                                    StereoUpmix.Checked = False
                                End If
                            Else
                                StereoUpmix.Enabled = False
                                StereoUpmix.Checked = False
                            End If
                        Else
                            StereoUpmix.Enabled = False
                            StereoUpmix.Checked = False
                        End If
                    Else
                        StereoUpmix.Enabled = False
                        StereoUpmix.Checked = False
                    End If
                End If
            Else
                StereoUpmix.Enabled = False
                StereoUpmix.Checked = False

            End If
            ' A serious MP3 delay forces encoding method index 0 and locks it. Otherwise the
            ' choice is unlocked again.
            If mp3AudioDelayGrave Then
                Label11.Enabled = False
                metodoEncoding.Enabled = False
                metodoEncoding.SelectedIndex = 0
            Else
                Label11.Enabled = True
                metodoEncoding.Enabled = True
            End If

            If (((IsOpened = True))) And (ListBox1.Items.Count > 0) Then
                ' FLV and WMV skip the quality and bitrate calculation. For other non-AVI sources,
                ' lerInfoOthers runs first so that the frame totals are up to date when calcQfact
                ' and calcBitrate use them.
                If UCase(Microsoft.VisualBasic.Strings.Right(openDialog.FileName, 4)) <> ".FLV" Then
                    If UCase(Microsoft.VisualBasic.Strings.Right(openDialog.FileName, 4)) <> ".WMV" Then
                        If otherThanAVI = True Then
                            lerInfoOthers()
                        End If
                        calcQfact()
                        calcBitrate()
                    End If
                End If
            End If

            ' A mismatch of audio types between tipoAudio1 and tipoAudio2 only warns. The file
            ' stays in the list.
            If ListBox1.Items.Count > 1 Then
                If tipoAudio1 <> "" Then
                    If tipoAudio2 <> "" Then
                        If tipoAudio1 <> tipoAudio2 Then
                            If language = "english" Then
                                MessageBox.Show("To join different types use JOIN JOBS option. Read tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Else
                                MessageBox.Show("Para juntar diferentes tipos use JOIN JOBS. Leia o tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                        End If
                    End If
                End If
            End If

            info_imdb.Enabled = True
            vcdQual.Enabled = True

        End If

' This label is reached both by the normal path and by the audio-rate rejection above.
Legendas:
        openDialog.RestoreDirectory = False

        ' A subtitle of the same name beside the video is taken, the .srt before the .sub.
        sbFolder = Path.ChangeExtension(openDialog.FileName, ".srt")
        sbFilename = Path.ChangeExtension(openDialog.FileName, ".sub")

        ' When both files exist, the .srt one wins.
        If File.Exists(sbFolder) Then
            adicionarLegenda(Path.GetFullPath(sbFolder))
        Else
            If File.Exists(sbFilename) Then
                adicionarLegenda(Path.GetFullPath(sbFilename))
            End If
        End If

        ' Unless tipoUser is 2, presets follow the list size: two or more files select the BVCD
        ' matrix and one file selects FOX, with bitrate 8000 in both cases. An empty list leaves
        ' them as they were. FindStringExact returns -1 when the text is missing, which clears the
        ' selection.
        If Not tipoUser = 2 Then
            If ListBox1.Items.Count >= 2 Then
                matrix.SelectedIndex = matrix.FindStringExact("BVCD")
                dropBitrate.SelectedIndex = dropBitrate.FindStringExact("8000")
                ajustarMatriz.Checked = False
                roba.Checked = True
            ElseIf ListBox1.Items.Count = 1 Then
                matrix.SelectedIndex = matrix.FindStringExact("FOX")
                dropBitrate.SelectedIndex = dropBitrate.FindStringExact("8000")
                ajustarMatriz.Checked = False
                roba.Checked = True
            End If
        End If
        Application.DoEvents()
        Button1.Enabled = True
        Button21.Enabled = True
        ' This runs last so that container restrictions override the presets set just above.
        protegerOutros()
    End Sub


    ''' <summary>
    ''' Total frame count for non-AVI lists, found by summing round(duration × frame rate) over
    ''' every listed item. All items use the current VideoGen.FrameRate. For example, items of 60 s
    ''' and 30 s at "25" give 1500 + 750 = 2250.
    ''' </summary>
    Private Sub lerInfoOthers()
        On Error Resume Next
        Dim FC2 As Integer
        Dim i As Integer

        For i = 0 To ListBox1.Items.Count - 1
            ' Val turns "23.976" into 23.976, so 60 s gives 1438.56, which rounds to 1439.
            ' Math.Round rounds an exact .5 to the even neighbour.
            FC2 += Math.Round(getDuracao(i) * Val(VideoGen.FrameRate), 0)
        Next
        frameCount = FC2
        ' totalFrames is replaced only by a positive sum, so a failed or zero duration keeps the
        ' previous total.
        If frameCount > 0 Then
            totalFrames = frameCount
        End If
        AviInfo.frameRate = Val(VideoGen.FrameRate)
    End Sub

    ''' <summary>
    ''' Locks or presets controls according to VideoGen.tipo. A type that no Case names leaves every
    ''' control unchanged. enc controls whether protegerEncoder runs, and enableMatroska controls
    ''' whether a single MKV with AC3, DTS or AAC audio gets keepMatroska turned on.
    ''' </summary>
    Private Sub protegerOutros(Optional enc As Boolean = True, Optional enableMatroska As Boolean = True)
        On Error Resume Next
        Select Case VideoGen.tipo
            Case "MPEG1"
                ' MPEG1, MPEG2 and RMVB all force encoding method index 1 and turn keepMatroska
                ' off.
                metodoEncoding.SelectedIndex = 1
                metodoEncoding.Enabled = False
                Label11.Enabled = False
                keepMatroska.Enabled = False

            Case "MPEG2"
                metodoEncoding.SelectedIndex = 1
                metodoEncoding.Enabled = False
                Label11.Enabled = False
                keepMatroska.Enabled = False

            Case "RMVB"
                metodoEncoding.SelectedIndex = 1
                metodoEncoding.Enabled = False
                Label11.Enabled = False
                keepMatroska.Enabled = False

            Case "MKV"
                metodoEncoding.SelectedIndex = 1
                metodoEncoding.Enabled = False
                Label11.Enabled = False
                keepMatroska.Enabled = True
                ' With tipoUser 2, joining several MKVs also raises a warning.
                If tipoUser = 2 Then
                    If ListBox1.Items.Count > 1 Then
                        If language = "english" Then
                            MessageBox.Show("USE JOIN JOBS FEATURE, READ TUTORIAL", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                        Else
                            MessageBox.Show("USE A FUNCIONALIDADE JOIN JOBS, LEIA O TUTORIAL", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                        End If
                        ' When several MKVs are listed, the source audio flags are cleared and
                        ' keepMatroska is switched off, so a join never keeps the original audio.
                        sourceDTS = False
                        sourceAC3 = False
                        sourceAAC = False
                        keepMatroska.Enabled = False
                        keepMatroska.Checked = False
                    Else
                        If sourceAC3 = True Or sourceDTS = True Or sourceAAC = True Then
                            If enableMatroska Then
                                keepMatroska.Enabled = True
                                ' Keeping the Matroska audio turns dualcore off. DTS additionally
                                ' selects the "900" audio bitrate entry.
                                keepMatroska.Checked = True
                                dualcore.Enabled = False
                                dualcore.Checked = False
                                If sourceDTS Then dropABit.SelectedIndex = dropABit.FindStringExact("900")
                            End If
                        Else
                            keepMatroska.Enabled = False
                            keepMatroska.Checked = False
                            ' Only this tipoUser 2 path re-enables dualcore when there is no AC3,
                            ' DTS or AAC audio.
                            dualcore.Enabled = True
                        End If
                    End If
                Else
                    If ListBox1.Items.Count > 1 Then
                        sourceDTS = False
                        sourceAC3 = False
                        sourceAAC = False
                        keepMatroska.Enabled = False
                        keepMatroska.Checked = False
                    Else
                        If sourceAC3 = True Or sourceDTS = True Or sourceAAC = True Then
                            If enableMatroska Then
                                keepMatroska.Enabled = True
                                keepMatroska.Checked = True
                                dualcore.Enabled = False
                                dualcore.Checked = False
                                If sourceDTS Then dropABit.SelectedIndex = dropABit.FindStringExact("900")
                            End If

                        Else
                            keepMatroska.Enabled = False
                            keepMatroska.Checked = False
                        End If
                    End If
                End If
            Case "WMV"
                metodoEncoding.SelectedIndex = 1
                metodoEncoding.Enabled = False
                Label11.Enabled = False
                ' WMV fixes Encoder at index 2 and FLV fixes it at index 6. Both set bitrate list
                ' index 4 and text 8000.
                Encoder.SelectedIndex = 2
                Encoder.Enabled = False
                Label2.Enabled = False
                dropBitrate.SelectedIndex = 4
                txtBitrate.Text = 8000
                keepMatroska.Enabled = False

            Case "FLV"
                metodoEncoding.SelectedIndex = 1
                metodoEncoding.Enabled = False
                Label11.Enabled = False
                Encoder.SelectedIndex = 6
                Encoder.Enabled = False
                Label2.Enabled = False
                dropBitrate.SelectedIndex = 4
                txtBitrate.Text = 8000
                keepMatroska.Enabled = False

        End Select

        ' The encoder restrictions are applied only when asked for and while the jobs list is
        ' empty.
        If enc And jobsList.Items.Count = 0 Then protegerEncoder()

    End Sub

    ''' <summary>
    ''' Scales a millisecond value by 352630185 / 351 and returns the result as text. For example,
    ''' 351 gives "352630185". If an error is raised, it instead returns the millisecond text with
    ''' six zeros appended, so 1500 gives "1500000000".
    ''' </summary>
    Private Function VSODuration(ByVal ms As Double) As String
        On Error GoTo SaveIt

        ' The fallback text is built before the calculation so that SaveIt can return it.
        Dim VSOms As String = ms.ToString & "000000"

        Dim timeNow As Double
        timeNow = ms * 352630185 / 351
        Return timeNow.ToString
SaveIt:
        Return VSOms
    End Function

End Class
