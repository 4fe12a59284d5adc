' Stand-in for cmd.exe, the command interpreter COMSPEC names: "/c file.bat" runs the batch file's lines -- quoted program paths, arguments, pipes, < > >> redirections, @echo off, rem.
Imports System.IO
Imports System.Text
Imports System.Threading

Module Cmd

    Function Interpretar(ByVal args() As String) As Integer
        Dim i As Integer = Array.FindIndex(args, Function(a) a.ToLower() = "/c")
        Return Linha(String.Join(" ", args.Skip(i + 1).Select(Function(a) If(a.Contains(" "), """" & a & """", a))))
    End Function

    Private Function Batch(ByVal ficheiro As String) As Integer
        Dim rc As Integer = 0
        For Each l As String In File.ReadAllLines(ficheiro, Encoding.GetEncoding("iso-8859-1"))
            l = l.Trim().TrimStart("@"c)
            If l = "" OrElse l.ToLower() = "rem" OrElse l.ToLower().StartsWith("rem ") OrElse l.StartsWith("::") OrElse l.ToLower().StartsWith("echo off") Then Continue For
            rc = Linha(l)
        Next
        Return rc
    End Function

    ' One command line: the commands of a pipe, each with its redirections; the exit code of the last.
    Private Function Linha(ByVal texto As String) As Integer
        Dim partes As New List(Of String), atual As New StringBuilder, aspas As Boolean = False
        For Each c As Char In texto
            If c = """"c Then aspas = Not aspas
            If c = "|"c AndAlso Not aspas Then partes.Add(atual.ToString()) : atual.Clear() Else atual.Append(c)
        Next
        partes.Add(atual.ToString())
        Dim procs As New List(Of Process), copias As New List(Of Thread)
        For n As Integer = 0 To partes.Count - 1
            ' The redirections (< file, > file, >> file) taken out of the command.
            Dim entrada As String = "", saida As String = "", juntar As Boolean = False
            Dim resto As New StringBuilder, k As Integer = 0, s As String = partes(n)
            aspas = False
            While k < s.Length
                If s(k) = """"c Then aspas = Not aspas
                If Not aspas AndAlso (s(k) = "<"c OrElse s(k) = ">"c) Then
                    Dim tipo As Char = s(k)
                    k += 1
                    If tipo = ">"c AndAlso k < s.Length AndAlso s(k) = ">"c Then juntar = True : k += 1
                    While k < s.Length AndAlso s(k) = " "c
                        k += 1
                    End While
                    Dim ini As Integer = k, dentro As Boolean = False
                    While k < s.Length AndAlso (dentro OrElse (s(k) <> " "c AndAlso s(k) <> "<"c AndAlso s(k) <> ">"c))
                        If s(k) = """"c Then dentro = Not dentro
                        k += 1
                    End While
                    If tipo = "<"c Then entrada = Caminho(s.Substring(ini, k - ini)) Else saida = Caminho(s.Substring(ini, k - ini))
                Else
                    resto.Append(s(k)) : k += 1
                End If
            End While
            Dim args As List(Of String) = ArgsWindows(resto.ToString())
            If args.Count = 0 Then Continue For
            Dim prog As String = Caminho(args(0))
            ' Windows finds "name" as name.exe or name.bat.
            For Each ext As String In {".exe", ".bat"}
                If Not File.Exists(prog) AndAlso File.Exists(Caminho(args(0) & ext)) Then prog = Caminho(args(0) & ext)
            Next
            If prog.ToLower().EndsWith(".bat") OrElse prog.ToLower().EndsWith(".cmd") Then Return Batch(prog)
            Dim info As ProcessStartInfo = Ferramentas.Info(prog, args.Skip(1))
            info.RedirectStandardInput = (n > 0 OrElse entrada <> "")
            info.RedirectStandardOutput = (n < partes.Count - 1 OrElse saida <> "")
            Dim p As Process = Process.Start(info)
            If n > 0 Then copias.Add(Copiar(procs.Last().StandardOutput.BaseStream, p.StandardInput.BaseStream))
            If entrada <> "" Then copias.Add(Copiar(File.OpenRead(entrada), p.StandardInput.BaseStream))
            If saida <> "" Then copias.Add(Copiar(p.StandardOutput.BaseStream, New FileStream(saida, If(juntar, FileMode.Append, FileMode.Create))))
            procs.Add(p)
        Next
        If procs.Count = 0 Then Return 0
        For Each p As Process In procs
            p.WaitForExit()
        Next
        For Each t As Thread In copias
            t.Join()
        Next
        Return procs.Last().ExitCode
    End Function

    ' Copies one stream into the other on its own thread, closing both at the end.
    Private Function Copiar(ByVal de As Stream, ByVal para As Stream) As Thread
        Dim t As New Thread(Sub()
                                Try
                                    de.CopyTo(para)
                                Catch ex As IOException
                                End Try
                                de.Close()
                                para.Close()
                            End Sub)
        t.Start()
        Return t
    End Function

End Module
