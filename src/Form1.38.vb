' Handlers for the main form's encoding options switch between a bitrate entry and a
' quality-factor entry depending on the selected encoder and the pass1 choice. Edits and
' selections in those options feed into calcBitrate and calcQfact, which recompute the suggested
' values. The source list is kept as two parallel collections, TreeView1 nodes and ListBox1 items,
' matched by index. When several jobs are joined, one bitrate is derived for all of them from the
' disc size, their combined running time and the largest audio bitrate among them. The rest of the
' handlers show and hide a single shared balloon tooltip with English or Portuguese text, chosen
' by the form-level language field.
Imports System.Management
Imports Microsoft.Win32
Imports System.Text


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Main Form"

#Region "Main Form options"

    ''' <summary>
    ''' Same enable/disable logic as the first branch of RadioButton1_CheckedChanged, but it returns
    ''' early for encoder indexes above 1 and does not call calcBitrate afterwards.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        ' Only encoder indexes 0 and 1 get past this check, so for any other encoder the controls
        ' keep whatever state they already had.
        If Encoder.SelectedIndex > 1 Then Exit Sub 'MP4
        If pass1.Checked Then
            Label22.Enabled = False
            txtBitrate.Enabled = False
            roba.Enabled = True
            qfactor_recomendado.Enabled = True
            label_qfactor.Enabled = True
        Else
            Label22.Enabled = True
            txtBitrate.Enabled = True
            lDVD5.Enabled = True
            DVD5.Enabled = True
            roba.Enabled = False
            qfactor_recomendado.Enabled = False
            label_qfactor.Enabled = False
        End If
    End Sub

    Private Sub dropBitrate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dropBitrate.SelectedIndexChanged
        calcBitrate()
    End Sub

    ''' <summary>
    ''' Runs whenever pass1 is toggled and picks which controls are live from Encoder.SelectedIndex.
    ''' For indexes 0 and 1, pass1 checked disables the bitrate box and enables roba and the
    ''' quality-factor entry, and unchecked does the reverse. Index 4 toggles only Label33 and
    ''' HCQuant. Every other index always turns the bitrate box on.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pass1.CheckedChanged
        On Error Resume Next
        If Encoder.SelectedIndex = 0 Or Encoder.SelectedIndex = 1 Then
            If pass1.Checked Then
                Label22.Enabled = False
                txtBitrate.Enabled = False
                roba.Enabled = True
                qfactor_recomendado.Enabled = True
                label_qfactor.Enabled = True
            Else
                Label22.Enabled = True
                txtBitrate.Enabled = True
                lDVD5.Enabled = True
                DVD5.Enabled = True
                roba.Enabled = False
                qfactor_recomendado.Enabled = False
                label_qfactor.Enabled = False
            End If

        ElseIf Encoder.SelectedIndex = 4 Then
            ' For encoder index 4 the bitrate and quality-factor controls are left as they are,
            ' and only the HCQuant pair follows pass1.
            If pass1.Checked Then
                Label33.Enabled = True
                HCQuant.Enabled = True
            Else
                Label33.Enabled = False
                HCQuant.Enabled = False
            End If
        Else
            ' This branch ignores pass1 entirely, so for these encoders the bitrate box stays
            ' enabled whichever way pass1 is set.
            Label22.Enabled = True
            txtBitrate.Enabled = True
            lDVD5.Enabled = True
            DVD5.Enabled = True
            roba.Enabled = False
            qfactor_recomendado.Enabled = False
            label_qfactor.Enabled = False
        End If

        ' Because On Error Resume Next is in force, the bitrate is recomputed even if setting one
        ' of the Enabled flags above failed.
        calcBitrate()
    End Sub

    ''' <summary>
    ''' Validates the manual bitrate when focus leaves the box, falling back to the form-level
    ''' bitrate value on bad input.
    ''' </summary>
    Private Sub txtBitrate_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBitrate.Leave
        On Error GoTo errHandler
        ' Non-numeric text such as "abc" is replaced with the stored bitrate before the range
        ' check, so the CInt on the next line then parses that stored value.
        If Not IsNumeric(txtBitrate.Text) Then txtBitrate.Text = bitrate
        ' Values at or above maxbitrate are rejected outright, so the accepted range stops one
        ' short of maxbitrate.
        If CInt(txtBitrate.Text) >= maxbitrate Then txtBitrate.Text = bitrate
        Exit Sub

