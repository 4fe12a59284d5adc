' Stand-ins for the DVD and media tools (dvdauthor\dvdauthor, dvdauthor\spumux, DVDAuthor\muxman.exe, DVDAuthor\mediainfo.exe, DVDAuthor\MeI.exe, Matroska\mkvinfo.exe, Matroska\mkvextract.exe), handed on to Debian's dvdauthor, spumux, mplex, mediainfo and mkvtoolnix; and the burner DVDAuthor\imgburn.exe, which checks its image with isoinfo.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Module DvdTools

    Private ReadOnly Latin1 As Encoding = Encoding.GetEncoding("iso-8859-1")

    ' dvdauthor / spumux with their XML: its Windows paths mapped, a font it names that is not here
    ' replaced by the nearest one fontconfig has. Debian's tools, unlike those of their day, want a
    ' default video format: PAL when the XML says pal, 25 fps or 576 lines, else NTSC.
    Function ComXml(ByVal nome As String, ByVal args() As String) As Integer
        Dim l As New List(Of String), pal As Boolean = False
        For Each a As String In Mapear(args)
            If a.ToLower().EndsWith(".xml") AndAlso File.Exists(Caminho(a)) Then
                Dim texto As String = Regex.Replace(File.ReadAllText(Caminho(a), Latin1), "(\w+)(\s*=\s*"")([^""]*)""", AddressOf Atributo)
                pal = Regex.IsMatch(texto, "movie-fps=""25|movie-height=""57[46]|format=""pal", RegexOptions.IgnoreCase)
                a = Path.GetTempFileName() & ".xml"
                File.WriteAllText(a, texto, Latin1)
            End If
            l.Add(a)
        Next
        Dim i As ProcessStartInfo = Info(nome, l)
        If Environment.GetEnvironmentVariable("VIDEO_FORMAT") Is Nothing Then i.EnvironmentVariables("VIDEO_FORMAT") = If(pal, "PAL", "NTSC")
        Return Correr(i)
    End Function

    Private Function Atributo(ByVal m As Match) As String
        Dim valor As String = m.Groups(3).Value
        If valor.Contains("\") OrElse Regex.IsMatch(valor, "^[A-Za-z]:") Then valor = Caminho(valor)
        If m.Groups(1).Value.ToLower() = "font" AndAlso Not File.Exists(valor) AndAlso Not File.Exists(Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".spumux", valor)) Then
            valor = Ler("fc-match", {"-f", "%{file}", Path.GetFileNameWithoutExtension(valor)}).Trim()
        End If
        Return m.Groups(1).Value & m.Groups(2).Value & valor & """"
    End Function

    ' An MPEG program stream authored as the single title of a DVD (VIDEO_TS) in destino.
    Function Autorar(ByVal destino As String, ByVal mpg As String, ByVal pal As Boolean) As Integer
        If Directory.Exists(Path.Combine(destino, "VIDEO_TS")) Then Directory.Delete(Path.Combine(destino, "VIDEO_TS"), True)
        Dim rc As Integer = 0
        For Each passo As String() In {({"-o", destino, "-t", mpg}), ({"-o", destino, "-T"})}
            Dim i As ProcessStartInfo = Info("dvdauthor", passo)
            i.EnvironmentVariables("VIDEO_FORMAT") = If(pal, "PAL", "NTSC")
            If rc = 0 Then rc = Correr(i)
        Next
        Return rc
    End Function

    ' muxman project.mxp -run: the project names the video and audio streams, the destination folder and
    ' PAL or NTSC; the streams are multiplexed with mplex and authored with dvdauthor.
    Function MuxMan(ByVal args() As String) As Integer
        Dim projecto As String = Caminho(args.First(Function(a) a.ToLower() <> "-run"))
        Dim texto As String = File.ReadAllText(projecto, Latin1)
        Dim video As String = "", audio As String = "", destino As String = ""
        For Each campo As String In Regex.Split(texto, "[<>""=\r\n\t]")
            campo = campo.Trim()
            If Not (campo.Contains("\") OrElse campo.Contains("/")) Then Continue For
            If video = "" AndAlso Regex.IsMatch(campo, "\.(m2v|mpv|m1v)$", RegexOptions.IgnoreCase) Then
                video = Caminho(campo)
            ElseIf audio = "" AndAlso Regex.IsMatch(campo, "\.(ac3|mpa|mp2|dts|wav)$", RegexOptions.IgnoreCase) Then
                audio = Caminho(campo)
            ElseIf destino = "" AndAlso Not Regex.IsMatch(campo, "\.\w{1,4}$") Then
                destino = Caminho(campo)
            End If
        Next
        Dim mpg As String = Path.Combine(Path.GetDirectoryName(projecto), "muxman.mpg")
        Dim rc As Integer = Correr("mplex", {"-f", "8", "-o", mpg, video, audio})
        If rc = 0 Then rc = Autorar(destino, mpg, texto.Contains("PAL"))
        File.Delete(mpg)
        Return rc
    End Function

    ' mediainfo -f file: the full report in the layout of its day -- "General #0", "Video #0", "Audio #0"
    ' sections, names cut or padded to 20 characters, " : ", the value, a space and CR LF; the raw value
    ' first and the readable one second where both were printed.
    Function MediaInfo(ByVal args() As String) As Integer
        Dim ficheiro As String = Caminho(String.Join(" ", args.Where(Function(a) a.ToLower() <> "-f")))
        Dim seccoes As New List(Of KeyValuePair(Of String, Dictionary(Of String, String)))
        For Each linha As String In Ler("mediainfo", {"--Language=raw", "-f", ficheiro}).Split(ChrW(10))
            Dim p As Integer = linha.IndexOf(" : ")
            If p < 0 AndAlso linha.Trim() <> "" Then
                seccoes.Add(New KeyValuePair(Of String, Dictionary(Of String, String))(linha.Trim().Split(" "c)(0), New Dictionary(Of String, String)))
            ElseIf p > 0 AndAlso seccoes.Count > 0 AndAlso Not seccoes.Last().Value.ContainsKey(linha.Substring(0, p).Trim()) Then
                seccoes.Last().Value(linha.Substring(0, p).Trim()) = linha.Substring(p + 3).Trim()
            End If
        Next
        Dim sb As New StringBuilder
        Dim escrever = Sub(nome As String, valor As String)
                           If valor <> "" Then sb.Append(nome.PadRight(20).Substring(0, 20) & " : " & valor & " " & vbCrLf)
                       End Sub
        Dim contagem As New Dictionary(Of String, Integer)
        For Each s In seccoes
            Dim v As Dictionary(Of String, String) = s.Value
            Dim c = Function(k As String) If(v.ContainsKey(k), v(k), "")
            If Not contagem.ContainsKey(s.Key) Then contagem(s.Key) = 0
            sb.Append(s.Key & " #" & contagem(s.Key) & " " & vbCrLf)
            contagem(s.Key) += 1
            Dim kbps As String = If(c("BitRate") <> "", CInt(Num(c("BitRate")) / 1000) & " Kbps", "")
            Dim atraso As String = If(c("Delay") <> "", CInt(Num(c("Delay"))).ToString(), "")
            Select Case s.Key
                Case "General"
                    escrever("Format", c("Format"))
                    escrever("Count of video streams", If(c("VideoCount") <> "", c("VideoCount"), "0"))
                    escrever("Count of audio streams", If(c("AudioCount") <> "", c("AudioCount"), "0"))
                    escrever("PlayTime", If(c("Duration") <> "", Num(c("Duration")).ToString("0.000", Globalization.CultureInfo.InvariantCulture), ""))
                Case "Video"
                    escrever("Codec", If(c("CodecID") <> "", c("CodecID"), c("Format")))
                    escrever("Codec", If(c("Format") = "MPEG Video", "MPEG-" & c("Format_Version").Replace("Version ", "") & " Video", c("Format")))
                    escrever("Width", c("Width"))
                    escrever("Height", c("Height"))
                    Dim dar As Double = Num(c("DisplayAspectRatio"))
                    escrever("Aspect ratio", c("DisplayAspectRatio"))
                    escrever("Aspect ratio", If(Math.Abs(dar - 16 / 9) < 0.01, "16/9", If(Math.Abs(dar - 4 / 3) < 0.01, "4/3", c("DisplayAspectRatio"))))
                    Dim fps As Double = Num(c("FrameRate"))
                    escrever("Frame rate", If(fps = 0, "", If(fps = Math.Round(fps), CInt(fps).ToString(), fps.ToString("0.000", Globalization.CultureInfo.InvariantCulture))))
                    escrever("FrameCount", c("FrameCount"))
                    escrever("Bit rate", c("BitRate"))
                    escrever("Bit rate", kbps)
                    escrever("Bits/(Pixel*Frame)", c("Bits-(Pixel*Frame)"))
                    escrever("Delay", atraso)
                Case "Audio"
                    escrever("Codec", If(c("CodecID") <> "", c("CodecID"), c("Format")))
                    Dim nome As String = c("Format")
                    If nome = "MPEG Audio" Then nome = "MPEG-" & c("Format_Version").Replace("Version ", "") & " Audio layer " & c("Format_Profile").Replace("Layer ", "")
                    If nome = "AC-3" Then nome = "AC3"
                    If nome = "AAC" Then nome = "AAC LC"
                    escrever("Codec", nome)
                    escrever("Bit rate", c("BitRate"))
                    escrever("Bit rate", kbps)
                    escrever("Channel(s)", If(c("Channel(s)") = "1", "1 channel", If(c("Channel(s)") <> "", c("Channel(s)") & " channels", "")))
                    escrever("Sampling rate", c("SamplingRate"))
                    escrever("Delay", atraso)
            End Select
            sb.Append(" " & vbCrLf)
        Next
        Console.Out.Write(sb.ToString())
        Return 0
    End Function

    ' mkvinfo file: Debian's report as mkvinfo printed it then (no mkvmerge track IDs), CR LF line ends.
    Function MkvInfo(ByVal args() As String) As Integer
        Dim texto As String = Ler("mkvinfo", {Caminho(String.Join(" ", args))})
        texto = Regex.Replace(texto, " \(track ID for mkvmerge & mkvextract: \d+\)", "")
        texto = Regex.Replace(texto, "\| \+ Track\n", "| + A track" & vbLf)
        Console.Out.Write(texto.Replace(vbLf, vbCrLf))
        Return 0
    End Function

    ' mkvextract tracks file N:out ...: the track numbered N (today's IDs count from 0) into out.
    Function MkvExtract(ByVal args() As String) As Integer
        Dim l As New List(Of String)({Caminho(args(1)), args(0)})
        For Each a As String In args.Skip(2)
            Dim m As Match = Regex.Match(a, "^(\d+):(.*)$")
            l.Add(If(m.Success, (CInt(m.Groups(1).Value) - 1) & ":" & Caminho(m.Groups(2).Value), a))
        Next
        Return Correr("mkvextract", l)
    End Function

    ' imgburn /MODE ISOWRITE /SRC image.iso ...: a burner, a device this machine does not have, so
    ' nothing is written; its answer comes from what it is given: 0 for an image that exists and holds
    ' a DVD-Video (VIDEO_TS), otherwise 1 with the reason.
    Function ImgBurn(ByVal args() As String) As Integer
        Dim imagem As String = Caminho(Opcao(args, "-src"))
        Dim motivo As String = ""
        If Opcao(args, "-mode").ToUpper() <> "ISOWRITE" Then
            motivo = "only /MODE ISOWRITE is stood in"
        ElseIf imagem = "" OrElse Not File.Exists(imagem) Then
            motivo = "no image at /SRC " & imagem
        ElseIf Not Ler("isoinfo", {"-f", "-i", imagem}).ToUpper().Contains("/VIDEO_TS/") Then
            motivo = imagem & " holds no DVD-Video (VIDEO_TS)"
        End If
        If motivo <> "" Then
            Console.Error.WriteLine("imgburn (stand-in): " & motivo)
            Return 1
        End If
        Console.WriteLine("imgburn (stand-in): " & imagem & " holds a DVD-Video; no burner on this system, nothing written")
        Return 0
    End Function

End Module
