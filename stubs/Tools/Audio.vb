' Stand-ins for the audio tools (Besweet\besweet.exe, Besweet\besplit.exe, delaycut.exe, avi2wav\AVI2WAVCMD.exe, avi2wav\wavi.exe, avi2wav\aften.exe), done by Debian's ffmpeg.
Imports System.IO

Module Audio

    ' BeSweet's "-name( options )" groups: name -> its options.
    Private Function Grupos(ByVal args() As String) As Dictionary(Of String, List(Of String))
        Dim g As New Dictionary(Of String, List(Of String))
        Dim atual As List(Of String) = Nothing
        For Each a As String In args
            If a.EndsWith("(") Then
                atual = New List(Of String) : g(a.Trim("-"c, "("c).ToLower()) = atual
            ElseIf a = ")" Then
                atual = Nothing
            ElseIf atual IsNot Nothing Then
                atual.Add(a)
            End If
        Next
        Return g
    End Function

    Private Function Valor(ByVal g As Dictionary(Of String, List(Of String)), ByVal grupo As String, ByVal opcao As String, Optional ByVal n As Integer = 1) As String
        If Not g.ContainsKey(grupo) Then Return ""
        Dim i As Integer = g(grupo).IndexOf(opcao)
        If i < 0 OrElse i + n >= g(grupo).Count Then Return ""
        Return g(grupo)(i + n)
    End Function

    ' The encoder ffmpeg uses for a file of that extension.
    Private Function Codec(ByVal saida As String) As String
        Select Case Path.GetExtension(saida).ToLower()
            Case ".wav" : Return "pcm_s16le"
            Case ".mp2", ".mpa" : Return "mp2"
            Case ".mp3" : Return "libmp3lame"
            Case Else : Return "ac3"
        End Select
    End Function

    ' -core( -input X -output Y ) with -azid (AC3 decoding, -s stereo/surround2 downmix), -boost( /b=dB ),
    ' -ota( -fs rate [-r a b] ), -soundtouch( -r a b ), -ssrc( --rate r ), -ac3enc( [-2ch|-6ch] [-b kbps] ).
    Function BeSweet(ByVal args() As String) As Integer
        Dim g = Grupos(args)
        Dim entrada As String = Valor(g, "core", "-input"), saida As String = Caminho(Valor(g, "core", "-output"))
        If entrada = "" OrElse saida = "" Then Console.Error.WriteLine("besweet: no -core( -input -output )") : Return 1
        Dim fonte As New Fonte(entrada)
        Dim filtros As New List(Of String)
        Dim boost As String = If(g.ContainsKey("boost") AndAlso g("boost").Count > 0, g("boost")(0), "")
        If boost.Contains("=") Then filtros.Add("volume=" & boost.Split("="c)(1) & "dB")
        For Each grupo As String In {"ota", "soundtouch"}
            Dim a As Double = Num(Valor(g, grupo, "-r")), b As Double = Num(Valor(g, grupo, "-r", 2))
            If a > 0 AndAlso b > 0 Then filtros.Add("atempo=" & F(b / a))
        Next
        Dim l As List(Of String) = fonte.Entrada()
        l.Add("-vn")
        l.AddRange(fonte.Som(filtros.ToArray()))
        Dim taxa As String = Valor(g, "ota", "-fs")
        If taxa = "" Then taxa = Valor(g, "ssrc", "--rate")
        If taxa <> "" Then l.AddRange({"-ar", taxa})
        Dim enc As List(Of String) = If(g.ContainsKey("ac3enc"), g("ac3enc"), New List(Of String))
        If enc.Contains("-6ch") Then
            l.AddRange({"-ac", "6"})
        ElseIf enc.Contains("-2ch") OrElse Valor(g, "azid", "-s") <> "" Then
            l.AddRange({"-ac", "2"})
        End If
        If Valor(g, "ac3enc", "-b") <> "" Then l.AddRange({"-b:a", Valor(g, "ac3enc", "-b") & "k"})
        l.AddRange({"-c:a", Codec(saida), saida})
        Return Ff(l)
    End Function

    ' -core( -input X -output Y -type ac3 -fix ) rewrites the frames of X into Y;
    ' -core( -input list -prefix Y -type ac3 -join ) joins the files listed, one a line, into Y.
    Function BeSplit(ByVal args() As String) As Integer
        Dim g = Grupos(args)
        Dim entrada As String = Caminho(Valor(g, "core", "-input"))
        If g("core").Contains("-join") Then
            Using saida As FileStream = File.Create(Caminho(Valor(g, "core", "-prefix")))
                For Each linha As String In File.ReadAllLines(entrada, Text.Encoding.GetEncoding("iso-8859-1"))
                    If linha.Trim() = "" Then Continue For
                    Dim b() As Byte = File.ReadAllBytes(Caminho(linha))
                    saida.Write(b, 0, b.Length)
                Next
            End Using
            Return 0
        End If
        Return Ff({"-i", entrada, "-map", "0:a:0", "-c", "copy", "-f", Valor(g, "core", "-type"), Caminho(Valor(g, "core", "-output"))})
    End Function

    ' [-fixcrc fix] -start ms -same X: writes X_fixed (same format), with ms of silence added at the start
    ' (cut when negative).
    Function DelayCut(ByVal args() As String) As Integer
        Dim l As New List(Of String)(args)
        Dim ms As Integer = CInt(Num(l(l.IndexOf("-start") + 1)))
        Dim entrada As String = Caminho(String.Join(" ", l.Skip(l.IndexOf("-same") + 1)))
        Dim saida As String = Path.Combine(Path.GetDirectoryName(entrada), Path.GetFileNameWithoutExtension(entrada) & "_fixed" & Path.GetExtension(entrada))
        Dim formato As String = Path.GetExtension(entrada).TrimStart("."c).ToLower()
        If ms = 0 Then Return Ff({"-i", entrada, "-map", "0:a:0", "-c", "copy", "-f", formato, saida})
        If ms < 0 Then Return Ff({"-ss", F(-ms / 1000.0), "-i", entrada, "-map", "0:a:0", "-c", "copy", "-f", formato, saida})
        Dim kbps As Integer = CInt(Num(Sonda(entrada, "a:0", "bit_rate")) / 1000)
        Return Ff({"-i", entrada, "-map", "0:a:0", "-af", "adelay=" & ms & ":all=1", "-strict", "-2", "-c:a", If(formato = "dts", "dca", formato), "-b:a", If(kbps > 0, kbps, 448) & "k", "-f", formato, saida})
    End Function

    ' AVI2WAVCMD in.avi out.wav: the soundtrack as WAV.
    Function Avi2Wav(ByVal args() As String) As Integer
        Return Ff({"-i", Caminho(args(0)), "-vn", "-map", "0:a:0", "-c:a", "pcm_s16le", Caminho(String.Join(" ", args.Skip(1)))})
    End Function

    ' wavi script.avs - : the script's audio as WAV on standard output.
    Function Wavi(ByVal args() As String) As Integer
        Dim fonte As New Fonte(args(0))
        Dim l As List(Of String) = fonte.Entrada()
        l.Add("-vn")
        l.AddRange(fonte.Som())
        l.AddRange({"-c:a", "pcm_s16le", "-f", "wav", If(args.Length > 1 AndAlso args(1) <> "-", Caminho(args(1)), "pipe:1")})
        Return Ff(l)
    End Function

    ' aften [-b kbps] ... - out.ac3 : AC3 from the WAV on standard input (read to its end).
    Function Aften(ByVal args() As String) As Integer
        Dim l As New List(Of String)(args)
        Dim kbps As String = If(l.Contains("-b"), l(l.IndexOf("-b") + 1), "448")
        Return Ff({"-ignore_length", "1", "-f", "wav", "-i", If(l(l.Count - 2) = "-", "pipe:0", Caminho(l(l.Count - 2))), "-c:a", "ac3", "-b:a", kbps & "k", Caminho(l(l.Count - 1))})
    End Function

End Module
