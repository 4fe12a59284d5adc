Imports Newtonica.Utility


Public Class Config
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal lang As String)
        MyBase.New()

        ' Store the language before anything else, because Config_Load reads it. Only the exact,
        ' case-sensitive value "english" gives English text; any other value gives Portuguese.
        language = lang
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private m_scm As New ShellContextMenu("Newtonica.Utility.ContextMenu")
    Dim tipoUser As Integer = 0
    Dim language As String

    Private Sub Config_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' Index 0 in each list is the default header used when none was saved.
        headerCCE1.Items.Add("; CCE SP Trial Version -- Encoder Control List")
        headerCCE1.Items.Add("; Cinema Craft Enc. SP -- Encoder Control List")

        headerCCE2.Items.Add("; CCE-SP2 Trial Version -- Encoder Control List")
        headerCCE2.Items.Add("; CCE-SP2 Lolaa Love¥ou -- Encoder Control List")


        ' Saved settings must load before the defaults below. The defaults only fill headers that
        ' came back empty, such as on a first run with no registry key.
        lerDefs()
        If headerCCE1.Text = "" Then headerCCE1.SelectedIndex = 0

        If headerCCE2.Text = "" Then headerCCE2.SelectedIndex = 0

        ' When the SP2 encoder exists at its default install path, that path replaces whatever
        ' lerDefs loaded, so a custom saved path is overridden on every open.
        If IO.File.Exists(programasFolder() & "Custom Technology\Cinema Craft Encoder SP2\ccew.exe") Then
            pathCCE2.Text = programasFolder() & "Custom Technology\Cinema Craft Encoder SP2\ccew.exe"
        End If

        If IO.File.Exists(programasFolder() & "VSO\ConvertXtoDVD\ConvertXtoDVD.exe") Then
            pathVSO.Text = programasFolder() & "VSO\ConvertXtoDVD\ConvertXtoDVD.exe"
        End If


        ' Designer captions are in Portuguese. Both branches overwrite them so the two languages
        ' stay in step.
        If language = "english" Then
            GroupBox1.Text = "Cinema Craft Encoder (CCE) definitions"
            GroupBox2.Text = "DVD2AVI definitions"
            GroupBox3.Text = "USER PROFILE SELECTION"
            GroupBox4.Text = "VSO ConvertXtoDVD definitions"
            Label1.Text = "Full path to CCE-SP1 executable file"
            Label3.Text = "SP1 ECL Project Header (compatibility issues)"
            Label2.Text = "Full path to CCE-SP2 executable file"
            Label4.Text = "SP2 ECL Project Header (compatibility issues)"
            Label5.Text = "Full path to ProjectX executable file"
            Label6.Text = "Full path to DVD-Decrypter executable file"
            Label10.Text = "Full path to VSO ConvertXtoDVD executable file"

            Button1.Text = "Browse"
            Button3.Text = "Browse"
            Button5.Text = "Browse"
            Button6.Text = "Browse"
            Button2.Text = "Accept this configuration"
            Button4.Text = "Cancel"

            Me.Text = "Configurations"

            userSimples.Text = "I don't know nothing of this"
            userMedio.Text = "I know something"
            userExperiente.Text = "I'm a experienced user"
            ' The left offset differs per language. The Portuguese value matches the designer
            ' layout.
            userSimples.Location = New Point(34, 30)
        Else
            GroupBox1.Text = "Configurações do Cinema Craft Encoder (CCE)"
            GroupBox2.Text = "Configurações do DVD2AVI"
            GroupBox3.Text = "SELECÇÃO DE TIPO DE UTILIZADOR"
            GroupBox4.Text = "Definições VSO ConvertXtoDVD"
            Label1.Text = "Caminho completo do CCE-SP1"
            Label3.Text = "Header do projecto ECL do SP1 (compatibilidade)"
            Label2.Text = "Caminho completo do CCE-SP2"
            Label4.Text = "Header do projecto ECL do SP2 (compatibilidade)"
            Label5.Text = "Caminho completo do ProjectX"
            Label6.Text = "Caminho completo do DVD-Decrypter"
            Label10.Text = "Caminho completo do VSO ConvertXtoDVD"

            Button1.Text = "Procurar"
            Button3.Text = "Procurar"
            Button5.Text = "Procurar"
            Button6.Text = "Procurar"
            Button2.Text = "Aceitar esta configuração"
            Button4.Text = "Cancelar"

            Me.Text = "Configurações"

            userSimples.Text = "Não percebo nada disto"
            userMedio.Text = "Percebo alguma coisa"
            userExperiente.Text = "Sou experiente"
            userSimples.Location = New Point(74, 30)
        End If

    End Sub


    Private Sub shellAdd()
        On Error GoTo L0
        Dim path As String = Application.StartupPath()
        ' StartupPath normally has no trailing separator. Add exactly one so the exe name joins
        ' cleanly.
        If Strings.Right(path, 1) <> "\" Then
            path &= "\"
        End If
        m_scm.SetContextMenuItem(ShellContextMenu.ContextMenuFor.All_Files, "Convert with AVI2ISO", path & "AVI2ISO.EXE " & """" & "%1" & """", "AVI")
L0:
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next


        Dim fd As OpenFileDialog = New OpenFileDialog()

        Dim temp As String = ""
        If language = "english" Then
            temp = "Select CCE-SP1 executable file"
        Else
            temp = "Escolher o executável do CCE-SP1"
        End If

        fd.Title = temp
        fd.InitialDirectory = programasFolder()
        ' The filter pins the exact file name, so only that executable can be picked.
        fd.Filter = "CCE-SP1 (cctspt.exe)|cctspt.exe"
        fd.FilterIndex = 0
        ' With RestoreDirectory off, choosing a file can change the process current directory.
        fd.RestoreDirectory = False

        If fd.ShowDialog() = DialogResult.OK Then
            pathCCE1.Text = fd.FileName
        End If

        ' Repaint the form after the modal dialog closes.
        Refresh()
        Update()


    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click


        Dim fd As OpenFileDialog = New OpenFileDialog()

        Dim temp As String = ""
        If language = "english" Then
            temp = "Select CCE-SP2 executable file"
        Else
            temp = "Escolher o executável do CCE-SP2"
        End If

        fd.Title = temp
        fd.InitialDirectory = programasFolder() & "Custom Technology\Cinema Craft Encoder SP2\"
        fd.Filter = "CCE-SP2 (ccew.exe)|ccew.exe"
        fd.FilterIndex = 0
        fd.RestoreDirectory = False

        If fd.ShowDialog() = DialogResult.OK Then
            pathCCE2.Text = fd.FileName
        End If
        Refresh()
        Update()



    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        On Error Resume Next

        Dim fd As OpenFileDialog = New OpenFileDialog()

        Dim temp As String = ""
        If language = "english" Then
            temp = "Select ProjectX executable file"
        Else
            temp = "Escolher o executável do ProjectX"
        End If

        fd.Title = temp
        fd.InitialDirectory = programasFolder()
        fd.Filter = "ProjectX (projectx.exe)|projectx.exe"
        fd.FilterIndex = 0
        fd.RestoreDirectory = False

        If fd.ShowDialog() = DialogResult.OK Then
            pathProjectX.Text = fd.FileName
        End If

        Refresh()
        Update()


    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        On Error Resume Next


        Dim fd As OpenFileDialog = New OpenFileDialog()

        Dim temp As String = ""
        If language = "english" Then
            temp = "Select DVD-Decrypter executable file"
        Else
            temp = "Escolher o executável do DVD Decrypter"
        End If

        fd.Title = temp
        fd.InitialDirectory = programasFolder() & "DVD Decrypter"
        fd.Filter = "DVDDecrypter (DVDDecrypter.exe)|DVDDecrypter.exe"
        fd.FilterIndex = 0
        fd.RestoreDirectory = False

        If fd.ShowDialog() = DialogResult.OK Then
            pathDVDDecrypter.Text = fd.FileName
        End If

        Refresh()
        Update()

    End Sub

    Private Sub lerDefs()
        ' If Freeware or AVI2ISO209 is missing, OpenSubKey returns Nothing and the chained call
        ' raises. Execution then jumps to L0 and the controls keep their designer values. Any
        ' fields read before a failure keep what was read.
        On Error GoTo L0


        Dim cUser As Microsoft.Win32.RegistryKey
        Dim subKeyCurrentUser As Microsoft.Win32.RegistryKey
        Dim subKey As Microsoft.Win32.RegistryKey

        cUser = Microsoft.Win32.Registry.CurrentUser
        subKeyCurrentUser = cUser.OpenSubKey("Software", False)
        subKey = subKeyCurrentUser.OpenSubKey("Freeware").OpenSubKey("AVI2ISO209")


        pathCCE1.Text = CStr(subKey.GetValue("pathCCE1"))
        pathCCE2.Text = CStr(subKey.GetValue("pathCCE2"))
        pathProjectX.Text = CStr(subKey.GetValue("pathProjectX"))
        pathDVDDecrypter.Text = CStr(subKey.GetValue("pathDVDDecrypter"))
        pathVSO.Text = CStr(subKey.GetValue("pathVSO"))

        headerCCE1.Text = CStr(subKey.GetValue("CCE1Header"))
        headerCCE2.Text = CStr(subKey.GetValue("CCE2Header"))

        ' Val turns a missing or non-numeric value into 0, e.g. "abc" gives 0. Any value other
        ' than 1 or 2 falls back to the basic profile.
        tipoUser = CInt(Val(subKey.GetValue("TipoUser")))
        Select Case tipoUser
            Case 0
                userSimples.Checked = True
            Case 1
                userMedio.Checked = True
            Case 2
                userExperiente.Checked = True
            Case Else
                userSimples.Checked = True
        End Select
L0:

    End Sub

    ''' <summary>
    ''' Closes without writing anything. With ControlBox off, this and Accept are the only buttons
    ''' that close the form.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim msg As String
        ' This local hides the field of the same name, so the field keeps the value read at load.
        Dim tipoUser As Integer = 0
        msg = ""
        If userSimples.Checked Then
            tipoUser = 0
            If language = "english" Then
                msg = "Interface selected: BASIC"
            Else
                msg = "Interface seleccionado: BASICO"
            End If
        ElseIf userMedio.Checked Then
            tipoUser = 1
            If language = "english" Then
                msg = "Interface selected: MEDIUM"
            Else
                msg = "Interface seleccionado: MÉDIO"
            End If
        ElseIf userExperiente.Checked Then
            tipoUser = 2
            If language = "english" Then
                msg = "Interface selected: ADVANCED"
            Else
                msg = "Interface seleccionado: AVANÇADO"
            End If
        Else
            tipoUser = 0
            If language = "english" Then
                msg = "Interface selected: BASIC"
            Else
                msg = "Interface seleccionado: BASICO"
            End If

        End If

        Try

            Dim cUser As Microsoft.Win32.RegistryKey
            Dim subKeyCurrentUser As Microsoft.Win32.RegistryKey
            Dim subKey As Microsoft.Win32.RegistryKey

            cUser = Microsoft.Win32.Registry.CurrentUser
            subKeyCurrentUser = cUser.OpenSubKey("Software", True)
            ' CreateSubKey opens the key or creates it, so the first save creates the key that
            ' lerDefs reads on later opens.
            subKey = subKeyCurrentUser.CreateSubKey("Freeware").CreateSubKey("AVI2ISO209")

            subKey.SetValue("pathCCE1", CType(pathCCE1.Text, [String]))
            subKey.SetValue("pathCCE2", CType(pathCCE2.Text, [String]))
            subKey.SetValue("pathProjectX", CType(pathProjectX.Text, [String]))
            subKey.SetValue("pathDVDDecrypter", CType(pathDVDDecrypter.Text, [String]))
            subKey.SetValue("CCE1Header", CType(headerCCE1.Text, [String]))
            subKey.SetValue("CCE2Header", CType(headerCCE2.Text, [String]))
            ' Written as an Integer, so the registry stores a DWORD. lerDefs reads it through Val.
            subKey.SetValue("TipoUser", CType(tipoUser, Integer))
            subKey.SetValue("pathVSO", CType(pathVSO.Text, [String]))

            ' Registered only after all values are written. shellAdd swallows its own errors, so a
            ' menu failure still reports the save as done.
            shellAdd()

            If language = "english" Then
                MessageBox.Show(msg & vbCrLf & vbCrLf & "Please restart application", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                MessageBox.Show(msg & vbCrLf & vbCrLf & "Por favor reinicie a aplicação", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ' Values written before the failure stay in the registry.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        ' The dialog closes whether or not the save succeeded.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Returns Program Files with a trailing backslash, so callers append relative folders
    ''' directly. If the lookup fails, the result is "" and callers get relative paths.
    ''' </summary>
    Private Function programasFolder() As String
        On Error Resume Next
        programasFolder = ""
        programasFolder = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\"

    End Function

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        Dim fd As OpenFileDialog = New OpenFileDialog()

        Dim temp As String = ""
        If language = "english" Then
            temp = "Select VSO ConvertXtoDVd executable file"
        Else
            temp = "Escolher o executável do VSO ConvertXtoDVd"
        End If

        fd.Title = temp
        fd.InitialDirectory = programasFolder() & "VSO\ConvertXtoDVD"
        fd.Filter = "ConvertXtoDVD (ConvertXtoDvd.exe)|ConvertXtoDvd.exe"
        fd.FilterIndex = 0
        fd.RestoreDirectory = False

        If fd.ShowDialog() = DialogResult.OK Then
            pathVSO.Text = fd.FileName
        End If
        Refresh()
        Update()


    End Sub
End Class
