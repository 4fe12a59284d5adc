' Stand-in for the Windows programs the jobs run from the program's folder: one program that acts by the name it was started under and hands the work on to Debian's tools.
Imports System.IO
Imports System.Text
Imports System.Globalization

Module Ferramentas

    Function Main(ByVal args() As String) As Integer
        ' Mono reports the path the program was started under, backslashes included.
        Dim nome As String = Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetEntryAssembly().Location.Replace("\", "/")).ToLower()
        Try
            Select Case nome
                Case "cmd" : Return Cmd.Interpretar(args)
                Case "besweet" : Return Audio.BeSweet(args)
                Case "besplit" : Return Audio.BeSplit(args)
                Case "delaycut" : Return Audio.DelayCut(args)
                Case "avi2wavcmd" : Return Audio.Avi2Wav(args)
                Case "wavi" : Return Audio.Wavi(args)
                Case "aften" : Return Audio.Aften(args)
                Case "faad", "mplex", "mpeg2enc", "jpeg2yuv", "mencoder" : Return Correr(nome, Mapear(args))
                Case "mkisofs" : Return Correr("genisoimage", Mapear(args))
                Case "virtualdub", "vdub", "virtualdubmod" : Return VirtualDub.Job(args)
                Case "avimux_gui" : Return VirtualDub.AviMux(args)
                Case "cctspt", "eclcce" : Return Encoders.Cce(args, 1)
                Case "ccew" : Return Encoders.Cce(args, 0.4)
                Case "quenc", "freeenc" : Return Encoders.QuEnc(args)
                Case "hcenc" : Return Encoders.HcEnc(args)
                Case "convertxtodvd" : Return Encoders.ConvertXtoDvd(args)
                Case "ffmpeg" : Return Encoders.FFmpeg(args)
                Case "dvdauthor", "spumux" : Return DvdTools.ComXml(nome, args)
                Case "muxman" : Return DvdTools.MuxMan(args)
                Case "mediainfo", "mei" : Return DvdTools.MediaInfo(args)
                Case "mkvinfo" : Return DvdTools.MkvInfo(args)
                Case "mkvextract" : Return DvdTools.MkvExtract(args)
                Case "imgburn" : Return DvdTools.ImgBurn(args)
                Case "dvddecrypter", "regedit"
                    ' A DVD reader and a part of Windows: nothing to do here.
                    Console.WriteLine(nome & " (stand-in): nothing burned, read or registered on this system")
                    Return 0
            End Select
            Console.Error.WriteLine(nome & ": no stand-in of that name")
        Catch ex As Exception
            Console.Error.WriteLine(nome & ": " & ex.Message)
        End Try
        Return 1
    End Function

    ' A Windows path as the code writes it ("dir\File", "C:\x" for the folder C: under the current
    ' directory, quotes) turned into the file or folder here, its names found whatever their case.
    Function Caminho(ByVal p As String) As String
        p = p.Trim().Trim(""""c).Replace("\", "/")
        If p = "" Then Return p
        Dim atual As String = "/"
        For Each parte As String In Path.GetFullPath(p).Split("/"c)
            If parte = "" Then Continue For
            Dim cand As String = Path.Combine(atual, parte)
            If Not File.Exists(cand) AndAlso Not Directory.Exists(cand) AndAlso Directory.Exists(atual) Then
                For Each e As String In Directory.GetFileSystemEntries(atual)
                    If String.Equals(Path.GetFileName(e), parte, StringComparison.OrdinalIgnoreCase) Then cand = e : Exit For
                Next
            End If
            atual = cand
        Next
        Return atual
    End Function

    ' Arguments that name files (a slash, a backslash or a drive letter) mapped with Caminho.
    Function Mapear(ByVal args As IEnumerable(Of String)) As List(Of String)
        Dim r As New List(Of String)
        For Each a As String In args
            If Not a.StartsWith("-") AndAlso (a.Contains("\") OrElse a.Contains("/") OrElse (a.Length > 1 AndAlso a(1) = ":"c)) Then a = Caminho(a)
            r.Add(a)
        Next
        Return r
    End Function

    ' One argument quoted so that Mono hands it to the program unchanged.
    Function Q(ByVal s As String) As String
        Return """" & s.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    Function Info(ByVal prog As String, ByVal args As IEnumerable(Of String)) As ProcessStartInfo
        Dim linha As New StringBuilder
        For Each a As String In args
            linha.Append(Q(a)).Append(" ")
        Next
        Console.Error.WriteLine("+ " & prog & " " & linha.ToString())
        Dim i As New ProcessStartInfo(prog, linha.ToString().Trim())
        i.UseShellExecute = False
        Return i
    End Function

    ' Runs a Debian tool on this program's own standard input and output; its exit code.
    Function Correr(ByVal prog As String, ByVal args As IEnumerable(Of String)) As Integer
        Return Correr(Info(prog, args))
    End Function

    Function Correr(ByVal i As ProcessStartInfo) As Integer
        Using p As Process = Process.Start(i)
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ' Runs a Debian tool and returns what it printed.
    Function Ler(ByVal prog As String, ByVal args As IEnumerable(Of String)) As String
        Dim i As ProcessStartInfo = Info(prog, args)
        i.RedirectStandardOutput = True
        Using p As Process = Process.Start(i)
            Dim s As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return s
        End Using
    End Function

    ' ffmpeg with the options every caller here wants first.
    Function Ff(ByVal args As IEnumerable(Of String)) As Integer
        Dim l As New List(Of String)({"-hide_banner", "-nostdin", "-y", "-v", "warning"})
        l.AddRange(args)
        Return Correr("ffmpeg", l)
    End Function

    ' One value of a stream as ffprobe reports it ("v:0", "r_frame_rate").
    Function Sonda(ByVal ficheiro As String, ByVal stream As String, ByVal campo As String) As String
        Return Ler("ffprobe", {"-v", "error", "-select_streams", stream, "-show_entries", "stream=" & campo, "-of", "default=nw=1:nk=1", ficheiro}).Split(ChrW(10))(0).Trim()
    End Function

    ' A number written either as "25", "23.976" or "30000/1001".
    Function Num(ByVal s As String) As Double
        Dim partes() As String = s.Trim().Split("/"c)
        Dim v As Double = 0
        Double.TryParse(partes(0), NumberStyles.Float, CultureInfo.InvariantCulture, v)
        If partes.Length > 1 Then
            Dim d As Double = 0
            Double.TryParse(partes(1), NumberStyles.Float, CultureInfo.InvariantCulture, d)
            If d <> 0 Then v = v / d
        End If
        Return v
    End Function

    Function F(ByVal d As Double) As String
        Return d.ToString("0.######", CultureInfo.InvariantCulture)
    End Function

    ' A command line split the way Windows programs split theirs (the C runtime's rules).
    Function ArgsWindows(ByVal s As String) As List(Of String)
        Dim r As New List(Of String)
        Dim atual As New StringBuilder
        Dim aspas As Boolean = False, tem As Boolean = False
        Dim i As Integer = 0
        While i < s.Length
            Dim c As Char = s(i)
            If c = "\"c Then
                Dim n As Integer = 0
                While i < s.Length AndAlso s(i) = "\"c
                    n += 1 : i += 1
                End While
                If i < s.Length AndAlso s(i) = """"c Then
                    atual.Append("\"c, n \ 2)
                    If n Mod 2 = 1 Then atual.Append(""""c) : i += 1
                Else
                    atual.Append("\"c, n)
                End If
                Continue While
            ElseIf c = """"c Then
                If aspas AndAlso i + 1 < s.Length AndAlso s(i + 1) = """"c Then
                    atual.Append(""""c) : i += 1
                Else
                    aspas = Not aspas : tem = True
                End If
            ElseIf (c = " "c OrElse c = vbTab) AndAlso Not aspas Then
                If atual.Length > 0 OrElse tem Then r.Add(atual.ToString())
                atual.Clear() : tem = False
            Else
                atual.Append(c)
            End If
            i += 1
        End While
        If atual.Length > 0 OrElse tem Then r.Add(atual.ToString())
        Return r
    End Function

End Module
