' Event handlers for the main form: they keep related encoding and subtitle controls consistent,
' apply the chosen priority to running child processes, show hover help balloons and open
' secondary windows. The shared language field picks English or Portuguese text for each balloon.
' audioBitrate and oldAudioBitrate hold the current audio bitrate and the one to restore.
' myProcess and myProcess2 are process handles set elsewhere in the class and stay Nothing until
' started. The job array is indexed in step with jobsList items. Several handlers use On Error
' Resume Next or an empty Catch, so a failing control update or priority change never interrupts
' the form.
Imports System.Management
Imports NERO
Imports ShellContextMenu
Imports scripts
Imports avi2iso.exportacao
Imports CDText.Renamer
Imports avi2iso.progress
Imports avi2iso.MenuMaker
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "XVID FASTPASS"
#End Region
#Region "NERO VARIABLES"
#End Region

#Region "CONS.JOBS"
    'Jobs Structure
#End Region

    Private Sub ToolStripButton2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ' Passes the current language to the update window; Show is non-modal, so the main form
        ' stays usable while it is open.
        Dim update As New update(language)
        update.Show()
    End Sub

    Private Sub StereoUpmix_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StereoUpmix.CheckedChanged
        ' With Resume Next, a failing assignment below is skipped and the remaining ones still
        ' run.
        On Error Resume Next
        ' Upmix and stereo boost are mutually exclusive. The AC3 boost control is only toggled
        ' when sourceAC3 is True; otherwise its state is left as it was.
        boostStereo.Enabled = Not StereoUpmix.Checked
        If sourceAC3 = True Then boostAC3.Enabled = Not StereoUpmix.Checked
        ' Upmix only counts when the box is both checked and enabled. If it is disabled while
        ' checked, the Else branch runs and the previous bitrate comes back.
        If StereoUpmix.Checked = True And StereoUpmix.Enabled = True Then
            ' Surround output uses a fixed 384. If "384" is missing from the list, FindStringExact
            ' returns -1 and the selection is cleared.
            audioBitrate = 384
            dropABit.SelectedIndex = dropABit.FindStringExact("384")
            LabelFunc.Enabled = True
            metodoUpmix.Enabled = True
        Else
            ' oldAudioBitrate must already hold the bitrate from before upmix was turned on.
            ' audioBitrate is converted to text implicitly for the exact-match search.
            audioBitrate = oldAudioBitrate
            dropABit.SelectedIndex = dropABit.FindStringExact(audioBitrate)
            LabelFunc.Enabled = False
            metodoUpmix.Enabled = False
        End If
    End Sub

    Private Sub StereoUpmix_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StereoUpmix.EnabledChanged
        On Error Resume Next
        ' EnabledChanged does not raise CheckedChanged, so this keeps the upmix method controls in
        ' step when other code enables or disables StereoUpmix.
        LabelFunc.Enabled = (StereoUpmix.Enabled = True) And (StereoUpmix.Checked = True)
        metodoUpmix.Enabled = (StereoUpmix.Enabled = True) And (StereoUpmix.Checked = True)
    End Sub

    Private Sub fastEncode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fastEncode.CheckedChanged
        On Error Resume Next
        ' Both branches select "8000", so the video bitrate ends up the same whichever way the box
        ' is toggled.
        If fastEncode.Checked = True Then
            dropBitrate.SelectedIndex = dropBitrate.FindStringExact("8000")
        Else
            dropBitrate.SelectedIndex = dropBitrate.FindStringExact("8000")
        End If
    End Sub

    Private Sub interlaced_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles interlaced.CheckedChanged
        On Error Resume Next
        If interlaced.Checked = True Then
            ' Checking selects encoding method index 1. Unchecking leaves whatever method is
            ' selected.
            metodoEncoding.SelectedIndex = 1
        End If
    End Sub

    Private Sub principal1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles principal1.SelectedIndexChanged
        ' The list order maps to priority classes: 0 AboveNormal, 1 BelowNormal, 2 High, 3 Normal,
        ' 4 RealTime, so the items must stay in that order. An index of -1 or above 4 changes
        ' nothing. Setting PriorityClass throws if the process has exited or access is denied, and
        ' the empty Catch swallows that.
        Try
            If Not IsNothing(myProcess) Then
                Select Case principal1.SelectedIndex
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
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub principal2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles principal2.SelectedIndexChanged
        ' Uses the same index-to-priority mapping as principal1, applied to the second process
        ' handle.
        Try
            If Not IsNothing(myProcess2) Then
                Select Case principal2.SelectedIndex
                    Case 0
                        myProcess2.PriorityClass = ProcessPriorityClass.AboveNormal
                    Case 1
                        myProcess2.PriorityClass = ProcessPriorityClass.BelowNormal
                    Case 2
                        myProcess2.PriorityClass = ProcessPriorityClass.High
                    Case 3
                        myProcess2.PriorityClass = ProcessPriorityClass.Normal
                    Case 4
                        myProcess2.PriorityClass = ProcessPriorityClass.RealTime
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub principal3_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles principal3.MouseHover
        ' The balloon is offset from the control by (+120, +300), both through Location and
        ' through the coordinates passed to ShowBaloonToolTip.
        BaloonToolTip1.Location = New Point(principal3.Location.X + 120, principal3.Location.Y + 300)
        If language = "english" Then BaloonToolTip1.ShowBaloonToolTip("Don't change if you don't know", principal3.Left + 120, principal3.Top + 300, True) Else BaloonToolTip1.ShowBaloonToolTip("Não altere se não sabe", principal3.Left + 120, principal3.Top + 300, True)
    End Sub

    Private Sub principal3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles principal3.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub principal3_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles principal3.SelectedIndexChanged
        ' Drives the same myProcess as principal1 with the same mapping, so whichever list changed
        ' last decides its priority.
        Try
            If Not IsNothing(myProcess) Then
                Select Case principal3.SelectedIndex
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
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub JoinQFactor_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles JoinQFactor.Scroll
        ' Loops up to the jobsList item count, so the job array needs at least that many entries.
        ' Negative slider values become the factor: -3 gives qfactor 3. Zero or any positive value
        ' gives 1.
        Dim i As Integer
        For i = 0 To jobsList.Items.Count - 1
            If JoinQFactor.Value < 0 Then
                job(i).qfactor = JoinQFactor.Value * -1
            Else
                job(i).qfactor = 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same slider mapping as JoinQFactor_Scroll but returns the value as a String through
    ''' implicit conversion: -5 gives "5" and 2 gives "1".
    ''' </summary>
    Private Function getJobsQFactor() As String
        On Error GoTo Err
        Dim i As Integer
        If JoinQFactor.Value < 0 Then
            i = JoinQFactor.Value * -1
        Else
            i = 1
        End If
        ' Return leaves before the Err label, so "10" is returned only when reading the slider
        ' raises an error.
        Return i
