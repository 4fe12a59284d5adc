' Watches for stuck external encoders and error dialogs, and drives the enable and disable rules
' of the main form's options, its chapter list, its language switch and its file pickers.
' Timer1_Tick calls TerminateCCE on every tick, which may kill a hung encoder process and then
' close at most one dialog found by its exact window title. The checkbox handlers form an
' authoring chain: muxing, then DVD compilation, then ISO image, then burning. Each handler
' recomputes the rest of that chain itself. Chapter text is kept in the shared DVDCaps field,
' which loadCapitulos and several handlers rebuild when their controls change.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on each Timer1 tick. It kills the tracked encoder process if it has stopped answering,
    ''' then looks for one known error or warning window and posts it a close message. Each call
    ''' closes at most the first window it finds. Later ticks close any other matching windows.
    ''' </summary>
    Private Sub TerminateCCE()

        ' Any failure, such as a process that exits between checks or a handle that is no longer
        ' valid, jumps to saida and ends the sub without an error.
        On Error GoTo saida
        ' Each title variable holds one exact caption to pass to FindWindow. The variants cover
        ' several languages and capitalisations of the same application-error title.
        Dim MyTitleCCE As String

        Dim MyTitleCCE1 As String
        Dim MyTitleCCE2 As String
        Dim MyTitleCCE3 As String
        Dim MyTitleCCE4 As String
        Dim MyTitleCCE5 As String
        Dim MyTitleCCE6 As String
        Dim MyTitleCCE7 As String
        Dim MyTitleCCE8 As String
        Dim MyTitleCCE9 As String
        Dim MyTitleCCE10 As String
        Dim MyTitleCCE11 As String
        Dim MyTitleCCE12 As String
        Dim MyTitleCCE13 As String
        Dim MyTitleCCE14 As String
        Dim MyTitleCCE15 As String
        Dim MyTitleCCE16 As String
        Dim MyTitleCCE17 As String
        Dim MyTitleXviD As String


        ' Encoder index 0 selects the cctspt.exe titles. Every other index uses the ccew.exe
        ' titles, so the same search list serves both executables.
        If Encoder.SelectedIndex = 0 Then
            MyTitleCCE = "cctspt.exe - Erro de aplicação"
            MyTitleCCE1 = "cctspt.exe - Erro de Aplicação"
            MyTitleCCE2 = "cctspt.exe - Application Error"
            MyTitleCCE3 = "cctspt.exe - Application error"
            MyTitleCCE4 = "cctspt.exe - Erro na Aplicação"
            MyTitleCCE5 = "cctspt.exe - Erro na aplicação"
            MyTitleCCE6 = "cctspt.exe - Erro da Aplicação"
            MyTitleCCE7 = "cctspt.exe - Erro da aplicação"
            MyTitleCCE8 = "cctspt.exe - Erro do aplicativo"
            MyTitleCCE9 = "cctspt.exe - Erro de aplicativo"
            MyTitleCCE10 = "cctspt.exe - Toepassingsfout"

            MyTitleCCE11 = "cctspt.exe - Erreur d'application"
            MyTitleCCE12 = "cctspt.exe - Sovellusvirhe"
            MyTitleCCE13 = "cctspt.exe - Fehler in Anwendung"
            MyTitleCCE14 = "cctspt.exe - Fehler in anwendung"
            MyTitleCCE15 = "cctspt.exe - Error de aplicación"
            MyTitleCCE16 = "cctspt.exe - Error de aplicacion"
            MyTitleCCE17 = "cctspt.exe - Errore di applicazione"

        Else
            MyTitleCCE = "ccew.exe - Erro de aplicação"
            MyTitleCCE1 = "ccew.exe - Erro de Aplicação"
            MyTitleCCE2 = "ccew.exe - Application Error"
            MyTitleCCE3 = "ccew.exe - Application error"
            MyTitleCCE4 = "ccew.exe - Erro na Aplicação"
            MyTitleCCE5 = "ccew.exe - Erro na aplicação"
            MyTitleCCE6 = "ccew.exe - Erro da Aplicação"
            MyTitleCCE7 = "ccew.exe - Erro da aplicação"
            MyTitleCCE8 = "ccew.exe - Erro do aplicativo"
            MyTitleCCE9 = "ccew.exe - Erro de aplicativo"
            MyTitleCCE10 = "ccew.exe - Toepassingsfout"

            MyTitleCCE11 = "ccew.exe - Erreur d'application"
            MyTitleCCE12 = "ccew.exe - Sovellusvirhe"
            MyTitleCCE13 = "ccew.exe - Fehler in Anwendung"
            MyTitleCCE14 = "ccew.exe - Fehler in anwendung"
            MyTitleCCE15 = "ccew.exe - Error de aplicación"
            MyTitleCCE16 = "ccew.exe - Error de aplicacion"
            MyTitleCCE17 = "ccew.exe - Errore di applicazione"

        End If


        ' This test is separate from the title choice above. It checks the file name the process
        ' was actually started with, so a tracked process running either executable counts as an
        ' encoder.
        Dim erroCCE As Boolean = (InStr(myProcess.StartInfo.FileName, "cctspt.exe") <> 0) Or (InStr(myProcess.StartInfo.FileName, "ccew.exe") <> 0)

        If Not IsNothing(myProcess) Then
            ' All four conditions are needed: the process is still alive, it is one of the
            ' encoders, it does not answer window messages, and it has a window. A busy but
            ' responsive encoder is never killed. A process without a window answers, as Windows
            ' reports it (Mono's Responding is always False).
            If Not myProcess.HasExited And erroCCE And Not myProcess.Responding And myProcess.MainWindowHandle <> IntPtr.Zero Then
                ' The process is killed and then disposed. After this, myProcess still refers to a
                ' disposed object, which other code must allow for.
                myProcess.Kill()
                myProcess.Dispose()
            End If
        End If

        ' Holds the window handle as an Integer. A value of 0 means no window was found.
        Dim VB2008Form As Integer


        ' Each FindWindow call with a Nothing class name matches a top-level window by its whole
        ' title and returns 0 when there is none. Each deeper level runs only when every title
        ' before it failed. Example: if only "ccew.exe - Application Error" is open, the first two
        ' lookups return 0, the third returns its handle, and all later lookups are skipped.
        VB2008Form = FindWindow(vbNullString, MyTitleCCE)
        If VB2008Form = 0 Then
            VB2008Form = FindWindow(vbNullString, MyTitleCCE1)
            If VB2008Form = 0 Then
                VB2008Form = FindWindow(vbNullString, MyTitleCCE2)
                If VB2008Form = 0 Then
                    VB2008Form = FindWindow(vbNullString, MyTitleCCE3)
                    If VB2008Form = 0 Then
                        VB2008Form = FindWindow(vbNullString, MyTitleCCE4)
                        If VB2008Form = 0 Then
                            VB2008Form = FindWindow(vbNullString, MyTitleCCE5)
                            If VB2008Form = 0 Then
                                VB2008Form = FindWindow(vbNullString, MyTitleCCE6)
                                If VB2008Form = 0 Then
                                    VB2008Form = FindWindow(vbNullString, MyTitleCCE7)
                                    If VB2008Form = 0 Then
                                        VB2008Form = FindWindow(vbNullString, MyTitleCCE8)
                                        If VB2008Form = 0 Then
                                            VB2008Form = FindWindow(vbNullString, MyTitleCCE9)
                                            If VB2008Form = 0 Then
                                                VB2008Form = FindWindow(vbNullString, MyTitleCCE10)
                                                If VB2008Form = 0 Then
                                                    VB2008Form = FindWindow(vbNullString, MyTitleCCE11)
                                                    If VB2008Form = 0 Then
                                                        VB2008Form = FindWindow(vbNullString, MyTitleCCE12)
                                                        If VB2008Form = 0 Then
                                                            VB2008Form = FindWindow(vbNullString, MyTitleCCE13)
                                                            If VB2008Form = 0 Then
                                                                VB2008Form = FindWindow(vbNullString, MyTitleCCE14)
                                                                If VB2008Form = 0 Then
                                                                    VB2008Form = FindWindow(vbNullString, MyTitleCCE15)
                                                                    If VB2008Form = 0 Then
                                                                        VB2008Form = FindWindow(vbNullString, MyTitleCCE16)
                                                                        If VB2008Form = 0 Then
                                                                            ' After the sixteen encoder titles, the search also
                                                                            ' tries status and warning windows from other tools,
                                                                            ' then the Italian title, and last a generic
                                                                            ' "Microsoft Windows" caption. Changing this order
                                                                            ' changes which window is closed first when several
                                                                            ' are open.
                                                                            MyTitleXviD = "XviD Status"
                                                                            VB2008Form = FindWindow(vbNullString, MyTitleXviD)
                                                                            If VB2008Form = 0 Then
                                                                                MyTitleXviD = "VirtualDub Warning"
                                                                                VB2008Form = FindWindow(vbNullString, MyTitleXviD)
                                                                                If VB2008Form = 0 Then
                                                                                    VB2008Form = FindWindow(vbNullString, MyTitleCCE17)
                                                                                    If VB2008Form = 0 Then
                                                                                        MyTitleXviD = "Microsoft Windows"
                                                                                        VB2008Form = FindWindow(vbNullString, MyTitleXviD)
                                                                                        If VB2008Form = 0 Then
                                                                                            ' If no title matched, the sub returns here, so the
                                                                                            ' post below only runs with a handle that is not
                                                                                            ' zero.
                                                                                            Exit Sub

                                                                                        End If
                                                                                    End If
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        If VB2008Form <> 0 Then
            ' Message 16 is the Windows WM_CLOSE message. PostMessage queues it and returns at
            ' once, so the timer thread never waits on the dialog's owner.
            Call PostMessage(VB2008Form, 16, 0, 0)
        End If
' Both the normal path and the error path end here with no other cleanup.
saida:
        Exit Sub
    End Sub

    ''' <summary>
    ''' The timer interval and its start and stop are set elsewhere. This handler only forwards each
    ''' tick to the watchdog.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        TerminateCCE()

    End Sub

    ''' <summary>
    ''' The bitrate is only recalculated when at least one input file is listed. With an empty list,
    ''' changing the region does nothing.
    ''' </summary>
    Private Sub regiaoOutput_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles regiaoOutput.SelectedIndexChanged
        If ListBox1.Items.Count = 0 Then
            Exit Sub
        Else
            calcBitrate()
        End If
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        ' Reads the first input entry. The upper-cased four-character suffix check means names
        ' such as "clip.avi" and "CLIP.AVI" both pass, while any other extension leaves Button2
        ' unchanged.
        If UCase(Microsoft.VisualBasic.Right(ListBox1.Items.Item(0), 4)) <> ".AVI" Then Exit Sub
        ' Button2 is the "Avi Frames" button. It is only touched here once the first input has
        ' been shown to be an AVI file.
        Button2.Enabled = Not IsNothing(TreeView1.SelectedNode.Index)

    End Sub

    ''' <summary>
    ''' Opens the settings window without blocking this form. If the window cannot be created, saida
    ''' ends the sub silently.
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error GoTo saida
        Dim frmSettings As New Config(language)
        frmSettings.Show()
saida:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Builds the help file path from startupfolder and ensures it ends with a backslash before the
    ''' file name is appended.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Dim helpPath As String = startupfolder

        If Microsoft.VisualBasic.Right(helpPath, 1) <> "\" Then
            helpPath = helpPath & "\"
        End If

        ' Only the exact value "english" selects the English help file. Every other language value
        ' gets the Portuguese one.
        If language = "english" Then
            Help.ShowHelpIndex(Me, helpPath & "\help_eng.chm")
        Else
            Help.ShowHelpIndex(Me, helpPath & "\help_por.chm")
        End If
    End Sub

    ''' <summary>
    ''' Setting Enabled on a checkbox does not raise its CheckedChanged event, so this handler
    ''' recomputes the whole chain below it rather than relying on the other handlers. Each
    ''' dependent control needs its parent both checked and enabled. Example: unchecking muxing
    ''' disables DVDAuthoring, so every control after it turns off even if DVDAuthoring stays
    ''' checked.
    ''' </summary>
    Private Sub fazerMultiplex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fazerMultiplex.CheckedChanged
        On Error Resume Next
        ' On Error Resume Next lets the remaining assignments run even if one control fails.
        DVDAuthoring.Enabled = fazerMultiplex.Checked
        GroupBox17.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled
        RadioButton4.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled
        incluirUserCaps.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled
        userTempo.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled
        Label19.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled
        series.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled
        Button18.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled
        fazerISO.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled

        ' The last two links of the chain are ISO, which enables burning, and burning, which
        ' enables gravacao. Both follow the same checked-and-enabled rule.
        burn.Enabled = fazerISO.Enabled And fazerISO.Checked
        gravacao.Enabled = burn.Enabled And burn.Checked

    End Sub

    ''' <summary>
    ''' Runs when DVD compilation is toggled and recomputes everything that depends on it. Here
    ''' GroupBox17 follows RadioButton4 rather than DVDAuthoring directly, so the menu group only
    ''' opens when that radio option is also checked.
    ''' </summary>
    Private Sub DVDAuthoring_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DVDAuthoring.CheckedChanged
        On Error Resume Next
        ' fazerISO follows only the Checked state. The Enabled state of DVDAuthoring is already
        ' covered by the muxing handler.
        fazerISO.Enabled = DVDAuthoring.Checked
        RadioButton4.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled
        GroupBox17.Enabled = RadioButton4.Checked And RadioButton4.Enabled
        incluirUserCaps.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled
        userTempo.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled
        Label19.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled
        series.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled
        Button18.Enabled = DVDAuthoring.Checked And DVDAuthoring.Enabled


        burn.Enabled = fazerISO.Enabled And fazerISO.Checked
        gravacao.Enabled = burn.Enabled And burn.Checked

    End Sub

    ''' <summary>
    ''' Toggling the ISO option enables or disables burning, and burning in turn enables or disables
    ''' gravacao when burning is checked.
    ''' </summary>
    Private Sub fazerISO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fazerISO.CheckedChanged

        On Error Resume Next
        ' burn is enabled whenever fazerISO is checked, whether or not fazerISO itself is enabled.
        burn.Enabled = fazerISO.Checked
        gravacao.Enabled = burn.Enabled And burn.Checked

    End Sub

    ''' <summary>
    ''' Turns the burning options on or off as a group when the burn checkbox changes.
    ''' </summary>
    Private Sub burn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles burn.CheckedChanged
        On Error Resume Next
        gravacao.Enabled = burn.Checked

        ' The Nero option also stays disabled while erroNero is True, even when burning is
        ' checked.
        UseNero.Enabled = burn.Checked And Not erroNero
        DVDDrives.Enabled = burn.Checked
        velocidade.Enabled = burn.Checked

    End Sub

    ''' <summary>
    ''' Mirrors the checkbox into the manterTemporarios field, which other code reads to decide
    ''' whether temporary files are kept.
    ''' </summary>
    Private Sub temporarios_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles temporarios.CheckedChanged
        On Error Resume Next
        If temporarios.Checked Then
            manterTemporarios = True
        Else
            manterTemporarios = False

        End If

    End Sub

    ''' <summary>
    ''' Turns a colour into a "&amp;H00" prefix followed by two hex digits each for blue, green and
    ''' red, in that order. The alpha channel of the input is ignored.
    ''' </summary>
    Private Function ColorHex(ByVal i_color As System.Drawing.Color) As String
        On Error Resume Next
        Dim Red As String
        Dim Green As String
        Dim Blue As String
        ' VB's Hex gives the shortest form with no leading zero, so values below 16 come back as
        ' one digit. The three padding checks below give each channel exactly two digits.
        Red = Hex(i_color.R)
        Green = Hex(i_color.G)
        Blue = Hex(i_color.B)

        If Red.Length = 1 Then
            Red = "0" & Red
        End If
        If Green.Length = 1 Then
            Green = "0" & Green
        End If
        If Blue.Length = 1 Then
            Blue = "0" & Blue
        End If

        ' Example: red 255, green 10, blue 200 give "FF", "A" padded to "0A", and "C8", so the
        ' result is "&H00C80AFF".
        Return "&H00" & Blue & Green & Red
    End Function

    ''' <summary>
    ''' Stores the subtitle text colour in the hex form built by ColorHex.
    ''' </summary>
    Private Sub Mkc_ColorCombobox1_SelectedColorChanged(ByVal SelectedColor As System.Drawing.Color) Handles Mkc_ColorCombobox1.SelectedColorChanged
        v_corlegendas = ColorHex(SelectedColor)
    End Sub

    ''' <summary>
    ''' Stores the subtitle outline (box) colour in the same hex form.
    ''' </summary>
    Private Sub Mkc_ColorCombobox2_SelectedColorChanged(ByVal SelectedColor As System.Drawing.Color) Handles Mkc_ColorCombobox2.SelectedColorChanged
        v_corcaixa = ColorHex(SelectedColor)
    End Sub

    ''' <summary>
    ''' Reads the duration of every input file into duracoes, then chooses how the DVDCaps chapter
    ''' string is built from the current chapter options.
    ''' </summary>
    Private Sub loadCapitulos()
        On Error GoTo saida

        ' The array is resized to one slot per input file. With no files the range is 0 To -1,
        ' which gives an empty array, and the loop below does not run.
        ReDim duracoes(0 To (ListBox1.Items.Count - 1))

        Dim i As Integer
        For i = 0 To ListBox1.Items.Count - 1
            ' The extra parentheses around i pass a copy of the loop counter, so getDuracao cannot
            ' change it even if it takes its argument ByRef.
            duracoes(i) = getDuracao((i))
            ' For inputs other than AVI, each duration is added to VideoGen.PlayTime. The value is
            ' added to whatever PlayTime already holds and is not reset here.
            If otherThanAVI Then VideoGen.PlayTime = VideoGen.PlayTime + duracoes(i)

        Next

        ' The chapter sources are tried in priority order. RadioButton4 comes first, and mnuCaps
        ' picks between capsMenuSeries and capitulos. After that come user-interval chapters, then
        ' series chapters.
        If RadioButton4.Checked And Not mnuCaps.Checked Then
            DVDCaps = capitulos()

        ElseIf RadioButton4.Checked And mnuCaps.Checked Then
            DVDCaps = capsMenuSeries()

        ElseIf incluirUserCaps.Checked Then
            DVDCaps = UserCaps()
        ElseIf series.Checked Then
            DVDCaps = capsSeries()

        ElseIf Not RadioButton4.Checked And Not incluirUserCaps.Checked And Not series.Checked Then
            ' With none of these options checked, the DVD gets a single chapter at the start,
            ' "00:00:00". The final Else gives the same result.
            DVDCaps = "00:00:00"
        Else
            DVDCaps = "00:00:00"
        End If

        Exit Sub

' Any error while reading durations or building chapters leaves the single start chapter
' "00:00:00" in place.
saida:
        DVDCaps = "00:00:00"
        Exit Sub
    End Sub

    ''' <summary>
    ''' Opens the chapter editor with the current DVDCaps text, passing this form so the editor can
    ''' work with it while shown without blocking.
    ''' </summary>
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        Dim frmChapters1 As New frmChapters(Me, DVDCaps, language)
        frmChapters1.Show()

    End Sub

    ''' <summary>
    ''' Checking the option enables the interval controls and rebuilds chapters at that interval
    ''' right away.
    ''' </summary>
    Private Sub incluirUserCaps_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles incluirUserCaps.CheckedChanged
        On Error Resume Next
        If incluirUserCaps.Checked Then
            userTempo.Enabled = True
            Label19.Enabled = True
            DVDCaps = UserCaps()
        Else
            ' Unchecking only disables the interval controls. DVDCaps keeps whatever chapter text
            ' it already had.
            userTempo.Enabled = False
            Label19.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Chapters are rebuilt with capsSeries on every change, whether the box was checked or
    ''' unchecked.
    ''' </summary>
    Private Sub series_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles series.CheckedChanged
        DVDCaps = capsSeries()
    End Sub

    ''' <summary>
    ''' Choosing a new interval in minutes rebuilds the interval-based chapters at once.
    ''' </summary>
    Private Sub userTempo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles userTempo.SelectedIndexChanged
        DVDCaps = UserCaps()

    End Sub

    ''' <summary>
    ''' Sets every visible caption for the chosen language. Only "english" gives English text. Any
    ''' other value gives the Portuguese text in the Else branch.
    ''' </summary>
    Private Sub setAppLanguage()
        If language = "english" Then
            Button5.Text = "Start"
            Button6.Text = "Cancel"
            Button7.Text = "Credits"
            Button16.Text = "Help"
            Button14.Text = "Clear Form"


            ' The window title string is the same in both branches.
            Me.Text = "AVI2ISO Versão 2.09.00 - RC1"

            ToolStripButton1.Text = "Image"
            ToolStripButton4.Text = "Setup"
            ToolStripButton1.ToolTipText = "Image definitions"
            ToolStripButton4.ToolTipText = "Program configuration"

            TabInputs.Text = "Inputs"
            TabCodificacao1.Text = "Video Encoding"
            TabCodificacao2.Text = "Audio Encoding"
            TabAuthoring.Text = "Authoring"
            TabMenus.Text = "Menus/Chapters"
            TabLegendas.Text = "Subtitles"
            TabLog.Text = "Log"


            Label27.Text = "If CCE encoder doesn't work for you, select another"
            Label28.Text = "If QuENC / FreeEnc encoder doesn't work for you, select another"
            Label29.Text = "If HCEnc encoder doesn't work for you, select another"
            Label30.Text = "If VSO encoder doesn't work for you, select another"
            Label31.Text = "If FFMPEG encoder doesn't work for you, select another"

            GroupBox1.Text = "Video files of type AVI, MPG, RMVB, WMV, MKV or FLV"
            Button1.Text = "Add"
            Button1.TextAlign = ContentAlignment.MiddleCenter
            Button21.Text = "Remove"
            Button3.Text = "Add"
            Button3.TextAlign = ContentAlignment.MiddleCenter
            Button4.Text = "Remove"
            Button2.Text = "Avi Frames"

            GroupBox2.Text = "Subtitles (optional)"
            GroupBox8.Text = "Encoding"
            GroupBox18.Text = "Advanced Options"
            optionsAudio.Text = "Audio"
            gEspecial.Text = "Special options"

            pass1.Text = "1 PASS (OPV)"
            pass2.Text = "2 PASS"
            pass3.Text = "3 PASS"
            pass4.Text = "4 PASS"
            roba.Text = "Use size prediction"

            Label1.Text = "Working folder"
            Label2.Text = "Encoder"
            Label11.Text = "Method"
            Label7.Text = "External Audio (optional)"
            Label8.Text = "Region"

            dualcore.Text = "Multi-core system (CPU) - Threads"
            lP1.Text = "Video"
            lP2.Text = "Audio"
            lP3.Text = "Others"
            usarVDUB.Text = "Use VDUB to decompress MP3 audio (->PCM)"

            label_qfactor.Text = "QFactor"
            Label23.Text = "Matrix"
            Label25.Text = "Matrix"

            Button8.Text = "Browse"
            Button17.Text = "Browse"

            EclCCE.Text = "Use EclCCE"
            ajustarMatriz.Text = "Adjust"

            LabelFunc.Text = "Method"

            bestQuality.Text = "Best Quality"
            extremeQ.Text = "Extreme"
            trellis.Text = "Trellis ( Improves quality )"
            interlaced.Text = "DeInterlace"
            hcSilent.Text = "Silent encoding ( marginal speed gain )"

            keepMatroska.Text = "(MKV) Keep Matroska original audio (AC3/DTS)"

            GroupBox13.Text = "Authoring"
            gravacao.Text = "DVD Burning"
            fazerMultiplex.Text = "Muxing audio and video"
            DVDAuthoring.Text = "Make DVD compilation"
            fazerISO.Text = "Make DVD Image (ISO)"
            burn.Text = "Burn DVD"
            Label15.Text = "Speed"
            UseNero.Text = "Use Nero"

            useImgBurn.Text = "Use IMGBURN"

            construirMenus.Text = "Customize menus"
            incluirUserCaps.Text = "Include chapters for each"
            series.Text = "Include chapters for episodes/series ( without menu )"
            Label19.Text = "minutes"
            Label9.Text = "Full path to customized main menu"
            Label5.Text = "Full path to customized chapters menu"

            Button18.Text = "Edit Chapters"

            Button11.Text = "Browse"


            Button10.Text = "Browse"


            mnuCaps.Text = "Adjust chapters for series"

            GroupBox3.Text = "System font preview"
            GroupBox11.Text = "Properties"
            useDic.Text = "Apply dictionary to subtitles"
            btnDic.Text = "Dictionary"

            remItalics.Text = "Remove Italics...<I>...</I>"

            Label10.Text = "Use Font"
            Label4.Text = "Bottom margin"
            Label3.Text = "Font size"
            Label17.Text = "Outline size"
            Label13.Text = "Horizontal alignment"
            Label12.Text = "Vertical alignment"
            Label14.Text = "Font color"
            Label16.Text = "Outline color"

            legendasColadas.Text = "Fixed Subtitles ( permanent )"

            ' The English font-size and outline labels are shorter, so they are moved right and
            ' narrowed. The Portuguese branch uses wider labels placed further left.
            Label3.Location = New Point(230, 30)
            Label17.Location = New Point(395, 30)
            Label3.Width = 51
            Label17.Width = 63


            JuntarJobs.Text = "Join All Jobs"
            joinQLabel.Text = "Ratio Quality"

            GroupBox4.Text = "Jobs list"
            Button12.Text = "Update"
            shutdown.Text = "Shutdown PC"
            temporarios.Text = "Keep temporaries"
        Else
            Button5.Text = "Iniciar"
            Button6.Text = "Cancelar"
            Button7.Text = "Créditos"
            Button16.Text = "Ajuda"
            Button14.Text = "Limpar Form"

            Me.Text = "AVI2ISO Versão 2.09.00 - RC1"

            ToolStripButton1.Text = "Imagem"
            ToolStripButton4.Text = "Configurações"
            ToolStripButton1.ToolTipText = "Definições da imagem"
            ToolStripButton4.ToolTipText = "Setup do programa"

            TabInputs.Text = "Inputs"
            TabCodificacao1.Text = "Codificação Vídeo"
            TabCodificacao2.Text = "Codificação Audio"
            TabAuthoring.Text = "Authoring"
            TabMenus.Text = "Menus/Capítulos"
            TabLegendas.Text = "Legendas"
            TabLog.Text = "Relatório"

            Label27.Text = "Se o CCE encoder não funcionar, escolha outro"
            Label28.Text = "Se o QuENC / FreeEnc não funcionar, escolha outro"
            Label29.Text = "Se HCEnc encoder não funcionar, escolha outro"
            Label30.Text = "Se o VSO encoder não funcionar, escolha outro"
            Label31.Text = "Se o FFMPEG encoder não funcionar, escolha outro"

            GroupBox1.Text = "Ficheiros de vídeo do tipo AVI, MPG, RMVB, WMV, MKV or FLV"
            Button1.Text = "Adicionar"
            Button1.TextAlign = ContentAlignment.MiddleRight
            Button21.Text = "Remover"
            Button2.Text = "Avi Frames"
            Button3.Text = "Adicionar"
            Button3.TextAlign = ContentAlignment.MiddleRight
            Button4.Text = "Remover"
            GroupBox2.Text = "Legendas (opcional)"
            GroupBox8.Text = "Codificação"
            optionsAudio.Text = "Audio"

            GroupBox18.Text = "Opções Avançadas"
            gEspecial.Text = "Opções especiais"
            pass1.Text = "1 Passagem (OPV)"
            pass2.Text = "2 Passagens"
            pass3.Text = "3 Passagens"
            pass4.Text = "4 Passagens"
            Label1.Text = "Pasta de trabalho"
            Label2.Text = "Encoder"
            Label11.Text = "Método"
            Label7.Text = "Audio Externo (opcional)"
            Label8.Text = "Região"

            dualcore.Text = "Sistemas Multi-core (CPU) - Processos"
            lP1.Text = "Vídeo"
            lP2.Text = "Audio"
            lP3.Text = "Outros"
            usarVDUB.Text = "Usar VDUB para descomprimir audio MP3 (->PCM)"

            label_qfactor.Text = "QFactor"
            Label23.Text = "Matriz"
            Label25.Text = "Matrix"

            Button8.Text = "Procurar"
            Button17.Text = "Procurar"

            EclCCE.Text = "Usar EclCCE"
            ajustarMatriz.Text = "Ajustar"

            LabelFunc.Text = "Método"
            roba.Text = "Usar simulação"

            bestQuality.Text = "Qualidade boa"
            extremeQ.Text = "Extremo"
            trellis.Text = "Trellis ( Aumenta a qualidade )"
            interlaced.Text = "DeInterlace"
            hcSilent.Text = "Codificar em silêncio ( ganho marginal na velocidade )"

            keepMatroska.Text = "(MKV) Manter audio Matroska original (AC3/DTS)"

            GroupBox13.Text = "Authoring"
            gravacao.Text = "DVD Burning"
            fazerMultiplex.Text = "Juntar audio e vídeo"
            DVDAuthoring.Text = "Compilar o DVD"
            fazerISO.Text = "Fazer Imagem DVD (ISO)"
            burn.Text = "Queimar DVD"

            Label15.Text = "Velocidade"
            UseNero.Text = "Usar o Nero"
            useImgBurn.Text = "Usar o IMGBURN"

            construirMenus.Text = "Personalizar menus"
            incluirUserCaps.Text = "Incluir capítulos a cada"

            series.Text = "Incluir capítulos para episódios/series ( sem menu )"
            Label19.Text = "minutos"
            Label9.Text = "Caminho completo do menu principal"
            Label5.Text = "Caminho completo do menu de capítulos"

            Button18.Text = "Editar Capítulos"
            Button11.Text = "Procurar"
            Button10.Text = "Procurar"

            mnuCaps.Text = "Ajustar capítulos para séries"

            GroupBox3.Text = "Preview do estilo da fonte"
            GroupBox11.Text = "Propriedades"

            useDic.Text = "Aplicar dicionário às legendas"
            btnDic.Text = "Dicionário"


            remItalics.Text = "Remover Itálicos...<I>...</I>"

            Label10.Text = "Usar Fonte"
            Label4.Text = "Margem inferior"
            Label3.Text = "Tamanho da fonte"
            Label17.Text = "Tamanho moldura"
            Label13.Text = "Alinhamento horizontal"
            Label12.Text = "Alinhamento vertical"
            Label14.Text = "Cor da fonte"
            Label16.Text = "Cor da moldura"

            legendasColadas.Text = "Legendas FIXAS ( PERMANENTES )"

            ' Example: "Tamanho da fonte" needs a width of 91 where "Font size" needs 51, so
            ' Label3 starts at x 191 instead of 230.
            Label3.Location = New Point(191, 30)
            Label17.Location = New Point(364, 30)
            Label3.Width = 91
            Label17.Width = 93

            JuntarJobs.Text = "Juntar os Jobs"
            joinQLabel.Text = "Rácio Qualidade"
            GroupBox4.Text = "Lista de Jobs"
            Button12.Text = "Alterar"
            shutdown.Text = "Desligar o PC"
            temporarios.Text = "Manter temporários"


        End If

    End Sub

    ''' <summary>
    ''' The language is kept only in a field, and Application.Restart starts a new process.
    ''' Preferences must therefore be saved first, or the new process would start with the old
    ''' language.
    ''' </summary>
    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        language = "english"
        guardarPreferencias()
        Application.Restart()

    End Sub

    ''' <summary>
    ''' Same sequence as the English button, but stores "portuguese" before the restart.
    ''' </summary>
    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        language = "portuguese"
        guardarPreferencias()
        Application.Restart()

    End Sub

    ''' <summary>
    ''' Lets the user pick an external AC3 or DTS audio file. audioExterno is only changed when the
    ''' dialog returns OK, so cancelling keeps the previous path.
    ''' </summary>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click

        On Error Resume Next

        Dim dialog As New OpenFileDialog()
        Dim myTitle As String
        myTitle = ""
        If language = "english" Then
            myTitle = "Open external audio"
        Else
            myTitle = "Abrir audio externo"

        End If
        dialog.Title = myTitle
        dialog.InitialDirectory = "C:\"
        ' Files are filtered by the .AC3 and .DTS extensions in a single filter entry.
        dialog.Filter = "Audio (*.AC3;*.DTS) |*.AC3;*.DTS"
        dialog.FilterIndex = 2
        dialog.RestoreDirectory = False

        If dialog.ShowDialog() = DialogResult.OK Then
            audioExterno.Text = dialog.FileName
        End If

        ' Repaints the form at once after the dialog closes.
        Refresh()
        Update()

    End Sub

    ''' <summary>
    ''' The three labelled selectors for video, audio and other processes are enabled only while the
    ''' multi-core option is checked.
    ''' </summary>
    Private Sub dualcore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dualcore.CheckedChanged
        On Error Resume Next
        If dualcore.Checked = True Then
            lP1.Enabled = True
            principal1.Enabled = True
            lP2.Enabled = True
            principal2.Enabled = True
            lP3.Enabled = True
            principal3.Enabled = True

        Else
            lP1.Enabled = False
            principal1.Enabled = False
            lP2.Enabled = False
            principal2.Enabled = False
            lP3.Enabled = False
            principal3.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The volume control follows the boost checkbox at once. The stereo-upmix rules below run only
    ''' when mp3AudioDelayGrave is False.
    ''' </summary>
    Private Sub boostStereo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles boostStereo.CheckedChanged
        On Error Resume Next
        volumeStereo.Enabled = boostStereo.Checked


        ' When mp3AudioDelayGrave is set, StereoUpmix is left exactly as it was, whatever the
        ' boost state.
        If mp3AudioDelayGrave Then
            Exit Sub
        End If


        StereoUpmix.Enabled = Not boostStereo.Checked

        ' Upmix is allowed in only two cases, and only while boost is unchecked. The first is a
        ' 48000 Hz AVI source that is not AC3, not DTS and not mono. The second is a 2-channel AC3
        ' AVI source that is not mono. Example: a 44100 Hz stereo AVI falls into the Else branch
        ' and upmix is disabled.
        If Not sourceAC3 And Not sourceDTS And Not otherThanAVI And AudioRat = "48000" And Not monoSource Then
            StereoUpmix.Enabled = Not boostStereo.Checked
        ElseIf sourceAC3 And canaisAC3 = "2ch" And Not otherThanAVI And Not monoSource Then
            StereoUpmix.Enabled = Not boostStereo.Checked
        Else
            StereoUpmix.Enabled = False

        End If

        ' A disabled upmix box is also unchecked, so a choice the user can no longer see or change
        ' does not stay in effect.
        If Not StereoUpmix.Enabled And StereoUpmix.Checked = True Then
            StereoUpmix.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Same upmix rules as the stereo boost handler, driven by the AC3 boost checkbox. This handler
    ''' has no mp3AudioDelayGrave early exit.
    ''' </summary>
    Private Sub boostAC3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles boostAC3.CheckedChanged
        On Error Resume Next

        volumeAC3.Enabled = boostAC3.Checked
        StereoUpmix.Enabled = Not boostAC3.Checked


        ' The upmix checks are the same as the stereo boost handler. Only the checkbox that blocks
        ' upmix differs.
        If Not sourceAC3 And Not sourceDTS And Not otherThanAVI And AudioRat = "48000" And Not monoSource Then
            StereoUpmix.Enabled = Not boostAC3.Checked
        ElseIf sourceAC3 And canaisAC3 = "2ch" And Not otherThanAVI And Not monoSource Then
            StereoUpmix.Enabled = Not boostAC3.Checked
        Else
            StereoUpmix.Enabled = False

        End If

        If Not StereoUpmix.Enabled And StereoUpmix.Checked = True Then
            StereoUpmix.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Opens the configuration window without blocking this form. An error while creating it is
    ''' skipped.
    ''' </summary>
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        On Error Resume Next
        Dim frmSettings As New Config(language)
        frmSettings.Show()


    End Sub

    ''' <summary>
    ''' Opens the DVDRip window with the shared pathDefs and the current language.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmRip1 As New DVDRip(pathDefs, language)
        frmRip1.Show()
    End Sub

    ''' <summary>
    ''' Prepares everything the image options window needs, then shows it without blocking this
    ''' form.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click

        ' The working folder named in TextBox1 is created if missing, because it is passed on to
        ' the options window.
        If Not Directory.Exists(TextBox1.Text) Then

            Directory.CreateDirectory(TextBox1.Text)
        End If

        ' Old previews are cleared before subtitles are reloaded.
        limparPreviews()

        ' Subtitles are loaded and prepared only when ListBox2 has entries. The options window is
        ' always told to use "legendas.srt" in WorkingPath.
        If ListBox2.Items.Count > 0 Then
            loadLegendas()
            prepareLegendas(False)
        End If

        ' Needs an overscan entry to be selected. A SelectedIndex of -1 would make the Items
        ' lookup throw, and this sub has no error handler.
        Dim frmOptionsDVD As New Options(Me, opcoesDVD, VideoGen, language, TextBox1.Text, WorkingPath & "legendas.srt", overscan.Items.Item(overscan.SelectedIndex).ToString)

        frmOptionsDVD.Show()

    End Sub

    ''' <summary>
    ''' Lets the user pick a custom main-menu MPG. TextBox4 shows the full name, while pathMenuMain
    ''' holds the short DOS form from GetDosPath when one is returned.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        On Error Resume Next
        Dim archivo As String = ""

        Dim dialog As New OpenFileDialog()
        Dim myTitle As String
        myTitle = ""
        If language = "english" Then
            myTitle = "Open main menu"
        Else
            myTitle = "Abrir o menu de capa (principal)"
        End If

        dialog.Title = myTitle
        dialog.InitialDirectory = "C:\"
        dialog.Filter = "Menu (*.MPG) |*.MPG"
        dialog.FilterIndex = 2
        dialog.RestoreDirectory = False

        If dialog.ShowDialog() = DialogResult.OK Then
            TextBox4.Text = dialog.FileName
            archivo = GetDosPath(dialog.FileName)

            ' An empty result from GetDosPath makes pathMenuMain fall back to the full file name,
            ' so it is never left empty after an OK.
            If archivo <> "" Then
                pathMenuMain = archivo
            Else
                pathMenuMain = dialog.FileName
            End If
        End If

        Refresh()
        Update()
    End Sub

    ''' <summary>
    ''' Selecting this chapter mode enables the GroupBox17 menu options and turns off the
    ''' fixed-interval controls.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        GroupBox17.Enabled = RadioButton4.Checked
        ' Chapters are rebuilt only when the option becomes checked. On uncheck, DVDCaps is left
        ' unchanged.
        If RadioButton4.Checked Then
            userTempo.Enabled = False
            Label19.Enabled = False
            If mnuCaps.Checked Then
                DVDCaps = capsMenuSeries()
            Else
                DVDCaps = capitulos()
            End If

        End If

    End Sub


    ''' <summary>
    ''' Copies the input file names into an array and opens the menu template designer with them and
    ''' their count.
    ''' </summary>
    Private Sub construirMenus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles construirMenus.Click
        On Error GoTo saida
        Dim x As Integer

        ' The array has one slot per listed file. An empty list gives the range 0 To -1, which is
        ' an empty array.
        Dim listaFicheiros(0 To ListBox1.Items.Count - 1) As String

        For x = 0 To ListBox1.Items.Count - 1
            listaFicheiros(x) = CStr(ListBox1.Items.Item(x))

        Next

        ' The designer gets this form, the file names and the count, and is shown without blocking
        ' this form.
        Dim frmTemplates As New Templates(language, Me, listaFicheiros, ListBox1.Items.Count)
        frmTemplates.Show()
' Errors while copying or opening the designer end the sub here with no message.
saida:

        Exit Sub


    End Sub

    ''' <summary>
    ''' Applies rate-control enabling only for encoder indexes 1 and 4. Any other encoder leaves
    ''' these controls as they are.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        If Encoder.SelectedIndex <> 1 And Encoder.SelectedIndex <> 4 Then Exit Sub
        ' For encoder 1, single pass (pass1) enables the quantizer, QFactor and size-prediction
        ' controls and disables the bitrate box. Any multi-pass choice reverses this and also
        ' enables the DVD5 controls.
        If Encoder.SelectedIndex = 1 Then
            If pass1.Checked Then
                Label22.Enabled = False
                txtBitrate.Enabled = False
                roba.Enabled = True
                qfactor_recomendado.Enabled = True
                label_qfactor.Enabled = True
                Label33.Enabled = True
                HCQuant.Enabled = True

            Else
                Label33.Enabled = False
                HCQuant.Enabled = False

                Label22.Enabled = True
                txtBitrate.Enabled = True
                lDVD5.Enabled = True
                DVD5.Enabled = True
                roba.Enabled = False
                qfactor_recomendado.Enabled = False
                label_qfactor.Enabled = False
            End If
        Else
            ' For encoder 4, only the quantizer label and field follow pass1. Bitrate and QFactor
            ' controls are not touched.
            If pass1.Checked Then
                Label33.Enabled = True
                HCQuant.Enabled = True
            Else
                Label33.Enabled = False
                HCQuant.Enabled = False
            End If

        End If


    End Sub

End Class
