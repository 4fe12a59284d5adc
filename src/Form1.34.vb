' Loads saved subtitle preferences from a prefs.tpl file in the startup folder, and rearranges the
' form's encoder-dependent controls whenever the user picks an encoder. protegerEncoder runs on
' every Encoder selection change. Its first Select refills the subtitle size and margin lists with
' the ranges that encoder allows. Its second Select swaps in the matching options tab, enables or
' disables the shared controls and picks default list entries. It then calls LegendasPrefs for
' indices 0 to 4, so saved preferences override those defaults. The other handlers switch burning
' between two tools through the paired flags burnWithNero and burnWithImgburn, pick a chapters
' menu file, toggle the form width and find a job by its working folder.
Imports System.IO
Imports System.Management
Imports System.Threading
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads lines of the form key:value, where each numeric value is a list position, not a
    ''' displayed value. For example, "tamanhoLegendas:5" selects index 5 of subsize, which holds 33
    ''' when protegerEncoder has filled it with 28 to 60. Because of this, it must run after the
    ''' lists are filled for the current encoder.
    ''' </summary>
    Private Sub LegendasPrefs()
        ' Any failing statement is skipped and execution goes on with the next one. This covers a
        ' line with no colon, where newValor(1) does not exist, a value CInt cannot convert, and
        ' an index outside a list's range.
        On Error Resume Next
        ' Ensures a trailing backslash so the concatenation below forms a path. Note that this
        ' rewrites the shared startupfolder field itself.
        If Strings.Right(startupfolder, 1) <> "\" Then startupfolder = startupfolder & "\"
        ' With no file, nothing changes, including the control enabling at the end, which is then
        ' not run.
        If Not File.Exists(startupfolder & "prefs.tpl") Then Exit Sub
        Dim stream As FileStream = New FileStream(startupfolder & "prefs.tpl", FileMode.Open, FileAccess.Read)
        Dim reader As StreamReader = New StreamReader(stream)
        Dim linha As String
        Dim newValor() As String
        ' Peek returns -1 at the end of the stream, so the loop consumes every line.
        Do While reader.Peek() >= 0
            linha = reader.ReadLine()
            ' Only the first two pieces are used, so a value containing a colon is cut at the
            ' first one.
            newValor = Split(linha, ":")
            Select Case newValor(0)
                Case "legendasFixas"
                    ' Any value other than the exact strings True or False leaves the checkbox as
                    ' it was.
                    Select Case newValor(1)
                        Case "True"
                            Me.legendasColadas.Checked = True
                        Case "False"
                            Me.legendasColadas.Checked = False
                    End Select
                Case "fonteLegendas"
                    Me.fonteLegendas.SelectedIndex = CInt(newValor(1))
                Case "margemLegendas"
                    Me.margem.SelectedIndex = CInt(newValor(1))
                Case "tamanhoLegendas"
                    Me.subsize.SelectedIndex = CInt(newValor(1))
                Case "horizontalLegendas"
                    Me.alinhamentoHorizontal.SelectedIndex = CInt(newValor(1))
                Case "verticalLegendas"
                    Me.alinhamentoVertical.SelectedIndex = CInt(newValor(1))
                Case "charset"
                    Me.srtCharset.SelectedIndex = CInt(newValor(1))
            End Select
        Loop
        ' The reader is closed before the stream it wraps.
        reader.Close()
        stream.Close()
        ' Synchronises the colarLegendas flag and the box size and colour controls with the
        ' checkbox. When the file has no legendasFixas line, this reflects the checked state that
        ' protegerEncoder set just before the call.
        If Me.legendasColadas.Checked = True Then
            colarLegendas = True
            Me.Label14.Enabled = True
            Me.Label16.Enabled = True
            Me.Label17.Enabled = True
            Me.tamanhoCaixa.Enabled = True
            Me.Mkc_ColorCombobox1.Enabled = True
            Me.Mkc_ColorCombobox2.Enabled = True
        Else
            colarLegendas = False
            Me.Label14.Enabled = False
            Me.Label16.Enabled = False
            Me.Label17.Enabled = False
            Me.tamanhoCaixa.Enabled = False
            Me.Mkc_ColorCombobox1.Enabled = False
            Me.Mkc_ColorCombobox2.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The order of the two Select blocks matters. FindStringExact in the second block can only
    ''' find "47", "40", "60" or "0" once the first block has refilled the lists for the same index.
    ''' </summary>
    Private Sub protegerEncoder()
        On Error Resume Next
        Select Case Me.Encoder.SelectedIndex
            Case 0
                Me.pass1.Enabled = True
                Me.pass2.Enabled = True
                Me.pass3.Enabled = True
                Me.pass4.Enabled = True
                Me.optionsAudio.Enabled = True
                Me.Label8.Enabled = True
                ' Clearing before refilling keeps the lists from growing with duplicates on every
                ' encoder change; it also drops the current selection.
                Me.subsize.Items.Clear()
                Me.margem.Items.Clear()
                Dim i As Integer
                ' 28 to 60 gives 33 entries, so "47" sits at index 19. In the margin range 10 to
                ' 70, "40" sits at index 30.
                For i = 28 To 60
                    Me.subsize.Items.Add(i)
                Next
                For i = 10 To 70
                    Me.margem.Items.Add(i)
                Next
            Case 1
                Me.pass1.Enabled = True
                Me.pass2.Enabled = True
                Me.pass3.Enabled = True
                Me.pass4.Enabled = True
                Me.optionsAudio.Enabled = True
                Me.Label8.Enabled = True
                Me.subsize.Items.Clear()
                Me.margem.Items.Clear()
                Dim i As Integer
                For i = 28 To 60
                    Me.subsize.Items.Add(i)
                Next
                For i = 10 To 70
                    Me.margem.Items.Add(i)
                Next
            ' Only this case and the x264 case touch bestQuality and extremeQ; the other encoders
            ' leave them in whatever state they already had.
            Case 2 'QUENC
                Me.pass1.Enabled = True
                Me.pass2.Enabled = True
                Me.pass3.Enabled = False
                Me.pass4.Enabled = False
                Me.optionsAudio.Enabled = True
                Me.Label8.Enabled = True
                Me.bestQuality.Enabled = True
                Me.extremeQ.Enabled = True
                Me.subsize.Items.Clear()
                Me.margem.Items.Clear()
                Dim i As Integer
                For i = 28 To 60
                    Me.subsize.Items.Add(i)
                Next
                For i = 10 To 70
                    Me.margem.Items.Add(i)
                Next
            Case 3 'X264
                Me.pass1.Enabled = True
                Me.pass2.Enabled = True
                Me.pass3.Enabled = False
                Me.pass4.Enabled = False
                Me.optionsAudio.Enabled = True
                Me.Label8.Enabled = True
                Me.bestQuality.Enabled = True
                Me.extremeQ.Enabled = True
                Me.subsize.Items.Clear()
                Me.margem.Items.Clear()
                Dim i As Integer
                For i = 28 To 60
                    Me.subsize.Items.Add(i)
                Next
                For i = 10 To 70
                    Me.margem.Items.Add(i)
                Next
            Case 4 'HCEnc
                Me.pass1.Enabled = True
                Me.pass2.Enabled = True
                Me.pass3.Enabled = False
                Me.pass4.Enabled = False
                Me.optionsAudio.Enabled = True
                Me.Label8.Enabled = True
                Me.subsize.Items.Clear()
                Me.margem.Items.Clear()
                Dim i As Integer
                For i = 28 To 60
                    Me.subsize.Items.Add(i)
                Next
                For i = 10 To 70
                    Me.margem.Items.Add(i)
                Next
            ' Forces single-pass by checking pass1 and disabling the other passes. The different
            ' ranges 50 to 80 and 0 to 20 are what let the second block select "60" (index 10) and
            ' "0" (index 0).
            Case 5 'VSO DVD
                Me.pass1.Enabled = True
                Me.pass2.Enabled = False
                Me.pass3.Enabled = False
                Me.pass4.Enabled = False
                Me.pass1.Checked = True
                Me.optionsAudio.Enabled = False
                Me.subsize.Items.Clear()
                Me.margem.Items.Clear()
                Dim i As Integer
                For i = 50 To 80
                    Me.subsize.Items.Add(i)
                Next
                For i = 0 To 20
                    Me.margem.Items.Add(i)
                Next

            ' Same single-pass forcing as the previous case, but with the common size and margin
            ' ranges.
            Case 6 'FFMPEG
                Me.pass1.Enabled = True
                Me.pass2.Enabled = False
                Me.pass3.Enabled = False
                Me.pass4.Enabled = False
                Me.pass1.Checked = True
                Me.optionsAudio.Enabled = False
                Me.subsize.Items.Clear()
                Me.margem.Items.Clear()
                Dim i As Integer
                For i = 28 To 60
                    Me.subsize.Items.Add(i)
                Next
                For i = 10 To 70
                    Me.margem.Items.Add(i)
                Next

        End Select

        ' All five encoder tabs are removed so that only the one added below is present. If the
        ' index falls outside 0 to 6, no tab is added back.
        Me.TabEncodersOptions.TabPages.Remove(Me.TabCCE)
        Me.TabEncodersOptions.TabPages.Remove(Me.TabQuENC)
        Me.TabEncodersOptions.TabPages.Remove(Me.TabHCEnc)
        Me.TabEncodersOptions.TabPages.Remove(Me.TabVSO)
        Me.TabEncodersOptions.TabPages.Remove(Me.TabFFMPEG)


        Select Case Me.Encoder.SelectedIndex
            Case 0, 1 'cce
                Me.TabEncodersOptions.TabPages.Add(Me.TabCCE)

                ' Both tests use pass1. When pass1 is checked, roba is on and the bitrate box is
                ' off; otherwise the reverse, and the DVD5 controls are also enabled.
                If pass1.Checked = True Then
                    Me.roba.Enabled = True
                Else
                    Me.roba.Enabled = False
                End If
                If pass1.Checked = True Then
                    Me.Label22.Enabled = False
                    Me.txtBitrate.Enabled = False
                Else
                    Me.Label22.Enabled = True
                    Me.txtBitrate.Enabled = True
                    Me.lDVD5.Enabled = True
                    Me.DVD5.Enabled = True
                End If

                ' The join factor is enabled only with more than one job and joining checked. This
                ' branch never disables it, so otherwise it keeps its earlier state.
                If (Me.jobsList.Items.Count > 1 And Me.JuntarJobs.Checked = True) Then
                    Me.joinQLabel.Enabled = True
                    Me.JoinQFactor.Enabled = True
                End If
                Me.Label21.Enabled = True
                Me.dropBitrate.Enabled = True
                Me.gEspecial.Enabled = True
                Me.fazerMultiplex.Enabled = True
                Me.DVDAuthoring.Enabled = True
                Me.Button18.Enabled = True
                Me.series.Enabled = True
                Me.RadioButton4.Enabled = True
                Me.ProgressBar1.Visible = True
                ' FindStringExact returns -1 when the text is absent, and setting -1 clears the
                ' selection; here both texts exist in the ranges filled above.
                Me.subsize.SelectedIndex = Me.subsize.FindStringExact("47")
                Me.margem.SelectedIndex = Me.margem.FindStringExact("40")
                ' Every encoder forces the checkbox on. For indices 0 to 4, LegendasPrefs may turn
                ' it off again from the saved file.
                Me.legendasColadas.Checked = True
                Me.legendasColadas.Enabled = True
            Case 2, 3 'quenc, x264
                Me.TabEncodersOptions.TabPages.Add(Me.TabQuENC)
                Me.Label21.Enabled = True
                Me.dropBitrate.Enabled = True
                Me.Label22.Enabled = True
                Me.txtBitrate.Enabled = True
                Me.lDVD5.Enabled = True
                Me.DVD5.Enabled = True
                Me.joinQLabel.Enabled = False
                Me.JoinQFactor.Enabled = False
                Me.fazerMultiplex.Enabled = True
                Me.DVDAuthoring.Enabled = True
                Me.gEspecial.Enabled = True
                Me.Button18.Enabled = True
                Me.series.Enabled = True
                Me.RadioButton4.Enabled = True
                Me.ProgressBar1.Visible = True
                Me.subsize.SelectedIndex = Me.subsize.FindStringExact("47")
                Me.margem.SelectedIndex = Me.margem.FindStringExact("40")
                Me.legendasColadas.Checked = True
                Me.legendasColadas.Enabled = True
            Case 4 'HCEnc
                Me.TabEncodersOptions.TabPages.Add(Me.TabHCEnc)
                ' The quantizer controls follow pass1: enabled when it is checked, disabled
                ' otherwise.
                If pass1.Checked = True Then
                    Me.Label33.Enabled = True
                    Me.HCQuant.Enabled = True
                Else
                    Me.Label33.Enabled = False
                    Me.HCQuant.Enabled = False
                End If
                Me.Label21.Enabled = True
                Me.dropBitrate.Enabled = True
                Me.Label22.Enabled = True
                Me.txtBitrate.Enabled = True
                Me.lDVD5.Enabled = True
                Me.DVD5.Enabled = True
                Me.joinQLabel.Enabled = False
                Me.JoinQFactor.Enabled = False
                Me.fazerMultiplex.Enabled = True
                Me.DVDAuthoring.Enabled = True
                Me.gEspecial.Enabled = True
                Me.Button18.Enabled = True
                Me.series.Enabled = True
                Me.RadioButton4.Enabled = True
                Me.ProgressBar1.Visible = True
                Me.subsize.SelectedIndex = Me.subsize.FindStringExact("47")
                Me.margem.SelectedIndex = Me.margem.FindStringExact("40")
                Me.legendasColadas.Checked = True
                Me.legendasColadas.Enabled = True
            ' This branch turns off bitrate entry, multiplexing, authoring and the other job-level
            ' controls, and hides the progress bar. It also locks the subtitle checkbox on.
            Case 5 'VSO
                Me.TabEncodersOptions.TabPages.Add(Me.TabVSO)
                Me.Label21.Enabled = False
                Me.dropBitrate.Enabled = False
                Me.Label22.Enabled = False
                Me.txtBitrate.Enabled = False
                Me.lDVD5.Enabled = True
                Me.DVD5.Enabled = True
                Me.joinQLabel.Enabled = False
                Me.JoinQFactor.Enabled = False
                Me.fazerMultiplex.Enabled = False
                Me.DVDAuthoring.Enabled = False
                Me.gEspecial.Enabled = False
                Me.Button18.Enabled = False
                Me.series.Enabled = False
                Me.RadioButton4.Enabled = False
                Me.ProgressBar1.Visible = False
                Me.subsize.SelectedIndex = Me.subsize.FindStringExact("60")
                Me.margem.SelectedIndex = Me.margem.FindStringExact("0")
                Me.legendasColadas.Checked = True
                Me.legendasColadas.Enabled = False
            Case 6 'ffmpeg
                Me.TabEncodersOptions.TabPages.Add(Me.TabFFMPEG)
                Me.Label21.Enabled = False
                Me.dropBitrate.Enabled = False
                Me.Label22.Enabled = False
                Me.txtBitrate.Enabled = False
                Me.lDVD5.Enabled = False
                Me.DVD5.Enabled = False
                Me.joinQLabel.Enabled = False
                Me.JoinQFactor.Enabled = False
                Me.fazerMultiplex.Enabled = False
                Me.DVDAuthoring.Enabled = False
                Me.gEspecial.Enabled = False
                Me.Button18.Enabled = False
                Me.series.Enabled = False
                Me.RadioButton4.Enabled = False
                Me.ProgressBar1.Visible = False
                Me.subsize.SelectedIndex = Me.subsize.FindStringExact("47")
                Me.margem.SelectedIndex = Me.margem.FindStringExact("40")
                Me.legendasColadas.Checked = True
                Me.legendasColadas.Enabled = False
        End Select
        ' When the frame rate is above 29 and the source type is MKV, the region list is forced to
        ' its second entry and locked. And evaluates both operands.
        If AviInfo.frameRate > 29 And VideoGen.tipo = "MKV" Then
            Me.regiaoOutput.SelectedIndex = 1
            Me.regiaoOutput.Enabled = False
        Else
            Me.regiaoOutput.Enabled = True
        End If
        ' VSO and FFMPEG keep the defaults just set. For the others, the saved indices are applied
        ' against the lists this call filled.
        If Me.Encoder.SelectedIndex <= 4 Then LegendasPrefs()
    End Sub

    Private Sub Encoder_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Encoder.SelectedIndexChanged
        protegerEncoder()
    End Sub

    ''' <summary>
    ''' Mirrors UseNero_Click, so after either handler exactly one of the two burn flags is True.
    ''' The drive list that matches the chosen tool is enabled and the other is disabled.
    ''' </summary>
    Private Sub useImgBurn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles useImgBurn.Click
        If Me.useImgBurn.Checked = True Then
            Me.DVDDrives.Enabled = False
            Me.DVDRW.Enabled = True
            Me.burnWithNero = False
            Me.burnWithImgburn = True
        Else
            Me.DVDDrives.Enabled = True
            Me.DVDRW.Enabled = False
            Me.burnWithNero = True
            Me.burnWithImgburn = False
        End If
    End Sub

    Private Sub DVDDrives_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DVDDrives.SelectedIndexChanged
        ' Drive changes are forwarded only when erroNero is False.
        If Not erroNero Then Call DVDBurn.changeDrive(DVDDrives.SelectedIndex)
    End Sub

    Private Sub DVDRW_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DVDRW.SelectedIndexChanged
        ' Replaces the selected text with the first two characters of the chosen item; for
        ' example, an item starting "E: " yields "E:".
        Me.DVDRW.SelectedText = Strings.Left(CStr(Me.DVDRW.Items.Item(Me.DVDRW.SelectedIndex)), 2)
    End Sub

    ''' <summary>
    ''' Unlike Button10_Click, this stores the short path from GetDosPath when it returns a
    ''' non-empty string, and falls back to the full file name otherwise.
    ''' </summary>
    Private Sub TextBox2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Click
        On Error Resume Next
        Dim dosPath As String = ""
        Dim openFileDialog1 As New OpenFileDialog
        If language = "english" Then
            openFileDialog1.Title = "Open chapters menu"
        Else
            openFileDialog1.Title = "Abrir o menu de capítulos"
        End If
        'Any directory
        openFileDialog1.InitialDirectory = "C:\"
        'Only #.MPG file
        openFileDialog1.Filter = "Menu (*.MPG) |*.MPG"
        openFileDialog1.FilterIndex = 2
        openFileDialog1.RestoreDirectory = False
        ' Cancelling leaves both TextBox2 and pathMenuCaps unchanged.
        If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.TextBox2.Text = openFileDialog1.FileName
            dosPath = GetDosPath(openFileDialog1.FileName)
            If dosPath <> "" Then
                pathMenuCaps = dosPath
            Else
                pathMenuCaps = openFileDialog1.FileName
            End If
        End If
        Me.Refresh()
        Me.Update()
    End Sub

