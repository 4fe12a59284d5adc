' Stand-ins for the VirtualDub family (virtualdub\virtualdub.exe, virtualdub\VDub.exe, VirtualDubMod\VirtualDubMod.exe: the Sylia job given with /s) and AVIMUX\AVIMux_GUI.exe (its .amg script), done by Debian's ffmpeg.
Imports System.IO
Imports System.Text.RegularExpressions

Module VirtualDub

    ' /s job /x (or /s"job"): Open, video/audio SetMode, SaveAVI, stream[n].SaveWAV, stream[n].Demux, Close.
    Function Job(ByVal args() As String) As Integer
        Dim ficheiro As String = ""
        For i As Integer = 0 To args.Length - 1
            If args(i).ToLower() = "/s" AndAlso i + 1 < args.Length Then ficheiro = args(i + 1)
            If args(i).ToLower().StartsWith("/s") AndAlso args(i).Length > 2 Then ficheiro = args(i).Substring(2)
        Next
        Dim fonte As Fonte = Nothing, avs As Boolean = False
        Dim modoVideo As Integer = 1, modoAudio As Integer = 0, rc As Integer = 0
        For Each m As Match In Regex.Matches(File.ReadAllText(Caminho(ficheiro), Text.Encoding.GetEncoding("iso-8859-1")), "VirtualDub\.([\w.\[\]]+)\s*\(([^;]*)\)\s*;")
            Dim nome As String = m.Groups(1).Value.ToLower(), arg As String = m.Groups(2).Value
            Dim q As Match = Regex.Match(arg, """((?:[^""\\]|\\.)*)""")
            Dim texto As String = q.Groups(1).Value.Replace("\\", "\").Replace("\""", """")
            Dim l As New List(Of String)
            If nome = "open" Then
                fonte = New Fonte(texto) : avs = texto.ToLower().EndsWith(".avs")
            ElseIf nome = "video.setmode" Then
                modoVideo = CInt(Num(arg))
            ElseIf nome = "audio.setmode" Then
                modoAudio = CInt(Num(arg))
            ElseIf nome.EndsWith("avi") AndAlso nome.StartsWith("save") Then
                ' Direct stream copy (mode 0) of a file; anything decoded is written as XviD and PCM.
                l.AddRange(fonte.Entrada())
                If modoVideo = 0 AndAlso Not avs Then
                    l.AddRange({"-c:v", "copy"})
                Else
                    l.AddRange(fonte.Video())
                    l.AddRange({"-c:v", "mpeg4", "-vtag", "XVID", "-q:v", "3"})
                    If fonte.Fps > 0 Then l.AddRange({"-r", F(fonte.Fps)})
                End If
                If modoAudio = 0 AndAlso Not avs Then
                    l.AddRange({"-c:a", "copy"})
                Else
                    l.AddRange(fonte.Som())
                    l.AddRange({"-c:a", "pcm_s16le"})
                End If
                l.AddRange({"-f", "avi", Caminho(texto)})
                rc = Ff(l)
            ElseIf nome.EndsWith("savewav") Then
                l.AddRange(fonte.Entrada())
                l.Add("-vn")
                l.AddRange(fonte.Som())
                l.AddRange({"-c:a", "pcm_s16le", "-f", "wav", Caminho(texto)})
                rc = Ff(l)
            ElseIf nome.EndsWith("demux") Then
                ' The first audio stream as it is, in the raw format the file name says.
                Dim formato As String = Path.GetExtension(texto).TrimStart("."c).ToLower()
                If formato = "mpa" Then formato = "mp2"
                l.AddRange(fonte.Entrada())
                l.AddRange({"-vn", "-c:a", If(formato = "wav", "pcm_s16le", "copy"), "-f", formato, Caminho(texto)})
                rc = Ff(l)
            End If
        Next
        Return rc
    End Function

    ' AVIMux_GUI script.amg: the files of its LOAD lines joined, in order, into the file of its START line.
    Function AviMux(ByVal args() As String) As Integer
        Dim fontes As New List(Of String), saida As String = ""
        For Each linha As String In File.ReadAllLines(Caminho(String.Join(" ", args)), Text.Encoding.GetEncoding("iso-8859-1"))
            linha = linha.Trim()
            If linha.ToUpper().StartsWith("LOAD ") Then fontes.Add("file '" & Caminho(linha.Substring(5)).Replace("'", "'\''") & "'")
            If linha.ToUpper().StartsWith("START ") Then saida = Caminho(linha.Substring(6))
        Next
        Dim lista As String = Path.GetTempFileName()
        File.WriteAllLines(lista, fontes)
        Return Ff({"-f", "concat", "-safe", "0", "-i", lista, "-map", "0", "-c", "copy", "-f", "avi", saida})
    End Function

End Module
