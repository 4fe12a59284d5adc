' Prepares the main window at start-up and supplies helpers for registering filters, installing
' .inf files and finding subtitles. Form1_Load first registers the FLV and Matroska splitter
' filters through regsvr32, each only once, because a .stat marker file skips later runs. It then
' clears the encoder paths, fills and preselects the combo boxes and reads saved settings. Next it
' shapes the tabs and picks a default encoder according to tipoUser. Finally it either shows a
' version popup or adds the film named by the first command-line argument. InstallInfFile reads
' the registered Install command for .inf files and runs it through esperarComando, which waits
' for the process and returns its exit code.
Imports Microsoft.Win32
Imports System.Drawing.Color
Imports System.Threading
Imports System.IO
Imports System.Text
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any failing statement is skipped and loading continues with the next one, so a missing
        ' file or an out-of-range index leaves that control at whatever state it had.
        On Error Resume Next

        ' Every path below is built by plain concatenation with startupfolder, so it must end in a
        ' backslash; "C:\App" becomes "C:\App\" before "bins\menu_main.mpg" is appended.
        If Strings.Right(startupfolder, 1) <> "\" Then startupfolder = startupfolder & "\"

        ' Both registrations run first, and each exits at once when its marker file already
        ' exists, so regsvr32 is invoked only while the marker is absent.
        regFlashVideo()
        regMatroskaVideo()

        ' These are cleared before the calls below; if nothing refills them, File.Exists returns
        ' False for the empty strings and every interface mode falls back to Encoder index 2.
        pathDefs.CCE1_exec = ""
        pathDefs.CCE2_exec = ""
        pathDefs.VSO_exec = ""
        pathDefs.headerCCE1 = ""
        pathDefs.headerCCE2 = ""

        showScript.Checked = False
        keepMatroska.Enabled = False

        testarNumeros()


        vdubConfig()
        copiarAvimux()
        ' opcoesDVD must exist before the With block and the later assignments write its defaults.
        opcoesDVD = New opDVD
        VideoGen = New VideoGenerico
        Timer1.Stop()
        DVD5.SelectedIndex = 0
        jobsMenu.Enabled = False
        menuDefs.Enabled = False
        JuntarJobs.Enabled = False
        Button12.Enabled = False
        delJob.Enabled = False
        remItalics.Checked = True
        UserBox.Visible = False
        srtCharset.SelectedIndex = 35
        Label33.Enabled = False
        HCQuant.Enabled = False

        StatusBar1.Panels(0).Text = Date.Now.ToLongTimeString

        If language = "english" Then
            StatusBar1.Panels(1).Text = "(Portugal - Lisbon - Project 2006) Pedro Exemplo"
        Else
            StatusBar1.Panels(1).Text = "(Portugal - Lisboa - Projecto 2006) - Pedro Exemplo"
        End If

        TabCodificacao1.Enabled = False

        TabLog.Enabled = False
        TabLegendas.Enabled = False
        TabAuthoring.Enabled = False
        TabMenus.Enabled = False
        TabCodificacao2.Enabled = False



        ' The same five names go into principal1, principal2 and principal3 in the same order, so
        ' an index found in one list points at the same name in the others.
        principal1.Items.Add("AboveNormal")
        principal1.Items.Add("BelowNormal")
        principal1.Items.Add("High")
        principal1.Items.Add("Normal")
        principal1.Items.Add("RealTime")

        principal2.Items.Add("AboveNormal")
        principal2.Items.Add("BelowNormal")
        principal2.Items.Add("High")
        principal2.Items.Add("Normal")
        principal2.Items.Add("RealTime")

        principal3.Items.Add("AboveNormal")
        principal3.Items.Add("BelowNormal")
        principal3.Items.Add("High")
        principal3.Items.Add("Normal")
        principal3.Items.Add("RealTime")

        With opcoesDVD
            .i_hue = "0"
            .i_sat = "1.1"
            .i_brilho = "0"
            .i_cont = "0.9"
            .opcao = 0
        End With

        pathMenuCaps = startupfolder & "bins\menu_caps.mpg"
        pathMenuMain = startupfolder & "bins\menu_main.mpg"

        jobsMenuDefs.mainMenu = startupfolder & "bins\menu_main.mpg"
        jobsMenuDefs.pathImagem = startupfolder & "bins\menu.jpg"
        jobsMenuDefs.erro = False

        TextBox4.Text = pathMenuMain
        TextBox2.Text = pathMenuCaps

        Encoder.Items.Add("CCE SP1")
        Encoder.Items.Add("CCE SP2")
        Encoder.Items.Add("QuEnc")
        Encoder.Items.Add("FreeEnc")
        Encoder.Items.Add("HCenc")
        Encoder.Items.Add("ConvertXtoDVD")
        Encoder.Items.Add("FFMPEG")

        dropHCTemplate.SelectedIndex = 2
        vsoQuality.SelectedIndex = 0

        ' cnt fills tamanhoCaixa with 2 to 15 (14 items, so index 0 is 2) and then, reset to 0,
        ' fills overscan with 0 to 15 (16 items).
        Dim cnt As Integer
        cnt = 2

        Do While cnt <= 15
            tamanhoCaixa.Items.Add(cnt)
            cnt = cnt + 1
        Loop

        cnt = 0

        Do While cnt <= 15
            overscan.Items.Add(cnt)
            cnt = cnt + 1
        Loop

        overscan.SelectedIndex = 0

        regiaoOutput.Items.Add("PAL")
        regiaoOutput.Items.Add("PAL-M/NTSC")
        velocidade.Items.Add("2x")
        velocidade.Items.Add("4x")
        velocidade.Items.Add("8x")
        velocidade.Items.Add("16x")

        ' For a drive such as "C:\", Strings.Left drops the last character to give "C:", which
        ' diskInfo describes; the empty first entry is the one that DVDRW.SelectedIndex = 0
        ' selects later.
        Dim aDrives() As String = System.IO.Directory.GetLogicalDrives()
        Dim strV As String
        Dim strO As String
        Dim ipMyDrive() As String = aDrives

        Dim driveString As String

        DVDRW.Items.Add("")
        For Each strV In ipMyDrive
            strO = Strings.Left(strV, Len(strV) - 1)

            driveString = diskInfo(strO)


            DVDRW.Items.Add(strO & "  " & driveString)
        Next

        metodoEncoding.Items.Add("AVISource")
        metodoEncoding.Items.Add("DirectShowSource")

        alinhamentoHorizontal.Items.Add("right")
        alinhamentoHorizontal.Items.Add("left")
        alinhamentoHorizontal.Items.Add("center")

        alinhamentoVertical.Items.Add("top")
        alinhamentoVertical.Items.Add("center")
        alinhamentoVertical.Items.Add("bottom")

        loadDrives()
        loadFonts()
        lerDefs()
        dualcore.Checked = False
        HCQuant.SelectedIndex = HCQuant.FindStringExact("4")


        ' The indices for principal2 and principal3 are looked up in principal1, which works
        ' because the three lists were filled identically; "Normal" is index 3 in each.
        principal1.SelectedIndex = principal1.FindStringExact("RealTime")
        principal2.SelectedIndex = principal1.FindStringExact("Normal")
        principal3.SelectedIndex = principal1.FindStringExact("Normal")

        opcoesDVD.cores = False

        opcoesDVD.denoiser = False
        opcoesDVD.TemplateDenoiser = 0
        bestQuality.Checked = True
        regiaoOutput.SelectedIndex = 0
        DVDRW.SelectedIndex = 0
        velocidade.SelectedIndex = 0
        legendasColadas.Checked = True

        alinhamentoHorizontal.SelectedIndex = 2
        alinhamentoVertical.SelectedIndex = 2

        userTempo.SelectedIndex = 2
        incluirUserCaps.Checked = True
        JuntarJobs.Checked = False
        tamanhoCaixa.SelectedIndex = 0

        Mkc_ColorCombobox1.SelectedColor = White
        Mkc_ColorCombobox2.SelectedColor = Black

        ' The loop covers 0 to 1000 inclusive, which is 1001 slots, so delaysAC3, framesOthers and
        ' JobsMPG need an upper bound of at least 1000. An index past the bound raises an error
        ' that On Error Resume Next skips.
        cnt = 0

        Do While cnt <= 1000
            delaysAC3(cnt) = "0"
            framesOthers(cnt) = "0"
            JobsMPG(cnt) = ""
            cnt = cnt + 1
        Loop

        protegerEncoder()
        EclCCE.Checked = False




        ajustarMatriz.Checked = False


        QuantCHAR.SelectedIndex = QuantCHAR.FindStringExact("27")
        subsize.SelectedIndex = subsize.FindStringExact("47")
        margem.SelectedIndex = margem.FindStringExact("48")
        matrix.SelectedIndex = matrix.FindStringExact("STANDARD")
        dropBitrate.SelectedIndex = dropBitrate.FindStringExact("8000")
        fonteLegendas.SelectedIndex = fonteLegendas.FindStringExact("Microsoft Sans Serif")
        metodoUpmix.SelectedIndex = metodoUpmix.FindStringExact("UpMixFarina")
        metodoEncoding.SelectedIndex = 0

        Dim lingua As Boolean = False
        pass2.Checked = True

        ' The index comes from matrix's list, not matrixHCEnc's, so it selects STANDARD only while
        ' both lists hold the same items in the same order.
        matrixHCEnc.SelectedIndex = matrix.FindStringExact("STANDARD")

        ' tipoUser selects the interface level. Modes 0 and any unlisted value remove the two
        ' encoding tabs, the authoring tab and the menus tab. Mode 1 keeps the menus tab. Mode 2
        ' keeps every tab and reads its working path through getWorkingPath instead of using the
        ' desktop output folder.
        Select Case tipoUser

            Case 0 'Interface Simples

                TabProgramMain.TabPages.Remove(TabCodificacao1)
                TabProgramMain.TabPages.Remove(TabCodificacao2)
                TabProgramMain.TabPages.Remove(TabAuthoring)
                TabProgramMain.TabPages.Remove(TabMenus)

                lingua = loadPreferencias()
                setAppLanguage()
                jobsPanel.Enabled = False

                metodoEncoding.SelectedIndex = 1
                ToolStripButton1.Enabled = False

                ' In the simpler modes CCE SP2 (index 1) wins over CCE SP1 (index 0), and QuEnc
                ' (index 2) is chosen when neither executable path exists.
                If File.Exists(pathDefs.CCE2_exec) Or File.Exists(pathDefs.CCE1_exec) Then
                    If File.Exists(pathDefs.CCE2_exec) Then
                        Encoder.SelectedIndex = 1
                    Else
                        Encoder.SelectedIndex = 0
                    End If

                    fastEncode.Visible = True

                Else
                    Encoder.SelectedIndex = 2
                    fastEncode.Visible = True
                End If


                ' The working path is DesktopFolder() plus "output\", and WorkingPath copies it so
                ' later file names can be appended directly.
                TextBox1.Text = DesktopFolder() + "output\"
                WorkingPath = TextBox1.Text

                basicPAL.Visible = True
                basicNTSC.Visible = True

                vcdQual.Visible = False
                youtube.Visible = False

                legendasColadas.Checked = True


                fazerISO.Checked = True

                If language = "english" Then
                    Me.Text = "AVI2ISO Version 2.09.00 - RC1 - Basic Interface Mode"
                Else
                    Me.Text = "AVI2ISO Versão 2.09.00 - RC1 - Modo de Interface Básico"
                End If

            Case 1 'Interface Intermédio

                TabProgramMain.TabPages.Remove(TabCodificacao1)
                TabProgramMain.TabPages.Remove(TabCodificacao2)
                TabProgramMain.TabPages.Remove(TabAuthoring)

                lingua = loadPreferencias()
                setAppLanguage()

                jobsPanel.Enabled = True

                metodoEncoding.SelectedIndex = 1
                ToolStripButton1.Enabled = True

                If File.Exists(pathDefs.CCE2_exec) Or File.Exists(pathDefs.CCE1_exec) Then
                    If File.Exists(pathDefs.CCE2_exec) Then
                        Encoder.SelectedIndex = 1
                    Else
                        Encoder.SelectedIndex = 0
                    End If

                    fastEncode.Visible = True
                Else
                    Encoder.SelectedIndex = 2
                    fastEncode.Visible = True

                End If


                TextBox1.Text = DesktopFolder() + "output\"
                WorkingPath = TextBox1.Text

                basicPAL.Visible = True
                basicNTSC.Visible = True

                fazerISO.Checked = True

                vcdQual.Visible = False
                youtube.Visible = False

                legendasColadas.Checked = True

                If language = "english" Then
                    Me.Text = "AVI2ISO Version 2.09.00 - RC1 - Medium Interface Mode"
                Else
                    Me.Text = "AVI2ISO Versão 2.09.00 - RC1 - Modo de Interface Médio"
                End If

            Case 2 'Interface Avançado

                ' This is the same encoder preference as the other modes, written as nested
                ' checks: SP2, then SP1, then QuEnc.
                If File.Exists(pathDefs.CCE2_exec) Then
                    Encoder.SelectedIndex = 1
                Else
                    If File.Exists(pathDefs.CCE1_exec) Then
                        Encoder.SelectedIndex = 0
                    Else
                        Encoder.SelectedIndex = 2
                    End If
                End If


                lingua = loadPreferencias()
                setAppLanguage()
                ' getWorkingPath fills TextBox1, which is copied into WorkingPath and then given a
                ' trailing backslash when it lacks one.
                getWorkingPath()

                WorkingPath = TextBox1.Text

                If Strings.Right(WorkingPath, 1) <> "\" Then WorkingPath = WorkingPath & "\"

                basicPAL.Visible = False
                basicNTSC.Visible = False
                fastEncode.Checked = False
                fastEncode.Visible = False
                vcdQual.Visible = True

                If language = "english" Then
                    Me.Text = "AVI2ISO Version 2.09.00 - RC1 - Advanced Interface Mode"
                Else
                    Me.Text = "AVI2ISO Versão 2.09.00 - RC1 - Modo de Interface Avançado"
                End If


            ' Unlisted tipoUser values get exactly the setup of case 0.
            Case Else 'Interface Simples

                TabProgramMain.TabPages.Remove(TabCodificacao1)
                TabProgramMain.TabPages.Remove(TabCodificacao2)
                TabProgramMain.TabPages.Remove(TabAuthoring)
                TabProgramMain.TabPages.Remove(TabMenus)

                lingua = loadPreferencias()
                setAppLanguage()
                jobsPanel.Enabled = False

                metodoEncoding.SelectedIndex = 1
                ToolStripButton1.Enabled = False

                If File.Exists(pathDefs.CCE2_exec) Or File.Exists(pathDefs.CCE1_exec) Then
                    If File.Exists(pathDefs.CCE2_exec) Then
                        Encoder.SelectedIndex = 1
                    Else
                        Encoder.SelectedIndex = 0
                    End If

                    fastEncode.Visible = True

                Else
                    Encoder.SelectedIndex = 2

                    fastEncode.Visible = True

                End If

                TextBox1.Text = DesktopFolder() & "output\"
                WorkingPath = TextBox1.Text

                basicPAL.Visible = True
                basicNTSC.Visible = True

                vcdQual.Visible = False
                youtube.Visible = False

                legendasColadas.Checked = True


                fazerISO.Checked = True

                If language = "english" Then
                    Me.Text = "AVI2ISO Version 2.09.00 - RC1 - Basic Interface Mode"
                Else
                    Me.Text = "AVI2ISO Versão 2.09.00 - RC1 - Modo de Interface Básico"
                End If

        End Select

        ' Only the first command-line argument is used. It is resolved against the current
        ' directory into a full path before AdicionarFilme receives it; without arguments, only
        ' the version popup appears.
        If My.Application.CommandLineArgs.Count = 0 Then
            If language = "english" Then

                showPopup(vbCrLf & "Version 2.09.00 - RC1" & vbCrLf & vbCrLf & "http://www.dvdtool.example", False)
            Else
                showPopup(vbCrLf & "Versão 2.09.00 - RC1" & vbCrLf & vbCrLf & "http://www.dvdtool.example", False)
            End If
        Else

            AdicionarFilme(Path.GetFullPath(My.Application.CommandLineArgs(0)))
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the file ends in ".INF" (any case), exists, has a registered Install
    ''' command ending in " %1", and that command exits with code 0. A missing registry key leaves
    ''' the command empty and the result False.
    ''' </summary>
    Public Function InstallInfFile(ByVal strFileName As String) As Boolean
        Dim strExtension As String = ""
        Dim strInstallCommand As String = ""
        Dim oReg As RegistryKey
        Dim blnOK As Boolean

        blnOK = False

        ' note: normally you'd need to probe inf files, but the user has already
        '       confirmed that it is what it says it is

        strFileName = strFileName.Trim

        ' file must end in INF and must exist
        If strFileName.Length >= 4 AndAlso strFileName.Substring(strFileName.Length - 4, 4).ToUpper = ".INF" AndAlso IO.File.Exists(strFileName) Then

            ' find the extension
            oReg = Registry.LocalMachine.OpenSubKey("Software\Classes\.inf")
            If Not IsNothing(oReg) Then
                ' The default value of Software\Classes\.inf names the file class, whose
                ' shell\Install\command key holds the command line that is read next.
                strExtension = oReg.GetValue("").Trim
                oReg.Close()

                If strExtension.Length > 0 Then
                    oReg = Registry.LocalMachine.OpenSubKey("Software\Classes\" & strExtension & "\shell\Install\command")
                    If Not IsNothing(oReg) Then
                        strInstallCommand = oReg.GetValue("").Trim
                        oReg.Close()
                    End If
                End If
            End If

            ' The command must end in " %1". For "X.exe /a %1" and "C:\d\f.inf", cutting two
            ' characters keeps "X.exe /a " with its space, and the result is "X.exe /a
            ' C:\d\f.inf".
            If strInstallCommand.Length > 3 AndAlso strInstallCommand.Substring(strInstallCommand.Length - 3, 3) = " %1" Then

                strInstallCommand = strInstallCommand.Substring(0, strInstallCommand.Length - 2) & strFileName

                ' The command runs hidden and blocks until the process ends; its exit code is
                ' then compared with 0.
                blnOK = (esperarComando(strInstallCommand) = 0)

            End If

        End If

        Return blnOK

    End Function

    ''' <summary>
    ''' Splits a command line into program and arguments. A leading double quote ends the program at
    ''' the next quote; otherwise the program ends at the first space. For "\"C:\p q\r.exe\" /x",
    ''' the program is C:\p q\r.exe and the arguments are /x. Without a separator the whole line is
    ''' the program and the arguments stay empty.
    ''' </summary>
    Private Function esperarComando(ByVal linhaComando As String) As Integer
        Dim programa As String = linhaComando
        Dim argumentos As String = ""
        Dim corte As Integer

        If linhaComando.StartsWith(Chr(34)) Then
            corte = linhaComando.IndexOf(Chr(34), 1)
            If corte > 0 Then
                programa = linhaComando.Substring(1, corte - 1)
                argumentos = linhaComando.Substring(corte + 1).Trim
            End If
        Else
            corte = linhaComando.IndexOf(" "c)
            If corte > 0 Then
                programa = linhaComando.Substring(0, corte)
                argumentos = linhaComando.Substring(corte + 1).Trim
            End If
        End If

        Dim info As New System.Diagnostics.ProcessStartInfo(programa, argumentos)
        info.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden

        ' WaitForExit blocks the calling thread until the hidden process ends. Using disposes the
        ' Process object after ExitCode has been read for the return value.
        Using proc As System.Diagnostics.Process = System.Diagnostics.Process.Start(info)
            proc.WaitForExit()
            Return proc.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' regedit with /s imports ffdshow.reg without prompting. The process is not awaited, and any
    ''' failure to start it is swallowed by the empty Catch.
    ''' </summary>
    Private Sub regFFDSHOW()
        Try
            System.Diagnostics.Process.Start("regedit.exe", Chr(34) & startupfolder & "ffdshow.reg" & Chr(34) & " /s")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' MKV.stat is written as soon as startProcess returns, and its result is not checked. After
    ''' that the marker alone stops later attempts, whatever regsvr32 reported.
    ''' </summary>
    Private Sub regMatroskaVideo()

        If File.Exists(startupfolder & "MKV.stat") Then Exit Sub

        Dim ficheiro As String = ""

        ' The path to regsvr32 in the system directory is quoted in case it contains spaces, and
        ' /s suppresses its message boxes.
        ficheiro = Chr(34) & Environment.SystemDirectory.ToString & "\regsvr32.exe" & Chr(34)


        ' processo is a shared field that both registration routines overwrite (program,
        ' arguments, hidden flag) before each startProcess call, so they must not run at the same
        ' time.
        processo.programa = ficheiro
        processo.args = "/s " & Chr(34) & startupfolder & "MatroskaSplitter.ax" & Chr(34)
        processo.hide = True

        startProcess(processo, False)

        escreveStatMKV()


    End Sub

    Private Sub regFlashVideo()

        ' An error anywhere below, including from startProcess or writing the marker, jumps to fim
        ' and skips escreveStatFLV, so the registration is attempted again on the next start.
        On Error GoTo fim

        If File.Exists(startupfolder & "FLV.stat") Then Exit Sub

        Dim ficheiro As String = ""

        ficheiro = Chr(34) & Environment.SystemDirectory.ToString & "\regsvr32.exe" & Chr(34)

        processo.programa = ficheiro
        processo.args = "/s " & Chr(34) & startupfolder & "FLVSplitter.ax" & Chr(34)
        processo.hide = True

        startProcess(processo, False)

        escreveStatFLV()

fim:

    End Sub

    ''' <summary>
    ''' This creates or overwrites MKV.stat. regMatroskaVideo checks only that the file exists, so
    ''' the message text is informational, and Finally closes the writer even when Write fails.
    ''' </summary>
    Private Sub escreveStatMKV()
        Dim mensagem As String
        Dim fout As StreamWriter

        mensagem = "MatroskaSplitter registered !"

        fout = New StreamWriter(startupfolder & "MKV.stat")

        With fout
            Try
                .Write(mensagem)

            Finally
                .Close()
            End Try
        End With
    End Sub


    ''' <summary>
    ''' This is the FLV counterpart of escreveStatMKV; regFlashVideo tests only the existence of
    ''' FLV.stat.
    ''' </summary>
    Private Sub escreveStatFLV()
        Dim mensagem As String
        Dim fout As StreamWriter

        mensagem = "FLVSplitter registered !"

        fout = New StreamWriter(startupfolder & "FLV.stat")

        With fout
            Try
                .Write(mensagem)

            Finally
                .Close()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Returns the full path of the first .SRT entry that GetFiles yields, whose order is not
    ''' guaranteed, or "" when none matches. A missing or unreadable folder jumps to fim and also
    ''' yields "".
    ''' </summary>
    Private Function getLegenda(ByVal path As String) As String

        On Error GoTo fim

        Dim di As DirectoryInfo = New DirectoryInfo(path)

        Dim files() As FileInfo

        files = di.GetFiles("*.SRT")


        For Each fileToCopy As FileInfo In files
            Return fileToCopy.FullName

        Next

fim:

        Return ""

    End Function

End Class
