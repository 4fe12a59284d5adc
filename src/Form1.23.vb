#Region "Imports"

Imports System.Runtime.InteropServices
Imports System.IO
Imports System
Imports System.Threading
Imports System.Text
Imports System.Windows.Forms
Imports System.Management
Imports System.Drawing
Imports DexterLib
Imports QuartzTypeLib
Imports Microsoft.Win32
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading.Thread
Imports System.Globalization.CultureInfo


#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Private Function FileSize(ByVal f As String) As Long
        On Error GoTo errorHandler

        Dim f_Info As New System.IO.FileInfo(f)

        Return f_Info.Length

errorHandler:
        Return 0

    End Function

    Private Sub audio2AC3()

        Dim oWrite As StreamWriter

        Dim params As String = ""
        Dim linha As String = ""

        Dim path As String = GetDosPath(WorkingPath)
        If path = "" Then
            path = ChrW(34) & WorkingPath & "audio_menu.ac3" & ChrW(34) & ""
        Else
            path = path & "audio_menu.ac3"
        End If

        params = " -core( -input " & ChrW(34) & GetDosPath(jobsMenuDefs.pathAudio) & ChrW(34) & " -output " & ChrW(34) & path & ChrW(34) & _
                 " ) -ssrc( --rate 48000 ) -ac3enc( -b 256 ) "


        linha = ChrW(34) & startupfolder & "Besweet\besweet.exe" & ChrW(34) & params

        oWrite = New StreamWriter("C:\BESA.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            oWrite.Write(linha)
        Finally
            oWrite.Close()
        End Try


        processo.programa = "C:\BESA.BAT"
        processo.args = ""
        processo.hide = True

        Call startProcess(processo, False)

        jobsMenuDefs.workAudio = GetDosPath(WorkingPath & "audio_menu.ac3")

    End Sub

    Private Sub apagarFicheiro(ByVal f As String)

        On Error Resume Next

        Kill(f)

    End Sub

    Private Sub gerarJobsMenu()

        Dim oWrite As StreamWriter

        Dim params As String = ""
        Dim linha As String = ""
        Dim mainMenu As String = ""
        Dim tituloImagem As String = ""
        Dim imagemMenu As String = ""

        If language = "english" Then
            Call DelegateRelatorio("Starting Jobs Menu, wait...", True)
        Else
            Call DelegateRelatorio("A iniciar o Jobs Menu, aguarde...", True)
        End If

        If IsNothing(jobsMenuDefs.mainMenu) Then jobsMenuDefs.mainMenu = startupfolder & "bins\menu_main.mpg"
        If IsNothing(jobsMenuDefs.pathImagem) Then jobsMenuDefs.pathImagem = startupfolder & "bins\menu.jpg"

        jobsMenuDefs.erro = False

        params = ChrW(34) & startupfolder & "dvdauthor\jpeg2yuv" & ChrW(34) & " -n 50 -I p -f 25 -j #IMAGEM# | " & ChrW(34) & startupfolder & "dvdauthor\mpeg2enc" & ChrW(34) & " -n p -f 8 -o #IMAGEMVIDEO#"
        tituloImagem = ""
        tituloImagem = ChrW(34) & WorkingPath & "menu_background.m2v" & ChrW(34)
        params = Replace(params, "#IMAGEM#", ChrW(34) & jobsMenuDefs.pathImagem & ChrW(34))
        params = Replace(params, "#IMAGEMVIDEO#", tituloImagem)

        oWrite = New StreamWriter("C:\IMGBAT.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            oWrite.Write(params)
        Finally
            oWrite.Close()
        End Try

        processo.programa = "C:\IMGBAT.BAT"
        processo.args = ""
        processo.hide = True

        Call startProcess(processo, False)

        If pExitCode <> 0 Then GoTo errorHandler
        If FileSize(WorkingPath & "menu_background.m2v") <= 0 Then GoTo errorHandler

        If jobsMenuDefs.converterAudio Then
            Call audio2AC3()
            If FileSize(jobsMenuDefs.workAudio) <= 0 Then GoTo errorHandler
        End If

        linha = ChrW(34) & startupfolder & "dvdauthor\mplex" & ChrW(34) & " -f 8 -o #MUXED_MENU# #MENU_BACKGROUND# #AUDIO#"
        mainMenu = WorkingPath & "muxed_menu.mpg"
        imagemMenu = WorkingPath & "menu_background.m2v"

        linha = Replace(linha, "#MUXED_MENU#", mainMenu)
        linha = Replace(linha, "#MENU_BACKGROUND#", imagemMenu)
        linha = Replace(linha, "#AUDIO#", jobsMenuDefs.workAudio)

        oWrite = New StreamWriter("C:\AUDIO.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            oWrite.Write(linha)
        Finally
            oWrite.Close()
        End Try

        processo.programa = "C:\AUDIO.BAT"
        processo.args = ""
        processo.hide = True

        Call startProcess(processo, False)

        If pExitCode <> 0 Then GoTo errorHandler

        If FileSize(WorkingPath & "muxed_menu.mpg") <= 0 Then GoTo errorHandler

        Dim menuXML As String = ""
        Dim spmLinha As String = ""
        Dim mascara As String = ""

        menuXML = SubsXML.Text

        Select Case jobsList.Items.Count - 2
            Case 0
                menuXML = Replace(menuXML, "#menu1#", GetDosPath(startupfolder & "bins\titles2.png"))
                menuXML = Replace(menuXML, "#menu2#", GetDosPath(startupfolder & "bins\titles2_sel.png"))
            Case 1
                menuXML = Replace(menuXML, "#menu1#", GetDosPath(startupfolder & "bins\titles3.png"))
                menuXML = Replace(menuXML, "#menu2#", GetDosPath(startupfolder & "bins\titles3_sel.png"))
            Case 2
                menuXML = Replace(menuXML, "#menu1#", GetDosPath(startupfolder & "bins\titles4.png"))
                menuXML = Replace(menuXML, "#menu2#", GetDosPath(startupfolder & "bins\titles4_sel.png"))
            Case 3
                menuXML = Replace(menuXML, "#menu1#", GetDosPath(startupfolder & "bins\titles5.png"))
                menuXML = Replace(menuXML, "#menu2#", GetDosPath(startupfolder & "bins\titles5_sel.png"))
        End Select

        oWrite = New StreamWriter("c:\spm.xml")
        Try
            oWrite.Write(menuXML)
        Finally
            oWrite.Close()
        End Try


        spmLinha = ChrW(34) & startupfolder & "dvdauthor\spumux" & ChrW(34) & " C:\SPM.XML < #MUXED_MENU# > #MENU_FINAL#"
        jobsMenuDefs.titlesMenu = WorkingPath & "caps_menu.mpg"

        spmLinha = Replace(spmLinha, "#MUXED_MENU#", mainMenu)
        spmLinha = Replace(spmLinha, "#MENU_FINAL#", jobsMenuDefs.titlesMenu)

        oWrite = New StreamWriter("C:\spm.bat", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            oWrite.Write(spmLinha)
        Finally
            oWrite.Close()
        End Try

        processo.programa = "C:\SPM.BAT"
        processo.args = ""
        processo.hide = True

        Call startProcess(processo, False)

        If pExitCode <> 0 Then GoTo errorHandler

        If FileSize(jobsMenuDefs.titlesMenu) <= 0 Then GoTo errorHandler

        apagarFicheiro("C:\IMGBAT.BAT")
        apagarFicheiro("C:\AUDIO.BAT")
        apagarFicheiro("C:\SPM.BAT")
        apagarFicheiro("C:\SPM.XML")
        apagarFicheiro("C:\BESA.BAT")
        apagarFicheiro(WorkingPath & "*.jpg")
        apagarFicheiro(WorkingPath & jobsMenuDefs.workAudio)
        apagarFicheiro(WorkingPath & "muxed_menu.mpg")
        apagarFicheiro(WorkingPath & "menu_background.m2v")

        jobsMenuDefs.erro = False

        If language = "english" Then
            Call DelegateRelatorio("(OK) Jobs Menu succeeded", False)
        Else
            Call DelegateRelatorio("(OK) Jobs Menu feito com sucesso", False)
        End If

        Exit Sub

errorHandler:
        jobsMenuDefs.erro = True
        apagarFicheiro("C:\IMGBAT.BAT")
        apagarFicheiro("C:\AUDIO.BAT")
        apagarFicheiro("C:\SPM.BAT")
        apagarFicheiro("C:\SPM.XML")
        apagarFicheiro("C:\BESA.BAT")
        apagarFicheiro("c:\imagem.jpg")
        apagarFicheiro(WorkingPath & "*.jpg")
        apagarFicheiro(WorkingPath & jobsMenuDefs.workAudio)
        apagarFicheiro(WorkingPath & "muxed_menu.mpg")
        apagarFicheiro(WorkingPath & "menu_background.m2v")
        If language = "english" Then
            Call DelegateRelatorio("(ERROR) Jobs Menu failure", False)
        Else
            Call DelegateRelatorio("(ERRO) Erro na compilação do Jobs Menu", False)
        End If

    End Sub

    Private Sub limparMemoriaFinal()

        Try
            If Not IsNothing(Thread1) Then

                If Thread1.IsAlive Then
                    Thread1.Abort()
                End If
            End If

            If Not IsNothing(Thread2) Then
                If Thread2.IsAlive Then
                    Thread2.Abort()
                End If
            End If

            If Not IsNothing(Thread3) Then
                If Thread3.IsAlive Then
                    Thread3.Abort()
                End If
            End If

            If Not IsNothing(myProcess) Then
                If Not myProcess.HasExited Then
                    myProcess.Kill()
                End If
                If Not myProcess.HasExited Then
                    myProcess.Dispose()
                End If
                If Not myProcess.HasExited Then
                    myProcess.Close()
                End If
            End If

            If Not IsNothing(myProcess2) Then
                If Not myProcess2.HasExited Then
                    myProcess2.Kill()
                End If
                If Not myProcess2.HasExited Then
                    myProcess2.Dispose()
                End If
                If Not myProcess2.HasExited Then
                    myProcess2.Close()
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub limparMemoriaJobs()

        Try
            If Not IsNothing(Thread2) Then
                If Thread2.IsAlive Then
                    Thread2.Abort()
                End If
            End If

            If Not IsNothing(Thread3) Then
                If Thread3.IsAlive Then
                    Thread3.Abort()
                End If
            End If

            If Not IsNothing(myProcess) Then
                If Not myProcess.HasExited Then
                    myProcess.Kill()
                End If
                If Not myProcess.HasExited Then
                    myProcess.Dispose()
                End If
                If Not myProcess.HasExited Then
                    myProcess.Close()
                End If
            End If

            If Not IsNothing(myProcess2) Then
                If Not myProcess2.HasExited Then
                    myProcess2.Kill()
                End If
                If Not myProcess2.HasExited Then
                    myProcess2.Dispose()
                End If
                If Not myProcess2.HasExited Then
                    myProcess2.Close()
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub threadAudio()

        ' processamento do audio
        Thread1.Priority = ThreadPriority.Lowest
        If audioExterno.Text = "" Then
            If otherThanAVI Then
                If badResolution Then
                    demuxAudio_other()
                Else
                    If VideoGen.tipo = "MKV" And keepMatroska.Checked And ListBox1.Items.Count = 1 Then
                        DemuxMatroska()
                    Else

                        If sourceAC3 Then
                            demuxAudioAC3()
                        Else
                            demuxAudio_other()
                        End If
                    End If
                End If
            ElseIf metodoEncoding.SelectedIndex = 1 Then
                demuxAudio_Direct()
            ElseIf badResolution Then
                demuxAudio_other()
            ElseIf sourceAC3 Or sourceDTS Then
                If StereoUpmix.Checked Then
                    StereoToMulti()
                Else
                    If AviInfo.frameRate > 29 And regiaoOutput.SelectedIndex = 0 Then
                        demuxAudio_Direct()
                    Else
                        demuxAudioAC3()
                    End If
                End If
            ElseIf StereoUpmix.Checked And Not mp3AudioDelayGrave Then
                StereoToMulti()
            ElseIf mp3AudioDelayGrave Then
                BadDemuxAudio()
            Else
                demuxAudio()
            End If
        Else
            trataAudioExterno(audioExterno.Text)
        End If
        audioPronto = True
        Thread1.Priority = ThreadPriority.Normal

    End Sub

    Private Function freeSpace_m2() As Long

        On Error GoTo errorHandler

        Dim diskInfo() As IO.DriveInfo = IO.DriveInfo.GetDrives()
        Dim drive As IO.DriveInfo
        ' The root of the working folder's drive: "C:\" on Windows, "/" here.
        Dim workPath As String = IO.Path.GetPathRoot(IO.Path.GetFullPath(WorkingPath))

        For Each drive In diskInfo
            If drive.Name.Equals(workPath) Then
                Return BytesToMegabytes(drive.AvailableFreeSpace)
            End If
        Next

        Return freeSpace_m2

errorHandler:
        Return freeSpace_m2

    End Function

    Private Function freeSpace_m1() As Long
        On Error GoTo errorHandler

        Dim drive As String = Strings.Left(WorkingPath, 2)
        Dim TotalNumberOfBytes As long
        Dim TotalNumberOfFreeBytes As long
        Dim lpFreeBytesAvailableToCaller As long
        Dim ret As long

        ret = GetDiskFreeSpaceEx(drive, lpFreeBytesAvailableToCaller, TotalNumberOfBytes, TotalNumberOfFreeBytes)

        If ret > 0 Then
            Return BytesToMegabytes(TotalNumberOfFreeBytes)
        Else
            Throw New Exception("Invalid or unreadable drive")
        End If

errorHandler:

    End Function

    Private Function freeSpace() As Long

        On Error GoTo errorHandler

        Dim drive As String = Strings.Left(WorkingPath, 2)
        Dim TotalNumberOfBytes As long
        Dim TotalNumberOfFreeBytes As long
        Dim lpFreeBytesAvailableToCaller As long
        Dim ret As long

        ret = GetDiskFreeSpaceEx(drive, lpFreeBytesAvailableToCaller, TotalNumberOfBytes, TotalNumberOfFreeBytes)

        If ret > 0 Then
            Return BytesToMegabytes(TotalNumberOfFreeBytes)
        Else
            Throw New Exception("Invalid or unreadable drive")
        End If

errorHandler:

    End Function

    Private Function BytesToMegabytes(ByVal Bytes As long) As long

        Dim numbers As Double = Bytes / 1024 / 1024
        Return CLng(Format(numbers, "###,###,##0.00"))

    End Function

    Private Function programasFolder() As String

        On Error Resume Next

        Dim f As String = ""

        f = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\"

        programasFolder = f

    End Function

    Private Function getDuracaoTotal() As Double
        On Error Resume Next

        Dim totalTime As Double
        Dim i As Integer
        Dim mInfo As MediaDet
        mInfo = New MediaDet
        For i = 0 To ListBox1.Items.Count - 1
            mInfo.Filename = CStr(ListBox1.Items(i))
            mInfo.CurrentStream = 0
            totalTime = totalTime + mInfo.StreamLength
        Next
        getDuracaoTotal = totalTime
        mInfo = Nothing

    End Function

    Private Function getDuracao(ByVal inx As Integer) As Double
        On Error Resume Next

        Dim mInfo As MediaDet
        mInfo = New MediaDet
        mInfo.Filename = CStr(ListBox1.Items(inx))
        mInfo.CurrentStream = 0
        getDuracao = mInfo.StreamLength
        mInfo = Nothing

    End Function

    Private Sub lerDuracao()

        On Error Resume Next

        Dim mInfo As MediaDet
        mInfo = New MediaDet
        mInfo.Filename = CStr(ListBox1.Items(0))
        mInfo.CurrentStream = 0

        duracaoFilme = CInt(Math.Round(mInfo.StreamLength, 0))

        mInfo = Nothing

    End Sub

    Private Function DuracaoSegmento(ByVal filme As String) As Double

        On Error Resume Next

        Dim vid_obj As MediaDet
        Dim tempLength As Double = 0.0
        Dim track As Integer = 0

        vid_obj = New MediaDet
        vid_obj.Filename = filme
        vid_obj.CurrentStream = track
        tempLength = vid_obj.StreamLength

        If tempLength = 0 And otherThanAVI And VideoGen.tipo = "MKV" Then
            If IsNumeric(bugPlaytime) Then
                tempLength = CDbl(bugPlaytime) / 1000
            End If
        End If

        vid_obj = Nothing

        DuracaoSegmento = tempLength

    End Function

    Private Sub proteger()

        On Error Resume Next

        If dualcore.Checked = False Then dualcore.Enabled = False
        lblOverscan.Enabled = False
        overscan.Enabled = False
        showScript.Enabled = False
        fastEncode.Enabled = False
        basicPAL.Enabled = False
        basicNTSC.Enabled = False
        RadioButton4.Enabled = False
        interlaced.Enabled = False
        series.Enabled = False
        ToolStripButton1.Enabled = False
        ToolStripButton4.Enabled = False
        ToolStripButton2.Enabled = False
        GroupBox18.Enabled = False
        grupoPassagens.Enabled = False
        Button2.Enabled = False
        legendasColadas.Enabled = False
        Button1.Enabled = False
        Button21.Enabled = False
        Button3.Enabled = False
        Button4.Enabled = False
        Button5.Enabled = False
        Button6.Enabled = True
        pass1.Enabled = False
        pass2.Enabled = False
        pass3.Enabled = False
        pass4.Enabled = False
        Label8.Enabled = False
        regiaoOutput.Enabled = False
        Label2.Enabled = False
        Encoder.Enabled = False
        Label1.Enabled = False
        TextBox1.Enabled = False
        Button8.Enabled = False
        Label5.Enabled = False
        TextBox2.Enabled = False
        Button10.Enabled = False
        metodoEncoding.Enabled = False
        Label11.Enabled = False
        fonteLegendas.Enabled = False
        Label10.Enabled = False
        GroupBox3.Enabled = False
        Label4.Enabled = False
        alinhamentoHorizontal.Enabled = False
        alinhamentoVertical.Enabled = False
        Label13.Enabled = False
        Label12.Enabled = False
        Label3.Enabled = False
        subsize.Enabled = False
        Label4.Enabled = False
        margem.Enabled = False
        Button6.Enabled = True
        boostStereo.Enabled = False
        volumeStereo.Enabled = False
        boostAC3.Enabled = False
        volumeAC3.Enabled = False
        GroupBox4.Enabled = False
        Label7.Enabled = False
        Button17.Enabled = False
        audioExterno.Enabled = False
        TabEncodersOptions.Enabled = False
        usarVDUB.Enabled = False
        Label14.Enabled = False
        Label16.Enabled = False
        Label17.Enabled = False
        tamanhoCaixa.Enabled = False
        Mkc_ColorCombobox1.Enabled = False
        Mkc_ColorCombobox2.Enabled = False
        Button19.Enabled = False
        Button20.Enabled = False
        GroupBox17.Enabled = False
        incluirUserCaps.Enabled = False
        Label19.Enabled = False
        userTempo.Enabled = False
        series.Enabled = False
        Button18.Enabled = False
        Label18.Enabled = False
        dropABit.Enabled = False
        useDic.Enabled = False
        btnDic.Enabled = False
        AviMonitor.Enabled = False
        Button2.Enabled = False
        keepMatroska.Enabled = False
        StereoUpmix.Enabled = False
        Button14.Enabled = False
        srtCharset.Enabled = False
        lblCharset.Enabled = False
        remItalics.Enabled = False

    End Sub

    Private Sub desproteger()

        On Error Resume Next

        lblOverscan.Enabled = True
        overscan.Enabled = True

        If Not InStr(AviInfo.frameRate.ToString(), "23") = 0 Or Not InStr(AviInfo.frameRate.ToString(), "25") = 0 Then
            If Not mp3AudioDelayGrave And Not sourceAC3 And Not sourceDTS And Not otherThanAVI And AudioRat = "48000" And Not monoSource Then
                StereoUpmix.Enabled = True
            Else
                If sourceAC3 And canaisAC3 = "2ch" And Not otherThanAVI And Not monoSource Then
                    StereoUpmix.Enabled = True
                Else
                    StereoUpmix.Enabled = False
                    StereoUpmix.Checked = False
                End If
            End If

        Else
            StereoUpmix.Enabled = False
            StereoUpmix.Checked = False
        End If

        showScript.Enabled = True
        remItalics.Enabled = True
        AviMonitor.Enabled = True
        dualcore.Enabled = True
        interlaced.Enabled = True
        RadioButton4.Enabled = True
        useDic.Enabled = True
        btnDic.Enabled = True
        If colarLegendas Then
            Label14.Enabled = True
            Label16.Enabled = True
            Label17.Enabled = True
            tamanhoCaixa.Enabled = True
            Mkc_ColorCombobox1.Enabled = True
            Mkc_ColorCombobox2.Enabled = True
        Else
            Label14.Enabled = False
            Label16.Enabled = False
            Label17.Enabled = False
            tamanhoCaixa.Enabled = False
            Mkc_ColorCombobox1.Enabled = False
            Mkc_ColorCombobox2.Enabled = False
        End If
        GroupBox18.Enabled = True
        grupoPassagens.Enabled = True
        series.Enabled = True
        legendasColadas.Enabled = True
        If tipoUser = 2 Then ToolStripButton1.Enabled = True Else ToolStripButton1.Enabled = False
        ToolStripButton4.Enabled = True
        ToolStripButton2.Enabled = True
        Button1.Enabled = True
        Button21.Enabled = True
        Button3.Enabled = True
        Button4.Enabled = True
        Button5.Enabled = True
        Label8.Enabled = True
        regiaoOutput.Enabled = True
        pass1.Enabled = True
        pass2.Enabled = True
        pass3.Enabled = True
        Label2.Enabled = True
        Encoder.Enabled = True
        Label1.Enabled = True
        TextBox1.Enabled = True
        Button8.Enabled = True
        Label5.Enabled = True
        TextBox2.Enabled = True
        Button10.Enabled = True
        metodoEncoding.Enabled = True
        Label11.Enabled = False
        Label7.Enabled = True
        Button17.Enabled = True
        audioExterno.Enabled = True
        fonteLegendas.Enabled = True
        Label10.Enabled = True
        GroupBox3.Enabled = True
        Label4.Enabled = True
        alinhamentoHorizontal.Enabled = True
        alinhamentoVertical.Enabled = True
        Label13.Enabled = True
        Label12.Enabled = True
        Label3.Enabled = True
        subsize.Enabled = True
        Label4.Enabled = True
        margem.Enabled = True
        Button6.Enabled = True
        Button6.Enabled = False
        ListBox1.Items.Clear()

        Dim i As Integer
        For i = 0 To UserBox.Items.Count - 1
            ListBox1.Items.Add(UserBox.Items(i))
        Next
        UserBox.Items.Clear()
        UserBox.Visible = False
        ListBox1.Visible = True
        boostStereo.Enabled = Not sourceAC3
        volumeStereo.Enabled = boostStereo.Checked
        boostAC3.Enabled = sourceAC3
        volumeAC3.Enabled = boostAC3.Checked
        TabEncodersOptions.Enabled = True
        GroupBox4.Enabled = True
        usarVDUB.Enabled = Not sourceAC3
        Button19.Enabled = True
        Button20.Enabled = True
        GroupBox17.Enabled = RadioButton4.Checked
        incluirUserCaps.Enabled = True
        Label19.Enabled = True
        userTempo.Enabled = True
        series.Enabled = True
        Button18.Enabled = True
        Label18.Enabled = True
        dropABit.Enabled = True

        If keepMatroska.Checked And VideoGen.tipo = "MKV" Then
            If NTSCsource And regiaoOutput.SelectedIndex = 0 Then regiaoOutput.SelectedIndex = 1
            If Not NTSCsource And regiaoOutput.SelectedIndex = 1 Then regiaoOutput.SelectedIndex = 0
            regiaoOutput.Enabled = False
        Else
            If Not keepMatroska.Checked And VideoGen.tipo = "MKV" Then
                regiaoOutput.Enabled = True
            End If
        End If

        fastEncode.Enabled = True
        basicPAL.Enabled = True
        basicNTSC.Enabled = True
        Button14.Enabled = True
        srtCharset.Enabled = True
        lblCharset.Enabled = True

        protegerOutros(True, True)

    End Sub

End Class
