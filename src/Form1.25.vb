' Drives the DVD-building stage of the form and keeps its progress log up to date. Worker code
' reaches the UI through the Delegate* methods, which run the real method on the control's thread
' with Invoke. StatusRelatorio either adds a line to statusLista or rewrites the last one, so a
' call with novoitem True opens a line that a later False call replaces with the result.
' recuperaAuthor, FastDVD and DVDMuxman fill text templates held in form controls with paths under
' WorkingPath and write them as ISO-8859-1 files for the authoring tools. DVDMuxman and makeVSOISO
' can then build an ISO with mkisofs and burn it with Nero or ImgBurn, with every external run set
' up through the shared processo field.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports AviFile
Imports mkaiser.Win32.ShellLink
Imports nDo.Security.Permissions

Imports System.Runtime.CompilerServices
Imports System.Management
Imports ExportBitmap.Bitmap


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs CarregarJob on the form's UI thread so a worker thread can load a job safely; jobInx is
    ''' boxed into the argument array, and any exception, including one raised inside CarregarJob,
    ''' is silently dropped.
    ''' </summary>
    Public Sub DelegateCarregarJob(ByVal jobInx As Integer)

        Try
            Dim d As New delegate_CarregarJob(AddressOf CarregarJob)
            Me.Invoke(d, New Object() {jobInx})
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs construirArvore on TreeView1's thread with the film name and index (inx defaults to 0);
    ''' exceptions are swallowed, so a failed tree build leaves the tree unchanged with no report.
    ''' </summary>
    Public Sub DelegateArvore(ByVal filme As String, Optional ByVal inx As Integer = 0)

        ' NEsta funcao a lista padrao e transformada em arvore
        Try
            Dim d As New arvore_delegate(AddressOf construirArvore)
            Me.TreeView1.Invoke(d, New Object() {filme, inx})
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same marshalling as DelegateArvore, but for the subtitle tree in TreeView2 through
    ''' construirArvoreSubs.
    ''' </summary>
    Public Sub DelegateArvoreSubs(ByVal legenda As String)
        Try
            Dim d As New subs_arvore_delegate(AddressOf construirArvoreSubs)
            Me.TreeView2.Invoke(d, New Object() {legenda})
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes to the status log in two modes: novoitem True appends a new line, while novoitem
    ''' False rewrites the last line with its final text and an icon (image 0 plain, 1 error or
    ''' warning, 2 success).
    ''' </summary>
    Private Sub StatusRelatorio(ByVal status As String, ByVal novoitem As Boolean)
        Dim inxitem As Integer
        ' Escrever no log de status enviado pelo processo selecionado
        Try
            ' Count taken before any Add, so in rewrite mode inxitem - 1 is the last line; with an
            ' empty list that index is -1, and the exception is caught and the call does nothing.
            inxitem = statusLista.Items.Count
            If novoitem = True Then
                ' InStr returns the 1-based position or 0, and a nonzero result counts as True;
                ' any status containing "LINE" becomes a blank spacer line instead of its text.
                If InStr(1, status, "LINE") Then
                    statusLista.Items.Add(" ")
                Else
                    statusLista.Items.Add(status, 0)

                End If
            Else
                ' The positions are combined with Or, which is nonzero when any keyword is found;
                ' errors are tested before "OK", so a message holding both is counted in errosJOBS
                ' as an error.
                If (InStr(1, status, "ERRO")) Or (InStr(1, status, "AVISO")) Or (InStr(1, status, "ERROR")) Or (InStr(1, status, "WARNING")) Then
                    statusLista.Items.Item(inxitem - 1).Text = "[ " & Date.Now.ToShortTimeString & " ]  " & status
                    statusLista.Items.Item(inxitem - 1).ImageIndex = 1
                    errosJOBS = errosJOBS + 1
                Else
                    ' For example "(OK) DVD ready" becomes "[ hh:mm ]   DVD ready" with the
                    ' success icon, since only the "(OK)" marker is removed and its following
                    ' space is kept.
                    If InStr(status, "OK") Then
                        statusLista.Items.Item(inxitem - 1).Text = "[ " & Date.Now.ToShortTimeString & " ]  " & Replace(status, "(OK)", "")
                        statusLista.Items.Item(inxitem - 1).ImageIndex = 2
                    Else
                        statusLista.Items.Item(inxitem - 1).Text = status
                        statusLista.Items.Item(inxitem - 1).ImageIndex = 0
                    End If
                End If

            End If
            ' Repainting the tabs and pumping messages lets the new line show while long work is
            ' still running on the calling thread.
            Me.Refresh()
            TabLog.Refresh()
            TabProgramMain.Refresh()
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills the DVDAuthorXML template and writes it to DVDAuthor.xml under WorkingPath,
    ''' overwriting any earlier copy; output goes to the author2 folder with no chapter offsets.
    ''' </summary>
    Private Sub recuperaAuthor()
        Dim objSW As StreamWriter
        Dim mystring As String
        mystring = DVDAuthorXML.Text
        mystring = Replace(mystring, "#CAPS#", "00:00:00")
        mystring = Replace(mystring, "#DESTINO#", WorkingPath & "author2")
        ' Index 0 of regiaoOutput selects PAL and any other index selects NTSC; the same rule is
        ' used in FastDVD and DVDMuxman.
        If regiaoOutput.SelectedIndex = 0 Then
            mystring = Replace(mystring, "#REGIAO#", "pal")
        Else
            mystring = Replace(mystring, "#REGIAO#", "ntsc")
        End If
        ' The subtitled mux is used only when it exists and subsFileSize() reports more than 10;
        ' And does not short-circuit, so subsFileSize() runs even when the file is missing.
        If System.IO.File.Exists(WorkingPath & "Muxed_File_subbed.mpg") And subsFileSize() > 10 Then
            mystring = Replace(mystring, "#MPEG#", WorkingPath & "Muxed_File_subbed.mpg")
        Else
            mystring = Replace(mystring, "#MPEG#", WorkingPath & "multiplex.mpg")
        End If


        ' Append is False, so each run replaces the file; ISO-8859-1 keeps accented characters in
        ' paths as single bytes.
        objSW = New StreamWriter(WorkingPath & "DVDAuthor.xml", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            ' Write a line of text to the file
            objSW.Write(mystring)
        Finally
            ' Close the file, so it can be manipulated by other &  also frees up memory
            objSW.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Builds a muxman project for the given video and audio streams with output in the author
    ''' folder, runs muxman on it, then posts the finished line whatever the tool's exit code.
    ''' </summary>
    Private Sub FastDVD(ByVal streamVideo As String, ByVal streamAudio As String)
        Dim myString As String
        Dim objSW As StreamWriter
        Dim parametros As String

        If language = "english" Then
            DelegateRelatorio("Starting DVD authoring, wait...", True)
        Else
            DelegateRelatorio("A construir o DVD, aguarde...", True)
        End If

        ' Clears leftover .vaf files in the temp area before muxman runs.
        deleteTmp("*.vaf")
        myString = muxman.Text
        myString = Replace(myString, "#DESTINO#", WorkingPath & "author")


        myString = Replace(myString, "#AUDIO#", streamAudio)
        myString = Replace(myString, "#VIDEO#", streamVideo)
        ' Sizes are looked up per stream and written as plain numbers into the project text.
        myString = Replace(myString, "#VIDEO_SIZE#", streamSize(streamVideo).ToString())
        myString = Replace(myString, "#AUDIO_SIZE#", streamSize(streamAudio).ToString())


        If regiaoOutput.SelectedIndex = 0 Then
            myString = Replace(myString, "#REGIAO#", "PAL")
        Else
            myString = Replace(myString, "#REGIAO#", "NTSC")
        End If

        objSW = New StreamWriter(WorkingPath & "DVDAuthor.mxp", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            ' Write a line of text to the file
            objSW.Write(myString)
        Finally
            ' Close the file, so it can be manipulated by other &  also frees up memory
            objSW.Close()

        End Try

        ' The path is quoted so a WorkingPath with spaces stays one argument; -run is passed after
        ' the project file.
        parametros = """" & WorkingPath & "dvdauthor.mxp" & """"
        processo.programa = """" & startupfolder & "DVDAuthor\muxman.exe" & """"
        processo.args = parametros & " -run"
        ' processo is shared by every tool launch, so programa, args and hide are all set again
        ' before each startProcess call.
        processo.hide = True
        Call startProcess(processo, False)

        If language = "english" Then
            DelegateRelatorio("(OK) DVD ready", False)
        Else
            DelegateRelatorio("(OK) Finalizou a construção do DVD", False)
        End If


    End Sub
    ''' <summary>
    ''' Same muxman run as FastDVD but into author_recover, then optionally makes an ISO from that
    ''' folder and burns it, each step gated by form settings and earlier error flags.
    ''' </summary>
    Private Sub DVDMuxman(ByVal streamVideo As String, ByVal streamAudio As String)
        Dim myString As String
        Dim objSW As StreamWriter
        Dim parametros As String
        Dim parametrosIso As String
        Dim src As String
        Dim myString2 As String

        If language = "english" Then
            DelegateRelatorio("Starting DVD recovering, wait...", True)
        Else
            DelegateRelatorio("A tentar recuperar o DVD, aguarde...", True)
        End If
        deleteTmp("*.vaf")

        myString = muxman.Text
        myString = Replace(myString, "#DESTINO#", WorkingPath & "author_recover")

        myString = Replace(myString, "#AUDIO#", streamAudio)
        myString = Replace(myString, "#VIDEO#", streamVideo)
        myString = Replace(myString, "#VIDEO_SIZE#", streamSize(streamVideo).ToString())
        myString = Replace(myString, "#AUDIO_SIZE#", streamSize(streamAudio).ToString())
        If regiaoOutput.SelectedIndex = 0 Then
            myString = Replace(myString, "#REGIAO#", "PAL")
        Else
            myString = Replace(myString, "#REGIAO#", "NTSC")
        End If


        objSW = New StreamWriter(WorkingPath & "DVDAuthor.mxp", False, System.Text.Encoding.GetEncoding("iso-8859-1"))


        Try
            ' Write a line of text to the file
            objSW.Write(myString)
        Finally
            ' Close the file, so it can be manipulated by other &  also frees up memory
            objSW.Close()

        End Try

        parametros = """" & WorkingPath & "dvdauthor.mxp" & """"
        processo.programa = """" & startupfolder & "DVDAuthor\muxman.exe" & """"
        processo.args = parametros & " -run"
        processo.hide = True
        Call startProcess(processo, False)
        If language = "english" Then
            DelegateRelatorio("(OK) DVD recovering ended", False)
        Else
            DelegateRelatorio("(OK) Finalizou a recuperação do DVD", False)
        End If
        ' Stored in the ImagemISO field, so other code can see whether an image was requested for
        ' this run.
        ImagemISO = fazerISO.Checked And fazerISO.Enabled
        If Not ImagemISO Then Exit Sub
        If language = "english" Then
            DelegateRelatorio("Starting making DVD-Image (ISO), wait...", True)
        Else
            DelegateRelatorio("A iniciar criação da imagem do DVD, aguarde...", True)
        End If

        parametrosIso = iso.Text

        parametrosIso = Replace(parametrosIso, "#ISOFILE#", WorkingPath & "DVDImage.iso ")
        parametrosIso = Replace(parametrosIso, "#SOURCE#", WorkingPath & "author_recover")
        src = """" & WorkingPath & "author_recover" & """"
        myString2 = """" & WorkingPath & "DVDImage.iso" & """"
        processo.programa = """" & startupfolder & "DVDAuthor\mkisofs.exe" & """"
        ' mkisofs gets the quoted output file and source folder directly in DVD-Video mode.
        processo.args = "-dvd-video -o " & myString2 & " " & src
        processo.hide = True
        Call startProcess(processo, False)

        ' pExitCode holds the exit code of the process just run; 0 is taken as success.
        If pExitCode = 0 Then
            If language = "english" Then
                DelegateRelatorio("(OK) DVD-Image (ISO) successfully made", False)
            Else
                DelegateRelatorio("(OK) Imagem do DVD criada", False)
            End If
        Else
            If language = "english" Then
                DelegateRelatorio("(ERROR) DVD-Image failure", False)
            Else
                DelegateRelatorio("(ERRO) Imagem não criada", False)
            End If
        End If
        ' Removes .jobs files once the image step is done.
        deleteTmp("*.jobs")
        ' With jobs still queued and JuntarJobs unchecked, burning is skipped here; the ISO is
        ' already on disk.
        If jobsList.Items.Count > 0 And JuntarJobs.Checked = False Then Exit Sub
        If Not (burn.Checked And burn.Enabled) Then Exit Sub

        ' Nero is used only when it is selected and erroNero is not set; otherwise ImgBurn is
        ' tried if selected, and if neither applies nothing is burned.
        If Not erroNero And burnWithNero Then
            If Not erroLegendas Then
                ' Nero receives only the first character of the chosen speed item as an integer,
                ' so an item starting with "4" gives speed 4.
                Call DVDBurn.burnImage(Me, WorkingPath & "DVDImage.iso", CInt(Microsoft.VisualBasic.Left(velocidade.Items(velocidade.SelectedIndex), 1)))

            Else
                If language = "english" Then
                    Call DelegateRelatorio("Burning DVD-VIDEO aborted (subtitles error).", True)
                Else
                    Call DelegateRelatorio("Queima do DVD-VIDEO Abortado (erro nas legendas).", True)
                End If

            End If
        Else
            If burnWithImgburn Then
                Dim drive As String
                Dim paramQueima As String
                ' The first two characters of the chosen drive item, such as "E:", become the
                ' /DEST target; when they are empty the option is left out.
                If Len(Microsoft.VisualBasic.Left(DVDRW.Items(DVDRW.SelectedIndex), 2)) <> 0 Then
                    drive = (Microsoft.VisualBasic.Left(DVDRW.Items(DVDRW.SelectedIndex), 2))
                    ' Unlike the Nero path, ImgBurn gets the whole speed item text after /SPEED.
                    paramQueima = "/MODE ISOWRITE /SRC #IMAGEM# /DEST " & drive & " /SPEED " & velocidade.Items(velocidade.SelectedIndex) & " /START /CLOSE"
                Else
                    paramQueima = "/MODE ISOWRITE /SRC #IMAGEM# /SPEED " & velocidade.Items(velocidade.SelectedIndex) & " /START /CLOSE"
                End If
                ' The image path is inserted without quotes around it.
                paramQueima = Replace(paramQueima, "#IMAGEM#", WorkingPath & "DVDImage.iso")

                If Not erroLegendas Then
                    If language = "english" Then
                        Call DelegateRelatorio("Burning with IMGBURN, wait...", True)
                    Else
                        Call DelegateRelatorio("A queimar o DVD-VIDEO com o programa IMGBURN...", True)
                    End If
                    processo.programa = """" & startupfolder & "DVDAuthor\imgburn.exe" & """"
                    processo.args = paramQueima
                    ' The ImgBurn window is shown, unlike the hidden muxman and mkisofs runs.
                    processo.hide = False
                    Call startProcess(processo, False)

                    If pExitCode = 0 Then
                        If language = "english" Then
                            DelegateRelatorio("(OK) DVD ready to use !", False)
                        Else
                            Call DelegateRelatorio("(OK) DVD Pronto !", False)
                        End If
                        ' Set only when the burn exits with code 0.
                        DVDPronto = True
                    Else
                        If language = "english" Then
                            Call DelegateRelatorio("(ERROR) Burning failure", False)
                        Else
                            Call DelegateRelatorio("(ERRO) Falhou gravação ", False)
                        End If


                    End If


                Else
                    If language = "english" Then
                        Call DelegateRelatorio("Burning DVD-VIDEO aborted (subtitles error)", True)
                    Else
                        Call DelegateRelatorio("Queima do DVD-VIDEO Abortado (erro nas legendas)", True)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' ISO and burn steps for a DVD already authored in the dvd folder; it matches the second half
    ''' of DVDMuxman but launches tools through fastProcess and does not check the job queue.
    ''' </summary>
    Private Sub makeVSOISO()
        ' A run-time error in any step is logged and ends the method, so no error from this method
        ' reaches the caller and later steps do not run.
        On Error GoTo falhaISO
        Dim temp As Boolean = True
        Dim src As String
        Dim myString As String
        Dim myString2 As String
        Dim drive As String
        Dim paramQueima As String


        ' With fazerISO unchecked or disabled the method returns before any step, so the burn
        ' setting alone does nothing here.
        temp = fazerISO.Checked And fazerISO.Enabled

        If Not temp Then Exit Sub

        If language = "english" Then
            DelegateRelatorio("Starting making DVD-Image (ISO), wait...", True)
        Else
            DelegateRelatorio("A iniciar criação da imagem do DVD, aguarde...", True)
        End If

        myString = iso.Text

        myString = Replace(myString, "#ISOFILE#", WorkingPath & "DVDImage.iso ")
        myString = Replace(myString, "#SOURCE#", WorkingPath & "dvd")
        src = """" & WorkingPath & "dvd" & """"
        myString2 = """" & WorkingPath & "DVDImage.iso" & """"
        processo.programa = """" & startupfolder & "DVDAuthor\mkisofs.exe" & """"
        processo.args = "-dvd-video -o " & myString2 & " " & src
        processo.hide = True
        ' fastProcess is used here in place of startProcess; the code still reads pExitCode right
        ' after it.
        Call fastProcess(processo)
        If pExitCode = 0 Then
            If language = "english" Then
                DelegateRelatorio("(OK) DVD-Image (ISO) successfully made", False)
            Else
                DelegateRelatorio("(OK) Imagem do DVD criada", False)
            End If

        Else
            If language = "english" Then
                DelegateRelatorio("(ERROR) DVD-Image failure", False)
            Else
                DelegateRelatorio("(ERRO) Imagem não criada", False)
            End If
        End If
        ' The burn is attempted even after a failed ISO; only the burn checkbox and the error
        ' flags gate it.
        If Not (burn.Checked And burn.Enabled) Then Exit Sub

        If Not erroNero And burnWithNero Then
            If Not erroLegendas Then
                Call DVDBurn.burnImage(Me, WorkingPath & "DVDImage.iso", CInt(Microsoft.VisualBasic.Left(velocidade.Items(velocidade.SelectedIndex), 1)))

            Else
                If language = "english" Then
                    Call DelegateRelatorio("Burning DVD-VIDEO aborted (subtitles error).", True)
                Else
                    Call DelegateRelatorio("Queima do DVD-VIDEO Abortado (erro nas legendas).", True)
                End If

            End If
        Else
            If burnWithImgburn Then

                If Len(Microsoft.VisualBasic.Left(DVDRW.Items(DVDRW.SelectedIndex), 2)) <> 0 Then
                    drive = (Microsoft.VisualBasic.Left(DVDRW.Items(DVDRW.SelectedIndex), 2))
                    paramQueima = "/MODE ISOWRITE /SRC #IMAGEM# /DEST " & drive & " /SPEED " & velocidade.Items(velocidade.SelectedIndex) & " /START /CLOSE"
                Else
                    paramQueima = "/MODE ISOWRITE /SRC #IMAGEM# /SPEED " & velocidade.Items(velocidade.SelectedIndex) & " /START /CLOSE"
                End If
                paramQueima = Replace(paramQueima, "#IMAGEM#", WorkingPath & "DVDImage.iso")

                If Not erroLegendas Then
                    If language = "english" Then
                        Call DelegateRelatorio("Burning with IMGBURN, wait...", True)
                    Else
                        Call DelegateRelatorio("A queimar o DVD-VIDEO com o programa IMGBURN...", True)
                    End If
                    processo.programa = """" & startupfolder & "DVDAuthor\imgburn.exe" & """"
                    processo.args = paramQueima
                    processo.hide = False
                    Call fastProcess(processo)

                    If pExitCode = 0 Then
                        If language = "english" Then
                            DelegateRelatorio("(OK) DVD ready to use !", False)
                        Else
                            Call DelegateRelatorio("(OK) DVD Pronto !", False)
                        End If
                        DVDPronto = True
                    Else
                        If language = "english" Then
                            Call DelegateRelatorio("(ERROR) Burning failure", False)
                        Else
                            Call DelegateRelatorio("(ERRO) Falhou gravação ", False)
                        End If


                    End If


                Else
                    If language = "english" Then
                        Call DelegateRelatorio("Burning DVD-VIDEO aborted (subtitles error)", True)
                    Else
                        Call DelegateRelatorio("Queima do DVD-VIDEO Abortado (erro nas legendas)", True)
                    End If
                End If

            End If
        End If
        ' Keeps the normal path from falling through into the error handler below.
        Exit Sub
' The handler rewrites the current log line with Err.Description, so the last pending "wait" line
' shows the failure.
falhaISO:
        If language = "english" Then
            DelegateRelatorio("(ERROR) " & Err.Description, False)
        Else
            DelegateRelatorio("(ERRO) " & Err.Description, False)
        End If

    End Sub

End Class
