''' <summary>
''' Shows the frames of an AVI one at a time, at the film's own size (w x h), as
''' ExportBitmap.AviBase cuts them.
''' </summary>
Public Class MovieFrames

    Private ficheiro As String
    Private language As String

    Public Sub New(ByRef form As Form1, ByVal w As Integer, ByVal h As Integer, ByVal file As String, ByVal lang As String)
        language = lang
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Set after InitializeComponent, so the frame box's first ValueChanged cuts nothing; Load
        ' shows the first frame.
        ficheiro = file
        PictureBox1.Size = New Size(w, h)
        Me.ClientSize = New Size(Math.Max(w, 200), h + 40)
        ' Frames are numbered from 1 to the count in the AVI header, as AviBase numbers them. A file
        ' that is not an AVI gives "#Error#", and CInt then throws to the caller.
        frame.Maximum = CInt(AviInfo.getFrames(file))
    End Sub

    Private Sub MovieFrames_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If language = "english" Then
            Label1.Text = "Frame"
        Else
            Label1.Text = "Frame nº"
        End If
        Me.Text = "Avi Frames - " & System.IO.Path.GetFileName(ficheiro) & " (" & frame.Maximum & ")"
        carregarFrame()
    End Sub

    Private Sub frame_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles frame.ValueChanged
        carregarFrame()
    End Sub

    Private Sub carregarFrame()
        ' As in Templates, a frame that cannot be cut leaves the picture as it was.
        On Error GoTo errLabel
        PictureBox1.Image = ExportBitmap.AviBase.GetBitmap(ficheiro, CInt(frame.Value))
errLabel:
    End Sub

End Class