Err:
        Return 10
    End Function

    Private Sub matrixHCEnc_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles matrixHCEnc.MouseHover
        ' Same placement pattern as the other balloons, with an offset of (+140, +240) from the
        ' control.
        BaloonToolTip1.Location = New Point(matrixHCEnc.Location.X + 140, matrixHCEnc.Location.Y + 240)
        If language = "english" Then BaloonToolTip1.ShowBaloonToolTip("Other than STANDARD can give better results", matrixHCEnc.Left + 140, matrixHCEnc.Top + 240, False) Else BaloonToolTip1.ShowBaloonToolTip("Se diferente de STANDARD pode melhorar resultado", matrixHCEnc.Left + 140, matrixHCEnc.Top + 240, False)
    End Sub

    Private Sub matrixHCEnc_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles matrixHCEnc.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub StereoUpmix_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles StereoUpmix.MouseHover
        BaloonToolTip1.Location = New Point(StereoUpmix.Location.X + 130, StereoUpmix.Location.Y + 70)
        If language = "english" Then BaloonToolTip1.ShowBaloonToolTip("Stereo to 5.1 Surround transformation", StereoUpmix.Left + 130, StereoUpmix.Top + 70, False) Else BaloonToolTip1.ShowBaloonToolTip("Transforma stereo para 5.1 surround", StereoUpmix.Left + 130, StereoUpmix.Top + 70, False)
    End Sub

    Private Sub StereoUpmix_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles StereoUpmix.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub metodoUpmix_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles metodoUpmix.MouseHover
        BaloonToolTip1.Location = New Point(metodoUpmix.Location.X + 130, metodoUpmix.Location.Y + 70)
        If language = "english" Then BaloonToolTip1.ShowBaloonToolTip("Select which is best for your ears", metodoUpmix.Left + 130, metodoUpmix.Top + 70, True) Else BaloonToolTip1.ShowBaloonToolTip("Escolher o que soar melhor nos ouvidos", metodoUpmix.Left + 130, metodoUpmix.Top + 70, True)
    End Sub

    Private Sub metodoUpmix_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles metodoUpmix.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub pass1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pass1.MouseHover
        BaloonToolTip1.Location = New Point(pass1.Location.X + 400, pass1.Location.Y + 140)
        If language = "english" Then BaloonToolTip1.ShowBaloonToolTip("More passes gives better quality", pass1.Left + 400, pass1.Top + 140, False) Else BaloonToolTip1.ShowBaloonToolTip("Mais passagens dá mais qualidade", pass1.Left + 400, pass1.Top + 140, False)
    End Sub

    Private Sub pass1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pass1.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub pass2_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pass2.MouseHover
        ' All four pass controls anchor the balloon to pass1, so the same message appears in one
        ' spot whichever pass control is hovered.
        BaloonToolTip1.Location = New Point(pass1.Location.X + 400, pass1.Location.Y + 140)
        If language = "english" Then BaloonToolTip1.ShowBaloonToolTip("More passes gives better quality", pass1.Left + 400, pass1.Top + 140, False) Else BaloonToolTip1.ShowBaloonToolTip("Mais passagens dá mais qualidade", pass1.Left + 400, pass1.Top + 140, False)
    End Sub

    Private Sub pass2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pass2.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub pass3_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pass3.MouseHover
        BaloonToolTip1.Location = New Point(pass1.Location.X + 400, pass1.Location.Y + 140)
        If language = "english" Then BaloonToolTip1.ShowBaloonToolTip("More passes gives better quality", pass1.Left + 400, pass1.Top + 140, False) Else BaloonToolTip1.ShowBaloonToolTip("Mais passagens dá mais qualidade", pass1.Left + 400, pass1.Top + 140, False)
    End Sub

    Private Sub pass3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pass3.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub pass4_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pass4.MouseHover
        BaloonToolTip1.Location = New Point(pass1.Location.X + 400, pass1.Location.Y + 140)
        If language = "english" Then BaloonToolTip1.ShowBaloonToolTip("More passes gives better quality", pass1.Left + 400, pass1.Top + 140, False) Else BaloonToolTip1.ShowBaloonToolTip("Mais passagens dá mais qualidade", pass1.Left + 400, pass1.Top + 140, False)
    End Sub

    Private Sub pass4_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pass4.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    Private Sub youtube_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles youtube.Click
        ' Each click creates a new window, so several can be open at once.
        Dim youtube As New vbYouTube
        youtube.Show()
    End Sub

    Private Sub legendasColadas_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles legendasColadas.CheckedChanged
        ' Checked sets colarLegendas True, disables vertical alignment, and enables the box size
        ' and both colour pickers. Unchecked reverses all of these.
        If legendasColadas.Checked = True Then
            'enabled - nao qnd legdascoladas = true
            Label12.Enabled = False
            alinhamentoVertical.Enabled = False
            colarLegendas = True
            'change default values para legdascoladas
            If Encoder.SelectedIndex = 5 Then subsize.SelectedIndex = subsize.FindStringExact("60") Else subsize.SelectedIndex = subsize.FindStringExact("47")
            margem.SelectedIndex = margem.FindStringExact("48")

            Label14.Enabled = True
            Label16.Enabled = True
            Label17.Enabled = True
            tamanhoCaixa.Enabled = True
            Mkc_ColorCombobox1.Enabled = True
            Mkc_ColorCombobox2.Enabled = True
        Else
            ' The font, GroupBox3 and subsize controls are enabled only here. The checked branch
            ' does not touch them, so they keep whatever state they had.
            Label10.Enabled = True
            fonteLegendas.Enabled = True
            GroupBox3.Enabled = True
            Label3.Enabled = True
            subsize.Enabled = True
            Label12.Enabled = True
            alinhamentoVertical.Enabled = True
            colarLegendas = False
            'change default values para legdas tipo old
            subsize.SelectedIndex = subsize.FindStringExact("32")
            margem.SelectedIndex = margem.FindStringExact("48")

            Label14.Enabled = False
            Label16.Enabled = False
            Label17.Enabled = False
            tamanhoCaixa.Enabled = False
            Mkc_ColorCombobox1.Enabled = False
            Mkc_ColorCombobox2.Enabled = False
        End If
    End Sub
End Class
