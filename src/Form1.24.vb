' Checks the form before a conversion starts or a job is queued, starts the conversion thread, and
' runs external programs while waiting for them to finish. tudoINIOK tests the form and sets
' WorkingPath. tudoOK calls it for a job being queued and then reads that WorkingPath to catch a
' clash with a queued job. Button5_Click validates first, and only then locks the form, starts the
' timers and runs ProcessAll on Thread1. The process runners share myProcess and pExitCode, while
' AudioProcess keeps its own myProcess2 and pExitCode2. The Delegate and EnableTimer methods pass
' UI updates to the form's thread through Invoke.
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.Win32


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Function tudoINIOK(Optional ByVal novoJob As Boolean = False) As Boolean

        ' Any runtime error jumps to the label at the end, which shows it and has no Return, so
        ' the function then returns False and the job does not start.
        On Error GoTo er

        ' liv0 ends up as the larger of the two free-space readings, minus jobsSpace for a queued
        ' job, and is compared with the low-space limits near the end.
        Dim liv0, contador8_1, contador8_2 As Long
        Dim tmp_f As String
        liv0 = 0

        contador8_1 = freeSpace_m1()
        contador8_2 = freeSpace_m2()

        ' Only the larger reading counts. With readings of 30000 and 18000 and a queued job with
        ' jobsSpace 12000, liv0 is 18000.
        If contador8_2 > contador8_1 Then
            liv0 = contador8_2
        Else
            liv0 = contador8_1
        End If
        ' A job being queued (novoJob, from tudoOK) has only the space the queued jobs leave.
        If novoJob Then liv0 = liv0 - jobsSpace

        ' When the jobs list already holds items, every check below is skipped, except for a job
        ' being queued, which is checked like the first. The free-space readings above are still
        ' taken.
        If jobsList.Items.Count > 0 And Not novoJob Then Return True

        ' Encoder indices 0, 1 and 5 are CCE SP1, CCE SP2 and VSO, as their messages show. This
        ' VSO notice comes before the check that the VSO program is configured, so it appears even
        ' when that check fails.
        If Me.Encoder.SelectedIndex = 5 Then
            If language = "english" Then
                MessageBox.Show("VSO may accuse some errors in LOG, and there is no progress indicator." + vbCrLf + vbCrLf + "That's normal", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else
                MessageBox.Show("O VSO pode acusar alguns erros no LOG, e também não há indicador de percentagem." + vbCrLf + vbCrLf + "Isto é normal", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If
        End If

        If ListBox1.Items.Count = 0 Then
            If language = "english" Then
                MessageBox.Show("No video files selected", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else
                MessageBox.Show("Nenhum ficheiro de vídeo seleccionado", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If
            Return False
        End If

        ' Only when RadioButton4 is checked must both menu files exist. The later path checks
        ' against the menu folders run in every case.
        If Me.RadioButton4.Checked = True Then
            If System.IO.File.Exists(pathMenuMain) = False Then
                If language = "english" Then
                    MessageBox.Show(pathMenuMain + " not found", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                Else
                    MessageBox.Show(pathMenuMain + " não encontrado", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                End If
                Return False
            End If
            If System.IO.File.Exists(pathMenuCaps) = False Then
                If language = "english" Then
                    MessageBox.Show(pathMenuCaps + " not found", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                Else
                    MessageBox.Show(pathMenuCaps + " não encontrado", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                End If
                Return False
            End If
        End If

        ' Each encoder needs its configured executable in pathDefs. A missing one stops the check,
        ' and the user is pointed to the Setup menu.
        If (Encoder.SelectedIndex = 0) And (System.IO.File.Exists(pathDefs.CCE1_exec) = False) Then
            If language = "english" Then
                MessageBox.Show("In order to use CCE SP1 you must configure the program (menu -> Setup)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else
                MessageBox.Show("Para usar o CCE SP1 precisa de configurar o programa (menu -> configurações)", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If
            Return False
        End If
        If (Encoder.SelectedIndex = 5) And (System.IO.File.Exists(pathDefs.VSO_exec) = False) Then
            If language = "english" Then
                MessageBox.Show("In order to use VSO you must configure the program (menu -> Setup)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else
                MessageBox.Show("Para usar o VSO precisa de configurar o programa (menu -> configurações)", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If
            Return False
        End If
        If (Encoder.SelectedIndex = 1) And (System.IO.File.Exists(pathDefs.CCE2_exec) = False) Then
            If language = "english" Then
                MessageBox.Show("In order to use CCE SP2 you must configure the program (menu -> Setup)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else
                MessageBox.Show("Para usar o CCE SP2 precisa de configurar o programa (menu -> configurações)", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If
            Return False
        End If

        ' WorkingPath is set from TextBox1 before the empty-text test below. When the box is empty
        ' it becomes just "\", and the function then returns False.
        WorkingPath = TextBox1.Text
        Dim tempWorkingPath As String = WorkingPath
        tempWorkingPath = GetDosPath(WorkingPath)
        ' GetDosPath's result is used only when it is not empty. Otherwise the typed path stays. A
        ' trailing backslash is always added afterwards.
        If Not tempWorkingPath = "" Then WorkingPath = tempWorkingPath
        If Not Microsoft.VisualBasic.Right(WorkingPath, 1) = "\" Then WorkingPath = WorkingPath + "\"

        If (TextBox1.Text = "") Then
            If language = "english" Then
                MessageBox.Show("Please select a empty working folder", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else
                MessageBox.Show("Nenhuma pasta de trabalho seleccionada", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If
            Return False
        Else
            ' A working folder that already holds files only brings a warning. The check goes on
            ' and can still return True.
            If totalFicheiros(WorkingPath) > 0 Then
                If language = "english" Then
                    MessageBox.Show("Warning ! Current working folder is NOT EMPTY :" + vbCrLf + vbCrLf + Path.GetFullPath(WorkingPath), "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                Else
                    MessageBox.Show("Cuidado ! A Pasta de trabalho não está vazia :" + vbCrLf + vbCrLf + Path.GetFullPath(WorkingPath), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                End If
            End If
        End If

        ' If the chosen subtitle font gives "Invalid", the exact "Arial" entry is selected and the
        ' font read again.
        tmp_f = fontFile()
        If tmp_f = "Invalid" Then
            Me.fonteLegendas.SelectedIndex = Me.fonteLegendas.FindStringExact("Arial")
            tmp_f = fontFile()
        End If
        ' The font warning appears only when ListBox2 has items. It does not return False, so the
        ' checks go on.
        If Not ListBox2.Items.Count = 0 Then
            If tmp_f = "Invalid" Then
                If language = "english" Then
                    MessageBox.Show("Invalid System Font for Subtitles", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                    MessageBox.Show("Select another FONT in Subtitles TAB - Advanced Interface", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                Else
                    MessageBox.Show("Tipo de fonte inválida para legendas", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                    MessageBox.Show("Seleccione outra fonte para legendas", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                End If

            End If
        End If

        ' InStr finds the full working path inside the menu folder plus "\". That happens when the
        ' working folder is the menu folder or one of its parents. For a menu in C:\menus, the
        ' working paths C:\menus\ and C:\ are refused, but C:\menus\sub\ is accepted.
        If (InStr(Path.GetDirectoryName(pathMenuMain) + "\", Path.GetFullPath(WorkingPath)) <> 0) Then
            If language = "english" Then
                MessageBox.Show("Menus path and working folder must not be the same", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

            Else
                MessageBox.Show("As localizações dos menus e a pasta de trabalho não podem ser idênticos", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

            End If
            Return False
        End If
        If (InStr(Path.GetDirectoryName(pathMenuCaps) + "\", Path.GetFullPath(WorkingPath)) <> 0) Then
            If language = "english" Then
                MessageBox.Show("Menus path and working folder must not be the same", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

            Else
                MessageBox.Show("As localizações dos menus e a pasta de trabalho não podem ser idênticos", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

            End If
            Return False
        End If



        ' When temporarios is checked, the limit is 20000 instead of 14000, in the same units
        ' freeSpace_m1 and freeSpace_m2 return. Low space only warns. In the example above, 18000
        ' warns only when temporarios is checked.
        If temporarios.Checked = True Then
            If liv0 < 20000 Then
                If language = "english" Then
                    MessageBox.Show("Low free disk space", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

                Else
                    MessageBox.Show("Espaço livre em disco baixo", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                End If
            End If
        Else
            If liv0 < 14000 Then
                If language = "english" Then
                    MessageBox.Show("Low free disk space", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

                Else
                    MessageBox.Show("Espaço livre em disco baixo", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                End If
            End If
        End If

        ' These two run only once every blocking check has passed, right before True is returned.
        loadCCEVersionECL()

        If EclCCE.Checked = True Then
            prepareEclCCE()
        End If

        Return True

er:
        MessageBox.Show(Err.Description, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

    End Function

    ''' <summary>
    ''' Checks the form before addJob queues it: every check of tudoINIOK (which also sets
    ''' WorkingPath), then that no queued job converts in the same working folder already.
    ''' </summary>
    Private Function tudoOK() As Boolean
        ' As in tudoINIOK, an error gives False, so addJob queues nothing.
        On Error GoTo er
        Dim jobDuplicado As Integer

        ' Passing True makes tudoINIOK subtract jobsSpace and check the form even when jobs are
        ' already queued.
        If Not tudoINIOK(True) Then Return False

        ' PastaTrabalhoDuplicada gives the 1-based job number, or -1 when the folder is free.
        jobDuplicado = PastaTrabalhoDuplicada(WorkingPath)
        If jobDuplicado <> -1 Then
            If language = "english" Then
                MessageBox.Show("Working folder already used by job " & jobDuplicado & " :" + vbCrLf + vbCrLf + Path.GetFullPath(WorkingPath), "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else
                MessageBox.Show("A pasta de trabalho já é usada pelo job " & jobDuplicado & " :" + vbCrLf + vbCrLf + Path.GetFullPath(WorkingPath), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If
            Return False
        End If

        Return True

er:

    End Function

    ''' <summary>
    ''' Returns True when any file in ListBox1 has a different AviInfo.frameRate from the first
    ''' file. The first file is compared with itself. Frame rates 25, 25 and 29.97 return True at
    ''' index 2.
    ''' </summary>
    Private Function BadFPS() As Boolean
        On Error GoTo er
        Dim item As String
        Dim temp, framerate As Double
        item = ""
        ' Any error, for example an empty ListBox1 here, jumps to er. A loop that ends without a
        ' mismatch also falls through to er, so both cases give False.
        item = AviInfo.getFrames(ListBox1.Items(0))
        framerate = AviInfo.frameRate

        For contar = 0 To ListBox1.Items.Count - 1
            item = AviInfo.getFrames(ListBox1.Items(contar))
            temp = AviInfo.frameRate

            If temp <> framerate Then Return True
        Next
er:
        Return False
    End Function

    ''' <summary>
    ''' Works like BadFPS but compares resolution. Each file's width and height are joined as text,
    ''' so 720x576 against 720x480 returns True.
    ''' </summary>
    Private Function BadRes() As Boolean
        On Error GoTo er
        Dim item, primeira, temp As String
        Dim largura, altura As Integer
        item = ""
        item = AviInfo.getFrames(ListBox1.Items(0))
        largura = AviInfo.movieWidth
        altura = AviInfo.movieHeight
        ' Errors and a loop with no mismatch both reach er and return False.
        primeira = largura & "x" & altura

        For contar = 0 To ListBox1.Items.Count - 1
            item = AviInfo.getFrames(ListBox1.Items(contar))
            largura = AviInfo.movieWidth
            altura = AviInfo.movieHeight
            temp = largura & "x" & altura

            If temp <> primeira Then Return True
        Next
er:
        Return False
    End Function


    ''' <summary>
    ''' Starts the conversion of the current form. Validation runs first, so a failed check leaves
    ''' the form unlocked and no thread started. The previews and the JobsMPG entries are cleared
    ''' before that, whatever the check gives.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' With Resume Next, a failing line is skipped and the handler goes on to the next one.
        On Error Resume Next
        Dim temporario As String
        temporario = ""


        ' Both notices only inform the user and do not stop the start. The DirectShowSource
        ' warning appears only when tipoUser is 2, metodoEncoding index 1 is chosen and
        ' VideoGen.tipo is not "MKV".
        If tipoUser <> 2 Then
            If language = "english" Then
                MessageBox.Show("To have more options check Setup Menu above", "Information", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

            Else
                MessageBox.Show("Para ter mais opções, verifique o menu configurações", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If
        End If

        If tipoUser = 2 Then
            If metodoEncoding.SelectedIndex = 1 And VideoGen.tipo <> "MKV" Then
                If language = "english" Then
                    MessageBox.Show("DirectShowSource can fail with long path names and special characters", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

                Else
                    MessageBox.Show("DirectShowSource pode falhar em caminhos longos com caracteres especiais", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                End If
            End If
        End If


        limparPreviews()
        ' Clears JobsMPG entries 0 through 1000, 1001 slots in all.
        For contador = 0 To 1000
            JobsMPG(contador) = ""
        Next

        If Not Microsoft.VisualBasic.Right(startupfolder, 1) = "\" Then startupfolder = startupfolder + "\"
        ' Called without novoJob, so when jobs are queued, tudoINIOK returns True without checking
        ' the form or setting WorkingPath.
        If Not tudoINIOK() Then
            Exit Sub
        End If

        ' After validation, the form is locked, the status list cleared, the last tab selected,
        ' and both timers started before the work thread exists.
        proteger()
        statusLista.Items.Clear()
        Me.TabProgramMain.SelectedIndex = Me.TabProgramMain.TabPages.Count - 1
        Me.Timer1.Enabled = True
        Timer1.Start()

        Me.Timer2.Enabled = True
        Timer2.Start()

        ' Both the UI thread and Thread1 run at Highest priority. ProcessAll does the conversion
        ' on Thread1, and DoEvents lets the form repaint right away.
        Thread.CurrentThread.Priority = ThreadPriority.Highest

        Thread1 = New System.Threading.Thread(AddressOf Me.ProcessAll)
        Thread1.Priority = ThreadPriority.Highest
        Thread1.Start()
        Application.DoEvents()
    End Sub

    'thread2 de Processo
    Private Sub AudioProcess(ByVal proc As rsProc)
        ' Starts proc's program in its own process field, myProcess2, and blocks until it exits,
        ' so it can run alongside a program in myProcess. For tipoUser other than 2 the window is
        ' always hidden. Otherwise proc.hide picks hidden or minimized.
        If (tipoUser) <> 2 Then proc.hide = True
        myProcess2 = New Process

        Try
            myProcess2.StartInfo.FileName = proc.programa
            myProcess2.StartInfo.Arguments = proc.args
            comandoWindows(myProcess2.StartInfo)
            Dim hide As Boolean = proc.hide
            If hide Then
                myProcess2.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            Else
                myProcess2.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
            End If
            myProcess2.Start()

            If Not myProcess2.HasExited Then
                ' principal2 index to priority: 0 AboveNormal, 1 BelowNormal, 2 High, 3 Normal, 4
                ' RealTime. HasExited is tested again before each assignment because the program
                ' may have ended in the meantime.
                Select Case Me.principal2.SelectedIndex
                    Case 0
                        If Not myProcess2.HasExited Then myProcess2.PriorityClass = ProcessPriorityClass.AboveNormal
                    Case 1
                        If Not myProcess2.HasExited Then myProcess2.PriorityClass = ProcessPriorityClass.BelowNormal
                    Case 2
                        If Not myProcess2.HasExited Then myProcess2.PriorityClass = ProcessPriorityClass.High
                    Case 3
                        If Not myProcess2.HasExited Then myProcess2.PriorityClass = ProcessPriorityClass.Normal
                    Case 4

                        If Not myProcess2.HasExited Then myProcess2.PriorityClass = ProcessPriorityClass.RealTime
                End Select
            End If

            ' Blocks the calling thread until the program ends, then stores its exit code in
            ' pExitCode2. If an exception occurs, the method returns and pExitCode2 keeps its
            ' earlier value.
            myProcess2.WaitForExit()
            pExitCode2 = myProcess2.ExitCode
            myProcess2.Dispose()
            myProcess2.Close()

        Catch ex As Exception
            Exit Sub
            'Error
        End Try
    End Sub


    'Main Process
    Private Sub startProcess(ByVal proc As rsProc, Optional ByVal altaPrioridade As Boolean = False)
        ' Runs proc's program in the shared myProcess and blocks until it exits, leaving the exit
        ' code in pExitCode. Here proc.hide is used as given, with no tipoUser override.
        myProcess = New Process

        Try


            myProcess.StartInfo.FileName = proc.programa
            myProcess.StartInfo.Arguments = proc.args
            comandoWindows(myProcess.StartInfo)

            Dim hide As Boolean = proc.hide
            If hide Then
                myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            Else
                myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
            End If

            myProcess.Start()
            If Not myProcess.HasExited Then

                ' principal1 sets the priority only when dualcore is both checked and enabled,
                ' using the same index mapping as AudioProcess. Otherwise the program runs at
                ' Normal.
                If Me.dualcore.Checked = True And Me.dualcore.Enabled = True Then
                    Select Case Me.principal1.SelectedIndex
                        Case 0
                            myProcess.PriorityClass = ProcessPriorityClass.AboveNormal
                        Case 1
                            myProcess.PriorityClass = ProcessPriorityClass.BelowNormal
                        Case 2
                            myProcess.PriorityClass = ProcessPriorityClass.High
                        Case 3
                            myProcess.PriorityClass = ProcessPriorityClass.Normal
                        Case 4
                            myProcess.PriorityClass = ProcessPriorityClass.RealTime
                    End Select
                Else
                    myProcess.PriorityClass = ProcessPriorityClass.Normal
                End If
            End If
            ' On success myProcess is set to Nothing. In the Catch path it is disposed but keeps
            ' its reference.
            myProcess.WaitForExit()
            pExitCode = myProcess.ExitCode
            myProcess.Dispose()
            myProcess.Close()
            myProcess = Nothing

        Catch ex As Exception
            ' error
            pExitCode = -1
            ' If the program did start, for example when setting the priority failed, this wait
            ' replaces the -1 with its real exit code. If it never started, the wait throws and -1
            ' stays.
            Try
                myProcess.WaitForExit()
                pExitCode = myProcess.ExitCode
            Catch
            End Try
            myProcess.Dispose()
        End Try

    End Sub

    'Main FAST Process
    Private Sub fastProcess(ByVal proc As rsProc)
        ' Same flow as startProcess, sharing myProcess and pExitCode, but the priority comes from
        ' principal3 and there is no optional argument.
        myProcess = New Process

        Try
            myProcess.StartInfo.FileName = proc.programa
            myProcess.StartInfo.Arguments = proc.args
            comandoWindows(myProcess.StartInfo)

            Dim hide As Boolean = proc.hide
            If hide Then
                myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            Else
                myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
            End If

            myProcess.Start()
            If Not myProcess.HasExited Then

                ' principal3 uses the same index-to-priority mapping as principal1 and applies
                ' only when dualcore is checked and enabled.
                If Me.dualcore.Checked = True And Me.dualcore.Enabled = True Then
                    Select Case Me.principal3.SelectedIndex
                        Case 0
                            myProcess.PriorityClass = ProcessPriorityClass.AboveNormal
                        Case 1
                            myProcess.PriorityClass = ProcessPriorityClass.BelowNormal
                        Case 2
                            myProcess.PriorityClass = ProcessPriorityClass.High
                        Case 3
                            myProcess.PriorityClass = ProcessPriorityClass.Normal
                        Case 4
                            myProcess.PriorityClass = ProcessPriorityClass.RealTime
                    End Select
                Else
                    myProcess.PriorityClass = ProcessPriorityClass.Normal
                End If
            End If
            myProcess.WaitForExit()
            pExitCode = myProcess.ExitCode
            myProcess.Dispose()
            myProcess.Close()
            myProcess = Nothing

        Catch ex As Exception
            ' error
            pExitCode = -1
            Try
                myProcess.WaitForExit()
                pExitCode = myProcess.ExitCode
            Catch
            End Try
            myProcess.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Runs proc's program in myProcess at Normal priority and waits for it. For tipoUser other
    ''' than 2 the window is forced hidden.
    ''' </summary>
    Private Sub startSimula(ByVal proc As rsProc)
        If (tipoUser) <> 2 Then proc.hide = True

        myProcess = New Process
        Try
            myProcess.StartInfo.FileName = proc.programa
            myProcess.StartInfo.Arguments = proc.args
            comandoWindows(myProcess.StartInfo)
            Dim hide As Boolean = proc.hide
            If hide Then
                myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            Else
                myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
            End If
            myProcess.Start()
            If Not myProcess.HasExited Then myProcess.PriorityClass = ProcessPriorityClass.Normal

            ' Exceptions are discarded without touching pExitCode, so after a failure it keeps the
            ' value from an earlier run.
            myProcess.WaitForExit()
            pExitCode = myProcess.ExitCode
            myProcess.Dispose()
            myProcess.Close()
            myProcess = Nothing

        Catch ex As Exception
            ' error
        End Try
    End Sub

    ''' <summary>
    ''' Like startSimula, the window is forced hidden for tipoUser other than 2, and the program
    ''' shares myProcess.
    ''' </summary>
    Private Sub startProcessMux(ByVal proc As rsProc)
        If (tipoUser) <> 2 Then proc.hide = True
        myProcess = New Process
        Try
            myProcess.StartInfo.FileName = proc.programa
            myProcess.StartInfo.Arguments = proc.args
            comandoWindows(myProcess.StartInfo)
            Dim hide As Boolean = proc.hide
            If hide Then
                myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            Else
                myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
            End If
            myProcess.Start()
            ' The program gets at most one second and is then killed if still running. No exit code is recorded.
            If Not myProcess.WaitForExit(1000) Then myProcess.Kill()
            myProcess.Dispose()
            myProcess.Close()
        Catch ex As Win32Exception
            ' Only Win32Exception is caught and shown. Any other exception goes back to the
            ' caller.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts or stops Timer1. On stop, status panel 0 shows the current time and panel 1 shows
    ''' fixed text in the chosen language.
    ''' </summary>
    Private Sub TimerControler(ByVal activar As Boolean)
        Timer1.Enabled = activar
        If (activar) Then
            Timer1.Start()
        Else
            Timer1.Stop()
            Me.StatusBar1.Panels(0).Text = System.DateTime.Now.ToLongTimeString
            If language = "english" Then
                Me.StatusBar1.Panels(1).Text = "(Lisbon - 2006) Jordan Avery"
            Else
                Me.StatusBar1.Panels(1).Text = "(Lisboa - 2006) Jordan Avery"
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs TimerControler on the form's thread through Invoke, so code on another thread can
    ''' switch Timer1. Invoke waits until the call is done.
    ''' </summary>
    Public Sub EnableTimer(ByVal activar As Boolean)
        Dim delegeState As New Contador(AddressOf TimerControler)
        Me.Invoke(delegeState, New Object() {activar})
    End Sub

    ''' <summary>
    ''' Passes status and novoitem to StatusRelatorio on statusLista's thread and waits for it to
    ''' finish.
    ''' </summary>
    Public Sub DelegateRelatorio(ByVal status As String, ByVal novoitem As Boolean)
        Dim relatorioDelegate As Relatorio_delegate
        Try
            relatorioDelegate = New Relatorio_delegate(AddressOf StatusRelatorio)
            ' Any exception from the Invoke, for example when the list is gone, is discarded, so
            ' the report line is simply skipped.
            Me.statusLista.Invoke(relatorioDelegate, New Object() {status, novoitem})
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Calls protegerEncoder on the form's thread with a single new Object as its argument, and
    ''' discards any exception.
    ''' </summary>
    Public Sub DelegateProtegerEncoder()
        Dim delegeProtegerEncoder As delegate_protegerEncoder
        Try
            delegeProtegerEncoder = New delegate_protegerEncoder(AddressOf protegerEncoder)
            Me.Invoke(delegeProtegerEncoder, New Object() {New Object})
        Catch ex As Exception
            'error
        End Try
    End Sub

End Class