#Region " Lidar com Nero "

    ''' <summary>
    ''' The gravacao control is enabled only when burn is both checked and enabled.
    ''' </summary>
    Private Sub burn_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.gravacao.Enabled = Me.burn.Checked And Me.burn.Enabled
    End Sub

    ''' <summary>
    ''' Checking this selects the drive list for the first tool and sets its flag; unchecking
    ''' selects the other tool. Either way, the two flags stay opposite.
    ''' </summary>
    Private Sub UseNero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseNero.Click
        If Me.UseNero.Checked = True Then
            Me.DVDDrives.Enabled = True
            Me.DVDRW.Enabled = False
            Me.burnWithNero = True
            Me.burnWithImgburn = False
        Else
            Me.DVDDrives.Enabled = False
            Me.DVDRW.Enabled = True
            Me.burnWithNero = False
            Me.burnWithImgburn = True
        End If
    End Sub

    ''' <summary>
    ''' The message language follows the shared language field. The full file name goes into
    ''' pathMenuCaps with no short-path conversion.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        On Error Resume Next
        Dim openFileDialog1 As New OpenFileDialog
        Dim msg6 As String = ""
        If language = "english" Then
            msg6 = "Open chapters menu"
        Else
            msg6 = "Abrir o menu de capítulos"
        End If
        openFileDialog1.Title = msg6
        'Any directory
        openFileDialog1.InitialDirectory = "C:\"
        'Only #.MPG file
        openFileDialog1.Filter = "Menu (*.MPG) |*.MPG"
        openFileDialog1.FilterIndex = 2
        openFileDialog1.RestoreDirectory = False
        If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.TextBox2.Text = openFileDialog1.FileName
            pathMenuCaps = openFileDialog1.FileName
        End If
        Me.Refresh()
        Me.Update()
    End Sub

    ''' <summary>
    ''' Builds the text and caption in the language chosen by the language field, then shows an
    ''' information box on the default desktop.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim msg1 As String = ""
        Dim msg2 As String = ""
        If language = "english" Then
            msg1 = "This is a freeware program but it takes a lot of my time." & vbCrLf & "If you want to contribute please use this PAYPAL account :" & vbCrLf & vbCrLf & "donations@mail.example"
            msg2 = "Donates"
        Else
            msg1 = "Este é um programa freeware mas ocupa muito do meu tempo." & vbCrLf & "Se desejar contribuir use a seguinte conta PAYPAL :" & vbCrLf & vbCrLf & "donations@mail.example"
            msg2 = "Donativos"
        End If
        MessageBox.Show(msg1, msg2, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
    End Sub

    ''' <summary>
    ''' Each click flips expand and switches the form between 857 and 692 pixels wide. The button
    ''' text shows which way the next click goes.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles jobsPanel.Click
        expand = Not (expand)
        If expand = True Then
            Me.jobsPanel.Text = "<<"
            Me.Width = 857
        Else
            Me.jobsPanel.Text = ">>"
            Me.Width = 692
        End If
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the first job whose pastaTrabalho equals path, or -1 when
    ''' none matches. For example, a match at job(2) returns 3.
    ''' </summary>
    Private Function PastaTrabalhoDuplicada(ByVal path As String) As Integer
        Dim duplicada As Boolean = False
        Dim spos As Integer = (-1)
        ' The empty check uses the visible job list, not the job array, so an empty list returns
        ' -1 without touching job.
        If Me.jobsList.Items.Count = 0 Then Return spos
        For i As Integer = 0 To job.Length - 1
            duplicada = (job(i).pastaTrabalho = path)
            If duplicada Then Return (i + 1)

        Next
        Return spos
    End Function

#End Region

End Class
