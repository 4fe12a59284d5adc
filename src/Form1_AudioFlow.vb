' Extracts the first source AVI's audio to audio.wav in the working folder, encodes it to
' audio.ac3 with BeSweet, then runs delaycut to write a delay-adjusted copy. Each stage checks the
' previous stage's output with GetSize, treating one byte or less as failure, and tries a
' fallback. The WAV fallbacks are avi2wav on the merged or single user file, then a VirtualDubMod
' job. The AC3 fallback is a second BeSweet run with -2ch. Every external call reuses the shared
' processo object and AudioProcess, and each stage reads the file the stage before it wrote.
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Windows.Forms

Imports System.Math

Imports Microsoft.VisualBasic.FileIO.FileSystem

Imports System.Management

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'audio

#Region ".................Bloco da extração do AUDIO......................."
    ''' <summary>
    ''' Runs all stages in a fixed order, because each one reads the file the one before it wrote.
    ''' The method returns nothing, and callers learn the result only through the AudioFile field
    ''' and the console message at the end.
    ''' </summary>
    Private Sub demuxAudio()

        Dim cmdAudio As String
        Dim aviPath As String
        Dim dosVdubPath As String
        Dim dosAC3InPath As String
        Dim dosWavPath As String
        Dim dosAC3Path As String
        ' Starts at "0" but is always replaced by the realAudioDelay result before delaycut runs.
        Dim backDelay As String = "0"
        Dim vdubjob As String
        ' Holds either an empty string or a full BeSweet -boost block. It is inserted between the
        ' -core and -ota blocks, so an empty value simply drops the stage.
        Dim boostCMD As String = ""

        Dim dosAC3Motago As String = ""
        Dim mergedAviPath As String

        ' Both the start message and the final status message are reported only when dualcore is
        ' unchecked.
        If dualcore.Checked = False Then
            If language = "english" Then
                DelegateRelatorio("Extracting audio and converting, wait...", True) 'msg consola
            Else
                DelegateRelatorio("A extrair audio e a converter, aguarde...", True) 'msg consola
            End If
        End If

        ' The first AviFiles entry is the source for the first avi2wav attempt and for the
        ' VirtualDub job script.
        aviPath = AviFiles(0, 0) 'path do avi original para extracção do audio

        'tentar extrair o audio com AVI2WAV
        processo.programa = """" & startupfolder & "avi2wav\AVI2WAVCMD.exe" & """"
        ' Both paths are wrapped in quotes so that spaces survive. Every attempt writes the same
        ' WorkingPath audio.wav, which is what all later steps read.
        processo.args = """" & aviPath & """ """ & WorkingPath & "audio.wav""" 'args
        processo.hide = True 'esconder
        AudioProcess(processo) 'executar procedimento AUDIO

        'if (avi2wav falhar... tentar merge dos audios todos antes de os extrair...
        If GetSize(WorkingPath & "audio.wav") <= 1 Then 'se audio não existir
            ' With more than one item in UserBox, the fallback reads the merged avi_muxed.avi.
            ' Otherwise it reads the single listed file directly.
            If UserBox.Items.Count > 1 Then 'se existir mérge
                'pois podiam ter falhado os originais, fazer o audio merged directo o avi merged, pois o AVI_Open foi está a funcionar
                mergedAviPath = """" & WorkingPath & "avi_muxed.avi" & """"
            Else
                mergedAviPath = """" & UserBox.Items(0) & """"
            End If
            'avi2wav extraction
            processo.programa = """" & startupfolder & "avi2wav\AVI2WAVCMD.exe" & """"
            processo.args = mergedAviPath & " """ & WorkingPath & "audio.wav""" 'args
            processo.hide = True 'esconder
            AudioProcess(processo) 'executar procedimento AUDIO
        End If

        'vdub extraction
        If GetSize(WorkingPath & "audio.wav") <= 1 Then

            Dim BlockSplit() As String = Split(aviPath, "\")
            ' Backslashes are doubled because the job script quotes paths as string literals in
            ' which a backslash must be escaped.
            Dim dosVdubPath2 As String = Replace(aviPath, "\", "\\")
            ' The short DOS path is preferred. When GetDosPath returns an empty string, the long
            ' path is used instead, and it is also escaped on the next line.
            dosVdubPath = GetDosPath(WorkingPath & "audio.wav")
            If dosVdubPath = "" Then dosVdubPath = (WorkingPath & "audio.wav")
            dosVdubPath = Replace(dosVdubPath, "\", "\\")

            ' The three-line script opens the source, saves stream 0 as WAV to the escaped output
            ' path, and closes VirtualDub.
            vdubjob = "VirtualDub.Open(""" & dosVdubPath2 & """,0,0);" & vbNewLine & "VirtualDub.stream[0].SaveWAV(""" & dosVdubPath & """);" & vbNewLine & "VirtualDub.Close();"

            Try
                Dim File As StreamWriter
                ' The False argument overwrites any earlier vdub.jobs file. If writing fails, the
                ' error is shown but VirtualDubMod is still launched below.
                File = New StreamWriter((WorkingPath & "vdub.jobs"), False, Encoding.GetEncoding("iso-8859-1"))
                File.Write(vdubjob)
                File.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            processo.programa = """" & startupfolder & "VirtualDubMod\VirtualDubMod.exe" & """"
            ' /s runs the job script and /x makes VirtualDubMod exit afterwards, so AudioProcess
            ' can go on to the encoding step.
            processo.args = "/s""" & WorkingPath & "vdub.jobs"" /x"
            processo.hide = True
            AudioProcess(processo)

        End If
        'procedimento de extração e demux do audio

        'tentar codificar para ac3 com besweet
        'para ac3
        Dim Fps As String = AviInfo.frameRate.ToString 'fps do filme

        ' Quotes are added only on the long-path fallback, because the result is pasted straight
        ' into the BeSweet command line. The same rule applies to dosAC3Path.
        dosWavPath = GetDosPath(WorkingPath & "audio.wav")
        If dosWavPath = "" Then dosWavPath = """" & WorkingPath & "audio.wav"""

        dosAC3Path = GetDosPath(WorkingPath & "audio.ac3")
        If dosAC3Path = "" Then dosAC3Path = """" & WorkingPath & "audio.ac3"""

        'tentar codificar com Besweet para AC3
        Dim cmdAbesin As String = ""

        If boostStereo.Checked = True Then
            ' The volumeStereo value becomes the /b argument. For example, a value of 3 gives
            ' "-boost( /b=3 )".
            boostCMD = "-boost( /b=" & volumeStereo.Value.ToString & " )"
        Else
            boostCMD = ""
        End If
        ' An empty sample rate defaults to "48000". The next lines raise any value at or below
        ' 44100 to "44100", so "22050" becomes "44100" while "48000" is kept.
        If AudioRat = "" Then AudioRat = "48000"
        ' A selected bitrate in dropABit overrides audioBitrate. With no selection, the value
        ' already in audioBitrate is used unchanged.
        If IsNothing(dropABit.SelectedItem) = False Then audioBitrate = dropABit.SelectedItem
        If Val(AudioRat) <= 44100 Then AudioRat = "44100"

        ' Index 0 retimes 29/30 fps sources to 25 fps with soundtouch (29970/25000 = 1.1988),
        ' 23 fps sources with -r 960 1001 (about 0.959) and any other rate but 25 by its own ratio.
        ' Any other index retimes 25 fps and other sources under 29 fps to 23.976 and leaves the
        ' rest at their speed, as the video script does.
        If regiaoOutput.SelectedIndex = 0 Then 'NTSC 29fps
            ' InStr matches the text anywhere in the frame rate, so "29.97" takes this branch.
            If InStr(Fps, "29") Then 'NTSC 29fps
                cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -b " & audioBitrate & " ) "
                cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
            ElseIf InStr(Fps, "30") Then
                cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -b " & audioBitrate & " ) "
                cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
            ElseIf InStr(Fps, "23") Then 'a brincar á reabilitação :) revamped mode on
                ' This tempo change sits inside the -ota block instead of a separate -soundtouch
                ' stage, unlike the 29 and 30 fps cases.
                cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " -r 960 1001 ) -ac3enc( -b " & audioBitrate & " ) "
                cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
            ElseIf InStr(Fps, "25") Then 'PAL
                cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "
                cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
            Else
                ' The frame rate is scaled to thousandths. For example, 24 fps gives "-soundtouch(
                ' -r 24000 25000 )" and 50 fps gives "-r 50000 25000".
                cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 ) -ac3enc( -b " & audioBitrate & " ) "
                cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
            End If
        Else
            ' With this index, 29, 30 and 23 fps sources are only resampled and encoded, with no
            ' speed change.
            If InStr(Fps, "29") Then 'NTSC 29fps
                cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "
                cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
            ElseIf InStr(Fps, "30") Then
                cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "
                cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
            ElseIf InStr(Fps, "23") Then 'a brincar á reabilitação :) revamped mode on
                cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "
                cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
            ElseIf InStr(Fps, "25") Then 'PAL
                ' The speed ratio is 25000/23976, about 1.0427.
                cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " -r 25000 23976 ) -ac3enc( -b " & audioBitrate & " ) "
                cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
            Else
                ' For example, 24 fps gives " -r 24000 23976", while 50 fps fails the under-29
                ' test and adds no -r block.
                cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & If(AviInfo.frameRate < 29, " -r " & CInt(AviInfo.frameRate * 1000) & " 23976", "") & " ) -ac3enc( -b " & audioBitrate & " ) "
                cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
            End If
        End If

        Try
            Dim File As StreamWriter
            ' BES.BAT holds a single line, the quoted besweet.exe path followed by the command,
            ' and it is rewritten on every run.
            File = New StreamWriter((WorkingPath & "BES.BAT"), False, Encoding.GetEncoding("iso-8859-1"))
            File.Write(cmdAbesin)
            File.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        processo.programa = WorkingPath & "bes.BAT"
        processo.args = ""
        ' The encoder's console window is shown for this step, unlike the extraction and fix
        ' steps.
        processo.hide = False
        AudioProcess(processo) 'executar procedimento AUDIO

        'tentar codificar com Besweet para AC3
        If GetSize(WorkingPath & "audio.ac3") <= 1 Or System.IO.File.Exists(WorkingPath & "audio.ac3") = False Then 'se não houver audio

            ' This retry runs when audio.ac3 is missing or one byte or less. It repeats the same
            ' region and frame-rate table but replaces "-b bitrate" with -2ch, so the chosen
            ' bitrate is not passed on this pass.
            If regiaoOutput.SelectedIndex = 0 Then 'NTSC 29fps
                If InStr(Fps, "29") Then 'NTSC 29fps
                    cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -2ch ) "
                    cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
                ElseIf InStr(Fps, "30") Then
                    cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -2ch ) "
                    cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
                ElseIf InStr(Fps, "23") Then 'a brincar á reabilitação :) revamped mode on
                    cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " -r 960 1001 ) -ac3enc( -2ch ) "
                    cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
                ElseIf InStr(Fps, "25") Then 'PAL
                    cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -2ch ) "
                    cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
                Else
                    cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 ) -ac3enc( -2ch ) "
                    cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
                End If
            Else
                If InStr(Fps, "29") Then 'NTSC 29fps
                    cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -2ch ) "
                    cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
                ElseIf InStr(Fps, "30") Then
                    cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -2ch ) "
                    cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
                ElseIf InStr(Fps, "23") Then 'a brincar á reabilitação :) revamped mode on
                    cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -2ch ) "
                    cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
                ElseIf InStr(Fps, "25") Then 'PAL
                    cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & " -r 25000 23976 ) -ac3enc( -2ch ) "
                    cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
                Else
                    cmdAudio = " -core( -input " & dosWavPath & " -output " & dosAC3Path & " ) " & boostCMD & " -ota( -fs " & AudioRat.ToString & If(AviInfo.frameRate < 29, " -r " & CInt(AviInfo.frameRate * 1000) & " 23976", "") & " ) -ac3enc( -2ch ) "
                    cmdAbesin = """" & startupfolder & "Besweet\besweet.exe" & """" & cmdAudio
                End If
            End If
            ' This overwrites the BES.BAT file from the first pass, and the retry then launches it
            ' the same way.
            Try
                Dim File As StreamWriter
                File = New StreamWriter((WorkingPath & "BES.BAT"), False, Encoding.GetEncoding("iso-8859-1"))
                File.Write(cmdAbesin)
                File.Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            processo.programa = WorkingPath & "bes.BAT"
            processo.args = ""
            processo.hide = False
            AudioProcess(processo) 'executar procedimento AUDIO

        End If

        'ac3 fix
        AudioFile = GetDosPath(WorkingPath & "audio.ac3")
        If AudioFile = "" Then AudioFile = (WorkingPath & "audio.ac3")

        ' Unlike the other paths, this one is always the quoted long path. It is passed both to
        ' realAudioDelay and to delaycut.
        dosAC3InPath = """" & WorkingPath & "audio.ac3" & """" 'output path
        dosAC3Motago = GetDosPath(WorkingPath & "ac3_fixed.ac3")
        If dosAC3Motago = "" Then dosAC3Motago = """" & WorkingPath & "ac3_fixed.ac3" & """"

        '2º RUN|encontrar delay do original fps(desfasar 3 frames do inicio do audio)
        backDelay = realAudioDelay(dosAC3InPath)

        'merge do original com o delay-fixed :)
        cmdAudio = """" & startupfolder & "delaycut.exe"" -fixcrc fix -start " & backDelay & " -same " & dosAC3InPath

        Try
            Dim File As StreamWriter
            ' ac3fix.BAT holds the single delaycut command line. The value from realAudioDelay is
            ' passed as its -start value, together with -fixcrc fix and -same.
            File = New StreamWriter((WorkingPath & "ac3fix.BAT"), False, Encoding.GetEncoding("iso-8859-1"))
            File.Write(cmdAudio)
            File.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' The batch file runs hidden, and AudioProcess is expected to return only after it
        ' finishes, since the next lines inspect its output.
        processo.programa = WorkingPath & "ac3fix.BAT"
        processo.args = ""
        processo.hide = True
        AudioProcess(processo)

        'set de variável de ficheiro de audio AC3...
        AudioFile = GetDosPath(WorkingPath & "audio_fixed.ac3")
        ' AudioFile is set to the fixed file's path whether or not delaycut produced it. Only the
        ' size check below reveals a failure, and that check reports it only on the console.
        If AudioFile = "" Then
            AudioFile = (WorkingPath & "audio_fixed.ac3")
        End If

        If dualcore.Checked = False Then
            ' Success means audio_fixed.ac3 is larger than one byte, the same threshold used for
            ' the WAV and AC3 checks.
            If GetSize(WorkingPath & "audio_fixed.ac3") > 1 Then
                If language = "english" Then
                    DelegateRelatorio("(OK) Audio extracted and converted to AC3", False) 'msg consola
                Else
                    DelegateRelatorio("(OK) Audio extraído e convertido para AC3", False) 'msg consola
                End If
            Else
                If language = "english" Then
                    DelegateRelatorio("(ERROR) Failed to extract or converting audio", False) 'msg consola
                Else
                    DelegateRelatorio("(ERRO) Falhou extracção do audio ou a sua conversão", False) 'msg consola
                End If
            End If
        End If

    End Sub
#End Region

End Class
