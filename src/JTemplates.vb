''' <summary>
''' A settings dialog for a DVD menu job, which picks a 720x576 GIF background and an audio track.
''' The constructor takes the language, the main form and the starting settings. Load shows the
''' current image and the audio file name. The two browse handlers change only the local jobsM. Only
''' the OK handler (Button6) writes jobsM back into the main form's jobsMenuDefs, while Button1
''' closes without writing it. The text switches between English and Portuguese based on the
''' language string.
''' </summary>
Public Class JTemplates
    Private Sub JTemplates_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        If jobsM.pathImagem IsNot Nothing Then
            ' GetFullPath resolves a relative pathImagem against the current directory. If loading
            ' fails, On Error Resume Next leaves the picture box unchanged.
            CapsImagem.Image = Image.FromFile(IO.Path.GetFullPath(jobsM.pathImagem))
        End If
        If jobsM.pathAudio IsNot Nothing Then
            If language = "english" Then
                Me.Button4.Text = "(Open Audio) " & nomeAudio()
            Else
                Me.Button4.Text = "(Abrir Audio) " & nomeAudio()

            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Dim opf As New OpenFileDialog
        Dim op1 As String = ""
        Dim op2 As String = ""
        If language = "english" Then
            op1 = "Open a image for background"
            op2 = "Image (*.GIF) |*.GIF"
        Else
            op1 = "Abrir a imagem para o menu"
            op2 = "Imagem (*.GIF) |*.GIF"
        End If
        With opf
            .Title = op1
            .InitialDirectory = "C:\"
            .Filter = op2
            .FilterIndex = 2
            .RestoreDirectory = False
            If .ShowDialog() = DialogResult.OK Then

                CapsImagem.Image = Image.FromFile(.FileName)
                ' Both dimensions must match exactly. For example, a 720x480 GIF fails on height
                ' and the handler exits before pathImagem changes, although the picture box
                ' already shows the rejected image.
                If CapsImagem.Image.Width <> 720 Or CapsImagem.Image.Height <> 576 Then
                    If language = "english" Then
                        MessageBox.Show("GIF Image out of valid resolution (720x576)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                    Else
                        MessageBox.Show("Imagem GIF fora das dimensões padrão para um vídeo DVD-PAL (720x576)", "Erro Crítico", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                    End If
                    Exit Sub
                End If
                ' The picture is stored as a JPEG copy at this fixed path, and pathImagem points
                ' to the copy, not the chosen file.
                ' Written through a file stream, so that the path is the program's own (Mono's GDI+
                ' takes "c:\imagem.jpg" as a file name).
                Using jpg As New IO.FileStream("c:\imagem.jpg", IO.FileMode.Create)
                    CapsImagem.Image.Save(jpg, System.Drawing.Imaging.ImageFormat.Jpeg)
                End Using
                jobsM.pathImagem = "c:\imagem.jpg"
            End If
        End With
        Refresh()
        Update()
    End Sub
    Private frm As Form1
    ''' <summary>
    ''' The constructor replaces this with op, and every edit in the dialog goes here until Button6
    ''' hands it to the main form.
    ''' </summary>
    Private jobsM As New Form1.jobsMenuStruct
    ''' <summary>
    ''' It is compared with "english" exactly, so any other value, including Nothing, selects the
    ''' Portuguese text.
    ''' </summary>
    Private language As String
    Public Sub New(ByVal lang As String, ByRef mainForm As Form1, ByVal op As Form1.jobsMenuStruct)

        language = lang
        jobsM = op

        frm = mainForm

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        On Error Resume Next
        Dim opf As New OpenFileDialog
        Dim op1 As String = ""
        If language = "english" Then
            op1 = "Open audio for menu"
        Else
            op1 = "Abrir o audio para o menu"

        End If
        With opf
            .Title = op1
            .InitialDirectory = "C:\"
            .Filter = "Audio (*.AC3;*.MP2;*.MP3) |*.AC3;*.MP2;*.MP3"
            .FilterIndex = 2
            .RestoreDirectory = False
            If .ShowDialog() = DialogResult.OK Then
                ' Both pathAudio and workAudio get the chosen file. converterAudio is only ever
                ' set to True here, never reset, so choosing an MP3 and then an AC3 leaves it
                ' True.
                jobsM.pathAudio = .FileName
                jobsM.workAudio = .FileName
                Me.Button4.Text = nomeAudio()
                ' The test runs on the bare file name from nomeAudio and is made case-insensitive
                ' by UCase. For example, "Menu.mp3" becomes "MENU.MP3" and matches.
                If InStr(UCase(Me.Button4.Text), ".WAV") <> 0 Or InStr(UCase(Me.Button4.Text), ".MP3") <> 0 Then
                    jobsM.converterAudio = True
                End If
            End If
        End With
    End Sub

    Public Function nomeAudio() As String
        On Error Resume Next
        ' For example, "C:\sons\menu.ac3" splits into three parts and UBound 2 returns "menu.ac3".
        ' A path with no backslash is returned whole.
        Dim match() As String = Split(jobsM.pathAudio, "\")
        Return match(UBound(match))
    End Function

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        On Error GoTo erro
        ' The erro label sits directly below, so the dialog hides and closes whether or not this
        ' assignment succeeds.
        frm.jobsMenuDefs = jobsM
erro:
        ' Closed like Cancelar: Mono leaves the main window disabled when a modal dialog is
        ' disposed while it is shown.
        Me.Hide()
        Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Hide()
        Close()
    End Sub
End Class
