Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every file of ListBox1 as one AviSynth clip, with its sound: the source line that the
    ''' video scripts append for several files, and the one the audio scripts read.
    ''' </summary>
    Private Function JoinScripts() As String
        Return juntarFicheiros(True, "")
    End Function

    ''' <summary>
    ''' Every file of ListBox1 resized to the largest width and height of the list, so that files
    ''' of different resolutions can be joined. Only files other than AVI set badResolution, so the
    ''' largest size is the one GetOtherMedia keeps in VideoGen. audio says whether the sound is
    ''' opened too: False for the encoder scripts, True for the audio scripts.
    ''' </summary>
    Private Function JoinBadResVideos(ByVal audio As Boolean) As String
        Return juntarFicheiros(audio, ".Lanczos4Resize(" & VideoGen.maxWidth & "," & VideoGen.maxHeight & ")")
    End Function

    ''' <summary>
    ''' Opens each listed file as the single-file lines do (an AVI through AVISource, or
    ''' DirectShowSource when metodoEncoding is 1; any other type through DirectShowSource), puts
    ''' filtro after each one and joins them with ++ (AlignedSplice), which keeps the sound in step.
    ''' For example "AVISource("a.avi",audio=true) ++ AVISource("b.avi",audio=true)".
    ''' </summary>
    Private Function juntarFicheiros(ByVal audio As Boolean, ByVal filtro As String) As String
        Dim fontes As String = ""
        Dim ficheiro, funcao As String

        For i As Integer = 0 To ListBox1.Items.Count - 1
            ficheiro = GetDosPath(ListBox1.Items(i))
            If ficheiro = "" Then ficheiro = ListBox1.Items(i)
            funcao = "DirectShowSource"
            If UCase(System.IO.Path.GetExtension(ficheiro)) = ".AVI" And metodoEncoding.SelectedIndex <> 1 Then funcao = "AVISource"
            If i > 0 Then fontes &= " ++ "
            fontes &= funcao & "(""" & ficheiro & """,audio=" & LCase(CStr(audio)) & ")" & filtro
        Next

        Return fontes
    End Function

End Class
