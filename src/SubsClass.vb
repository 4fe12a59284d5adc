''' <summary>
''' Reads subtitle files and either copies the first one or appends the second to the first, writing
''' the result to legendas.srt in the working folder. loadLegendas must run before Copiar or Join,
''' because it fills SubFiles with each file's lines and the timing lines found among them. Join
''' moves every time in the second file forward by a fixed span and renumbers its cues to follow the
''' first file's last cue number. Copiar and Join both end in Gravar, which applies the custom.dic
''' replacements and italic-tag removal chosen on Form1 before writing.
''' </summary>
Public Class SubsClass
    Private formObj As Form1

    ''' <summary>
    ''' One per input file: old_text holds its lines, new_text the lines after Join's changes, and
    ''' old_timings and new_timings only its timing lines, in file order.
    ''' </summary>
    Private Structure legenda
        Dim old_text() As String
        Dim new_text() As String
        Dim old_timings() As String
        Dim new_timings() As String
    End Structure

    Private ultimoTempo As TimeSpan
    Private SubFiles() As legenda
    Private Files() As String
    Private WorkingPath As String
    Private dic() As String
    Private language As String
    Private legendasFixas As Boolean

    ''' <summary>
    ''' ficheiros: the subtitle files in the order of their videos; pasta: the working folder,
    ''' ending in "\"; fixas: burned-in subtitles; tempo: the seconds by which Join moves the
    ''' second file's times on (the length of the first video).
    ''' </summary>
    Sub New(ByVal form As Form1, ByVal ficheiros() As String, ByVal pasta As String, ByVal fixas As Boolean, ByVal tempo As Double)
        formObj = form
        Files = ficheiros
        WorkingPath = pasta
        legendasFixas = fixas
        ultimoTempo = TimeSpan.FromSeconds(tempo)
        ' The encoding that the files and custom.dic are read in, as Form1 and frmDicionario do.
        language = "iso-8859-1"
        ' One entry per input file, with indices matching Files.
        ReDim SubFiles(UBound(Files))
    End Sub

    ''' <summary>
    ''' One subtitle file: legendas.srt is that file as read, written as Join writes.
    ''' </summary>
    Sub Copiar()
        ' The lines are joined again with vbNewLine plus a trailing one, so a file read with LF
        ' line ends is written with CRLF.
        Gravar(String.Join(vbNewLine, SubFiles(0).old_text) & vbNewLine, "")
    End Sub

    Sub Join()
        Dim tempoini(3) As Integer
        Dim tempofim(3) As Integer
        Dim ultimolinha As Integer = UBound(SubFiles(0).old_timings)
        Dim tempos() As String
        ' A timing line splits at "-->" into its start and end times.
        tempos = Split(SubFiles(0).old_timings(ultimolinha), "-->")
        tempos(0) = Trim(tempos(0))
        tempos(1) = Trim(tempos(1))
        tempofim(0) = Split(tempos(1), ":")(0)
        tempofim(1) = Split(tempos(1), ":")(1)
        tempofim(2) = Left(Split(tempos(1), ":")(2), 2)
        tempofim(3) = Right(Split(tempos(1), ":")(2), 3)

        Dim novo1 As TimeSpan
        Dim novo2 As TimeSpan
        Dim linha As String

        ' Each timing line of the second file is parsed, shifted by ultimoTempo and written back
        ' to new_timings at the same index.
        For linhas As Integer = 0 To UBound(SubFiles(1).old_timings)
            'SUBTITULOS COM PROBLEMAS
            tempos = Split(SubFiles(1).old_timings(linhas), "-->")
            tempos(0) = Trim(tempos(0))
            tempos(1) = Trim(tempos(1))
            Try
                ' Times are read as hh:mm:ss,mmm: "00:01:02,345" splits into "00", "01" and
                ' "02,345", giving 2 seconds and 345 milliseconds; a part that is not a number
                ' throws here.
                tempoini(0) = Split(tempos(0), ":")(0)
                tempoini(1) = Split(tempos(0), ":")(1)
                tempoini(2) = Left(Split(tempos(0), ":")(2), 2)
                tempoini(3) = Right(Split(tempos(0), ":")(2), 3)

                tempofim(0) = Split(tempos(1), ":")(0)
                tempofim(1) = Split(tempos(1), ":")(1)
                tempofim(2) = Left(Split(tempos(1), ":")(2), 2)
                tempofim(3) = Right(Split(tempos(1), ":")(2), 3)
            Catch ex As Exception
                MessageBox.Show("Line : " & vbNewLine & SubFiles(1).old_timings(linhas) & vbNewLine & vbNewLine & "BAD SUBTITLES", "Critical Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Return
            End Try
            Dim tInicial As New TimeSpan(0, tempoini(0), tempoini(1), tempoini(2), tempoini(3))
            Dim tFinal As New TimeSpan(0, tempofim(0), tempofim(1), tempofim(2), tempofim(3))

            ' With ultimoTempo at 90 s, 00:01:02,345 becomes 00:02:32,345.
            tInicial = tInicial.Add(ultimoTempo)
            tFinal = tFinal.Add(ultimoTempo)

            Dim ho As String
            Dim mi As String
            Dim se As String
            Dim ms As String
            Dim ho1 As String
            Dim mi1 As String
            Dim se1 As String
            Dim ms1 As String

            ' Hours is only the hours component (0 to 23), so the days part of a span never
            ' appears in the text.
            ho = tInicial.Hours
            mi = tInicial.Minutes
            se = tInicial.Seconds
            ms = tInicial.Milliseconds


            ' Parts are padded to two digits and milliseconds to three, so 5 ms becomes "005" and
            ' 45 ms becomes "045".
            If Len(ho) = 1 Then ho = "0" & ho
            If Len(mi) = 1 Then mi = "0" & mi
            If Len(se) = 1 Then se = "0" & se
            If Len(ms) = 1 Then ms = "0" & ms
            If Len(ms) = 2 Then ms = "0" & ms

            ho1 = tFinal.Hours
            mi1 = tFinal.Minutes
            se1 = tFinal.Seconds
            ms1 = tFinal.Milliseconds

            If Len(ho1) = 1 Then ho1 = "0" & ho1
            If Len(mi1) = 1 Then mi1 = "0" & mi1
            If Len(se1) = 1 Then se1 = "0" & se1
            If Len(ms1) = 1 Then ms1 = "0" & ms1
            If Len(ms1) = 2 Then ms1 = "0" & ms1
            linha = ho & ":" & mi & ":" & se & "," & ms
            linha = linha & " --> "
            linha = linha & ho1 & ":" & mi1 & ":" & se1 & "," & ms1
            SubFiles(1).new_timings(linhas) = linha
        Next

        Dim texto1 As String = ""
        Dim texto2 As String = ""

        Dim Offset As Integer
        Dim contador As Integer = 0
        ' This uses the same timing-line test as loadLegendas, so contador walks new_timings in
        ' step with the timing lines of the text.
        For linhas As Integer = 0 To UBound(SubFiles(1).old_text)
            If (InStr(SubFiles(1).old_text(linhas), "-->") > 0) And (InStr(SubFiles(1).old_text(linhas), ":") > 0) Then
                SubFiles(1).new_text(linhas) = SubFiles(1).new_timings(contador)
                contador = contador + 1
            Else
                SubFiles(1).new_text(linhas) = SubFiles(1).old_text(linhas)
            End If
        Next

        ' The first file's lines are copied unchanged into texto1, each followed by vbNewLine.
        For linhas As Integer = 0 To UBound(SubFiles(0).old_text)
            ' Offset is the last all-numeric line of the first file that is followed by a timing
            ' line.
            If IsNumeric(Trim(SubFiles(0).old_text(linhas))) AndAlso linhas < UBound(SubFiles(0).old_text) AndAlso InStr(SubFiles(0).old_text(linhas + 1), "-->") > 0 Then Offset = Trim(SubFiles(0).old_text(linhas))
            texto1 = texto1 & SubFiles(0).old_text(linhas) & vbNewLine
        Next
        ' If the first file's last cue is 120, the second file is numbered from 121.
        contador = Offset + 1

        For linhas As Integer = 0 To UBound(SubFiles(1).new_text)
            ' Every all-numeric line in the second file that is followed by a timing line is
            ' renumbered.
            If IsNumeric(Trim(SubFiles(1).new_text(linhas))) AndAlso linhas < UBound(SubFiles(1).new_text) AndAlso InStr(SubFiles(1).new_text(linhas + 1), "-->") > 0 Then
                ' The new number ignores the cue's old one, so cues 1, 2, 3 become 121, 122, 123
                ' after an Offset of 120.
                SubFiles(1).new_text(linhas) = contador
                contador = contador + 1
            End If
            texto2 = texto2 & SubFiles(1).new_text(linhas) & vbNewLine
        Next

        Gravar(texto1, texto2)
    End Sub

    ''' <summary>
    ''' Applies the custom dictionary when useDic is checked and drops the italic tags when
    ''' remItalics is, then writes texto1 and texto2 to legendas.srt.
    ''' </summary>
    Private Sub Gravar(ByVal texto1 As String, ByVal texto2 As String)
        ' custom.dic is read again on every call.
        If formObj.useDic.Checked = True Then
            loadDic()
            texto1 = dicionario(texto1)
            texto2 = dicionario(texto2)
        End If
        ' "Remover itálicos": the <i> and </i> tags go, in either case.
        If formObj.remItalics.Checked = True Then
            texto1 = Replace(Replace(texto1, "<i>", "", , , CompareMethod.Text), "</i>", "", , , CompareMethod.Text)
            texto2 = Replace(Replace(texto2, "<i>", "", , , CompareMethod.Text), "</i>", "", , , CompareMethod.Text)
        End If
        Dim subFile As System.IO.StreamWriter
        ' Burned-in subtitles are written as UTF-8, and the others in the same encoding the files
        ' were read in.
        If legendasFixas Then
            subFile = New System.IO.StreamWriter(WorkingPath & "legendas.srt", False, System.Text.Encoding.GetEncoding("utf-8"))
        Else
            subFile = New System.IO.StreamWriter(WorkingPath & "legendas.srt", False, System.Text.Encoding.GetEncoding(language))
        End If

        Try
            subFile.Write(texto1 & texto2)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Finally
            ' Close runs in Finally, so the file is closed even when Write fails.
            subFile.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Each dictionary line reads "old:new". Every occurrence of the text before the first ':' is
    ''' replaced by the text between the first and second ':'. The match is case-sensitive, and
    ''' entries apply in file order, so a later entry sees the results of earlier ones. Lines
    ''' without ':' are skipped.
    ''' </summary>
    Private Function dicionario(ByVal leg As String) As String
        For l As Integer = 0 To UBound(dic)
            If InStr(dic(l), ":") > 0 Then
                leg = Replace(leg, Split(dic(l), ":")(0), Split(dic(l), ":")(1))
            End If
        Next
        Return leg
    End Function
    Sub loadLegendas()
        Dim subFile As System.IO.StreamReader
        For f As Integer = 0 To UBound(Files)
            ' Each file is read whole in the language encoding.
            subFile = New System.IO.StreamReader(Files(f), System.Text.Encoding.GetEncoding(language))
            ' Lines are split on CRLF or LF.
            SubFiles(f).old_text = Split(Replace(subFile.ReadToEnd(), vbCrLf, vbLf), vbLf)

            subFile.Close()
            subFile = Nothing

            ' Arrays are reference types, so new_text and old_text are the same array, and a
            ' change through one shows through the other.
            SubFiles(f).new_text = SubFiles(f).old_text
            Dim FtmpTime As Integer = 0
            ' Up to 5001 timing lines fit; one more raises an index error. The arrays are trimmed
            ' to the count found afterwards.
            ReDim SubFiles(f).old_timings(5000)
            ReDim SubFiles(f).new_timings(5000)
            For L As Integer = 0 To UBound(SubFiles(f).old_text)
                ' A line counts as a timing line when it contains both "-->" and ":".
                If (InStr(SubFiles(f).old_text(L), "-->") > 0) And (InStr(SubFiles(f).old_text(L), ":") > 0) Then
                    SubFiles(f).old_timings(FtmpTime) = SubFiles(f).old_text(L)
                    SubFiles(f).new_timings(FtmpTime) = SubFiles(f).old_text(L)
                    FtmpTime = FtmpTime + 1
                End If
            Next
            ' When no timing line is found this gives an empty array, so the loops over the
            ' timings do not run.
            ReDim Preserve SubFiles(f).old_timings(FtmpTime - 1)
            ReDim Preserve SubFiles(f).new_timings(FtmpTime - 1)
        Next

    End Sub

    Private Sub loadDic()
        Try
            ' custom.dic lives in Form1's startupfolder and is split on vbNewLine, so a file with
            ' LF-only line ends gives a single line.
            Dim sS As New System.IO.StreamReader(formObj.startupfolder & "custom.dic", System.Text.Encoding.GetEncoding(language))
            Dim texto As String = sS.ReadToEnd()
            sS.Close()
            sS = Nothing
            dic = Split(texto, vbNewLine)
        Catch ex As Exception
            ' On failure, dic keeps its previous value, or is empty if none was loaded.
            If dic Is Nothing Then dic = New String() {}
            MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
