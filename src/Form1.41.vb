' Builds a web search for a release title from the folder name of the first file in ListBox1.
' vcdQual_Click strips scene-release tags, years, release-group tokens and separators from the
' uppercased folder name, then shows the cleaned text in an InputBox for editing. If the user does
' not cancel, it joins the words with "+" and opens a search URL through Process.Start. The form
' field language chooses between English and Portuguese prompts.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Precondition: ListBox1 must hold at least one item, because Items(0) is read without a count
    ''' check. Each Replace pass works on the result of the one before, so the order of the blocks
    ''' matters. Replacements match anywhere in the text, not just whole words. For example, PAL
    ''' inside PALACE leaves " ACE".
    ''' </summary>
    Private Sub vcdQual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles vcdQual.Click
        Dim year As Integer
        ' Holds the user's edited search text. An empty value means Cancel or an empty entry.
        Dim celp As String
        Dim m As String
        ' The item is treated as a file path, and only its parent folder's name is used. For
        ' example, C:\Movies\Some.Film.2005.DVDRIP.XVID\a.avi yields SOME.FILM.2005.DVDRIP.XVID.
        ' UCase makes the uppercase patterns below match whatever casing the folder uses.
        m = UCase(Path.GetFileName(Path.GetDirectoryName(CStr(ListBox1.Items(0)))))
        ' Every tag gets seven forms, for dot, hyphen, mixed, bracket, underscore and space
        ' delimiters. Each form becomes one space, so the words on either side stay apart. Because
        ' the delimiters are consumed, a tag next to another tag that shares its delimiter, as in
        ' .TS.TC., leaves the second tag without its leading delimiter. The bare-token pass
        ' further down catches some of these.
        m = Replace(m, ".CAM.", " ")
        m = Replace(m, "-CAM-", " ")
        m = Replace(m, ".CAM-", " ")
        m = Replace(m, "-CAM.", " ")
        m = Replace(m, "[CAM]", " ")
        m = Replace(m, "_CAM_", " ")
        m = Replace(m, " CAM ", " ")

        m = Replace(m, ".TS.", " ")
        m = Replace(m, "-TS-", " ")
        m = Replace(m, ".TS-", " ")
        m = Replace(m, "-TS.", " ")
        m = Replace(m, "[TS]", " ")
        m = Replace(m, "_TS_", " ")
        m = Replace(m, " TS ", " ")

        m = Replace(m, ".TC.", " ")
        m = Replace(m, "-TC-", " ")
        m = Replace(m, ".TC-", " ")
        m = Replace(m, "-TC.", " ")
        m = Replace(m, "[TC]", " ")
        m = Replace(m, "_TC_", " ")
        m = Replace(m, " TC ", " ")

        m = Replace(m, ".DVDSCR.", " ")
        m = Replace(m, "-DVDSCR-", " ")
        m = Replace(m, ".DVDSCR-", " ")
        m = Replace(m, "-DVDSCR.", " ")
        m = Replace(m, "[DVDSCR]", " ")
        m = Replace(m, "_DVDSCR_", " ")
        m = Replace(m, " DVDSCR ", " ")

        m = Replace(m, ".DVDRIP.", " ")
        m = Replace(m, "-DVDRIP-", " ")
        m = Replace(m, ".DVDRIP-", " ")
        m = Replace(m, "-DVDRIP.", " ")
        m = Replace(m, "[DVDRIP]", " ")
        m = Replace(m, "_DVDRIP_", " ")
        m = Replace(m, " DVDRIP ", " ")

        m = Replace(m, ".XVID.", " ")
        m = Replace(m, "-XVID-", " ")
        m = Replace(m, ".XVID-", " ")
        m = Replace(m, "-XVID.", " ")
        m = Replace(m, "[XVID]", " ")
        m = Replace(m, "_XVID_", " ")
        m = Replace(m, " XVID ", " ")

        m = Replace(m, ".DIVX.", " ")
        m = Replace(m, "-DIVX-", " ")
        m = Replace(m, ".DIVX-", " ")
        m = Replace(m, "-DIVX.", " ")
        m = Replace(m, "[DIVX]", " ")
        m = Replace(m, "_DIVX_", " ")
        m = Replace(m, " DIVX ", " ")

        m = Replace(m, ".X264.", " ")
        m = Replace(m, "-X264-", " ")
        m = Replace(m, ".X264-", " ")
        m = Replace(m, "-X264.", " ")
        m = Replace(m, "[X264]", " ")
        m = Replace(m, "_X264_", " ")
        m = Replace(m, " X264 ", " ")


        m = Replace(m, ".BLURAY.", " ")
        m = Replace(m, "-BLURAY-", " ")
        m = Replace(m, ".BLURAY-", " ")
        m = Replace(m, "-BLURAY.", " ")
        m = Replace(m, "[BLURAY]", " ")
        m = Replace(m, "_BLURAY_", " ")
        m = Replace(m, " BLURAY ", " ")

        m = Replace(m, ".720P.", " ")
        m = Replace(m, "-720P-", " ")
        m = Replace(m, ".720P-", " ")
        m = Replace(m, "-720P.", " ")
        m = Replace(m, "[720P]", " ")
        m = Replace(m, "_720P_", " ")
        m = Replace(m, " 720P ", " ")

        m = Replace(m, ".DVD9.", " ")
        m = Replace(m, "-DVD9-", " ")
        m = Replace(m, ".DVD9-", " ")
        m = Replace(m, "-DVD9.", " ")
        m = Replace(m, "[DVD9]", " ")
        m = Replace(m, "_DVD9_", " ")
        m = Replace(m, " DVD9 ", " ")

        m = Replace(m, ".BLUERAY.", " ")
        m = Replace(m, "-BLUERAY-", " ")
        m = Replace(m, ".BLUERAY-", " ")
        m = Replace(m, "-BLUERAY.", " ")
        m = Replace(m, "[BLUERAY]", " ")
        m = Replace(m, "_BLUERAY_", " ")
        m = Replace(m, " BLUERAY ", " ")

        m = Replace(m, ".HDDVD.", " ")
        m = Replace(m, "-HDDVD-", " ")
        m = Replace(m, ".HDDVD-", " ")
        m = Replace(m, "-HDDVD.", " ")
        m = Replace(m, "[HDDVD]", " ")
        ' This bare form runs before the space-delimited form, so it removes HDDVD wherever it
        ' appears. The next line then never finds a match.
        m = Replace(m, "HDDVD", " ")
        m = Replace(m, " HDDVD ", " ")


        ' Besides the delimited forms, HV is also removed when only a hyphen or underscore
        ' precedes it. This covers a tag at the very end of the name, where no trailing delimiter
        ' exists.
        m = Replace(m, ".HV.", " ")
        m = Replace(m, "-HV-", " ")
        m = Replace(m, ".HV-", " ")
        m = Replace(m, "-HV.", " ")
        m = Replace(m, "[HV]", " ")
        m = Replace(m, "_HV_", " ")
        m = Replace(m, " HV ", " ")
        m = Replace(m, "-HV", " ")
        m = Replace(m, "_HV", " ")
        m = Replace(m, "-HV", " ")

        ' These are part-number tags for multi-disc releases. Trailing digits that survive as
        ' leftovers are trimmed at the end of the method.
        m = Replace(m, ".CD1.", " ")
        m = Replace(m, "-CD1-", " ")
        m = Replace(m, ".CD1-", " ")
        m = Replace(m, "-CD1.", " ")
        m = Replace(m, "[CD1]", " ")
        m = Replace(m, "_CD1_", " ")
        m = Replace(m, " CD1 ", " ")

        m = Replace(m, ".CD2.", " ")
        m = Replace(m, "-CD2-", " ")
        m = Replace(m, ".CD2-", " ")
        m = Replace(m, "-CD2.", " ")
        m = Replace(m, "[CD2]", " ")
        m = Replace(m, "_CD2_", " ")
        m = Replace(m, " CD2 ", " ")

        m = Replace(m, ".R5.", " ")
        m = Replace(m, "-R5-", " ")
        m = Replace(m, ".R5-", " ")
        m = Replace(m, "-R5.", " ")
        m = Replace(m, "[R5]", " ")
        m = Replace(m, "_R5_", " ")
        m = Replace(m, " R5 ", " ")

        m = Replace(m, ".CD3.", " ")
        m = Replace(m, "-CD3-", " ")
        m = Replace(m, ".CD3-", " ")
        m = Replace(m, "-CD3.", " ")
        m = Replace(m, "[CD3]", " ")
        m = Replace(m, "_CD3_", " ")
        m = Replace(m, " CD3 ", " ")


        m = Replace(m, ".20TH.", " ")
        m = Replace(m, "-20TH-", " ")
        m = Replace(m, ".20TH-", " ")
        m = Replace(m, "-20TH.", " ")
        m = Replace(m, "[20TH]", " ")
        m = Replace(m, "_20TH_", " ")
        m = Replace(m, " 20TH ", " ")


        m = Replace(m, ".TELESYNC.", " ")
        m = Replace(m, "-TELESYNC-", " ")
        m = Replace(m, ".TELESYNC-", " ")
        m = Replace(m, "-TELESYNC.", " ")
        m = Replace(m, "[TELESYNC]", " ")
        m = Replace(m, "_TELESYNC_", " ")
        m = Replace(m, " TELESYNC ", " ")

        m = Replace(m, ".TELECINE.", " ")
        m = Replace(m, "-TELECINE-", " ")
        m = Replace(m, ".TELECINE-", " ")
        m = Replace(m, "-TELECINE.", " ")
        m = Replace(m, "[TELECINE]", " ")
        m = Replace(m, "_TELECINE_", " ")
        m = Replace(m, " TELECINE ", " ")

        ' The loop covers 41 years, 1990 through 2030, with eight replacements each. The delimited
        ' forms go first, and the bare year last catches any occurrence that remains, even inside
        ' a longer number. In the example, SOME.FILM.2005 XVID, left after the DVDRIP pass,
        ' becomes SOME.FILM.  XVID.
        For year = 1990 To 2030
            m = Replace(m, "." & year.ToString & ".", " ")
            m = Replace(m, "-" & year.ToString & "-", " ")
            m = Replace(m, "." & year.ToString & "-", " ")
            m = Replace(m, "-" & year.ToString & ".", " ")
            m = Replace(m, "[" & year.ToString & "]", " ")
            m = Replace(m, "_" & year.ToString & "_", " ")
            m = Replace(m, " " & year.ToString & " ", " ")
            m = Replace(m, year.ToString, " ")
        Next

        ' From here on, tokens are removed as bare substrings with no delimiter check. The
        ' delimited passes above have already consumed their separators.
        m = Replace(m, "KINESIS", " ")
        m = Replace(m, "REVEILLE", " ")
        m = Replace(m, "FICO", " ")
        m = Replace(m, "HNR", " ")
        m = Replace(m, "WAF", " ")
        m = Replace(m, "AC3", " ")

        m = Replace(m, "CULTXVID", " ")
        m = Replace(m, "ILS", " ")
        m = Replace(m, "DVF", " ")
        m = Replace(m, "LIMITED.PROPER", " ")
        m = Replace(m, "INTIMID", " ")
        m = Replace(m, "R5.LINE", " ")
        m = Replace(m, "TFE", " ")
        m = Replace(m, "MEDIAMANIACS", " ")
        m = Replace(m, "SAPHIRE", " ")
        m = Replace(m, "LIMITED", " ")
        m = Replace(m, "REPACK", " ")
        m = Replace(m, "ESPISE", " ")
        m = Replace(m, "DMT", " ")
        m = Replace(m, "PAL", " ")
        m = Replace(m, "NTSC", " ")
        m = Replace(m, "UNRATED", " ")

        m = Replace(m, "SEPTIC", " ")
        m = Replace(m, "PUKKA", " ")
        m = Replace(m, "SEPTIC", " ")
        m = Replace(m, "AXXO", " ")
        m = Replace(m, "MVS", " ")
        m = Replace(m, "ALLIANCE", " ")
        m = Replace(m, "SEPTIC", " ")
        m = Replace(m, "NEPTUNE", " ")
        m = Replace(m, "DONE", " ")
        m = Replace(m, "DIAMOND", " ")
        m = Replace(m, "SAGA", " ")
        m = Replace(m, "PRODIGY", " ")
        m = Replace(m, "MOF", " ")
        m = Replace(m, "NIXX", " ")
        m = Replace(m, "MAVEN", " ")
        m = Replace(m, "INVFX", " ")
        m = Replace(m, "ASTEROIDS", " ")
        m = Replace(m, "LRC", " ")
        m = Replace(m, "DMT", " ")
        m = Replace(m, "LGG", " ")
        m = Replace(m, "PROPER", " ")
        m = Replace(m, "CRIMSON", " ")
        m = Replace(m, "SFM", " ")
        m = Replace(m, "Q-VCD", " ")
        m = Replace(m, "RUSTLERS", " ")
        m = Replace(m, "REPLICA", " ")
        m = Replace(m, "SITV", " ")
        m = Replace(m, "FTP", " ")
        m = Replace(m, "OMICRON", " ")
        m = Replace(m, "SYS", " ")
        m = Replace(m, "AAF", " ")
        m = Replace(m, "REMAX", " ")
        m = Replace(m, "DIVXFACTORY", " ")
        m = Replace(m, "FACTORY", " ")
        m = Replace(m, "PRONSTARS", " ")
        m = Replace(m, "KYR", " ")
        m = Replace(m, "IKA", " ")
        m = Replace(m, "CAPH", " ")
        m = Replace(m, "FQM", " ")
        m = Replace(m, "WPI", " ")
        m = Replace(m, "XOR", " ")
        m = Replace(m, "2HD", " ")
        m = Replace(m, "REIGATE", " ")
        m = Replace(m, "VOMIT", " ")
        m = Replace(m, "SUBTITLES", " ")
        m = Replace(m, "FAIRLIGHT", " ")
        m = Replace(m, "VACE", " ")
        m = Replace(m, "PREVAIL", " ")
        m = Replace(m, "INTERNAL", " ")

        ' VCD is removed before FUZEVCD and QLTVCD are tried. Those longer tokens are therefore
        ' already reduced by the time their own lines run.
        m = Replace(m, "VCD", " ")
        m = Replace(m, "FUZEVCD", " ")
        m = Replace(m, "CANALSTREET", " ")
        m = Replace(m, "PREVAIL", " ")
        m = Replace(m, "SSTV", " ")
        m = Replace(m, "BAPH", " ")
        m = Replace(m, "SVCD", " ")
        m = Replace(m, "CTV", " ")
        m = Replace(m, "COPYCAT", " ")
        m = Replace(m, "DELIRIOUS", " ")
        m = Replace(m, "BHP", " ")
        m = Replace(m, "PREVAIL", " ")
        m = Replace(m, "BPTDVD", " ")
        m = Replace(m, "DVD", " ")
        m = Replace(m, "QIX", " ")
        m = Replace(m, "QLTVCD", " ")
        m = Replace(m, "VCD", " ")
        m = Replace(m, "3RDMILLENIUM", " ")
        m = Replace(m, "FLAIR", " ")
        m = Replace(m, "TWCISO", " ")
        m = Replace(m, "ANITV", " ")
        m = Replace(m, "XEON", " ")
        m = Replace(m, "VORTEX", " ")
        m = Replace(m, "CAMERA", " ")
        m = Replace(m, "RUSTLERS", " ")
        m = Replace(m, "ORC", " ")
        m = Replace(m, "LOPS", " ")
        m = Replace(m, "MENTION", " ")
        m = Replace(m, "BAVARIA", " ")
        m = Replace(m, "NASCENT", " ")
        m = Replace(m, "FCR", " ")
        m = Replace(m, "LIBRIUM", " ")
        m = Replace(m, "EMERALD", " ")
        m = Replace(m, "TRVE", " ")
        m = Replace(m, "ANTIX", " ")
        m = Replace(m, "EMERALD", " ")
        m = Replace(m, "NEDIVX", " ")
        m = Replace(m, "INTERFILM", " ")

        ' These are bare fallbacks for the format tags handled in delimited form above. They catch
        ' occurrences at the start or end of the name, or beside a delimiter that was already
        ' consumed. MPEG runs before MPEG1, so an MPEG1 tag leaves a lone 1 behind.
        m = Replace(m, "XOR", " ")
        m = Replace(m, "DVDSCR", " ")
        m = Replace(m, "DVDRIP", " ")
        m = Replace(m, "XVID", " ")
        m = Replace(m, "DIVX", " ")
        m = Replace(m, "SVCD", " ")
        m = Replace(m, "HDTV", " ")
        m = Replace(m, "DVD9", " ")
        m = Replace(m, "720P", " ")
        m = Replace(m, "720p", " ")
        m = Replace(m, "X264", " ")
        m = Replace(m, "HDDVD", " ")
        m = Replace(m, "BLURAY", " ")
        m = Replace(m, "BLUERAY", " ")
        m = Replace(m, "MPEG", " ")
        m = Replace(m, "MPEG1", " ")
        m = Replace(m, "RATDVD", " ")
        m = Replace(m, "RMVB", " ")
        m = Replace(m, "WMV", " ")
        m = Replace(m, "CD1", " ")
        m = Replace(m, "CD2", " ")
        m = Replace(m, "CD3", " ")
        ' Separators turn into spaces only after all delimiter-based patterns have run. Doing this
        ' earlier would stop the dotted, hyphenated and bracketed forms from matching. In the
        ' example, SOME.FILM.   (three trailing spaces) becomes SOME FILM plus four spaces.
        m = Replace(m, ".", " ")
        m = Replace(m, "-", " ")
        m = Replace(m, "_", " ")
        m = Replace(m, "[", " ")
        m = Replace(m, "]", " ")
        ' Replace makes one left-to-right pass, so each pair of adjacent spaces is deleted
        ' outright. Runs of even length vanish and odd runs keep one space: SOME FILM plus four
        ' spaces becomes SOME FILM, and A, three spaces, B becomes A B. After this line no two
        ' spaces remain adjacent, so the longer patterns that follow find nothing.
        m = Replace(m, "  ", "")
        m = Replace(m, "   ", "")
        m = Replace(m, "    ", "")
        m = Replace(m, "     ", "")
        m = Replace(m, "      ", "")
        m = Replace(m, "       ", "")
        m = Replace(m, "        ", "")
        m = Replace(m, "         ", "")
        ' The three checks run in sequence on the shortened string, removing one trailing 1, then
        ' 2, then 3. TITLE21 becomes TITLE, but TITLE12 becomes TITLE1. On an empty string, Right$
        ' returns an empty string, so Left$ is never called with a negative length.
        If Strings.Right$(m, 1) = "1" Then m = Strings.Left$(m, Len(m) - 1)
        If Strings.Right$(m, 1) = "2" Then m = Strings.Left$(m, Len(m) - 1)
        If Strings.Right$(m, 1) = "3" Then m = Strings.Left$(m, Len(m) - 1)

        celp = ""
        ' Only the exact lowercase value english selects the English prompt. Any other value,
        ' including an empty one, gets the Portuguese prompt. Either way, the cleaned name is
        ' offered as the default text.
        If language = "english" Then
            celp = InputBox("Plese Enter Text for SEARCH", "Search String", m)
        Else
            celp = InputBox("Palavra a pesquisar", "Pesquisa", m)
        End If


        ' InputBox returns an empty string both on Cancel and on an empty entry. In either case no
        ' search is started.
        If celp = "" Then

        Else
            m = celp
            ' Only spaces are encoded, as "+", for the query string. Other characters, such as
            ' ampersands, go into the URL unchanged.
            m = Replace(m, " ", "+")
            ' Errors from here to the end of the method are ignored. If no handler can open the
            ' URL, the click simply does nothing.
            On Error Resume Next
            ' Passing a URL string to Process.Start opens it with the shell's default handler,
            ' normally the web browser, with the search text as the searchstring parameter.
            Process.Start("http://www.vcdquality.com/index.php?genre=1&" & "searchstring=" & m)
        End If

    End Sub
End Class
