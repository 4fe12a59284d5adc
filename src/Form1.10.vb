' Extracts the first source video's audio track to a file in WorkingPath, repairs its CRC and
' start delay, and for AC3 sources can re-encode it with BeSweet, retimed to a new frame rate.
' Each stage writes a script or batch file, points the shared processo object at the tool and
' hands it to AudioProcess: VirtualDubMod demuxes, delaycut fixes, BeSweet re-encodes. The field
' nomeAC3 is reassigned after each stage to name the newest audio file, and the next stage takes
' its input from it. Progress lines go through DelegateRelatorio in English or Portuguese.
Imports System.Management
Imports System.Text
Imports System.Threading
Imports System.IO
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Leaves its result in fields instead of returning it: nomeAC3 ends as bes_audio.ac3 when a
    ''' BeSweet run produced more than one byte, otherwise as audio_fixed.ac3 or audio_fixed.dts,
    ''' and AudioRat and audioBitrate may also be updated along the way.
    ''' </summary>
    Private Sub demuxAudioAC3()
        ' The opening and closing reports share this guard, so with dualcore checked the method
        ' reports nothing at start or end.
        If dualcore.Checked = False Then

            If canaisAC3 = "6ch" Then

                If language = "english" Then
                    DelegateRelatorio("Processing audio Dolby 5.1, wait...", True)
                Else
                    DelegateRelatorio("A Processar audio Dolby 5.1, aguarde...", True)
                End If

            Else
                If language = "english" Then
                    DelegateRelatorio("Processing audio Dolby 2.0 (Stereo), wait...", True)
                Else
                    DelegateRelatorio("A Processar audio Dolby 2.0 (Stereo), aguarde...", True)
                End If

            End If
        End If


        ' Only the first entry of AviFiles is demuxed; any other entries are ignored here.
        Dim vid As String = AviFiles(0, 0)

        Dim dub() As String = Strings.Split(vid, "\")


        ' Backslashes are doubled because the path goes inside a quoted string in the VirtualDub
        ' script; for example C:\v\a.avi becomes C:\\v\\a.avi.
        Dim vidd As String = Replace(vid, "\", "\\")

        Dim nomeAudioAC3 As String

        ' The demux target extension follows sourceDTS; GetDosPath is tried first and an empty
        ' result falls back to the plain WorkingPath name, the same pattern used for every file
        ' name below.
        If sourceDTS = True Then

            nomeAudioAC3 = GetDosPath(WorkingPath & "audio.dts")
            If nomeAudioAC3 = "" Then

                nomeAudioAC3 = WorkingPath & "audio.dts"

            End If
        Else

            nomeAudioAC3 = GetDosPath(WorkingPath & "audio.ac3")

            If nomeAudioAC3 = "" Then

                nomeAudioAC3 = WorkingPath & "audio.ac3"

            End If
        End If

        ' Escaped like the video path, since this name also goes into the script.
        nomeAudioAC3 = Replace(nomeAudioAC3, "\", "\\")

        ' The script opens the video, demuxes stream 0 to the audio file and closes it, so the
        ' audio lands under the name chosen above.
        Dim VDubJOBS As String = "VirtualDub.Open(" & Chr(34) & vidd & Chr(34) & ",0,0);" + vbNewLine & _
           "VirtualDub.stream[0].Demux(" & Chr(34) & nomeAudioAC3 & Chr(34) & ")" & ";" & vbNewLine &
           "VirtualDub.Close();"
        ' A failed write only shows a message box; the method still goes on to run VirtualDubMod
        ' with whatever vdub.jobs is on disk.
        Try

            Dim writer As New System.IO.StreamWriter(WorkingPath & "vdub.jobs", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            writer.Write(VDubJOBS)
            writer.Close()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        ' processo is one shared object whose programa, args and hide are all overwritten before
        ' each tool run, so no setting carries over from an earlier stage.
        processo.programa = Chr(34) + startupfolder & "VirtualDubMod\VirtualDubMod.exe" + Chr(34)
        ' The script path is quoted so that a WorkingPath containing spaces stays a single
        ' argument.
        processo.args = "/s" + Chr(34) + WorkingPath & "vdub.jobs" + Chr(34) + " /x"

        processo.hide = True
        AudioProcess(processo)

        ' nomeAC3 is rebuilt from the same names but without doubled backslashes, because from
        ' here on it is used in batch commands, not in the VirtualDub script.
        If sourceDTS = True Then

            nomeAC3 = GetDosPath(WorkingPath & "audio.dts")
            If nomeAC3 = "" Then

                nomeAC3 = WorkingPath & "audio.dts"

            End If
        Else
            nomeAC3 = GetDosPath(WorkingPath & "audio.ac3")

            If nomeAC3 = "" Then

                nomeAC3 = WorkingPath & "audio.ac3"

            End If

        End If
        ' Timer2 is stopped once the demux has run, and this method never starts it again.
        Timer2.Stop()
        Timer2.Enabled = False
        Dim sourceFixCRC As String = nomeAC3

        ' This check decides quoting: if nomeAC3 names an existing file it goes into the command
        ' unquoted, otherwise Path.GetFullPath resolves it and the result is wrapped in quotes.
        If Not File.Exists(sourceFixCRC) Then

            sourceFixCRC = Chr(34) + Path.GetFullPath(nomeAC3) + Chr(34)

        End If


        Dim output_AC3_FIX_DELAY As String

        If sourceDTS = True Then

            output_AC3_FIX_DELAY = GetDosPath(WorkingPath & "ac3_fixed.dts")

            If output_AC3_FIX_DELAY = "" Then

                output_AC3_FIX_DELAY = Chr(34) & WorkingPath & "ac3_fixed.dts" & Chr(34)

            End If
        Else
            output_AC3_FIX_DELAY = GetDosPath(WorkingPath & "ac3_fixed.ac3")

            If output_AC3_FIX_DELAY = "" Then

                output_AC3_FIX_DELAY = Chr(34) & WorkingPath & "ac3_fixed.ac3" & Chr(34)

            End If

        End If


        ' Example: with AudioSkew 120 and source X the batch line reads "...delaycut.exe" -fixcrc
        ' fix -start 120 -same X.
        Dim FIX_AC3_CRC As String = Chr(34) & startupfolder & "delaycut.exe" & Chr(34) + " -fixcrc fix -start " & AudioSkew.ToString & " -same " & sourceFixCRC


        ' As with the job script, a write failure is only reported and the batch file is still
        ' run.
        Try

            Dim writer As New System.IO.StreamWriter(WorkingPath & "ac3fix.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            writer.Write(FIX_AC3_CRC)
            writer.Close()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        ' The batch file itself is the program, so args stays empty and the whole command line
        ' lives in ac3fix.BAT.
        processo.programa = WorkingPath & "ac3fix.BAT"
        processo.args = ""
        processo.hide = True
        AudioProcess(processo)

        ' From here nomeAC3 names audio_fixed.dts or audio_fixed.ac3 in WorkingPath, which is the
        ' input the BeSweet stage reads.
        If sourceDTS = True Then

            nomeAC3 = GetDosPath(WorkingPath & "audio_fixed.dts")

            If nomeAC3 = "" Then

                nomeAC3 = WorkingPath & "audio_fixed.dts"

            End If
        Else
            nomeAC3 = GetDosPath(WorkingPath & "audio_fixed.ac3")

            If nomeAC3 = "" Then

                nomeAC3 = WorkingPath & "audio_fixed.ac3"

            End If

        End If

        ' DTS audio stops after the delay fix; only AC3 goes through BeSweet below.
        If sourceDTS = True Then

        Else
            Dim makeBES As String = ""

            ' FPS is the string form of AviInfo.frameRate, and every rate test below is a
            ' substring search in it.
            Dim FPS As String = AviInfo.frameRate.ToString
            Dim fpsRATEc As String = FPS
            Dim besout As String = ""

            Dim audioBoost As String = ""
            Dim besCorr As String = ""

            ' With region index 0 and NTSCsource False the jump skips the whole BeSweet stage, so
            ' nomeAC3 stays at the delay-fixed file.
            If regiaoOutput.SelectedIndex = 0 And NTSCsource = False Then

                GoTo noPAL2NTCS
            End If

            besout = GetDosPath(WorkingPath & "bes_audio.ac3")

            If besout = "" Then

                besout = Chr(34) & WorkingPath & "bes_audio.ac3" & Chr(34)

            End If

            ' The boost filter is only added to the 6-channel commands; the stereo commands never
            ' include audioBoost.
            If boostAC3.Checked = True Then
                audioBoost = "-boost( /b2=" & volumeAC3.Value.ToString & " )"
            End If

            ' An empty AudioRat field is set to 48000 permanently, so later calls also see 48000.
            If AudioRat = "" Then
                AudioRat = "48000"

            End If


            ' With no bitrate selected, audioBitrate keeps whatever value the field already held.
            If Not IsNothing(dropABit.SelectedItem) Then

                audioBitrate = CInt(dropABit.SelectedItem)

            End If
            If canaisAC3 = "6ch" Then

                If regiaoOutput.SelectedIndex = 0 Then

                    ' Rates are matched by substring of AviInfo.frameRate.ToString, tested in the
                    ' order 29, 30, 23, 25. So 29.97 takes the first branch and 23.976 the third.
                    ' A rate that contains none of them, such as 24 or 50, is retimed by its own
                    ' ratio to 25.
                    If Not InStr(fpsRATEc, "29") = 0 Then

                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -6ch -b " & audioBitrate & " ) "

                    ElseIf Not InStr(fpsRATEc, "30") = 0 Then

                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -6ch -b " & audioBitrate & " ) "

                    ElseIf Not InStr(fpsRATEc, "23") = 0 Then

                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " -r 23976 25000 ) -ac3enc( -6ch -b " & audioBitrate & " ) "

                    ElseIf Not InStr(fpsRATEc, "25") = 0 Then

                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -6ch -b " & audioBitrate & " ) "

                    Else

                        ' Example: frameRate 24 gives CInt(24 * 1000) = 24000, so the filter reads
                        ' -soundtouch( -r 24000 25000 ).
                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 ) -ac3enc( -6ch -b " & audioBitrate & " ) "

                    End If

                Else
                    ' Outside region index 0 the roles reverse: rates matching 29, 30 or 23 are
                    ' encoded without retiming, and any other rate, such as 25, gets -r 25000
                    ' 23976.
                    If Not InStr(fpsRATEc, "29") = 0 Or Not InStr(fpsRATEc, "30") = 0 Or Not InStr(fpsRATEc, "23") = 0 Then

                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -6ch -b " & audioBitrate & " ) "

                    Else
                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " -r 25000 23976 ) -ac3enc( -6ch -b " & audioBitrate & " ) "

                    End If


                End If
            Else

                ' The stereo commands downmix with azid -L -3db -c normal -s stereo and pass
                ' audioBitrate; their retiming choices match the 6-channel ones.
                If regiaoOutput.SelectedIndex = 0 Then


                    '(We will use the soundtouch filter (compression filter) to speed up the audio PAL by 4.2% so it matches the original NTSC speed, which means a 21 minute video will "only" be 20.51 minutes.)

                    '  Similarly, PAL/secam dvds will need a -14.3% (ntsc dvds) speedup. 
                    'if it's at 24fps we'd want to slow it down to 23.976fps, which means a 24 minute file will be 24.0240096 minutes.)

                    If Not InStr(fpsRATEc, "29") = 0 Then

                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s stereo -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -b " & audioBitrate & " ) "

                    ElseIf Not InStr(fpsRATEc, "30") = 0 Then

                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s stereo -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -b " & audioBitrate & " ) "

                    ElseIf Not InStr(fpsRATEc, "23") = 0 Then

                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s stereo -g max ) -ota( -fs " & AudioRat.ToString & " -r 23976 25000 ) -ac3enc( -b " & audioBitrate & " ) "

                    ElseIf Not InStr(fpsRATEc, "25") = 0 Then

                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s stereo -g max ) -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "

                    Else

                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s stereo -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 ) -ac3enc( -b " & audioBitrate & " ) "

                    End If

                Else
                    If Not InStr(fpsRATEc, "29") = 0 Or Not InStr(fpsRATEc, "30") = 0 Or Not InStr(fpsRATEc, "23") = 0 Then

                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s stereo -g max ) -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b " & audioBitrate & " ) "

                    Else
                        makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s stereo -g max ) -ota( -fs " & AudioRat.ToString & " -r 25000 23976 ) -ac3enc( -b " & audioBitrate & " ) "

                    End If

                End If
            End If

            ' makeBES starts with a space so it stays separated from the quoted besweet.exe path.
            besCorr = Chr(34) & startupfolder & "Besweet\besweet.exe" & Chr(34) & makeBES


            Try

                Dim writer As New System.IO.StreamWriter(WorkingPath & "BES.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
                writer.Write(besCorr)
                writer.Close()

            Catch ex As Exception

                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try

            ' hide is False here, unlike the other two stages, so the BeSweet run is shown.
            processo.programa = WorkingPath & "BES.BAT"
            processo.args = ""
            processo.hide = False
            AudioProcess(processo)
            ' An output of one byte or less, or no file at all, counts as a failed encode and
            ' triggers a second attempt with simpler encoder settings.
            If GetSize(WorkingPath & "bes_audio.ac3") <= 1 Or Not File.Exists(WorkingPath & "bes_audio.ac3") Then

                besout = GetDosPath(WorkingPath & "bes_audio.ac3")

                If besout = "" Then

                    besout = Chr(34) & WorkingPath & "bes_audio.ac3" & Chr(34)

                End If

                If boostAC3.Checked = True Then
                    audioBoost = "-boost( /b2=" & volumeAC3.Value.ToString & " )"
                End If


                ' The retry reuses the same rate tests, but its 6-channel commands drop -b so
                ' ac3enc falls back to its own default bitrate.
                If canaisAC3 = "6ch" Then

                    If regiaoOutput.SelectedIndex = 0 Then

                        If Not InStr(fpsRATEc, "29") = 0 Then

                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -6ch )"

                        ElseIf Not InStr(fpsRATEc, "30") = 0 Then

                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -6ch )"

                        ElseIf Not InStr(fpsRATEc, "23") = 0 Then

                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " -r 23976 25000 ) -ac3enc( -6ch )"

                        ElseIf Not InStr(fpsRATEc, "25") = 0 Then

                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -6ch )"

                        Else

                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 ) -ac3enc( -6ch )"

                        End If

                    Else
                        If Not InStr(fpsRATEc, "29") = 0 Or Not InStr(fpsRATEc, "30") = 0 Or Not InStr(fpsRATEc, "23") = 0 Then

                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -6ch )"

                        Else
                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) " & audioBoost & " -azid( -g max ) -ota( -fs " & AudioRat.ToString & " -r 25000 23976 ) -ac3enc( -6ch )"

                        End If


                    End If
                Else

                    ' The stereo retry uses -s surround2 instead of stereo and a fixed -b 192
                    ' rather than audioBitrate.
                    If regiaoOutput.SelectedIndex = 0 Then


                        '(We will use the soundtouch filter (compression filter) to speed up the audio PAL by 4.2% so it matches the original NTSC speed, which means a 21 minute video will "only" be 20.51 minutes.)

                        '  Similarly, PAL/secam dvds will need a -14.3% (ntsc dvds) speedup. 
                        'if it's at 24fps we'd want to slow it down to 23.976fps, which means a 24 minute file will be 24.0240096 minutes.)

                        If Not InStr(fpsRATEc, "29") = 0 Then

                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s surround2 -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 29970 25000 ) -ac3enc( -b 192 )"

                        ElseIf Not InStr(fpsRATEc, "30") = 0 Then

                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s surround2 -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r 30000 25000 ) -ac3enc( -b 192 )"

                        ElseIf Not InStr(fpsRATEc, "23") = 0 Then

                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s surround2 -g max ) -ota( -fs " & AudioRat.ToString & " -r 23976 25000 ) -ac3enc( -b 192 )"

                        ElseIf Not InStr(fpsRATEc, "25") = 0 Then

                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s surround2 -g max ) -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b 192 )"

                        Else

                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s surround2 -g max ) -ota( -fs " & AudioRat.ToString & " ) -soundtouch( -r " & CInt(AviInfo.frameRate * 1000) & " 25000 ) -ac3enc( -b 192 )"

                        End If

                    Else
                        If Not InStr(fpsRATEc, "29") = 0 Or Not InStr(fpsRATEc, "30") = 0 Or Not InStr(fpsRATEc, "23") = 0 Then

                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s surround2 -g max ) -ota( -fs " & AudioRat.ToString & " ) -ac3enc( -b 192 )"

                        Else
                            makeBES = " -core( -input " & Chr(34) & nomeAC3 & Chr(34) & " -output " & besout & " ) -azid( -L -3db -c normal -s surround2 -g max ) -ota( -fs " & AudioRat.ToString & " -r 25000 23976 ) -ac3enc( -b 192 )"

                        End If

                    End If
                End If

                ' The retry overwrites BES.BAT and runs it the same way as the first attempt;
                ' there is no third attempt.
                besCorr = Chr(34) & startupfolder & "Besweet\besweet.exe" & Chr(34) & makeBES


                Try

                    Dim writer As New System.IO.StreamWriter(WorkingPath & "BES.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
                    writer.Write(besCorr)
                    writer.Close()

                Catch ex As Exception

                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                End Try

                processo.programa = WorkingPath & "BES.BAT"
                processo.args = ""
                processo.hide = False
                AudioProcess(processo)


            End If

            ' nomeAC3 moves to bes_audio.ac3 only when the encode produced more than one byte; if
            ' both attempts failed it keeps naming the delay-fixed file.
            If GetSize(WorkingPath & "bes_audio.ac3") > 1 Then

                nomeAC3 = GetDosPath(WorkingPath & "bes_audio.ac3")

                If nomeAC3 = "" Then

                    nomeAC3 = WorkingPath & "bes_audio.ac3"

                End If

            End If

        End If

' Reached by the GoTo or by falling through after the DTS or BeSweet paths, so the ready message
' is reported on every path.
noPAL2NTCS:

        If dualcore.Checked = False Then

            If canaisAC3 = "6ch" Then

                If language = "english" Then
                    DelegateRelatorio("(OK) Audio Dolby 5.1 ready", False)
                Else
                    DelegateRelatorio("(OK) Audio Dolby 5.1 pronto", False)
                End If

            Else
                If language = "english" Then
                    DelegateRelatorio("(OK) Audio Dolby 2.0 (Stereo) ready", False)
                Else
                    DelegateRelatorio("(OK) Audio Dolby 2.0 (Stereo) pronto", False)
                End If

            End If
        End If
    End Sub
End Class
