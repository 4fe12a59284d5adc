' Stand-in for AviSynth (Windows-only): reads the scripts the program writes -- the files their *Source calls open, Import, Trim, AssumeFPS, numeric resizes, AddBorders, FadeIn, deinterlacing, TextSub, the UpMix functions -- as ffmpeg inputs and filter chains.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class Fonte
    Public Ficheiros As New List(Of String)   ' the video (or only) sources, joined in this order
    Public Audio As String = ""                ' a separate audio source (AudioDub of WAVSource, NicAC3Source...)
    Public VF As New List(Of String)
    Public AF As New List(Of String)
    Public Fps As Double = 0                   ' frame rate the script sets; 0 = the source's
    Public Altura As Integer = 0               ' frame height the script sets; 0 = not said
    Private origem As Double = -1
    Private semAudio As Boolean = False

    Public Sub New(ByVal ficheiro As String)
        ficheiro = Caminho(ficheiro)
        If ficheiro.ToLower().EndsWith(".avs") Then Ler(ficheiro) Else Ficheiros.Add(ficheiro)
    End Sub

    Private Sub Ler(ByVal script As String)
        Dim funcao As Boolean = False, chaves As Integer = 0
        For Each linha As String In File.ReadAllText(script, Text.Encoding.GetEncoding("iso-8859-1")).Split(ChrW(10))
            linha = linha.Trim()
            If linha.StartsWith("#") Then Continue For
            ' The body of a function the script defines runs only where it is called.
            If funcao OrElse Regex.IsMatch(linha, "^function\b", RegexOptions.IgnoreCase) Then
                chaves += linha.Count(Function(c) c = "{"c) - linha.Count(Function(c) c = "}"c)
                funcao = Not (chaves <= 0 AndAlso linha.Contains("}"))
                Continue For
            End If
            Dim h As Match = Regex.Match(linha, "^height\s*=\s*(\d+)$", RegexOptions.IgnoreCase)
            If h.Success Then Altura = CInt(h.Groups(1).Value)
            For Each m As Match In Regex.Matches(linha, "(\w+)\s*\(([^()]*)\)")
                Chamada(m.Groups(1).Value.ToLower(), m.Groups(2).Value)
            Next
        Next
    End Sub

    ' The frame rate at this point of the script.
    Private Function FpsAgora() As Double
        If Fps > 0 Then Return Fps
        If origem < 0 Then origem = If(Ficheiros.Count > 0, Num(Sonda(Ficheiros(0), "v:0", "r_frame_rate")), 0)
        Return origem
    End Function

    Private Sub Chamada(ByVal nome As String, ByVal args As String)
        Dim q As Match = Regex.Match(args, """([^""]*)""")
        Dim ficheiro As String = If(q.Success, Caminho(q.Groups(1).Value), "")
        Dim n() As String = args.Split(","c)
        Dim i As Integer
        Dim numeros As Boolean = n.Length >= 2 AndAlso Integer.TryParse(n(0).Trim(), i) AndAlso Integer.TryParse(n(1).Trim(), i)
        If nome = "import" AndAlso File.Exists(ficheiro) Then
            Ler(ficheiro)
        ElseIf nome.EndsWith("source") AndAlso File.Exists(ficheiro) Then
            If Regex.IsMatch(nome, "wav|ac3|dts|mpa|mpg123|audio") OrElse args.ToLower().Contains("video=false") Then
                If Not Ficheiros.Contains(ficheiro) Then Audio = ficheiro
            ElseIf Not Ficheiros.Contains(ficheiro) Then
                Ficheiros.Add(ficheiro)
                semAudio = args.ToLower().Contains("audio=false")
            End If
            Dim fr As Match = Regex.Match(args, "fps\s*=\s*([\d.]+)", RegexOptions.IgnoreCase)
            If fr.Success AndAlso args.ToLower().Contains("convertfps=true") Then VF.Add("fps=" & fr.Groups(1).Value) : Fps = Num(fr.Groups(1).Value)
        ElseIf nome = "assumefps" Then
            Dim novo As Double = Num(n(0)), antes As Double = FpsAgora()
            If novo > 0 AndAlso antes > 0 AndAlso Math.Abs(novo - antes) > 0.001 Then
                VF.Add("setpts=PTS*" & F(antes / novo))
                If n.Length > 1 AndAlso n(1).Trim().ToLower() = "true" Then AF.Add("atempo=" & F(novo / antes))
            End If
            If novo > 0 Then Fps = novo
        ElseIf nome = "trim" AndAlso numeros Then
            Dim a As Integer = CInt(n(0)), b As Integer = CInt(n(1)), fr As Double = FpsAgora()
            VF.Add("trim=start_frame=" & a & If(b > 0, ":end_frame=" & (b + 1), "") & ",setpts=PTS-STARTPTS")
            If fr > 0 Then AF.Add("atrim=start=" & F(a / fr) & If(b > 0, ":end=" & F((b + 1) / fr), "") & ",asetpts=PTS-STARTPTS")
        ElseIf nome.EndsWith("resize") AndAlso numeros Then
            VF.Add("scale=" & n(0).Trim() & ":" & n(1).Trim() & ",setsar=1")
            Altura = CInt(n(1))
        ElseIf nome = "addborders" AndAlso n.Length = 4 AndAlso numeros Then
            VF.Add("pad=iw+" & n(0).Trim() & "+" & n(2).Trim() & ":ih+" & n(1).Trim() & "+" & n(3).Trim() & ":" & n(0).Trim() & ":" & n(1).Trim())
            If Altura > 0 Then Altura += CInt(n(1)) + CInt(n(3))
        ElseIf nome = "fadein" AndAlso Integer.TryParse(n(0).Trim(), i) Then
            VF.Add("fade=in:0:" & i)
        ElseIf nome.Contains("deinterlace") Then
            VF.Add("yadif")
        ElseIf (nome = "textsub" OrElse nome = "vobsub") AndAlso File.Exists(ficheiro) Then
            ' VSFilter reads a file without a byte-order mark in the Windows code page.
            Dim bom() As Byte = File.ReadAllBytes(ficheiro)
            Dim utf8 As Boolean = bom.Length >= 3 AndAlso bom(0) = &HEF AndAlso bom(1) = &HBB AndAlso bom(2) = &HBF
            VF.Add("subtitles=filename='" & ficheiro.Replace("'", "") & "'" & If(utf8, "", ":charenc=CP1252"))
        ElseIf nome.StartsWith("upmix") AndAlso Not AF.Contains("surround") Then
            AF.Add("surround")
        End If
    End Sub

    ' ffmpeg's input options for the script: the sources (joined when several) and the streams taken.
    Public Function Entrada() As List(Of String)
        Dim r As New List(Of String)
        If Ficheiros.Count > 1 Then
            Dim lista As String = Path.GetTempFileName()
            Dim linhas As New List(Of String)
            For Each f As String In Ficheiros
                linhas.Add("file '" & f.Replace("'", "'\''") & "'")
            Next
            File.WriteAllLines(lista, linhas)
            r.AddRange({"-f", "concat", "-safe", "0", "-i", lista})
        ElseIf Ficheiros.Count = 1 Then
            r.AddRange({"-i", Ficheiros(0)})
        End If
        If Audio = "" Then
            r.AddRange({"-map", "0:v:0?"})
            If Not semAudio Then r.AddRange({"-map", "0:a:0?"})
        ElseIf Ficheiros.Count = 0 Then
            r.AddRange({"-i", Audio})
        Else
            r.AddRange({"-i", Audio, "-map", "0:v:0", "-map", "1:a:0"})
        End If
        Return r
    End Function

    ' "-vf chain" / "-af chain" of the script's filters followed by extra ones.
    Public Function Video(ByVal ParamArray extra() As String) As List(Of String)
        Return Cadeia("-vf", VF, extra)
    End Function

    Public Function Som(ByVal ParamArray extra() As String) As List(Of String)
        Return Cadeia("-af", AF, extra)
    End Function

    Private Function Cadeia(ByVal opcao As String, ByVal filtros As List(Of String), ByVal extra() As String) As List(Of String)
        Dim todos As New List(Of String)(filtros)
        For Each e As String In extra
            If e <> "" Then todos.Add(e)
        Next
        If todos.Count = 0 Then Return New List(Of String)
        Return New List(Of String)({opcao, String.Join(",", todos)})
    End Function

    ' PAL when the script makes 576 lines or, not saying, runs at 25 frames a second.
    Public Function Pal() As Boolean
        If Altura >= 576 Then Return True
        If Altura > 0 Then Return False
        Return Math.Round(FpsAgora()) = 25 OrElse Math.Round(FpsAgora()) = 50
    End Function

End Class