' Reached when CInt fails, for example on text too large for an Integer. The box is restored to
' the stored bitrate.
errHandler:
        txtBitrate.Text = bitrate
    End Sub

    ''' <summary>
    ''' Keeps the user's quality factor only when it is numeric and rounds to at least 1. Anything
    ''' else is discarded and recomputed by calcQfact.
    ''' </summary>
    Private Sub qfactor_recomendado_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles qfactor_recomendado.Leave
        On Error GoTo errH
        If Not IsNumeric(qfactor_recomendado.Text) Then GoTo errH
        ' CInt rounds to the nearest even number on a tie, so "1.4" rounds to 1 and is kept, while
        ' "0.5" rounds to 0 and triggers a recalculation.
        If CInt(qfactor_recomendado.Text) < 1 Then GoTo errH
        Exit Sub
errH:
        calcQfact()
    End Sub

    ''' <summary>
    ''' Removes the selected source from the list. When that empties the list, the form is reset;
    ''' otherwise the chapters and the derived values are recomputed.
    ''' </summary>
    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        On Error Resume Next
        Dim index As Integer = -1
        ' With no node selected, reading SelectedNode.Index throws; under Resume Next the
        ' assignment is skipped, index stays -1 and the next check exits.
        index = TreeView1.SelectedNode.Index()
        If TreeView1.GetNodeCount(False) = 0 Or index < 0 Then Exit Sub
        ' The same index is removed from both TreeView1 and ListBox1, which only works as long as
        ' the two lists hold the same sources in the same order.
        TreeView1.Nodes.RemoveAt(index)
        ListBox1.Items.RemoveAt(index)
        ' With no sources left, the tabs and groups are disabled and the frame, delay and rate
        ' fields go back to empty or zero before limparForm(False) runs.
        If ListBox1.Items.Count <= 0 Then
            desproteger()
            GroupBox2.Enabled = False
            legendasDivX.Enabled = True
            TabCodificacao1.Enabled = False
            TabLog.Enabled = False
            TabAuthoring.Enabled = False
            TabMenus.Enabled = False
            TabCodificacao2.Enabled = False
            info_imdb.Enabled = False
            vcdQual.Enabled = False
            rateINI = ""
            resINI = ""
            otherRateINI = ""
            totalFrames = 0
            frameCount = 0
            AudioSkew = 0
            actualDelay = 0
            mp3AudioDelayGrave = False
            Button2.Enabled = False
            qfactor_recomendado.Text = ""
            limparForm(False)
        Else
            ' The frame counters are cleared before loadCapitulos, calcQfact and calcBitrate
            ' rebuild the chapter list and the suggested values for the remaining sources.
            totalFrames = 0
            frameCount = 0
            Call loadCapitulos()
            calcQfact()
            calcBitrate()
        End If

    End Sub

    ''' <summary>
    ''' DVDCaps is rebuilt from capsMenuSeries when mnuCaps is checked and from capitulos otherwise,
    ''' so toggling the menu replaces the whole chapter set.
    ''' </summary>
    Private Sub mnuCaps_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCaps.CheckedChanged
        On Error Resume Next
        If mnuCaps.Checked = True Then
            DVDCaps = capsMenuSeries()
        Else
            DVDCaps = capitulos()
        End If

    End Sub

    ''' <summary>
    ''' Loads custom.dic from startupfolder as ISO-8859-1 text into the form-level dic array, one
    ''' entry per line.
    ''' </summary>
    Private Sub loadDic()
        Try
            Dim srstreamReader As System.IO.StreamReader
            srstreamReader = New System.IO.StreamReader(startupfolder & "custom.dic", System.Text.Encoding.GetEncoding("iso-8859-1"))
            Dim Dlinha As String = srstreamReader.ReadToEnd()
            srstreamReader.Close()
            srstreamReader = Nothing
            ' The split is on CR+LF only, so a file saved with bare LF line endings comes back as
            ' a single entry holding every line.
            dic = Split(Dlinha, vbCrLf)
        Catch ex As Exception
            ' On any read failure, dic keeps its previous contents and the error message is shown
            ' to the user.
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub btnDic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDic.Click
        ' This local dic hides the form-level dic array, so opening the dictionary window does not
        ' touch the loaded entries.
        Dim dic As New frmDicionario(startupfolder, language)
        dic.Show()
    End Sub

    Private Sub DVD5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DVD5.SelectedIndexChanged
        calcBitrate()
    End Sub

    Private Sub dropABit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dropABit.SelectedIndexChanged
        calcBitrate()
    End Sub

    ''' <summary>
    ''' Opens the MovieFrames window for the source selected in TreeView1, looking up the matching
    ''' ListBox1 item through the shared index.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try

            Dim preview As String
            ' getFrames runs on the selected source before the window opens. If no node is
            ' selected, the exception lands in the Catch and its message is shown.
            preview = getFrames(ListBox1.Items(TreeView1.SelectedNode.Index))
            Dim f As MovieFrames

            f = New MovieFrames(Me, movieWidth, movieHeight, ListBox1.Items(TreeView1.SelectedNode.Index), language)
            f.Show()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Checking EclCCE disables the matrix selector and its label, and unchecking enables them
    ''' again.
    ''' </summary>
    Private Sub EclCCE_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EclCCE.CheckedChanged
        On Error Resume Next
        Label23.Enabled = Not EclCCE.Checked
        matrix.Enabled = Not EclCCE.Checked
    End Sub

    ''' <summary>
    ''' A matrix change alters both derived values, so calcBitrate runs first and then calcQfact.
    ''' </summary>
    Private Sub matrix_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles matrix.SelectedIndexChanged
        calcBitrate()
        calcQfact()
    End Sub


    ''' <summary>
    ''' Clears the form, asking first whether the jobs list should also be emptied. The default
    ''' button is No.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        'limpar form
        desproteger()
        If jobsList.Items.Count > 0 Then
            Dim result As DialogResult
            If language = "english" Then
                result = MessageBox.Show("Do you want to clear the jobs entries ?", "Jobs", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            Else
                result = MessageBox.Show("Deseja apagar os jobs ?", "Jobs", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            End If
            If result = DialogResult.Yes Then jobsList.Items.Clear()
        End If
        ' limparForm(True) runs whether or not the user chose to keep the jobs.
        limparForm(True)
    End Sub

    ''' <summary>
    ''' On every tick of Timer2, VDubWarnings runs again.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        VDubWarnings()
    End Sub

    Private Sub keepMatroska_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles keepMatroska.CheckedChanged
        On Error Resume Next
        ' sourceDTS is only ever set to True here and is never cleared, so an earlier True
        ' survives even when originalDTS is False.
        If originalDTS Then
            sourceDTS = True
        End If
        ' NTSCsource is True whenever the frameRate text contains no "25". For example, "23.976"
        ' gives True and "25" gives False.
        NTSCsource = InStr(frameRate, "25") = 0

    End Sub

    ''' <summary>
    ''' Turns joined-job mode on or off. With an empty jobs list the handler does nothing, so the
    ''' controls keep their current state.
    ''' </summary>
    Private Sub JuntarJobs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles JuntarJobs.CheckedChanged
        On Error Resume Next
        If jobsList.Items.Count = 0 Then Exit Sub

        If JuntarJobs.Checked Then
            lblJobsBitrate.Enabled = True
            txtBitrateJobs.Enabled = True
            jobsMenu.Enabled = True
            menuDefs.Enabled = jobsMenu.Checked
            txtBitrateJobs.Text = ""
            ' Joining forces multiplexing and DVD authoring on.
            fazerMultiplex.Checked = True
            DVDAuthoring.Checked = True
            ' The joint quality-factor control is offered only for encoder indexes 0 and 1.
            If Encoder.SelectedIndex <= 1 Then
                joinQLabel.Enabled = True
                JoinQFactor.Enabled = True
            Else
                joinQLabel.Enabled = False
                JoinQFactor.Enabled = False
            End If
            ' calcularJobs may ask for confirmation and uncheck JuntarJobs. That raises this event
            ' again and runs the branch below, which disables the joined-job controls.
            calcularJobs()
        Else
            lblJobsBitrate.Enabled = False
            txtBitrateJobs.Enabled = False
            txtBitrateJobs.Text = ""
            joinQLabel.Enabled = False
            JoinQFactor.Enabled = False
            jobsMenu.Enabled = False
            menuDefs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies one set of joined-job settings to every entry in job and writes a single bitrate for
    ''' all of them into txtBitrateJobs. On Error Resume Next lets a failing step fall through to
    ''' the next line.
    ''' </summary>
    Private Sub calcularJobs()
        On Error Resume Next
        Dim audioSize3 As Integer
        Dim bitS, tamanhoTotal As Long
        Dim e As Integer
        Dim totalT, minutospra25, totalTsec As Double
        Dim minutesPal25 As Double = 0
        Dim framesTotal As Double = 0
        Dim anonfirm As Integer
        Dim index As Integer = 40
        txtBitrateJobs.Text = ""

        ' The box was already cleared above, so with no jobs it is simply left empty.
        If jobsList.Items.Count = 0 Then Exit Sub
        ' Five or more jobs trigger a warning. Answering No unchecks JuntarJobs and stops, which
        ' is the re-entry described in JuntarJobs_CheckedChanged.
        If jobsList.Items.Count >= 5 And JuntarJobs.Checked Then
            Beep()
            If language = "english" Then
                anonfirm = MessageBox.Show("JOIN more than 5 files is very BAD, are you sure ?", "Warning !", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            Else
                anonfirm = MessageBox.Show("JUNTAR mais do que 5 ficheiros é péssimo, tem a certeza ?", "Aviso !", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            End If

            If anonfirm = DialogResult.No Then
                JuntarJobs.Checked = False
                Exit Sub
            End If
        End If

        Dim framerate As Integer = 1
        Dim Vfactor As Integer = 1
        ' The encoder of the first job is copied to every job, so all joined jobs share job(0)'s
        ' encoder.
        Dim hc_matrix As Integer = job(0).encoder

        For e = 0 To jobsList.Items.Count - 1
            job(e).encoder = hc_matrix
        Next
        ' Jobs whose encoder value is below 5 get passagens set to 0. Every job gets the fixed
        ' matrix, subtitle, multiplex and DVD-folder flags.
        For e = 0 To jobsList.Items.Count - 1
            If job(e).encoder < 5 Then
                job(e).passagens = 0
            End If
            job(e).iMatrix = 4
            job(e).ajustarMat = False
            job(e).colarLegendas = True
            job(e).Multiplex = True
            job(e).pastaDVD = True
            job(e).crMultiplex = True
            job(e).crpastaDVD = True
            job(e).sRoba = False
            ' A negative JoinQFactor becomes that job's qfactor as a positive number, so -3 gives
            ' 3. A zero or positive value always gives 1.
            If JoinQFactor.Value < 0 Then
                job(e).qfactor = JoinQFactor.Value * -1
            Else
                job(e).qfactor = 1
            End If
        Next
        totalTsec = 0
        totalT = 0
        audioSize3 = 0
        ' audioSize3 ends up as the largest ValorAudioB among the jobs, and that largest value is
        ' what the bitrate formula charges for audio.
        For e = 0 To jobsList.Items.Count - 1
            framesTotal = framesTotal + job(e).jFrameCount
            If audioSize3 < job(e).ValorAudioB Then audioSize3 = job(e).ValorAudioB
        Next
        ' Running time in seconds. Jobs with regiao 0 use 25 frames per second, and the others use
        ' their own FrmRate. For example, two regiao-0 jobs of 90000 frames each give 3600 + 3600
        ' = 7200.
        For e = 0 To jobsList.Items.Count - 1
            If job(e).regiao = 0 Then
                totalT = totalT + (job(e).jFrameCount / 25)
            Else
                totalT = totalT + (job(e).jFrameCount / job(e).FrmRate)
            End If

        Next


        ' The selected disc size is multiplied by 1024 to get the total budget that the formula
        ' divides up.
        tamanhoTotal = CLng(DVD5.SelectedItem) * 1024
        If Not IsNothing(dropABit.SelectedItem) Then audioBitrate = CInt(dropABit.SelectedItem)

        ' The audio share (totalT × audioSize3 / 8) is subtracted from the budget, the rest is
        ' divided by the running time, and the result is rounded and multiplied by 8. For example,
        ' 4300 gives 4403200; with totalT 7200 and audioSize3 192 this becomes (4403200 − 172800)
        ' / 7200 = 587.56, which rounds to 588 and then becomes 4704. If totalT is 0, the CLng
        ' fails, the assignment is skipped and bitS stays 0.
        bitS = CLng((tamanhoTotal - (totalT * (audioSize3 / 8))) / totalT) * 8

        ' A result at or above maxbitrate is pulled down to 500 below it.
        If bitS >= maxbitrate Then bitS = maxbitrate - 500

        ' A negative result, which happens when audio alone exceeds the budget, is replaced with
        ' 2000.
        If bitS < 0 Then bitS = 2000
        txtBitrateJobs.Text = bitS.ToString
    End Sub

    ''' <summary>
    ''' Every hover handler follows the same pattern: it moves the shared BaloonToolTip1 to an
    ''' offset from the control and shows text chosen by language. The offsets are fixed per
    ''' control.
    ''' </summary>
    Private Sub ajustarMatriz_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ajustarMatriz.MouseHover
        BaloonToolTip1.Location = New Point(ajustarMatriz.Location.X + 120, ajustarMatriz.Location.Y + 240)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("If selected, CCE will adjust matrix as needed", ajustarMatriz.Left + 120, ajustarMatriz.Top + 240, True)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Se seleccionado, o CCE ajusta a matriz se necessário", ajustarMatriz.Left + 120, ajustarMatriz.Top + 240, True)
        End If

    End Sub

    ''' <summary>
    ''' Every MouseLeave handler hides the one shared BaloonToolTip1, so whichever balloon is
    ''' showing disappears when the pointer leaves its control.
    ''' </summary>
    Private Sub ajustarMatriz_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ajustarMatriz.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub roba_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles roba.MouseHover
        BaloonToolTip1.Location = New Point(roba.Location.X + 120, roba.Location.Y + 240)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("It does small conversions to find best QFactor", roba.Left + 120, roba.Top + 240, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Faz simulações até achar o QFactor Optimo", roba.Left + 120, roba.Top + 240, False)
        End If
    End Sub

    Private Sub roba_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles roba.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub EclCCE_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles EclCCE.MouseHover
        BaloonToolTip1.Location = New Point(EclCCE.Location.X + 120, EclCCE.Location.Y + 230)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Use this in CCE old versions", EclCCE.Left + 120, EclCCE.Top + 230, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Para versões antigas do CCE", EclCCE.Left + 120, EclCCE.Top + 230, False)
        End If
    End Sub

    Private Sub EclCCE_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles EclCCE.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub qfactor_recomendado_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles qfactor_recomendado.MouseHover
        BaloonToolTip1.Location = New Point(qfactor_recomendado.Location.X + 120, qfactor_recomendado.Location.Y + 240)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Small values gives better result", qfactor_recomendado.Left + 120, qfactor_recomendado.Top + 240, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Valores pequenos produzem bons resultados", qfactor_recomendado.Left + 120, qfactor_recomendado.Top + 240, False)
        End If
    End Sub

    Private Sub qfactor_recomendado_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles qfactor_recomendado.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    ''' <summary>
    ''' The encoder hint uses a smaller vertical offset (+60) than the option controls above, which
    ''' sit further down the form.
    ''' </summary>
    Private Sub Encoder_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Encoder.MouseHover
        BaloonToolTip1.Location = New Point(Encoder.Location.X + 150, Encoder.Location.Y + 60)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("CCE or HCEnc is the best choice", Encoder.Left + 150, Encoder.Top + 60, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("CCE ou HCEnc é a melhor escolha", Encoder.Left + 150, Encoder.Top + 60, False)
        End If
    End Sub

    Private Sub Encoder_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Encoder.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub matrix_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles matrix.MouseHover
        BaloonToolTip1.Location = New Point(matrix.Location.X + 120, matrix.Location.Y + 240)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Other than STANDARD can give better results", matrix.Left + 120, matrix.Top + 240, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Se diferente de STANDARD pode melhorar resultado", matrix.Left + 120, matrix.Top + 240, False)
        End If
    End Sub

    Private Sub matrix_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles matrix.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub dropABit_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles dropABit.MouseHover
        BaloonToolTip1.Location = New Point(dropABit.Location.X + 150, dropABit.Location.Y + 60)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Don't change if you don't know", dropABit.Left + 150, dropABit.Top + 60, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Não altere este valor se você não sabe", dropABit.Left + 150, dropABit.Top + 60, False)
        End If
    End Sub

    Private Sub dropABit_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dropABit.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub AviMonitor_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles AviMonitor.MouseHover
        BaloonToolTip1.Location = New Point(AviMonitor.Location.X + 120, AviMonitor.Location.Y + 300)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Shows a preview window during encoding", AviMonitor.Left + 120, AviMonitor.Top + 300, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Mostra uma janela de preview durante a conversão", AviMonitor.Left + 120, AviMonitor.Top + 300, False)
        End If
    End Sub

    Private Sub AviMonitor_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles AviMonitor.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub interlaced_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles interlaced.MouseHover
        BaloonToolTip1.Location = New Point(interlaced.Location.X + 120, interlaced.Location.Y + 300)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Interlaced TV/Video captures", interlaced.Left + 120, interlaced.Top + 300, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Capturas de TV/Vídeo interlaçado", interlaced.Left + 120, interlaced.Top + 300, False)
        End If
    End Sub

    Private Sub interlaced_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles interlaced.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub dualcore_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles dualcore.MouseHover
        BaloonToolTip1.Location = New Point(dualcore.Location.X + 120, dualcore.Location.Y + 300)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Simultaneous Audio/Video conversion", dualcore.Left + 120, dualcore.Top + 300, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Conversão audio/vídeo em simultâneo", dualcore.Left + 120, dualcore.Top + 300, False)
        End If
    End Sub

    Private Sub dualcore_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dualcore.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    ''' <summary>
    ''' The subtitle controls use offsets of about +50 on both the location and the show call.
    ''' </summary>
    Private Sub legendasColadas_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles legendasColadas.MouseHover
        BaloonToolTip1.Location = New Point(legendasColadas.Location.X + 110, legendasColadas.Location.Y + 50)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Most recommended method for subtitles", legendasColadas.Left + 110, legendasColadas.Top + 50, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("O método mais recomendado e fiável", legendasColadas.Left + 110, legendasColadas.Top + 50, False)
        End If
    End Sub

    Private Sub legendasColadas_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles legendasColadas.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub useDic_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles useDic.MouseHover
        BaloonToolTip1.Location = New Point(useDic.Location.X + 110, useDic.Location.Y + 55)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Runtime Dictionary for Subtitles", useDic.Left + 110, useDic.Top + 55, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Anti-Brazileirismos e erros ortográficos", useDic.Left + 110, useDic.Top + 55, False)
        End If
    End Sub

    Private Sub useDic_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles useDic.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub tamanhoCaixa_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles tamanhoCaixa.MouseHover
        BaloonToolTip1.Location = New Point(tamanhoCaixa.Location.X + 120, tamanhoCaixa.Location.Y + 290)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Increase +10 to put a outline box", tamanhoCaixa.Left + 120, tamanhoCaixa.Top + 290, True)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Aumente +10 para colocar uma moldura", tamanhoCaixa.Left + 120, tamanhoCaixa.Top + 290, True)
        End If
    End Sub

    Private Sub tamanhoCaixa_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tamanhoCaixa.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub principal1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles principal1.MouseHover
        BaloonToolTip1.Location = New Point(principal1.Location.X + 120, principal1.Location.Y + 300)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Don't change if you don't know", principal1.Left + 120, principal1.Top + 300, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Não altere se não sabe", principal1.Left + 120, principal1.Top + 300, False)
        End If
    End Sub

    Private Sub principal1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles principal1.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub principal2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles principal2.MouseHover
        BaloonToolTip1.Location = New Point(principal2.Location.X + 120, principal2.Location.Y + 300)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Don't change if you don't know", principal2.Left + 120, principal2.Top + 300, True)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Não altere se não sabe", principal2.Left + 120, principal2.Top + 300, True)
        End If
    End Sub

    Private Sub principal2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles principal2.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub usarVDUB_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles usarVDUB.MouseHover
        BaloonToolTip1.Location = New Point(usarVDUB.Location.X + 120, usarVDUB.Location.Y + 290)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Audio MP3-VBR to PCM format", usarVDUB.Left + 120, usarVDUB.Top + 290, False)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Usar só em caso de dessincronização", usarVDUB.Left + 120, usarVDUB.Top + 290, False)
        End If
    End Sub

    Private Sub usarVDUB_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles usarVDUB.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    ''' <summary>
    ''' The dropBitrate balloon is placed with +100 on the Location line but shown with +90 in the
    ''' call.
    ''' </summary>
    Private Sub dropBitrate_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles dropBitrate.MouseHover
        BaloonToolTip1.Location = New Point(dropBitrate.Location.X + 460, dropBitrate.Location.Y + 100)
        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Higher bitrates may crash CCE in OPV (1 PASS)", dropBitrate.Left + 460, dropBitrate.Top + 90, True)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Bitrates elevados o CCE pode crashar em OPV (1 PASS)", dropBitrate.Left + 460, dropBitrate.Top + 90, True)
        End If
    End Sub

    ''' <summary>
    ''' This hides the dropBitrate balloon, like every other MouseLeave handler in the region.
    ''' </summary>
    Private Sub dropBitrate_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dropBitrate.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

#End Region



#End Region

End Class
