''' <summary>
''' Rips a DVD to a folder with DVD Decrypter, the program whose path Config stores
''' (pathDVDDecrypter, read into rsDefs.DVDDecrypter_exec by lerDefs).
''' </summary>
Public Class DVDRip

    Private defs As Form1.rsDefs
    Private language As String

    Public Sub New(ByVal d As Form1.rsDefs, ByVal lang As String)
        defs = d
        language = lang
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub DVDRip_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The machine's DVD drives fill the source list; a drive can also be typed in.
        For Each drive As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives()
            If drive.DriveType = System.IO.DriveType.CDRom Then origem.Items.Add(drive.Name)
        Next
        If origem.Items.Count > 0 Then origem.SelectedIndex = 0

        If language = "english" Then
            Me.Text = "Rip DVD"
            Label1.Text = "DVD drive"
            Label2.Text = "Destination folder"
            Button1.Text = "Browse"
            Button2.Text = "Rip"
        Else
            Me.Text = "Copiar DVD"
            Label1.Text = "Leitor de DVD"
            Label2.Text = "Pasta de destino"
            Button1.Text = "Procurar"
            Button2.Text = "Copiar"
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim fd As New FolderBrowserDialog()
        If fd.ShowDialog() = DialogResult.OK Then destino.Text = fd.SelectedPath
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If System.IO.File.Exists(defs.DVDDecrypter_exec) = False Then
            If language = "english" Then
                MessageBox.Show("In order to use DVD Decrypter you must configure the program (menu -> Setup)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("Para usar o DVD Decrypter precisa de configurar o programa (menu -> configurações)", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            End If
            Exit Sub
        End If

        ' DVD Decrypter's command line: FILE mode copies every file of the disc in drive /SRC
        ' ("E:", without the backslash of "E:\") into the /DEST folder, then the program closes.
        ' The folder goes without a closing backslash, which would escape the quote after it.
        Process.Start(defs.DVDDecrypter_exec, "/MODE FILE /SRC " & origem.Text.TrimEnd("\"c) & " /DEST " & Chr(34) & destino.Text & Chr(34) & " /FILES ALL /START /CLOSE")
    End Sub

End Class
