' Stand-ins for the encoders (CCE cctspt.exe / ccew.exe and EclCCE\eclcce.exe with their .ecl, FreeEnc\QuEnc.exe, FreeEnc\FreeEnc.exe, HCEnc\HCenc.exe, VSO ConvertXtoDvd.exe, DVDAuthor\ffmpeg.exe with its old options), done by Debian's ffmpeg.
Imports System.IO
Imports System.Text.RegularExpressions

Module Encoders

    ' The value after an option ("-o file"), or "".
    ' An option is written -name, or /name as FreeEnc takes it.
    Function Opcao(ByVal args As IList(Of String), ByVal nome As String) As String
        For i As Integer = 0 To args.Count - 2
            If args(i).ToLower().Replace("/", "-") = nome Then Return args(i + 1)
        Next
        Return ""
    End Function

    Private Function Aspecto(ByVal texto As String) As String
        Return If(texto.Contains("16:9") OrElse texto.Contains("16/9") OrElse texto.Trim() = "3", "16:9", "4:3")
    End Function

    ' The picture fitted, shape kept, into the 720 x h DVD frame shown at that aspect; a frame the
    ' script already made 720 x h stays as it is.
    Function Dvd(ByVal h As Integer, ByVal aspecto As String) As String
        Dim a As String = If(aspecto = "16:9", "(16/9)", "(4/3)")
        Dim feito As String = "eq(iw,720)*eq(ih," & h & ")"
        Return "scale=w='if(" & feito & ",720,if(gt(dar," & a & "),720,trunc(720*dar/" & a & "/2)*2))'" &
               ":h='if(" & feito & "," & h & ",if(gt(dar," & a & "),trunc(" & h & "*" & a & "/dar/2)*2," & h & "))'" &
               ",pad=720:" & h & ":(ow-iw)/2:(oh-ih)/2"
    End Function

    ' An MPEG-2 video elementary stream at DVD size and rate (25 or 29.97) from the script, rates in kbit/s.
    Private Function Mpeg2(ByVal fonte As Fonte, ByVal saida As String, ByVal kbps As Double, ByVal maximo As Double, ByVal aspecto As String) As Integer
        Dim pal As Boolean = fonte.Pal()
        If maximo <= 0 OrElse maximo > 9800 Then maximo = 9800
        If kbps <= 0 OrElse kbps > maximo Then kbps = Math.Min(5000, maximo)
        Dim l As List(Of String) = fonte.Entrada()
        l.Add("-an")
        l.AddRange(fonte.Video(Dvd(If(pal, 576, 480), aspecto), "fps=" & If(pal, "25", "30000/1001")))
        l.AddRange({"-c:v", "mpeg2video", "-b:v", F(kbps) & "k", "-maxrate", F(maximo) & "k", "-bufsize", "1835k", "-g", If(pal, "15", "18"), "-bf", "2", "-dc", "10", "-aspect", aspecto, "-f", "mpeg2video", Caminho(saida)})
        Return Ff(l)
    End Function

    ' -ecl list.ecl -batch: the encoder control list names the script (.avs) and the video output (.mpv,
    ' .m2v); its bitrates are in kbit/s (SP1) or in MPEG units of 400 bit/s (SP2, unidade 0.4).
    Function Cce(ByVal args() As String, ByVal unidade As Double) As Integer
        Dim fonte As String = "", saida As String = "", kbps As Double = 0, maximo As Double = 0, asp As String = "4:3"
        For Each linha As String In File.ReadAllLines(Caminho(Opcao(args, "-ecl")), Text.Encoding.GetEncoding("iso-8859-1"))
            Dim p As Integer = linha.IndexOf("="c)
            If p < 0 Then Continue For
            Dim chave As String = linha.Substring(0, p).Trim().ToLower(), valor As String = linha.Substring(p + 1).Trim()
            If Regex.IsMatch(valor, "\.avs$", RegexOptions.IgnoreCase) OrElse (fonte = "" AndAlso Regex.IsMatch(valor, "\.avi$", RegexOptions.IgnoreCase) AndAlso File.Exists(Caminho(valor))) Then fonte = valor
            If Regex.IsMatch(valor, "\.(mpv|m2v)$", RegexOptions.IgnoreCase) Then saida = valor
            If chave.Contains("bitrate") AndAlso chave.Contains("max") Then
                maximo = Num(valor) * unidade
            ElseIf chave.Contains("bitrate") AndAlso Not chave.Contains("min") AndAlso kbps = 0 Then
                kbps = Num(valor) * unidade
            End If
            If chave.Contains("aspect") Then asp = Aspecto(valor)
        Next
        Return Mpeg2(New Fonte(fonte), saida, kbps, maximo, asp)
    End Function

    ' QuEnc / FreeEnc -i script.avs -o video.m2v -b kbps -maxbitrate kbps -aspectratio 4:3|16:9 ...
    Function QuEnc(ByVal args() As String) As Integer
        Return Mpeg2(New Fonte(Opcao(args, "-i")), Opcao(args, "-o"), Num(Opcao(args, "-b")), Num(Opcao(args, "-maxbitrate")), Aspecto(Opcao(args, "-aspectratio")))
    End Function

    ' HCenc -ini file.ini (lines "*INFILE x.avs", "*OUTFILE y.m2v", "*BITRATE", "*MAXBITRATE", "*ASPECTRATIO"),
    ' or the same given as -i -o -b -maxbitrate -aspectratio.
    Function HcEnc(ByVal args() As String) As Integer
        Dim v As New Dictionary(Of String, String)
        If Opcao(args, "-ini") <> "" Then
            For Each linha As String In File.ReadAllLines(Caminho(Opcao(args, "-ini")), Text.Encoding.GetEncoding("iso-8859-1"))
                Dim m As Match = Regex.Match(linha.Trim(), "^\*(\w+)\s+(.*)$")
                If m.Success Then v("-" & m.Groups(1).Value.ToLower()) = m.Groups(2).Value.Trim()
            Next
        End If
        For Each par As String() In {({"-infile", "-i"}), ({"-outfile", "-o"}), ({"-bitrate", "-b"}), ({"-maxbitrate", "-maxbitrate"}), ({"-aspectratio", "-aspectratio"})}
            If Opcao(args, par(1)) <> "" Then v(par(0)) = Opcao(args, par(1))
            If Not v.ContainsKey(par(0)) Then v(par(0)) = ""
        Next
        Return Mpeg2(New Fonte(v("-infile")), v("-outfile"), Num(v("-bitrate")), Num(v("-maxbitrate")), Aspecto(v("-aspectratio")))
    End Function

    ' ConvertXtoDvd project.XtoDVD /auto=true /close: the project names the AviSynth script; the DVD
    ' (VIDEO_TS) is written to the folder DVD beside the project.
    Function ConvertXtoDvd(ByVal args() As String) As Integer
        Dim projecto As String = Caminho(args(0))
        Dim texto As String = File.ReadAllText(projecto, Text.Encoding.GetEncoding("iso-8859-1"))
        Dim fonte As New Fonte(Regex.Match(texto, "[^""<>=\r\n]+\.avs", RegexOptions.IgnoreCase).Value.Trim())
        Dim pal As Boolean = fonte.Pal(), asp As String = Aspecto(texto)
        Dim mpg As String = Path.Combine(Path.GetDirectoryName(projecto), "convertxtodvd.mpg")
        Dim l As List(Of String) = fonte.Entrada()
        l.AddRange(fonte.Video(Dvd(If(pal, 576, 480), asp)))
        l.AddRange(fonte.Som())
        l.AddRange({"-target", If(pal, "pal-dvd", "ntsc-dvd"), "-aspect", asp, mpg})
        Dim rc As Integer = Ff(l)
        If rc = 0 Then rc = DvdTools.Autorar(Path.Combine(Path.GetDirectoryName(projecto), "DVD"), mpg, pal)
        File.Delete(mpg)
        Return rc
    End Function

    ' The ffmpeg of its day: an AviSynth script as input, -sameq, -padtop/-padbottom/-padleft/-padright,
    ' -croptop/..., -deinterlace, -vol, bitrates in kbit/s.
    Function FFmpeg(ByVal args() As String) As Integer
        Dim l As New List(Of String), vf As New List(Of String), af As New List(Of String)
        Dim fonte As Fonte = Nothing
        Dim pad As New Dictionary(Of String, String), corte As New Dictionary(Of String, String)
        For Each lado As String In {"top", "bottom", "left", "right"}
            pad(lado) = "0" : corte(lado) = "0"
        Next
        Dim alvo As String = "", asp As String = "4:3", saida As String = ""
        Dim i As Integer = 0
        While i < args.Length
            Dim a As String = args(i), v As String = If(i + 1 < args.Length, args(i + 1), "")
            If a = "-i" AndAlso v.ToLower().EndsWith(".avs") Then
                fonte = New Fonte(v) : l.AddRange(fonte.Entrada()) : i += 1
            ElseIf a = "-i" Then
                l.AddRange({"-i", Caminho(v)}) : i += 1
            ElseIf a = "-sameq" Then
                l.AddRange({"-q:v", "2"})
            ElseIf a.StartsWith("-pad") AndAlso pad.ContainsKey(a.Substring(4)) Then
                pad(a.Substring(4)) = v : i += 1
            ElseIf a.StartsWith("-crop") AndAlso corte.ContainsKey(a.Substring(5)) Then
                corte(a.Substring(5)) = v : i += 1
            ElseIf a = "-b" OrElse a = "-minrate" OrElse a = "-maxrate" OrElse a = "-bufsize" OrElse a = "-ab" Then
                l.AddRange({If(a = "-b", "-b:v", If(a = "-ab", "-b:a", a)), If(Regex.IsMatch(v, "^\d+$") AndAlso Num(v) < 100000, v & "k", v)}) : i += 1
            ElseIf a = "-vol" Then
                af.Add("volume=" & F(Num(v) / 256)) : i += 1
            ElseIf a = "-deinterlace" Then
                vf.Add("yadif")
            ElseIf a = "-y" Then
            ElseIf a.StartsWith("-") AndAlso i + 1 < args.Length Then
                If a = "-target" Then alvo = v
                If a = "-aspect" Then asp = v
                l.AddRange({a, v}) : i += 1
            Else
                saida = Caminho(a)
            End If
            i += 1
        End While
        If corte.Values.Any(Function(c) c <> "0") Then vf.Insert(0, "crop=iw-" & corte("left") & "-" & corte("right") & ":ih-" & corte("top") & "-" & corte("bottom") & ":" & corte("left") & ":" & corte("top"))
        If pad.Values.Any(Function(c) c <> "0") Then vf.Add("pad=iw+" & pad("left") & "+" & pad("right") & ":ih+" & pad("top") & "+" & pad("bottom") & ":" & pad("left") & ":" & pad("top"))
        If fonte IsNot Nothing AndAlso alvo <> "" Then vf.Add(Dvd(If(alvo.StartsWith("pal"), 576, 480), asp))
        If fonte Is Nothing Then fonte = New Fonte("")
        If Regex.IsMatch(saida, "\.(m2v|mpv|m1v)$", RegexOptions.IgnoreCase) Then l.Add("-an")
        l.AddRange(fonte.Video(vf.ToArray()))
        l.AddRange(fonte.Som(af.ToArray()))
        l.Add(saida)
        Return Ff(l)
    End Function

End Module
