' Builds a movie-title guess from the name of the folder that holds the first file in ListBox1,
' then opens an IMDb search for it. The handler uppercases that folder name and removes release
' tags, years and group names through a long chain of Replace calls. It then turns separators into
' spaces, squeezes out runs of spaces and drops a trailing disc digit. The result is offered in an
' InputBox whose wording follows the form-level language field. Unless the box comes back empty,
' the text is appended to an IMDb find URL and opened through the shell.
Imports System.IO
Imports System.Text.Encoding
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports ExportBitmap
Imports System.Drawing.Drawing2D
Imports AVI2ISO.ShellContextMenu
Imports AVI2ISO.Be.Windows.Forms

Partial Public Class Form1
#Region "openimdb"

    ''' <summary>
    ''' Needs at least one item in ListBox1, because Items.Item(0) is read with no count check. Only
    ''' the first entry's folder is used, whatever other items the list holds.
    ''' </summary>
    Private Sub info_imdb_Click(sender As System.Object, e As System.EventArgs) Handles info_imdb.Click
        Dim year As Integer
        Dim a, b As String

        ' GetDirectoryName followed by GetFileName yields the last folder segment, so
        ' "C:\Movies\Heat.1995.DVDRIP.XVID-GRP\cd1.avi" gives "HEAT.1995.DVDRIP.XVID-GRP".
        ' Uppercasing here is what lets the uppercase literals below match, since Replace compares
        ' case-sensitively by default.
        a = UCase(Path.GetFileName(Path.GetDirectoryName(ListBox1.Items.Item(0))))
        ' Each tag is removed in seven delimited forms, and each form swallows both neighbouring
        ' delimiters into one space. With adjacent tags, ".DVDRIP." consumes the dot that ".XVID-"
        ' would need, leaving " XVID-GRP" for the bare-name passes further down.
        a = Replace(a, ".CAM.", " ")
        a = Replace(a, "-CAM-", " ")
        a = Replace(a, ".CAM-", " ")
        a = Replace(a, "-CAM.", " ")
        a = Replace(a, "[CAM]", " ")
        a = Replace(a, "_CAM_", " ")
        a = Replace(a, " CAM ", " ")

        a = Replace(a, ".TS.", " ")
        a = Replace(a, "-TS-", " ")
        a = Replace(a, ".TS-", " ")
        a = Replace(a, "-TS.", " ")
        a = Replace(a, "[TS]", " ")
        a = Replace(a, "_TS_", " ")
        a = Replace(a, " TS ", " ")

        a = Replace(a, ".TC.", " ")
        a = Replace(a, "-TC-", " ")
        a = Replace(a, ".TC-", " ")
        a = Replace(a, "-TC.", " ")
        a = Replace(a, "[TC]", " ")
        a = Replace(a, "_TC_", " ")
        a = Replace(a, " TC ", " ")

        a = Replace(a, ".DVDSCR.", " ")
        a = Replace(a, "-DVDSCR-", " ")
        a = Replace(a, ".DVDSCR-", " ")
        a = Replace(a, "-DVDSCR.", " ")
        a = Replace(a, "[DVDSCR]", " ")
        a = Replace(a, "_DVDSCR_", " ")
        a = Replace(a, " DVDSCR ", " ")

        a = Replace(a, ".DVDRIP.", " ")
        a = Replace(a, "-DVDRIP-", " ")
        a = Replace(a, ".DVDRIP-", " ")
        a = Replace(a, "-DVDRIP.", " ")
        a = Replace(a, "[DVDRIP]", " ")
        a = Replace(a, "_DVDRIP_", " ")
        a = Replace(a, " DVDRIP ", " ")

        a = Replace(a, ".XVID.", " ")
        a = Replace(a, "-XVID-", " ")
        a = Replace(a, ".XVID-", " ")
        a = Replace(a, "-XVID.", " ")
        a = Replace(a, "[XVID]", " ")
        a = Replace(a, "_XVID_", " ")
        a = Replace(a, " XVID ", " ")

        a = Replace(a, ".DIVX.", " ")
        a = Replace(a, "-DIVX-", " ")
        a = Replace(a, ".DIVX-", " ")
        a = Replace(a, "-DIVX.", " ")
        a = Replace(a, "[DIVX]", " ")
        a = Replace(a, "_DIVX_", " ")
        a = Replace(a, " DIVX ", " ")


        a = Replace(a, ".X264.", " ")
        a = Replace(a, "-X264-", " ")
        a = Replace(a, ".X264-", " ")
        a = Replace(a, "-X264.", " ")
        a = Replace(a, "[X264]", " ")
        a = Replace(a, "_X264_", " ")
        a = Replace(a, " X264 ", " ")

        a = Replace(a, ".BLURAY.", " ")
        a = Replace(a, "-BLURAY-", " ")
        a = Replace(a, ".BLURAY-", " ")
        a = Replace(a, "-BLURAY.", " ")
        a = Replace(a, "[BLURAY]", " ")
        a = Replace(a, "_BLURAY_", " ")
        a = Replace(a, " BLURAY ", " ")


        a = Replace(a, ".720P.", " ")
        a = Replace(a, "-720P-", " ")
        a = Replace(a, ".720P-", " ")
        a = Replace(a, "-720P.", " ")
        a = Replace(a, "[720P]", " ")
        a = Replace(a, "_720P_", " ")
        a = Replace(a, " 720P ", " ")

        a = Replace(a, ".DVD9.", " ")
        a = Replace(a, "-DVD9-", " ")
        a = Replace(a, ".DVD9-", " ")
        a = Replace(a, "-DVD9.", " ")
        a = Replace(a, "[DVD9]", " ")
        a = Replace(a, "_DVD9_", " ")
        a = Replace(a, " DVD9 ", " ")

        a = Replace(a, ".20TH.", " ")
        a = Replace(a, "-20TH-", " ")
        a = Replace(a, ".20TH-", " ")
        a = Replace(a, "-20TH.", " ")
        a = Replace(a, "[20TH]", " ")
        a = Replace(a, "_20TH_", " ")
        a = Replace(a, " 20TH ", " ")

        a = Replace(a, ".BLUERAY.", " ")
        a = Replace(a, "-BLUERAY-", " ")
        a = Replace(a, ".BLUERAY-", " ")
        a = Replace(a, "-BLUERAY.", " ")
        a = Replace(a, "[BLUERAY]", " ")
        a = Replace(a, "_BLUERAY_", " ")
        a = Replace(a, " BLUERAY ", " ")

        a = Replace(a, ".HDDVD.", " ")
        a = Replace(a, "-HDDVD-", " ")
        a = Replace(a, ".HDDVD-", " ")
        a = Replace(a, "-HDDVD.", " ")
        a = Replace(a, "[HDDVD]", " ")
        a = Replace(a, "HDDVD", " ")
        a = Replace(a, " HDDVD ", " ")

        a = Replace(a, ".HV.", " ")
        a = Replace(a, "-HV-", " ")
        a = Replace(a, ".HV-", " ")
        a = Replace(a, "-HV.", " ")
        a = Replace(a, "[HV]", " ")
        a = Replace(a, "_HV_", " ")
        a = Replace(a, " HV ", " ")

        ' These forms have no trailing delimiter, so they catch HV at the end of a name such as
        ' "TITLE-HV".
        a = Replace(a, "-HV", " ")
        a = Replace(a, "_HV", " ")
        a = Replace(a, "-HV", " ")

        a = Replace(a, ".CD1.", " ")
        a = Replace(a, "-CD1-", " ")
        a = Replace(a, ".CD1-", " ")
        a = Replace(a, "-CD1.", " ")
        a = Replace(a, "[CD1]", " ")
        a = Replace(a, "_CD1_", " ")
        a = Replace(a, " CD1 ", " ")

        a = Replace(a, ".CD2.", " ")
        a = Replace(a, "-CD2-", " ")
        a = Replace(a, ".CD2-", " ")
        a = Replace(a, "-CD2.", " ")
        a = Replace(a, "[CD2]", " ")
        a = Replace(a, "_CD2_", " ")
        a = Replace(a, " CD2 ", " ")

        a = Replace(a, ".CD3.", " ")
        a = Replace(a, "-CD3-", " ")
        a = Replace(a, ".CD3-", " ")
        a = Replace(a, "-CD3.", " ")
        a = Replace(a, "[CD3]", " ")
        a = Replace(a, "_CD3_", " ")
        a = Replace(a, " CD3 ", " ")

        a = Replace(a, ".TELECINE.", " ")
        a = Replace(a, "-TELECINE-", " ")
        a = Replace(a, ".TELECINE-", " ")
        a = Replace(a, "-TELECINE.", " ")
        a = Replace(a, "[TELECINE]", " ")
        a = Replace(a, "_TELECINE_", " ")
        a = Replace(a, " TELECINE ", " ")

        ' For every year from 1990 through 2030, the delimited forms are stripped first. The last
        ' replacement removes the bare four digits wherever they appear, including inside a title,
        ' so "HEAT 1995" becomes "HEAT  ".
        For year = 1990 To 2030 Step 1

            a = Replace(a, "." & year.ToString & ".", " ")
            a = Replace(a, "-" & year.ToString & "-", " ")
            a = Replace(a, "." & year.ToString & "-", " ")
            a = Replace(a, "-" & year.ToString & ".", " ")
            a = Replace(a, "[" & year.ToString & "]", " ")
            a = Replace(a, "_" & year.ToString & "_", " ")
            a = Replace(a, " " & year.ToString & " ", " ")
            a = Replace(a, "" & year.ToString & "", " ")
        Next

        ' Group and tag names are removed as plain substrings with no delimiter required, so they
        ' also match inside longer words of the title. Because each call runs in sequence, a
        ' longer name has to come before any shorter name it contains. For example, "DIVXFACTORY"
        ' is listed before "FACTORY" so the whole token goes at once.
        a = Replace(a, "KINESIS", " ")
        a = Replace(a, "REVEILLE", " ")
        a = Replace(a, "FICO", " ")
        a = Replace(a, "HNR", " ")
        a = Replace(a, "WAF", " ")
        a = Replace(a, "AC3", " ")
        a = Replace(a, "CULTXVID", " ")
        a = Replace(a, "ILS", " ")
        a = Replace(a, "DVF", " ")
        a = Replace(a, "LIMITED.PROPER", " ")
        a = Replace(a, "INTIMID", " ")
        a = Replace(a, "R5.LINE", " ")
        a = Replace(a, "TFE", " ")
        a = Replace(a, "MEDIAMANIACS", " ")
        a = Replace(a, "SAPHIRE", " ")
        a = Replace(a, "LIMITED", " ")
        a = Replace(a, "REPACK", " ")
        a = Replace(a, "ESPISE", " ")
        a = Replace(a, "DMT", " ")
        a = Replace(a, "PAL", " ")
        a = Replace(a, "NTSC", " ")
        a = Replace(a, "UNRATED", " ")
        a = Replace(a, "SEPTIC", " ")
        a = Replace(a, "PUKKA", " ")
        a = Replace(a, "SEPTIC", " ")
        a = Replace(a, "AXXO", " ")
        a = Replace(a, "MVS", " ")
        a = Replace(a, "ALLIANCE", " ")
        a = Replace(a, "SEPTIC", " ")
        a = Replace(a, "NEPTUNE", " ")
        a = Replace(a, "DONE", " ")
        a = Replace(a, "DIAMOND", " ")
        a = Replace(a, "SAGA", " ")
        a = Replace(a, "PRODIGY", " ")
        a = Replace(a, "MOF", " ")
        a = Replace(a, "NIXX", " ")
        a = Replace(a, "MAVEN", " ")
        a = Replace(a, "INVFX", " ")
        a = Replace(a, "ASTEROIDS", " ")
        a = Replace(a, "LRC", " ")
        a = Replace(a, "DMT", " ")
        a = Replace(a, "LGG", " ")
        a = Replace(a, "PROPER", " ")
        a = Replace(a, "CRIMSON", " ")
        a = Replace(a, "SFM", " ")
        a = Replace(a, "Q-VCD", " ")
        a = Replace(a, "RUSTLERS", " ")
        a = Replace(a, "REPLICA", " ")
        a = Replace(a, "SITV", " ")
        a = Replace(a, "FTP", " ")
        a = Replace(a, "OMICRON", " ")
        a = Replace(a, "SYS", " ")
        a = Replace(a, "AAF", " ")
        a = Replace(a, "REMAX", " ")
        a = Replace(a, "DIVXFACTORY", " ")
        a = Replace(a, "FACTORY", " ")
        a = Replace(a, "PRONSTARS", " ")
        a = Replace(a, "KYR", " ")
        a = Replace(a, "IKA", " ")
        a = Replace(a, "CAPH", " ")
        a = Replace(a, "FQM", " ")
        a = Replace(a, "WPI", " ")
        a = Replace(a, "XOR", " ")
        a = Replace(a, "2HD", " ")
        a = Replace(a, "REIGATE", " ")
        a = Replace(a, "VOMIT", " ")
        a = Replace(a, "SUBTITLES", " ")
        a = Replace(a, "FAIRLIGHT", " ")
        a = Replace(a, "VACE", " ")
        a = Replace(a, "PREVAIL", " ")
        a = Replace(a, "INTERNAL", " ")
        a = Replace(a, "VCD", " ")
        a = Replace(a, "FUZEVCD", " ")
        a = Replace(a, "CANALSTREET", " ")
        a = Replace(a, "PREVAIL", " ")
        a = Replace(a, "SSTV", " ")
        a = Replace(a, "BAPH", " ")
        a = Replace(a, "SVCD", " ")
        a = Replace(a, "CTV", " ")
        a = Replace(a, "COPYCAT", " ")
        a = Replace(a, "DELIRIOUS", " ")
        a = Replace(a, "BHP", " ")
        a = Replace(a, "PREVAIL", " ")
        a = Replace(a, "BPTDVD", " ")
        a = Replace(a, "DVD", " ")
        a = Replace(a, "QIX", " ")
        a = Replace(a, "QLTVCD", " ")
        a = Replace(a, "VCD", " ")
        a = Replace(a, "3RDMILLENIUM", " ")
        a = Replace(a, "FLAIR", " ")
        a = Replace(a, "TWCISO", " ")
        a = Replace(a, "ANITV", " ")
        a = Replace(a, "XEON", " ")
        a = Replace(a, "VORTEX", " ")
        a = Replace(a, "CAMERA", " ")
        a = Replace(a, "RUSTLERS", " ")
        a = Replace(a, "ORC", " ")
        a = Replace(a, "LOPS", " ")
        a = Replace(a, "MENTION", " ")
        a = Replace(a, "BAVARIA", " ")
        a = Replace(a, "NASCENT", " ")
        a = Replace(a, "FCR", " ")
        a = Replace(a, "LIBRIUM", " ")
        a = Replace(a, "EMERALD", " ")
        a = Replace(a, "TRVE", " ")
        a = Replace(a, "ANTIX", " ")
        a = Replace(a, "EMERALD", " ")
        a = Replace(a, "NEDIVX", " ")
        a = Replace(a, "INTERFILM", " ")
        ' The bare forms of the format tags pick up what the delimited passes left behind, such as
        ' the "XVID" in " XVID-GRP" from the earlier example.
        a = Replace(a, "DVDSCR", " ")
        a = Replace(a, "DVDRIP", " ")
        a = Replace(a, "XVID", " ")
        a = Replace(a, "DIVX", " ")
        a = Replace(a, "SVCD", " ")
        a = Replace(a, "HDTV", " ")
        a = Replace(a, "DVD9", " ")
        a = Replace(a, "720P", " ")
        a = Replace(a, "720p", " ")
        a = Replace(a, "X264", " ")
        a = Replace(a, "HDDVD", " ")
        a = Replace(a, "BLURAY", " ")
        a = Replace(a, "BLUERAY", " ")
        a = Replace(a, "MPEG", " ")
        a = Replace(a, "MPEG1", " ")
        a = Replace(a, "RATDVD", " ")
        a = Replace(a, "RMVB", " ")
        a = Replace(a, "WMV", " ")
        a = Replace(a, "CD1", " ")
        a = Replace(a, "CD2", " ")
        a = Replace(a, "CD3", " ")

        ' Separators are converted only after all tag passes, because the delimited tag forms
        ' above depend on the dots, dashes, underscores and brackets still being present.
        a = Replace(a, ".", " ")
        a = Replace(a, "-", " ")
        a = Replace(a, "_", " ")
        a = Replace(a, "[", " ")
        a = Replace(a, "]", " ")

        ' Pairs of spaces are deleted rather than collapsed, and Replace works left to right
        ' without overlap. A run of two spaces therefore joins the neighbouring words ("A  B"
        ' becomes "AB"), while a run of three leaves a single space ("A   B" becomes "A B").
        a = Replace(a, "  ", "")
        a = Replace(a, "   ", "")
        a = Replace(a, "    ", "")
        a = Replace(a, "     ", "")
        a = Replace(a, "      ", "")
        a = Replace(a, "       ", "")
        a = Replace(a, "        ", "")
        a = Replace(a, "         ", "")

        ' The three checks run once each, in the order 1, 2, 3. "ROCKY 2" therefore loses only its
        ' last digit and becomes "ROCKY ", while "X21" loses both digits. On an empty string
        ' Right$ returns "", so the Len minus one branch is never reached.
        If Microsoft.VisualBasic.Right$(a, 1) = "1" Then
            a = Microsoft.VisualBasic.Left$(a, Microsoft.VisualBasic.Len(a) - 1)
        End If
        If Microsoft.VisualBasic.Right$(a, 1) = "2" Then
            a = Microsoft.VisualBasic.Left$(a, Microsoft.VisualBasic.Len(a) - 1)
        End If
        If Microsoft.VisualBasic.Right$(a, 1) = "3" Then
            a = Microsoft.VisualBasic.Left$(a, Microsoft.VisualBasic.Len(a) - 1)
        End If

        b = ""
        ' Any value of language other than exactly "english" shows the Portuguese prompt. The
        ' cleaned guess is placed in the box as the default text, so the user can edit it before
        ' searching.
        If language = "english" Then
            b = (InputBox("Plese Enter Text for SEARCH", "Search String", a))
        Else
            b = (InputBox("Palavra a pesquisar", "Pesquisa", a))
        End If
        ' InputBox returns an empty string both on Cancel and when the field is cleared, so either
        ' case skips the search.
        If b = "" Then

        Else
            a = b
            ' Errors from Process.Start, such as having no handler registered for http URLs, are
            ' ignored. The typed text is concatenated into the query as entered, without URL
            ' encoding.
            On Error Resume Next
            Process.Start("http://www.imdb.com/find?s=all&q=" & a)
        End If
    End Sub


#End Region

End Class
