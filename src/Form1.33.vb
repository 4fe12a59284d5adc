' Runs a console media-inspection tool on a video file, shows its text report in the GSPOT text
' box and parses that text with InStr, Mid and Split into form-level state. mediaInfoAC3 takes the
' container type, picture size, frame rate, frame count, audio codec, sample rate, channels, delay
' and bitrate from the report, then enables or disables the audio controls and selects a dropABit
' entry. Most fields are located by searching forward from the "Video #0" or "Audio #0" heading.
' The value is the text after the last colon on the matching line. mediaInfo runs a second tool
' and only accumulates a frame count.
#Region " Imports "

Imports System.IO
Imports System.Management
Imports Microsoft.Win32

#End Region

Partial Public Class Form1 : Inherits System.Windows.Forms.Form


#Region "//\\//\\ MEDIAINFO CENAS //\\//\\"

	''' <summary>
	''' inx is the slot used in framesOthers and delaysAC3, so each input file keeps its own frame
	''' count and delay.
	''' </summary>
	Private Sub mediaInfoAC3(ByVal item As String, ByVal inx As Integer)

		' Any runtime error, such as a missing label making Mid or an array index fail, makes
		' execution resume at the next statement, so later fields are still parsed with whatever
		' values the variables hold.
		On Error Resume Next

		System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

		Dim rddp As String
		Dim rddp2 As String

		Dim nString0 As Integer
		Dim nString1 As Integer

		Dim eList() As String
		Dim eCrLf As Integer
		Dim eNote As String

		Dim condicao As Boolean

		Dim tempCODEC As String
		Dim tempCOD() As String
		Dim [eNum] As Integer

		Dim tempRes As String

		Dim tempMPEG1x As String
		Dim tempRes1() As String
		Dim tempMPEG1x1() As String

		Dim tempCODEC1 As String
		Dim tempCOD1() As String
		Dim tempNota1 As String

		Dim nString01 As Integer
		Dim nString02 As Integer
		Dim nString03 As Integer
		Dim nString04 As Integer
		Dim nString05 As Integer

		Dim ext As String

		Dim tempFrame As String

		Dim tempFR As Integer
		Dim tempFRList() As String

		Dim inputfile As String = ""

		Dim bitr As String
		Dim bitr2() As String


		' The extension is upper-cased so the Select Case below and the ".AVI" test match
		' regardless of how the file name is written.
		ext = UCase(Path.GetExtension(item))

		If ext <> ".AVI" Then
			' This method only ever sets otherThanAVI to True, so once a non-AVI file is seen the
			' flag stays set for later calls.
			otherThanAVI = True
			Me.metodoEncoding.SelectedIndex = 1
		Else
			VideoGen.tipo = "AVI"
			If tipoUser < 2 Then
				metodoEncoding.SelectedIndex = 1
			End If

			keepMatroska.Enabled = False
		End If

		GSPOT.Text = ""

		' Ensures a trailing backslash so the tool path can be appended directly.
		If Microsoft.VisualBasic.Right(startupfolder, 1) <> "\" Then
			startupfolder = startupfolder & "\"
		End If

		' Prefers the short DOS path; if none is returned, the full path is wrapped in quotes so
		' spaces survive on the command line.
		inputfile = GetDosPath(item)
		If inputfile = "" Then inputfile = """" & item & """"

		processo.programa = """" & startupfolder & "DVDAuthor\mediainfo.exe"""
		processo.args = "-f " + inputfile

		processo.hide = True

		' If the first run produces no text, it is repeated with the second argument set to True.
		GSPOT.Text = processConsole(processo, False)

		If GSPOT.Text = "" Then
			GSPOT.Text = processConsole(processo, True)
		End If

		' InStr returns 0 when the label is absent, and 0 is False, so the block runs only when a
		' FrameCount line exists.
		tempFR = InStr(Me.GSPOT.Text, "FrameCount")

		If tempFR Then

			nString04 = InStr(tempFR, Me.GSPOT.Text, vbCrLf)
			' The slice runs from the label to the line break, e.g. "FrameCount : 1500". Splitting
			' on ":" and taking the last element gives " 1500".
			tempFrame = Mid(Me.GSPOT.Text, tempFR, nString04 - tempFR)
			tempFRList = Split(tempFrame, ":")


			' Non-AVI files replace totalFrames and record it per index. AVI files add their count
			' to the running total, so several AVI parts sum up.
			If otherThanAVI Then
				totalFrames = tempFRList(UBound(tempFRList))
				framesOthers(inx) = totalFrames
			Else
				totalFrames = totalFrames + CInt(tempFRList(UBound(tempFRList)))
			End If

		End If

		'total de frames no video

		nString01 = InStr(Me.GSPOT.Text, "Video #0")
		' Without a video section nothing else is parsed, so every audio setting keeps its earlier
		' value.
		If nString01 <= 0 Then Exit Sub

		nString02 = InStr(nString01, Me.GSPOT.Text, "Codec")

		nString05 = InStr(nString02, Me.GSPOT.Text, vbCrLf)
		' The length subtracts one extra character, dropping the character just before the line
		' break.
		tempCODEC = Mid(Me.GSPOT.Text, nString02, nString05 - nString02 - 1)

		tempCOD = Split(tempCODEC, ":")
		tempNota1 = tempCOD(UBound(tempCOD))

		Me.videoCodec = tempNota1

		nString02 = InStr(Me.GSPOT.Text, "Aspect ratio")

		' ARWidescreen is only set to True here, never cleared, when "16/9" appears anywhere after
		' the first "Aspect ratio" label.
		If InStr(nString02, GSPOT.Text, "16/9") Then ARWidescreen = True

		If otherThanAVI = True Then

			Select Case ext
				Case ".MPG", ".MPEG"
					nString02 = InStr(Me.GSPOT.Text, "MPEG-1 Video")
					If nString02 Then
						VideoGen.tipo = "MPEG1"
					Else
						VideoGen.tipo = "MPEG2"
					End If
				Case ".RM", ".RMVB", ".RMV"
					VideoGen.tipo = "RMVB"
				Case ".WMV"
					VideoGen.tipo = "WMV"
				Case ".MKV", ".MP4"
					VideoGen.tipo = "MKV"
				Case ".FLV"
					VideoGen.tipo = "FLV"
			End Select

			'------------------------------------------------------------------------------
			' IMAGEM: resolução e aspecto
			'------------------------------------------------------------------------------
			nString01 = InStr(Me.GSPOT.Text, "Video #0")
			' Width and Height are searched from the video heading so audio or general sections
			' earlier in the report are not picked up.
			nString02 = InStr(nString01, Me.GSPOT.Text, "Width")
			nString03 = InStr(nString01, Me.GSPOT.Text, "Height")

			nString04 = InStr(nString02, Me.GSPOT.Text, vbCrLf)
			nString05 = InStr(nString03, Me.GSPOT.Text, vbCrLf)


			tempRes = Mid(Me.GSPOT.Text, nString02, nString04 - nString02 - 1)
			tempMPEG1x = Mid(Me.GSPOT.Text, nString03, nString05 - nString03 - 1)


			tempRes1 = Split(tempRes, ":")
			tempMPEG1x1 = Split(tempMPEG1x, ":")

			VideoGen.Width = Trim(tempRes1(1))
			VideoGen.Height = Trim(tempMPEG1x1(1))

			VideoGen.VideoSize = Trim(tempRes1(1)) & "x" & Trim(tempMPEG1x1(1))

			'------------------------------------------------------------------------------
			' VELOCIDADE
			'------------------------------------------------------------------------------

			nString02 = InStr(nString01, Me.GSPOT.Text, "Frame rate")

			If nString02 Then
				nString04 = InStr(nString02, Me.GSPOT.Text, vbCrLf)
				tempRes = Mid(Me.GSPOT.Text, nString02, nString04 - nString02 - 1)
				tempRes1 = Split(tempRes, ":")
				VideoGen.FrameRate = Trim(tempRes1(1))
			Else
				VideoGen.FrameRate = ""
			End If
			'------------------------------------------------------------------------------
			' CODEC DO VIDEO
			'------------------------------------------------------------------------------

			VideoGen.VCodec = Trim(videoCodec)

			'------------------------------------------------------------------------------
			' TEMPO
			'------------------------------------------------------------------------------
			VideoGen.PlayTime = 0
			'------------------------------------------------------------------------------

			metodoEncoding.SelectedIndex = 1

			' Known rates are matched as exact strings. AviInfo.frameRate falls back to Val only
			' when it is still 0, so a nonzero value set earlier is kept for unlisted rates. For
			' example, "24.000" gives 24 only if no rate was stored before.
			If VideoGen.FrameRate = "25" Then AviInfo.frameRate = 25
			If VideoGen.FrameRate = "23.976" Then AviInfo.frameRate = 23.976
			If VideoGen.FrameRate = "23.978" Then AviInfo.frameRate = 23.978
			If VideoGen.FrameRate = "29.970" Then AviInfo.frameRate = 29.97
			If VideoGen.FrameRate = "30" Then AviInfo.frameRate = 30

			If AviInfo.frameRate = 0 Then AviInfo.frameRate = Val(VideoGen.FrameRate)

		Else
			' For AVI the picture size comes from AviInfo, already filled before this point, not
			' from the report.
			VideoGen.Height = AviInfo.movieHeight
			VideoGen.Width = AviInfo.movieWidth
			If tipoUser < 2 Then
				metodoEncoding.SelectedIndex = 1
			End If
		End If

		' The prefix matches the audio stream count line. The trimmed text after its colon is
		' converted into totalStreamsAudio.
		nString03 = InStr(Me.GSPOT.Text, "Count of audio strea")
		nString04 = InStr(nString03, Me.GSPOT.Text, vbCrLf)

		tempNota1 = Mid(Me.GSPOT.Text, nString03, nString04 - nString03 - 1)

		tempCOD1 = Split(tempNota1, ":")

		rddp = tempCOD1(UBound(tempCOD1))
		rddp2 = Trim(rddp)
		totalStreamsAudio = rddp2

		If totalStreamsAudio <= 0 Then
			If language = "english" Then
				MessageBox.Show("Video without audio streams not supported yet", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
			Else
				MessageBox.Show("Videos sem audio ainda não é suportado", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
			End If
			Exit Sub
		End If

		If totalStreamsAudio > 1 Then
			If language = "english" Then
				MessageBox.Show("There is more than 1 audio stream, You can get the wrong stream", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
			Else
				MessageBox.Show("Exite mais do que 1 audio e ele pode ser mal escolhido", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
			End If
		End If

		'prestaçao audio

		'---------------------------------------------------------------

		'audio
		nString0 = InStr(Me.GSPOT.Text, "Audio #0")
		If nString0 <= 0 Then Exit Sub

		nString1 = InStr(nString0, Me.GSPOT.Text, "Codec")

		' The search restarts one character past the first "Codec" after "Audio #0", so the second
		' Codec line is used.
		nString1 = InStr(nString1 + 1, Me.GSPOT.Text, "Codec")

		eCrLf = InStr(nString1, Me.GSPOT.Text, vbCrLf)
		eNote = Mid(Me.GSPOT.Text, nString1, eCrLf - nString1 - 1)
		eList = Split(eNote, ":")
		tempCODEC1 = eList(UBound(eList))
		Me.AudioCodec = Trim(tempCODEC1)

		' Renames the MP3 codec text. The audioLayer3 test further down searches the raw report,
		' not this field.
		If AudioCodec = "MPEG-1 Audio layer 3" Then AudioCodec = "MPEG-1 Audio layer 3 (MP3)"

		If otherThanAVI Then
			VideoGen.ACodec = AudioCodec
		End If

		nString04 = InStr(nString0, Me.GSPOT.Text, "Sampling rate")
		' Falls back to the alternate sample rate label when "Sampling rate" is missing.
		If nString04 = 0 Then nString04 = InStr(nString0, Me.GSPOT.Text, "SampleRate")

		nString05 = InStr(nString04, Me.GSPOT.Text, vbCrLf)

		tempCODEC = Mid(Me.GSPOT.Text, nString04, nString05 - nString04 - 1)

		eList = Split(tempCODEC, ":")

		AudioRat = eList(UBound(eList))
		' Keeps the part before any "/", e.g. "48000 / 44100" gives "48000". The next line cuts it
		' to five characters, so "44100.0" becomes "44100".
		AudioRat = Trim(Split(AudioRat, "/")(0))

		If Len(AudioRat) > 5 Then AudioRat = Microsoft.VisualBasic.Left(AudioRat, 5)

		If AudioRat = "" Then

			' These exact-spacing searches are a second attempt. If none matches, 48000 is used.
			If InStr(GSPOT.Text, "Sampling rate        : 48000") Then
				AudioRat = "48000"
			Else
				If InStr(GSPOT.Text, "Sampling rate        : 44100") Then
					AudioRat = "44100" 'music cd rate.
				Else
					If InStr(GSPOT.Text, "SampleRate           : 44100") Then
						AudioRat = "44100"
					Else
						If InStr(GSPOT.Text, "SampleRate           : 48000") Then
							AudioRat = "48000"
						End If
					End If
				End If
			End If

			If AudioRat = "" Then AudioRat = "48000" ' escolho 48000 qdo udo falha

		End If


		' The whole report is searched, and AC3 is tested before DTS and AAC, so a report
		' mentioning both AC3 and DTS is treated as AC3. Each branch sets which boost and volume
		' controls the user may touch.
		If InStr(UCase(GSPOT.Text), "AC3") Then
			sourceAC3 = True 'ganza dvd a dvd
			boostStereo.Enabled = False
			volumeStereo.Enabled = boostStereo.Checked
			boostAC3.Enabled = True
			boostAC3.Checked = True
			volumeAC3.Enabled = boostAC3.Checked
			usarVDUB.Enabled = False
		Else
			If InStr(UCase(GSPOT.Text), "DTS") Then
				sourceDTS = True
				originalDTS = True
				boostStereo.Enabled = False
				volumeStereo.Enabled = False
				boostAC3.Enabled = False
				volumeAC3.Enabled = False
				usarVDUB.Enabled = False
			Else
				' "A_AAC" may appear anywhere, but " AAC " only counts from the audio heading
				' onward.
				If InStr(UCase(GSPOT.Text), "A_AAC") <> 0 Or InStr(nString0, UCase(GSPOT.Text), " AAC ") <> 0 Then
					sourceAAC = True
					boostStereo.Enabled = False
					volumeStereo.Enabled = False
					boostAC3.Enabled = False
					volumeAC3.Enabled = False
					usarVDUB.Enabled = False
				Else
					sourceAC3 = False
					boostStereo.Enabled = True
					volumeStereo.Enabled = boostStereo.Checked
					boostAC3.Enabled = False
					volumeAC3.Enabled = boostAC3.Checked
					usarVDUB.Enabled = True
				End If
			End If
		End If

		If sourceAC3 Then
			' Channel layout is read only for AC3 sources. Other sources just set monoSource on
			' any "1 channel" text.
			If InStr(GSPOT.Text, "Channel(s)           : 6 channels") Then
				canaisAC3 = "6ch"
			Else
				If InStr(GSPOT.Text, "Channel(s)           : 2 channels") Then
					canaisAC3 = "2ch"
				End If
			End If
		Else
			If InStr(GSPOT.Text, "1 channel") Then monoSource = True
		End If

		' An MP3 stream re-enables usarVDUB even when a branch above disabled it.
		If InStr(GSPOT.Text, "MPEG-1 Audio layer 3") Then
			audioLayer3 = True
			usarVDUB.Enabled = True
		End If

		nString05 = InStr(nString0, Me.GSPOT.Text, "Delay")

		If nString05 Then
			nString04 = InStr(nString05, Me.GSPOT.Text, vbCrLf)
			' Unlike the other slices, no extra character is removed. The text after the last
			' colon becomes actualDelay, and AudioSkew accumulates it across calls.
			tempCODEC = Mid(Me.GSPOT.Text, nString05, nString04 - nString05)

			eList = Split(tempCODEC, ":")

			actualDelay = eList(UBound(eList))
			AudioSkew = AudioSkew + actualDelay
		Else
			actualDelay = 0
		End If

		If Not sourceAC3 And Not sourceDTS Then

			' For non-AC3/DTS audio, large delays are capped. 5000 becomes 3500 and then 500, 2000
			' becomes 500, and 800 stays 800. Any nonzero result sets mp3AudioDelayGrave.
			If actualDelay > 3500 Then actualDelay = 3500
			If actualDelay > 1000 Then
				actualDelay = 500
			End If

			If actualDelay Then
				mp3AudioDelayGrave = True
			Else
				mp3AudioDelayGrave = False
			End If

		Else
			mp3AudioDelayGrave = False
		End If

		'attention
		delaysAC3(inx) = actualDelay

		'---------------------------------------------------------------

		' BITRATE >>>
		Dim n0 As Integer = 0
		Dim n1 As Integer = 0

		' vbBinaryCompare makes these searches case-sensitive.
		n0 = InStr(GSPOT.Text, "Audio #0", vbBinaryCompare)
		If n0 <= 0 Then Exit Sub

		n1 = InStr(n0 + 1, GSPOT.Text, "Bit rate", vbBinaryCompare)

		' With no "Bit rate" after the audio heading, defaults depend on the source. In MKV they
		' are AC3 640, DTS 900 and other 192. Elsewhere they are AC3 320, DTS 768 and other 192.
		' The Else further down then records realAudioB and returns.
		If n1 <= 0 Then

			If otherThanAVI And VideoGen.tipo = "MKV" Then

				If sourceAC3 Then
					audioBitrate = 640
					dropABit.SelectedIndex = dropABit.FindStringExact("640")
				Else
					If sourceDTS Then
						audioBitrate = 900
						dropABit.SelectedIndex = dropABit.FindStringExact("900")
					Else
						audioBitrate = 192
						dropABit.SelectedIndex = dropABit.FindStringExact("192")
					End If
				End If

			Else

				If sourceAC3 Then
					audioBitrate = 320
					dropABit.SelectedIndex = dropABit.FindStringExact("320")
				Else
					If sourceDTS Then
						audioBitrate = 768
						dropABit.SelectedIndex = dropABit.FindStringExact("768")
					Else
						audioBitrate = 192
						dropABit.SelectedIndex = dropABit.FindStringExact("192")
					End If
				End If

			End If

		End If

		If n1 > 0 Then

			' Skips the first "Bit rate" match and reads the next one.
			n1 = InStr(n1 + 1, GSPOT.Text, "Bit rate", vbBinaryCompare)

			[eNum] = InStr(n1, Me.GSPOT.Text, vbCrLf)
			eNote = Mid(Me.GSPOT.Text, n1, [eNum] - n1 - 1)
			bitr2 = Split(eNote, ":")
			bitr = Trim(bitr2(UBound(bitr2)))
			' Keeps only the number before the unit, e.g. "448 Kbps" gives "448".
			bitr = Split(bitr, " ")(0)
			realAudioB = bitr

			' A non-numeric value stops here, leaving realAudioB as the raw text and audioBitrate
			' unchanged.
			If Not IsNumeric(bitr) Then Exit Sub

			' Values up to 1500 are taken as the bitrate. Larger ones keep the current
			' audioBitrate and overwrite realAudioB with it.
			If Val(bitr) <= 1500 Then

				' ===========================================================================================
				' informacao posta no mediainfo, parece ser bestial, ja tive exemplos disto...
				' porem verifica-se qdo essa informação é posta, 9 vezes em 10, ela é mentirosa...
				' ===========================================================================================
				audioBitrate = CInt(bitr)

			Else
				realAudioB = audioBitrate.ToString
			End If

			' Anything below 256 is forced to 192, even after it was copied above. For example,
			' 224 becomes 192, while 448 stays 448.
			If Val(bitr) < 256 Then audioBitrate = 192

			oldAudioBitrate = audioBitrate

			System.Windows.Forms.Cursor.Current = Cursors.Default

			condicao = False

			' Looks for a dropABit entry whose text equals the bitrate and selects it.
			For [eNum] = 0 To dropABit.Items.Count - 1
				If dropABit.Items([eNum]) = audioBitrate.ToString Then
					dropABit.SelectedIndex = [eNum]
					condicao = True
					Exit For
				End If
			Next

			If Not condicao Then

				' When no entry matches, AC3 below 320 is raised to 320 and DTS below 700 becomes
				' 900. Higher AC3 or DTS values stay unchanged, and other audio becomes 192.
				If sourceAC3 Then
					If audioBitrate < 320 Then
						audioBitrate = 320
						dropABit.SelectedIndex = dropABit.FindStringExact("320")
					End If
				Else
					If sourceDTS Then
						If audioBitrate < 700 Then
							audioBitrate = 900
							dropABit.SelectedIndex = dropABit.FindStringExact("900")
						End If
					Else
						audioBitrate = 192
						dropABit.SelectedIndex = dropABit.FindStringExact("192")
					End If
				End If

			End If

			' If still nothing is selected, the source-type default is applied once more.
			If IsNothing(dropABit.SelectedItem) Then

				If sourceAC3 Then
					audioBitrate = 320
					dropABit.SelectedIndex = dropABit.FindStringExact("320")
				Else
					If sourceDTS Then
						audioBitrate = 900
						dropABit.SelectedIndex = dropABit.FindStringExact("900")
					Else
						audioBitrate = 192
						dropABit.SelectedIndex = dropABit.FindStringExact("192")
					End If
				End If

			End If

		Else
			realAudioB = audioBitrate.ToString
			Exit Sub
		End If

		'---------------------------------------------------------------

		Application.DoEvents()

		' frameCount is reset here because mediaInfo accumulates into it.
		frameCount = 0
		Exit Sub

		If ext = ".AVI" Then

			If language = "english" Then
				MessageBox.Show("Error reading movie information", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
				MessageBox.Show("Trey to change movie name, use short paths", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
			Else
				MessageBox.Show("Ocorreu um erro ao ler as informações do filme", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
				MessageBox.Show("Tente mudar o nome no filme, e escolher caminhos curtos", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
			End If

		End If

	End Sub

	''' <summary>
	''' Runs the second tool on the quoted full path and fills frameCount. Any error jumps to erro,
	''' which just ends the method, so frameCount keeps whatever it held at that point.
	''' </summary>
	Private Sub mediaInfo(ByVal item As String, ByVal inx As Integer)
		On Error GoTo erro

		If Microsoft.VisualBasic.Right(startupfolder, 1) <> "\" Then
			startupfolder = startupfolder & "\"
		End If

		processo.programa = """" & startupfolder & "DVDAuthor\MeI.exe"""
		processo.args = "-f """ & item & """"
		processo.hide = True

		GSPOT.Text = processConsole(processo, False)

		Dim mybitrate As String
		Dim frameParts() As String

		frameCount = 0
		' Takes the text from "FrameCount" up to three characters before "(Pixel*Frame)". The
		' number after its last colon is added to the frameCount that was just reset to 0.
		mybitrate = Trim(Mid(Me.GSPOT.Text, InStr(Me.GSPOT.Text, "FrameCount"), InStr(Me.GSPOT.Text, "(Pixel*Frame)") - InStr(Me.GSPOT.Text, "FrameCount") - 3))
		frameParts = Split(mybitrate, ":")
		frameCount = frameCount + CInt(frameParts(UBound(frameParts)))

erro:

	End Sub
#End Region

End Class
