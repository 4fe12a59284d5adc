' Builds a subtitle search from the first file in ListBox1. The click handler upper-cases that
' file's name and strips release tags, years, group names and separators through a long fixed
' sequence of substring replacements. It then lets the user edit the result in an input box and
' opens a web search for it in the browser. The order of the replacements matters: delimited tag
' forms go before bare keywords, and longer tokens go before the shorter tokens they contain. The
' prompt text depends on the form's language field, which this handler only reads.
Imports AVI2ISO.ShellContextMenu
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns the first listed file name into a search phrase, offers it for editing, and sends the
    ''' accepted text to the subtitle site's search page. Each step reassigns nome in place, so
    ''' every replacement sees the output of all earlier ones.
    ''' </summary>
    Private Sub legendasDivX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles legendasDivX.Click
        ' Any runtime error, whether in the string work, the input box or the browser launch,
        ' jumps to the label at the end, and the handler returns without a message.
        On Error GoTo here
        Dim i As Integer, A As String

        Dim nome As String = ""
        If ListBox1.Items.Count > 0 Then
            ' Only item 0 is used. Path.GetFileNameWithoutExtension drops the folder and the last
            ' extension, and UCase makes every later pattern match regardless of the file's
            ' original casing, since all patterns are written in upper case.
            nome = UCase(Path.GetFileNameWithoutExtension(ListBox1.Items(0)))
        Else
            ' With an empty list the name stays empty, and the user is still prompted, with a
            ' blank default.
            nome = ""
        End If

        'cam
        nome = Replace(nome, ".CAM.", " ")
        ' Like the line above, each tag in these blocks is matched in seven forms, bounded on both
        ' sides by dots, dashes, underscores, spaces or square brackets. Replacing the whole match
        ' with one space consumes both delimiters, so "A.CAM.B" becomes "A B". A tag at the very
        ' start or end of the name has only one delimiter and is left for the bare-keyword pass
        ' further down.
        nome = Replace(nome, "-CAM-", " ")
        nome = Replace(nome, ".CAM-", " ")
        nome = Replace(nome, "-CAM.", " ")
        nome = Replace(nome, "[CAM]", " ")
        nome = Replace(nome, "_CAM_", " ")
        nome = Replace(nome, " CAM ", " ")

        'ts
        nome = Replace(nome, ".TS.", " ")
        nome = Replace(nome, "-TS-", " ")
        nome = Replace(nome, ".TS-", " ")
        nome = Replace(nome, "-TS.", " ")
        nome = Replace(nome, "[TS]", " ")
        nome = Replace(nome, "_TS_", " ")
        nome = Replace(nome, " TS ", " ")

        'tc
        nome = Replace(nome, ".TC.", " ")
        nome = Replace(nome, "-TC-", " ")
        nome = Replace(nome, ".TC-", " ")
        nome = Replace(nome, "-TC.", " ")
        nome = Replace(nome, "[TC]", " ")
        nome = Replace(nome, "_TC_", " ")
        nome = Replace(nome, " TC ", " ")

        'dvdscr
        nome = Replace(nome, ".DVDSCR.", " ")
        nome = Replace(nome, "-DVDSCR-", " ")
        nome = Replace(nome, ".DVDSCR-", " ")
        nome = Replace(nome, "-DVDSCR.", " ")
        nome = Replace(nome, "[DVDSCR]", " ")
        nome = Replace(nome, "_DVDSCR_", " ")
        nome = Replace(nome, " DVDSCR ", " ")

        'dvdrip
        nome = Replace(nome, ".DVDRIP.", " ")
        nome = Replace(nome, "-DVDRIP-", " ")
        nome = Replace(nome, ".DVDRIP-", " ")
        nome = Replace(nome, "-DVDRIP.", " ")
        nome = Replace(nome, "[DVDRIP]", " ")
        nome = Replace(nome, "_DVDRIP_", " ")
        nome = Replace(nome, " DVDRIP ", " ")

        'xvid
        nome = Replace(nome, ".XVID.", " ")
        nome = Replace(nome, "-XVID-", " ")
        nome = Replace(nome, ".XVID-", " ")
        nome = Replace(nome, "-XVID.", " ")
        nome = Replace(nome, "[XVID]", " ")
        nome = Replace(nome, "_XVID_", " ")
        nome = Replace(nome, " XVID ", " ")

        'divx
        nome = Replace(nome, ".DIVX.", " ")
        nome = Replace(nome, "-DIVX-", " ")
        nome = Replace(nome, ".DIVX-", " ")
        nome = Replace(nome, "-DIVX.", " ")
        nome = Replace(nome, "[DIVX]", " ")
        nome = Replace(nome, "_DIVX_", " ")
        nome = Replace(nome, " DIVX ", " ")

        'x264
        nome = Replace(nome, ".X264.", " ")
        nome = Replace(nome, "-X264-", " ")
        nome = Replace(nome, ".X264-", " ")
        nome = Replace(nome, "-X264.", " ")
        nome = Replace(nome, "[X264]", " ")
        nome = Replace(nome, "_X264_", " ")
        nome = Replace(nome, " X264 ", " ")

        'bluray
        nome = Replace(nome, ".BLURAY.", " ")
        nome = Replace(nome, "-BLURAY-", " ")
        nome = Replace(nome, ".BLURAY-", " ")
        nome = Replace(nome, "-BLURAY.", " ")
        nome = Replace(nome, "[BLURAY]", " ")
        nome = Replace(nome, "_BLURAY_", " ")
        nome = Replace(nome, " BLURAY ", " ")

        'sobre 720
        nome = Replace(nome, ".720P.", " ")
        nome = Replace(nome, "-720P-", " ")
        nome = Replace(nome, ".720P-", " ")
        nome = Replace(nome, "-720P.", " ")
        nome = Replace(nome, "[720P]", " ")
        nome = Replace(nome, "_720P_", " ")
        nome = Replace(nome, " 720P ", " ")

        'dvd9
        nome = Replace(nome, ".DVD9.", " ")
        nome = Replace(nome, "-DVD9-", " ")
        nome = Replace(nome, ".DVD9-", " ")
        nome = Replace(nome, "-DVD9.", " ")
        nome = Replace(nome, "[DVD9]", " ")
        nome = Replace(nome, "_DVD9_", " ")
        nome = Replace(nome, " DVD9 ", " ")

        'bluray
        nome = Replace(nome, ".BLUERAY.", " ")
        nome = Replace(nome, "-BLUERAY-", " ")
        nome = Replace(nome, ".BLUERAY-", " ")
        nome = Replace(nome, "-BLUERAY.", " ")
        nome = Replace(nome, "[BLUERAY]", " ")
        nome = Replace(nome, "_BLUERAY_", " ")
        nome = Replace(nome, " BLUERAY ", " ")

        'hddvd
        nome = Replace(nome, ".HDDVD.", " ")
        nome = Replace(nome, "-HDDVD-", " ")
        nome = Replace(nome, ".HDDVD-", " ")
        nome = Replace(nome, "-HDDVD.", " ")
        nome = Replace(nome, "[HDDVD]", " ")
        nome = Replace(nome, "HDDVD", " ")
        nome = Replace(nome, " HDDVD ", " ")

        'hd versoes diferentes
        nome = Replace(nome, ".HV.", " ")
        nome = Replace(nome, "-HV-", " ")
        nome = Replace(nome, ".HV-", " ")
        nome = Replace(nome, "-HV.", " ")
        nome = Replace(nome, "[HV]", " ")
        nome = Replace(nome, "_HV_", " ")
        nome = Replace(nome, " HV ", " ")
        ' These extra forms remove HV when it only follows a dash or underscore, so "FILM-HV"
        ' becomes "FILM " even with nothing after it.
        nome = Replace(nome, "-HV", " ")
        nome = Replace(nome, "_HV", " ")
        nome = Replace(nome, "-HV", " ")

        'cd1
        nome = Replace(nome, ".CD1.", " ")
        nome = Replace(nome, "-CD1-", " ")
        nome = Replace(nome, ".CD1-", " ")
        nome = Replace(nome, "-CD1.", " ")
        nome = Replace(nome, "[CD1]", " ")
        nome = Replace(nome, "_CD1_", " ")
        nome = Replace(nome, " CD1 ", " ")

        'cd2
        nome = Replace(nome, ".CD2.", " ")
        nome = Replace(nome, "-CD2-", " ")
        nome = Replace(nome, ".CD2-", " ")
        nome = Replace(nome, "-CD2.", " ")
        nome = Replace(nome, "[CD2]", " ")
        nome = Replace(nome, "_CD2_", " ")
        nome = Replace(nome, " CD2 ", " ")

        'r5
        nome = Replace(nome, ".R5.", " ")
        nome = Replace(nome, "-R5-", " ")
        nome = Replace(nome, ".R5-", " ")
        nome = Replace(nome, "-R5.", " ")
        nome = Replace(nome, "[R5]", " ")
        nome = Replace(nome, "_R5_", " ")
        nome = Replace(nome, " R5 ", " ")

        'cd3
        nome = Replace(nome, ".CD3.", " ")
        nome = Replace(nome, "-CD3-", " ")
        nome = Replace(nome, ".CD3-", " ")
        nome = Replace(nome, "-CD3.", " ")
        nome = Replace(nome, "[CD3]", " ")
        nome = Replace(nome, "_CD3_", " ")
        nome = Replace(nome, " CD3 ", " ")

        '20th
        nome = Replace(nome, ".20TH.", " ")
        nome = Replace(nome, "-20TH-", " ")
        nome = Replace(nome, ".20TH-", " ")
        nome = Replace(nome, "-20TH.", " ")
        nome = Replace(nome, "[20TH]", " ")
        nome = Replace(nome, "_20TH_", " ")
        nome = Replace(nome, " 20TH ", " ")

        'telesync
        nome = Replace(nome, ".TELESYNC.", " ")
        nome = Replace(nome, "-TELESYNC-", " ")
        nome = Replace(nome, ".TELESYNC-", " ")
        nome = Replace(nome, "-TELESYNC.", " ")
        nome = Replace(nome, "[TELESYNC]", " ")
        nome = Replace(nome, "_TELESYNC_", " ")
        nome = Replace(nome, " TELESYNC ", " ")

        'telecine
        nome = Replace(nome, ".TELECINE.", " ")
        nome = Replace(nome, "-TELECINE-", " ")
        nome = Replace(nome, ".TELECINE-", " ")
        nome = Replace(nome, "-TELECINE.", " ")
        nome = Replace(nome, "[TELECINE]", " ")
        nome = Replace(nome, "_TELECINE_", " ")
        nome = Replace(nome, " TELECINE ", " ")

        ' Runs through the 41 years from 1990 to 2030 inclusive. For each year the delimited forms
        ' are tried first and then the bare number, so for "FILM.2007.X" the ".2007." form gives
        ' "FILM X".
        For i = 1990 To 2030
            nome = Replace(nome, "." & i.ToString & ".", " ")
            nome = Replace(nome, "-" & i.ToString & "-", " ")
            nome = Replace(nome, "." & i.ToString & "-", " ")
            nome = Replace(nome, "-" & i.ToString & ".", " ")
            nome = Replace(nome, "[" & i.ToString & "]", " ")
            nome = Replace(nome, "_" & i.ToString & "_", " ")
            nome = Replace(nome, " " & i.ToString & " ", " ")
            ' The bare replacement removes the four digits wherever they occur, including inside a
            ' longer run of digits, after the delimited forms have had their chance.
            nome = Replace(nome, i.ToString, " ")
        Next i
        'grupos
        nome = Replace(nome, "KINESIS", " ")
        ' Each group token is removed as a plain substring wherever it appears in the name, not
        ' only as a separate word, and each becomes a single space. This list runs after the year
        ' loop, so the year digits are already gone when these tokens are matched.
        nome = Replace(nome, "REVEILLE", " ")
        nome = Replace(nome, "FICO", " ")
        nome = Replace(nome, "HNR", " ")
        nome = Replace(nome, "WAF", " ")
        nome = Replace(nome, "AC3", " ")
        ' Removing CULTXVID here, before the bare XVID keyword further down, takes the whole token
        ' out at once instead of leaving "CULT" behind.
        nome = Replace(nome, "CULTXVID", " ")
        nome = Replace(nome, "ILS", " ")
        nome = Replace(nome, "DVF", " ")
        nome = Replace(nome, "LIMITED.PROPER", " ")
        nome = Replace(nome, "INTIMID", " ")
        nome = Replace(nome, "R5.LINE", " ")
        nome = Replace(nome, "TFE", " ")
        nome = Replace(nome, "MEDIAMANIACS", " ")
        nome = Replace(nome, "SAPHIRE", " ")
        nome = Replace(nome, "LIMITED", " ")
        nome = Replace(nome, "REPACK", " ")
        nome = Replace(nome, "ESPISE", " ")
        nome = Replace(nome, "DMT", " ")
        nome = Replace(nome, "PAL", " ")
        nome = Replace(nome, "NTSC", " ")
        nome = Replace(nome, "UNRATED", " ")
        nome = Replace(nome, "SEPTIC", " ")
        nome = Replace(nome, "PUKKA", " ")
        nome = Replace(nome, "SEPTIC", " ")
        nome = Replace(nome, "AXXO", " ")
        nome = Replace(nome, "MVS", " ")
        nome = Replace(nome, "ALLIANCE", " ")
        nome = Replace(nome, "SEPTIC", " ")
        nome = Replace(nome, "NEPTUNE", " ")
        nome = Replace(nome, "DONE", " ")
        nome = Replace(nome, "DIAMOND", " ")
        nome = Replace(nome, "SAGA", " ")
        nome = Replace(nome, "PRODIGY", " ")
        nome = Replace(nome, "MOF", " ")
        nome = Replace(nome, "NIXX", " ")
        nome = Replace(nome, "MAVEN", " ")
        nome = Replace(nome, "INVFX", " ")
        nome = Replace(nome, "ASTEROIDS", " ")
        nome = Replace(nome, "LRC", " ")
        nome = Replace(nome, "DMT", " ")
        nome = Replace(nome, "LGG", " ")
        nome = Replace(nome, "PROPER", " ")
        nome = Replace(nome, "CRIMSON", " ")
        nome = Replace(nome, "SFM", " ")
        nome = Replace(nome, "Q-VCD", " ")
        nome = Replace(nome, "RUSTLERS", " ")
        nome = Replace(nome, "REPLICA", " ")
        nome = Replace(nome, "SITV", " ")
        nome = Replace(nome, "FTP", " ")
        nome = Replace(nome, "OMICRON", " ")
        nome = Replace(nome, "SYS", " ")
        nome = Replace(nome, "AAF", " ")
        nome = Replace(nome, "REMAX", " ")
        ' DIVXFACTORY is removed before both FACTORY and the bare DIVX keyword, so the longer
        ' token disappears whole rather than in two pieces.
        nome = Replace(nome, "DIVXFACTORY", " ")
        nome = Replace(nome, "FACTORY", " ")
        nome = Replace(nome, "PRONSTARS", " ")
        nome = Replace(nome, "KYR", " ")
        nome = Replace(nome, "IKA", " ")
        nome = Replace(nome, "CAPH", " ")
        nome = Replace(nome, "FQM", " ")
        nome = Replace(nome, "WPI", " ")
        nome = Replace(nome, "XOR", " ")
        nome = Replace(nome, "2HD", " ")
        nome = Replace(nome, "REIGATE", " ")
        nome = Replace(nome, "VOMIT", " ")
        nome = Replace(nome, "SUBTITLES", " ")
        nome = Replace(nome, "FAIRLIGHT", " ")
        nome = Replace(nome, "VACE", " ")
        nome = Replace(nome, "PREVAIL", " ")
        nome = Replace(nome, "INTERNAL", " ")
        nome = Replace(nome, "VCD", " ")
        nome = Replace(nome, "FUZEVCD", " ")
        nome = Replace(nome, "CANALSTREET", " ")
        nome = Replace(nome, "PREVAIL", " ")
        nome = Replace(nome, "SSTV", " ")
        nome = Replace(nome, "BAPH", " ")

        nome = Replace(nome, "SVCD", " ")
        nome = Replace(nome, "CTV", " ")
        nome = Replace(nome, "COPYCAT", " ")
        nome = Replace(nome, "DELIRIOUS", " ")
        nome = Replace(nome, "BHP", " ")
        nome = Replace(nome, "PREVAIL", " ")
        ' BPTDVD is removed before DVD, for the same reason: the shorter token would otherwise
        ' split it and leave "BPT".
        nome = Replace(nome, "BPTDVD", " ")
        nome = Replace(nome, "DVD", " ")
        nome = Replace(nome, "QIX", " ")
        nome = Replace(nome, "QLTVCD", " ")
        nome = Replace(nome, "VCD", " ")
        nome = Replace(nome, "3RDMILLENIUM", " ")
        nome = Replace(nome, "FLAIR", " ")
        nome = Replace(nome, "TWCISO", " ")
        nome = Replace(nome, "ANITV", " ")
        nome = Replace(nome, "XEON", " ")
        nome = Replace(nome, "VORTEX", " ")
        nome = Replace(nome, "CAMERA", " ")
        nome = Replace(nome, "RUSTLERS", " ")
        nome = Replace(nome, "ORC", " ")
        nome = Replace(nome, "LOPS", " ")
        nome = Replace(nome, "MENTION", " ")
        nome = Replace(nome, "BAVARIA", " ")
        nome = Replace(nome, "NASCENT", " ")
        nome = Replace(nome, "FCR", " ")
        nome = Replace(nome, "LIBRIUM", " ")
        nome = Replace(nome, "EMERALD", " ")
        nome = Replace(nome, "TRVE", " ")
        nome = Replace(nome, "ANTIX", " ")
        nome = Replace(nome, "EMERALD", " ")
        nome = Replace(nome, "NEDIVX", " ")
        nome = Replace(nome, "INTERFILM", " ")
        nome = Replace(nome, "XOR", " ")
        'palavras
        nome = Replace(nome, "DVDSCR", " ")
        nome = Replace(nome, "DVDRIP", " ")
        nome = Replace(nome, "XVID", " ")
        nome = Replace(nome, "DIVX", " ")
        nome = Replace(nome, "SVCD", " ")
        nome = Replace(nome, "HDTV", " ")
        nome = Replace(nome, "DVD9", " ")
        nome = Replace(nome, "720P", " ")
        nome = Replace(nome, "720p", " ")
        nome = Replace(nome, "X264", " ")
        nome = Replace(nome, "HDDVD", " ")
        nome = Replace(nome, "BLURAY", " ")
        nome = Replace(nome, "BLUERAY", " ")
        nome = Replace(nome, "MPEG", " ")
        nome = Replace(nome, "MPEG1", " ")
        nome = Replace(nome, "RATDVD", " ")

        nome = Replace(nome, "RMVB", " ")
        nome = Replace(nome, "WMV", " ")
        nome = Replace(nome, "CD1", " ")
        nome = Replace(nome, "CD2", " ")
        nome = Replace(nome, "CD3", " ")
        ' Every remaining separator becomes a space, so the words of the title end up divided only
        ' by spaces before the space runs are handled.
        nome = Replace(nome, ".", " ")
        nome = Replace(nome, "-", " ")
        nome = Replace(nome, "_", " ")
        nome = Replace(nome, "[", " ")
        nome = Replace(nome, "]", " ")
        ' These lines delete runs of spaces instead of shrinking them. Continuing the trace,
        ' "FILM. " becomes "FILM  " at the dot line, and deleting the two-space run leaves "FILM".
        nome = Replace(nome, "  ", "")
        nome = Replace(nome, "   ", "")
        nome = Replace(nome, "    ", "")
        nome = Replace(nome, "     ", "")
        nome = Replace(nome, "      ", "")
        nome = Replace(nome, "       ", "")
        nome = Replace(nome, "        ", "")
        nome = Replace(nome, "         ", "")
        ' Strips one trailing 1, then one trailing 2, then one trailing 3, in that order on the
        ' result of the previous check. So "X21" loses the 1 and then the 2 and becomes "X", while
        ' "X12" loses only the 2. On an empty name Right returns an empty string and no branch
        ' runs.
        If Strings.Right(nome, 1) = "1" Then
            nome = Strings.Left(nome, Len(nome) - 1)
        End If
        If Strings.Right(nome, 1) = "2" Then
            nome = Strings.Left(nome, Len(nome) - 1)
        End If
        If Strings.Right(nome, 1) = "3" Then
            nome = Strings.Left(nome, Len(nome) - 1)
        End If
        A = ""
        ' The language field is compared with the exact lowercase value "english". Any other
        ' value, including a different casing, gets the Portuguese prompt.
        If language = "english" Then
            ' The cleaned name is the editable default text. The -1 positions let InputBox place
            ' the dialog itself.
            A = InputBox("Plese Enter Text for SEARCH", "Search String", nome, -1, -1)
        Else
            A = InputBox("Filme a pesquisar", "Pesquisa", nome, -1, -1)
        End If

        ' InputBox returns an empty string both when the user cancels and when they clear the
        ' text, so either case ends the handler without opening anything.
        If A = "" Then
            Exit Sub
        End If
        nome = A
        ' Spaces become plus signs because the phrase is appended to a query string, where a plus
        ' stands for a space between search words.
        nome = Replace(nome, " ", "+") 'nSubstituição de limitação de palavras.
        ' Process.Start with an address hands it to the shell, which opens it in the default
        ' browser. The query parameters ask for a downloads search ordered by rating, using the
        ' edited phrase.
        System.Diagnostics.Process.Start("http://www.legendasdivx.com/modules.php?name=Downloads&d_op=search&orderby=ratingD&query=" & nome) 'nEnviar para o browser de net
' The error target falls straight through to End Sub, so a failure anywhere above leaves the form
' unchanged.
here:
    End Sub

End Class
