' Saves the form's settings between sessions and shuts the form down when it closes.
' loadPreferencias reads a text file named prefs.tpl in startupfolder, one key:value pair per
' line, and copies each value into a control, a form field or an opcoesDVD member.
' guardarPreferencias writes the same keys back from those controls, so the two methods must agree
' on key names, on "True"/"False" text for check boxes and on the index numbers used for
' radio-button groups. On FormClosed the preferences file and the working folder are saved first.
' Then live worker threads and external processes are stopped before the form is disposed and the
' application exits.
Imports System.Windows.Forms
Imports System.IO
Imports System
Imports ShellContextMenu
Imports System.Threading.Thread
Imports System.Diagnostics.Process
Imports System.Diagnostics
Imports System.xml
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports System.Management
Imports System.Text
Imports System.Net.IPAddress
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Windows.Forms.VisualStyles

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Variavels"

#End Region

#Region "Carregar/guardar/fechar"
    ''' <summary>
    ''' Returns True when prefs.tpl exists and was read to the end, and False when the file is
    ''' missing or any runtime error occurs. On either path the status panel is reset to a caption
    ''' chosen by the language value.
    ''' </summary>
    Private Function loadPreferencias() As Boolean

        ' Unstructured error handling sends any exception to failure, for example a non-numeric
        ' value or an out-of-range index given to SelectedIndex. Settings applied from earlier
        ' lines stay applied, and the remaining lines are skipped.
        On Error GoTo failure
        Dim retorno As Boolean
        retorno = True

        ' Adds a trailing backslash so that appending "prefs.tpl" forms a valid path: "C:\App"
        ' becomes "C:\App\". This changes the shared field, so later users of startupfolder also
        ' see the slash.
        If Microsoft.VisualBasic.Right(startupfolder, 1) <> "\" Then
            startupfolder += "\"
        End If

        ' A missing file counts as failure and leaves every control at its designer default.
        If File.Exists(startupfolder & "prefs.tpl") = False Then
            GoTo failure
        End If

        StatusBar1.Panels(1).Text = "A carregar preferências..."
        Dim read As System.IO.FileStream
        read = New System.IO.FileStream(startupfolder & "prefs.tpl", System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Dim sr = New StreamReader(read)
        Dim arr() As String

        ' Peek returns -1 at end of stream, so the loop reads every line, including a last line
        ' with no newline.
        Do While sr.Peek() >= 0
            ' Each line is split at every colon and only arr(0) and arr(1) are used, so a value
            ' that contains a colon keeps only the text before its first colon. A line with no
            ' colon gives a one-element array, and reading arr(1) then raises an error that jumps
            ' to failure.
            arr = Split(sr.ReadLine, ":")

            Select Case arr(0).ToString

                Case "encoder"
                    ' The string in arr(1) is converted implicitly to Integer, so the text "3"
                    ' selects index 3.
                    Encoder.SelectedIndex = arr(1)
                Case "metodo"
                    metodoEncoding.SelectedIndex = arr(1)
                Case "regiao"
                    regiaoOutput.SelectedIndex = arr(1)
                Case "pass"
                    ' The pass group is stored as 0 to 3 for pass1 to pass4. The Case comparison
                    ' converts the text to a number, and any other number leaves the group
                    ' unchanged.
                    Select Case arr(1)
                        Case 0
                            pass1.Checked = True
                        Case 1
                            pass2.Checked = True
                        Case 2
                            pass3.Checked = True
                        Case 3
                            pass4.Checked = True
                    End Select
                Case "simular"
                    ' Boolean keys compare the exact text "True" or "False", which is what
                    ' guardarPreferencias produces when it concatenates a Boolean. Any other
                    ' spelling, such as "true", leaves the check box as it was.
                    Select Case arr(1).ToString
                        Case "True"
                            roba.Checked = True
                        Case "False"
                            roba.Checked = False
                    End Select
                Case "ccemat"
                    matrix.SelectedIndex = arr(1)
                Case "ajustar"
                    Select Case arr(1).ToString
                        Case "True"
                            ajustarMatriz.Checked = True
                        Case "False"
                            ajustarMatriz.Checked = False
                    End Select
                Case "opcaoCapitulos"
                    ' The chapter option is stored as 0, 1 or 2 for RadioButton4, incluirUserCaps
                    ' and series, in the same way that guardarPreferencias encodes value2.
                    Select Case arr(1)
                        Case 0
                            RadioButton4.Checked = True
                        Case 1
                            incluirUserCaps.Checked = True
                        Case 2
                            series.Checked = True
                    End Select
                Case "UserTemps"
                    userTempo.SelectedIndex = arr(1)
                Case "legendasFixas"
                    Select Case arr(1).ToString
                        Case "True"
                            legendasColadas.Checked = True
                        Case "False"
                            legendasColadas.Checked = False
                    End Select
                Case "italicos"
                    Select Case arr(1).ToString
                        Case "True"
                            remItalics.Checked = True
                        Case "False"
                            remItalics.Checked = False
                    End Select
                Case "fonteLegendas"
                    fonteLegendas.SelectedIndex = arr(1)
                Case "charset"
                    srtCharset.SelectedIndex = arr(1)
                Case "margemLegendas"
                    margem.SelectedIndex = arr(1)
                Case "tamanhoLegendas"
                    subsize.SelectedIndex = arr(1)
                Case "horizontalLegendas"
                    alinhamentoHorizontal.SelectedIndex = arr(1)
                Case "verticalLegendas"
                    alinhamentoVertical.SelectedIndex = arr(1)
                Case "temporarios"
                    Select Case arr(1).ToString
                        Case "True"
                            temporarios.Checked = True
                        Case "False"
                            temporarios.Checked = False
                    End Select
                Case "multiplex"
                    Select Case arr(1).ToString
                        Case "True"
                            fazerMultiplex.Checked = True
                        Case "False"
                            fazerMultiplex.Checked = False
                    End Select
                Case "authoring"
                    Select Case arr(1).ToString
                        Case "True"
                            DVDAuthoring.Checked = True
                        Case "False"
                            DVDAuthoring.Checked = False
                    End Select
                Case "imagemISO"
                    Select Case arr(1).ToString
                        Case "True"
                            fazerISO.Checked = True
                        Case "False"
                            fazerISO.Checked = False
                    End Select
                Case "burn"
                    Select Case arr(1).ToString
                        Case "True"
                            burn.Checked = True
                        Case "False"
                            burn.Checked = False
                    End Select
                Case "fast"
                    Select Case arr(1).ToString
                        Case "True"
                            fastEncode.Checked = True
                        Case "False"
                            fastEncode.Checked = False
                    End Select
                ' Both the check box and the burnWithNero field are set, so code that reads the
                ' field sees the loaded choice without going through the control.
                Case "nero"
                    Select Case arr(1).ToString
                        Case "True"
                            UseNero.Checked = True
                            Me.burnWithNero = True
                        Case "False"
                            UseNero.Checked = False
                            Me.burnWithNero = False
                    End Select
                Case "imgburn"
                    Select Case arr(1).ToString
                        Case "True"
                            useImgBurn.Checked = True
                            Me.burnWithImgburn = True

                        Case "False"
                            useImgBurn.Checked = False
                            Me.burnWithImgburn = False
                    End Select
                Case "dvdrw"
                    DVDRW.SelectedIndex = arr(1)
                Case "dualCore"
                    Select Case arr(1).ToString
                        Case "True"
                            dualcore.Checked = True
                        Case "False"
                            dualcore.Checked = False
                    End Select
                Case "proc1"
                    principal1.SelectedIndex = arr(1)
                Case "proc2"
                    principal2.SelectedIndex = arr(1)
                Case "proc3"
                    principal3.SelectedIndex = arr(1)
                ' These keys go into opcoesDVD members instead of controls. templateDenoiser is
                ' stored as raw text with no conversion.
                Case "cores"
                    Select Case arr(1).ToString
                        Case "True"
                            opcoesDVD.cores = True
                        Case "False"
                            opcoesDVD.cores = False
                    End Select
                Case "denoisers"
                    Select Case arr(1).ToString
                        Case "True"
                            opcoesDVD.denoiser = True
                        Case "False"
                            opcoesDVD.denoiser = False
                    End Select
                Case "templateDenoiser"
                    opcoesDVD.TemplateDenoiser = arr(1)
                Case "language"
                    ' Keys that no Case matches fall through the Select, so unknown lines are
                    ' ignored and loading continues.
                    language = arr(1)
            End Select
        Loop

        ' Closing the StreamReader also closes the FileStream beneath it, and closing read again
        ' has no effect.
        sr.Close()
        read.Close()
        sr = Nothing
        read = Nothing

        ' Applies the loaded legendasColadas state: colarLegendas mirrors it for other code, and
        ' the related labels, size box and colour combo boxes are enabled only when it is checked.
        If legendasColadas.Checked = True Then
            colarLegendas = True
            Label14.Enabled = True
            Label16.Enabled = True
            Label17.Enabled = True
            tamanhoCaixa.Enabled = True
            Mkc_ColorCombobox1.Enabled = True
            Mkc_ColorCombobox2.Enabled = True
        Else
            colarLegendas = False
            Label14.Enabled = False
            Label16.Enabled = False
            Label17.Enabled = False
            tamanhoCaixa.Enabled = False
            Mkc_ColorCombobox1.Enabled = False
            Mkc_ColorCombobox2.Enabled = False
        End If

        ' The language value must equal "english" exactly. Any other value, including an empty
        ' one, selects the other caption.
        If language = "english" Then
            StatusBar1.Panels(1).Text = "(Lisbon - 2006) Paulo Serrano"
        Else
            StatusBar1.Panels(1).Text = "(Lisboa - 2006) Paulo Serrano"
        End If

        Return retorno

failure:
        ' Guards against closing readers that were never opened, as happens when the file is
        ' missing before either stream is created.
        If IsNothing(sr) = False Then sr.Close()
        If IsNothing(read) = False Then read.Close()
        If language = "english" Then
            StatusBar1.Panels(1).Text = "(Lisbon - 2006) Paulo Serrano"
        Else
            StatusBar1.Panels(1).Text = "(Lisboa - 2006) Paulo Serrano"
        End If
        retorno = False
        Return retorno

    End Function

    ''' <summary>
    ''' Builds the whole file in memory, then overwrites prefs.tpl. Its key order differs from the
    ''' Select order in loadPreferencias, which is harmless because loading matches each line by key
    ''' and not by position.
    ''' </summary>
    Private Sub guardarPreferencias()

        Dim value As Integer
        Dim stringCapitulos As String = ""
        Dim value2 As Integer
        Dim OutputString As String = ""
        Dim writer As System.IO.StreamWriter

        If Microsoft.VisualBasic.Right(startupfolder, 1) <> "\" Then
            startupfolder += "\"
        End If

        ' Radio groups are saved as an index. If no button in a group is checked, the value stays
        ' at its default of 0, which reloads as pass1 or RadioButton4.
        If pass1.Checked = True Then value = 0
        If pass2.Checked = True Then value = 1
        If pass3.Checked = True Then value = 2
        If pass4.Checked = True Then value = 3

        If RadioButton4.Checked = True Then value2 = 0
        If incluirUserCaps.Checked = True Then value2 = 1
        If series.Checked = True Then value2 = 2

        ' Concatenating a Checked property yields "True" or "False", which matches the loader's
        ' exact comparisons. No newline is written after the last line, and ReadLine still returns
        ' that line.
        OutputString = _
            "encoder:" & Encoder.SelectedIndex & vbNewLine & _
            "metodo:" & metodoEncoding.SelectedIndex & vbNewLine & _
            "regiao:" & regiaoOutput.SelectedIndex & vbNewLine & _
            "pass:" & value & vbNewLine & _
            "simular:" & roba.Checked & vbNewLine & _
            "ajustar:" & ajustarMatriz.Checked & vbNewLine & _
            "ccemat:" & matrix.SelectedIndex & vbNewLine & _
            "opcaoCapitulos:" & value2 & vbNewLine & _
            "UserTemps:" & userTempo.SelectedIndex & vbNewLine & _
            "legendasFixas:" & legendasColadas.Checked & vbNewLine & _
            "italicos:" & remItalics.Checked & vbNewLine & _
            "fonteLegendas:" & fonteLegendas.SelectedIndex & vbNewLine & _
            "margemLegendas:" & margem.SelectedIndex & vbNewLine & _
            "tamanhoLegendas:" & subsize.SelectedIndex & vbNewLine & _
            "horizontalLegendas:" & alinhamentoHorizontal.SelectedIndex & vbNewLine & _
            "verticalLegendas:" & alinhamentoVertical.SelectedIndex & vbNewLine & _
            "charset:" & srtCharset.SelectedIndex & vbNewLine & _
            "temporarios:" & temporarios.Checked & vbNewLine & _
            "multiplex:" & fazerMultiplex.Checked & vbNewLine & _
            "authoring:" & DVDAuthoring.Checked & vbNewLine & _
            "imagemISO:" & fazerISO.Checked & vbNewLine & _
            "burn:" & burn.Checked & vbNewLine & _
            "nero:" & UseNero.Checked & vbNewLine & _
            "imgburn:" & useImgBurn.Checked & vbNewLine & _
            "dvdrw:" & DVDRW.SelectedIndex & vbNewLine & _
            "dualCore:" & dualcore.Checked & vbNewLine & _
            "proc1:" & principal1.SelectedIndex & vbNewLine & _
            "proc2:" & principal2.SelectedIndex & vbNewLine & _
            "proc3:" & principal3.SelectedIndex & vbNewLine & _
            "cores:" & opcoesDVD.cores & vbNewLine & _
            "fast:" & fastEncode.Checked & vbNewLine & _
            "denoisers:" & opcoesDVD.denoiser & vbNewLine & _
            "templateDenoiser:" & opcoesDVD.TemplateDenoiser & vbNewLine & _
            "language:" & language

        Try

            ' False for append means the file is replaced. ISO-8859-1 keeps accented characters as
            ' single bytes. A write error is only shown in a message box, and the method returns
            ' normally.
            writer = New System.IO.StreamWriter(startupfolder & "prefs.tpl", False, Encoding.GetEncoding("iso-8859-1"))
            writer.Write(OutputString)
            writer.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Stores TextBox1's text as WorkingPath under the current user's Software\Freeware key.
    ''' CreateSubKey opens a key that already exists or creates it, and any registry error is
    ''' silently ignored.
    ''' </summary>
    Private Sub guardarPastaTrabalho()

        Try
            Dim RegKey As RegistryKey
            RegKey = Registry.CurrentUser.OpenSubKey("Software", True) _
                                       .CreateSubKey("Freeware") _
                                       .CreateSubKey("AVI2ISO209")
            RegKey.SetValue("WorkingPath", TextBox1.Text)
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Preferences are saved before anything is torn down, while the controls still hold their
    ''' values. The whole block swallows exceptions, so Dispose and Exit still run, but one failure
    ''' skips the cleanup steps after it.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


        Try
            StatusBar1.Panels(1).Text = "A guardar preferências..."

            Call guardarPreferencias()
            Call guardarPastaTrabalho()


            ' Each thread is aborted only if it was created and is still running. Threads that
            ' finished or were never started are left alone.
            If IsNothing(Thread1) = False Then
                If Thread1.IsAlive = True Then
                    Thread1.Abort()
                End If
            End If
            If IsNothing(Thread2) = False Then
                If Thread2.IsAlive = True Then
                    Thread2.Abort()
                End If
            End If
            If IsNothing(Thread3) = False Then
                If Thread3.IsAlive = True Then
                    Thread3.Abort()
                End If

            End If

            ' The process is killed only while it is still running. Close and Dispose then release
            ' its handle whether or not a kill was needed.
            If IsNothing(myProcess) = False Then
                If myProcess.HasExited = False Then myProcess.Kill()
                myProcess.Close()
                myProcess.Dispose()
            End If

            If IsNothing(myProcess2) = False Then
                If myProcess2.HasExited = False Then myProcess2.Kill()
                myProcess2.Close()
                myProcess2.Dispose()
            End If


        Catch ex As Exception

        End Try

        ' Disposes the form and then calls Application.Exit, which ends the application's message
        ' loops after cleanup.
        MyBase.Dispose(True)
        Application.Exit()

    End Sub
#End Region

#Region "TayProcessNotifier"
    ''' <summary>
    ''' Declaring the field WithEvents lets methods with Handles clauses receive the notifier's
    ''' events.
    ''' </summary>
    Private WithEvents taskbarNotifier1 As TaskBarNotifier
#End Region

End Class
