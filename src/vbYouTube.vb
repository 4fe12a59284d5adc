''' <summary>
''' Takes a YouTube address, keeps only the video's id (Form1.getVideoID) and hands the video's
''' page to the shell, which opens it in the browser.
''' </summary>
Public Class vbYouTube

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim id As String = Form1.getVideoID(endereco.Text)
        ' An address without "?v=" gives no id, and nothing is opened.
        If id = "" Then Exit Sub
        On Error Resume Next
        System.Diagnostics.Process.Start("http://www.youtube.com/watch?v=" & id)
    End Sub

End Class
