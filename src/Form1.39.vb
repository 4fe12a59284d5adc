Imports System.Management
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Shows a size hint for subsize, choosing one of three thresholds (55, 45 or 32) from the
    ''' encoder index and the legendasColadas box, in English or Portuguese.
    ''' </summary>
    Private Sub subsize_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles subsize.MouseHover
        ' The balloon is placed 120 pixels right of and 290 pixels below the control, e.g. a
        ' control at (10, 20) gets it at (130, 310).
        BaloonToolTip1.Location = New Point(subsize.Location.X + 120, subsize.Location.Y + 290)

        ' Any value of language other than "english" falls to the Portuguese branch, so a
        ' threshold changed in one branch must also be changed in the other.
        If language = "english" Then
            ' Encoder index 5 is checked before legendasColadas, so its size hint wins when both
            ' apply.
            If Encoder.SelectedIndex = 5 Then
                ' The Location set above and the coordinates passed here use the same offsets,
                ' because Left and Top equal Location.X and Location.Y for a control, so both must
                ' change together.
                BaloonToolTip1.ShowBaloonToolTip("Less than 55 will be very small in TV", (subsize.Left + 120), (subsize.Top + 290), True)
            ElseIf legendasColadas.Checked Then
                BaloonToolTip1.ShowBaloonToolTip("Less than 45 will be very small in TV", (subsize.Left + 120), (subsize.Top + 290), True)
            Else
                BaloonToolTip1.ShowBaloonToolTip("Less than 32 will be very small in TV", (subsize.Left + 120), (subsize.Top + 290), True)
            End If
        Else
            If Encoder.SelectedIndex = 5 Then
                BaloonToolTip1.ShowBaloonToolTip("Menos que 55 ficam pequenas na TV", (subsize.Left + 120), (subsize.Top + 290), True)
            ElseIf legendasColadas.Checked Then
                BaloonToolTip1.ShowBaloonToolTip("Menos que 45 ficam pequenas na TV", (subsize.Left + 120), (subsize.Top + 290), True)
            Else
                BaloonToolTip1.ShowBaloonToolTip("Menos que 32 ficam pequenas na TV", (subsize.Left + 120), (subsize.Top + 290), True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every MouseLeave handler here hides the same BaloonToolTip1, since one balloon serves all
    ''' the hovered controls.
    ''' </summary>
    Private Sub subsize_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles subsize.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    ''' <summary>
    ''' Uses the same 120 and 290 offsets as subsize, so margem at (30, 100) gets its balloon at
    ''' (150, 390), but passes False as the last argument.
    ''' </summary>
    Private Sub margem_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles margem.MouseHover
        BaloonToolTip1.Location = New Point(margem.Location.X + 120, margem.Location.Y + 290)

        If language = "english" Then
            ' The margin hint also depends on encoder index 5.
            If Encoder.SelectedIndex = 5 Then
                BaloonToolTip1.ShowBaloonToolTip("Greater than 0 will be very high", (margem.Left + 120), (margem.Top + 290), False)
            Else
                BaloonToolTip1.ShowBaloonToolTip("If 16:9 select values greater than 40", (margem.Left + 120), (margem.Top + 290), False)
            End If
        Else
            If Encoder.SelectedIndex = 5 Then
                BaloonToolTip1.ShowBaloonToolTip("Acima de 0 ficam muito altas", (margem.Left + 120), (margem.Top + 290), False)
            Else
                BaloonToolTip1.ShowBaloonToolTip("Se 16:9 seleccione acima de 40", (margem.Left + 120), (margem.Top + 290), False)
            End If
        End If

    End Sub

    Private Sub margem_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles margem.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    ''' <summary>
    ''' Keeps regiaoOutput in step with basicPAL: a click that leaves it checked selects PAL (0),
    ''' and one that leaves it unchecked selects NTSC (1).
    ''' </summary>
    Private Sub basicPAL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles basicPAL.Click
        If basicPAL.Checked Then
            ' regiaoOutput index 0 is PAL and 1 is NTSC; the NTSC handler uses the same mapping.
            regiaoOutput.SelectedIndex = 0
        Else
            regiaoOutput.SelectedIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Mirrors basicPAL_Click, with checked selecting index 1 and unchecked index 0, so the two
    ''' handlers never disagree on the mapping.
    ''' </summary>
    Private Sub basicNTSC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles basicNTSC.Click
        If basicNTSC.Checked Then
            regiaoOutput.SelectedIndex = 1
        Else
            regiaoOutput.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Uses a vertical offset of 80 instead of 290, and shows one message per language with no
    ''' encoder check.
    ''' </summary>
    Private Sub fastEncode_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles fastEncode.MouseHover
        BaloonToolTip1.Location = New Point(fastEncode.Location.X + 120, fastEncode.Location.Y + 80)

        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("It is very fast but only converts in 4:3", (fastEncode.Left + 120), (fastEncode.Top + 80), True)
        Else
            BaloonToolTip1.ShowBaloonToolTip("É bastante rápido mas apenas faz em 4:3", (fastEncode.Left + 120), (fastEncode.Top + 80), True)
        End If

    End Sub

    Private Sub fastEncode_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles fastEncode.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    ''' <summary>
    ''' With offsets of 700 and 50, JuntarJobs at (40, 400) gets its balloon at (740, 450).
    ''' </summary>
    Private Sub JuntarJobs_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles JuntarJobs.MouseHover
        BaloonToolTip1.Location = New Point(JuntarJobs.Location.X + 700, JuntarJobs.Location.Y + 50)

        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Joins different movies in a single DVD", (JuntarJobs.Left + 700), (JuntarJobs.Top + 50), True)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Junta vários filmes diferentes num único DVD", (JuntarJobs.Left + 700), (JuntarJobs.Top + 50), True)
        End If

    End Sub

    Private Sub JuntarJobs_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles JuntarJobs.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

    ''' <summary>
    ''' Loads the double-clicked job into the form by clearing it, calling loadJob for the selected
    ''' index and then rebuilding both trees from ListBox1 and ListBox2.
    ''' </summary>
    Private Sub jobsList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles jobsList.DoubleClick
        ' mostrar job

        On Error GoTo erroJob

        ' An empty list or no selection (SelectedIndex of -1) leaves the form as it is.
        If jobsList.Items.Count <= 0 Then Return

        ' SelectedIndex is -1 when no item is selected, and the next check turns that into a
        ' return.
        Dim jobNr As Integer = jobsList.SelectedIndex
        If jobNr < 0 Then Return

        ' The early returns above come before the cursor and tab changes, so they need no cleanup,
        ' but from here on any error must go through erroJob to undo these changes.
        Cursor.Current = Cursors.WaitCursor
        ' The tabs are disabled while the form is cleared and refilled, so nothing can be edited
        ' in a half-loaded state.
        TabProgramMain.Enabled = False

        ' The form is cleared before the job is loaded so nothing from the previous job is left
        ' over.
        limparForm(False)
        loadJob(jobNr, False)

        ' vídeos
        Me.TreeView1.Nodes.Clear()
        ' count is shared by both loops, and with an empty list the range 0 To -1 runs no
        ' iterations, so the tree stays empty.
        Dim count As Integer
        For count = 0 To (Me.ListBox1.Items.Count - 1)
            ' The item's position in ListBox1 is passed along with its text.
            construirArvore(CStr(Me.ListBox1.Items(count)), count)
        Next

        ' legendas
        Me.TreeView2.Nodes.Clear()
        For count = 0 To (Me.ListBox2.Items.Count - 1)
            ' Unlike the call to construirArvore, only the item's text is passed here, not its
            ' position.
            construirArvoreSubs(CStr(Me.ListBox2.Items(count)))
        Next

        ' Runs only after both trees are rebuilt, while the tabs are still disabled.
        protegerOutros(False, True)

        TabProgramMain.Enabled = True
        Cursor.Current = Cursors.Default

        ' Lets pending repaints run so the rebuilt trees show at once.
        Application.DoEvents()
        ' Exit Sub keeps a successful load from falling through into the error handler and showing
        ' the error message.
        Exit Sub

' Re-enables the tabs and restores the cursor so a failed load does not leave the form locked, but
' it does not roll back whatever was already cleared or loaded.
erroJob:
        TabProgramMain.Enabled = True
        Cursor.Current = Cursors.Default
        If language = "english" Then
            MessageBox.Show("The job could not be loaded: " & Err.Description)
        Else
            MessageBox.Show("Não foi possível carregar o job: " & Err.Description)
        End If

    End Sub

    ''' <summary>
    ''' Offsets of 720 and 150 put the balloon at (740, 310) for a list at (20, 160).
    ''' </summary>
    Private Sub jobsList_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles jobsList.MouseHover
        BaloonToolTip1.Location = New Point(jobsList.Location.X + 720, jobsList.Location.Y + 150)

        If language = "english" Then
            BaloonToolTip1.ShowBaloonToolTip("Double-click to Show. Right-click to Edit", (jobsList.Left + 720), (jobsList.Top + 150), True)
        Else
            BaloonToolTip1.ShowBaloonToolTip("Duplo-click para mostrar. Botão direito para editar", (jobsList.Left + 720), (jobsList.Top + 150), True)
        End If

    End Sub

    Private Sub jobsList_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles jobsList.MouseLeave
        BaloonToolTip1.Hide()
    End Sub

End Class
