' Handles adding a video to the join list and preparing the form around it, plus helpers for
' settings, fonts, drives and aspect defaults. AdicionarFilme rejects a file by extension, frame
' rate or audio rate when it differs from the reference values held in shared fields (rateINI,
' otherRateINI, tmpAudioRat). It then lists the file, reads its audio and tracks, rebuilds
' chapters and the tree, and recomputes the bitrate. It also attaches a matching subtitle through
' adicionarLegenda. defaults takes its aspect from getDAR, so it depends on the dimensions AviInfo
' or VideoGen hold when it runs; lerDefs and getWorkingPath read the same per-user registry key.
Imports System.IO
Imports System.Drawing.Text
Imports System.Management
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Partial Public Class Form1
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Validates and appends one video to ListBox1, with Button1, Button21 and Button2 disabled
   ''' while it works; exit paths re-enable Button1 and Button21 only. Under On Error Resume Next a
   ''' failing statement is skipped and execution carries on with the next one.
   ''' </summary>
   Public Sub AdicionarFilme(ByVal filme As String)
      On Error Resume Next

      Dim totalFrames As String
      Dim ficheiroLegenda As String
      Dim legendaSUB As String

      Dim DR, DA As String
      DR = "" 'DR = default rate
      DA = ""
      ' The count is taken before the add, so the warning shows when the sixth file is being
      ' added; it does not stop the add.
      If Me.ListBox1.Items.Count = 5 Then
         If language = "english" Then
            showPopup("WARNING : JOIN more than 5 files is very BAD", True)
         Else
            showPopup("AVISO : JUNTAR mais do que 5 ficheiros é péssimo", True)
         End If
      End If

      Me.Button1.Enabled = False
      Me.Button21.Enabled = False
      Me.Button2.Enabled = False

      If Me.ListBox1.Items.Count >= 1 Then
         ' The type test reads the first listed file, not filme, so once an .FLV or .WMV heads the
         ' list no further file can be added.
         If UCase(Microsoft.VisualBasic.Right(CStr(Me.ListBox1.Items.Item(0)), 4)) = ".FLV" Or UCase(Microsoft.VisualBasic.Right(CStr(Me.ListBox1.Items.Item(0)), 4)) = ".WMV" Then
            If language = "english" Then
               MessageBox.Show("Cannot join this video type", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else
               MessageBox.Show("Não é possível juntar este tipo de vídeo", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If

            Me.Button1.Enabled = True
            Me.Button21.Enabled = True
            Exit Sub
         End If
         ' For non-AVI lists a VideoGen.tipo of "MPEG2" likewise blocks further additions.
         If otherThanAVI = True Then
            If VideoGen.tipo = "MPEG2" Then
               If language = "english" Then
                  MessageBox.Show("Cannot join this video type", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
               Else
                  MessageBox.Show("Não é possível juntar este tipo de vídeo", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
               End If

               Me.Button1.Enabled = True
               Me.Button21.Enabled = True
               Exit Sub
            End If
         End If
      End If
      ' DR and DA are read from AviInfo after getFrames(filme) and kept as strings, so the rate
      ' comparisons below are string comparisons.
      totalFrames = AviInfo.getFrames(filme) 'Get total number of frames
      DR = CStr(AviInfo.frameRate) 'Get framerate
      DA = CStr(AviInfo.movieWidth) & "x" & CStr(AviInfo.movieHeight)

      ' A rate of "0" or "#Error#" rejects only .AVI names; other extensions go on to
      ' GetOtherMedia.
      If (DR = "0" Or DR = "#Error#") And UCase(Microsoft.VisualBasic.Right(filme, 4)) = ".AVI" Then
         If language = "english" Then
            showPopup("ERROR : Bad video filename or format", True)
         Else
            showPopup("ERRO : Nome do ficheiro ou formato inválido", True)
         End If

         Me.Button1.Enabled = True
         Me.Button21.Enabled = True
         Exit Sub
      End If

      ' These two tests read OpenFileDialog1.FileName, not filme. A rate of exactly "23" locks
      ' Encoder at index 6 and disables it.
      If (DR = "23" And UCase(Microsoft.VisualBasic.Right(Me.OpenFileDialog1.FileName(), 4)) = ".AVI") Then
         Me.Label2.Enabled = False
         Me.Encoder.SelectedIndex = 6
         Me.Encoder.Enabled = False
      End If
      ' InStr matches substrings, so "29.97" contains 29 and leaves Encoder free, while "24"
      ' contains none of the four and locks it at index 6.
      If InStr(DR, "25") = 0 And InStr(DR, "23") = 0 And InStr(DR, "29") = 0 And _
       InStr(DR, "30") = 0 And UCase(Microsoft.VisualBasic.Right(Me.OpenFileDialog1.FileName(), 4)) = ".AVI" Then
         Me.Label2.Enabled = False
         Me.Encoder.SelectedIndex = 6
         Me.Encoder.Enabled = False
      End If


      ' Non-AVI files are inspected by GetOtherMedia before the VideoGen comparisons below.
      If UCase(Microsoft.VisualBasic.Right(filme, 4)) <> ".AVI" Then
         GetOtherMedia(filme)
      End If

      ' badResolution is only set here, not reset, when VideoGen.VideoSize differs from resINI.
      If otherThanAVI = True Then
         If VideoGen.VideoSize <> resINI Then
            badResolution = True
         End If
      End If

      If otherThanAVI = True Then
         If VideoGen.FrameRate <> otherRateINI Then
            If language = "english" Then
               MessageBox.Show("To join different types use JOIN JOBS option. Read tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
               MessageBox.Show("Para juntar diferentes tipos use JOIN JOBS. Leia o tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            Me.Button1.Enabled = True
            Me.Button21.Enabled = True
            Exit Sub
         End If
      Else
         ' For AVI input an empty rateINI means no reference yet, so the first file fixes it;
         ' later files must match it exactly, e.g. "25" against "25" passes and "25" against "23"
         ' is rejected.
         If rateINI = "" Then
            rateINI = DR
         Else
            If DR <> rateINI Then
               If language = "english" Then
                  MessageBox.Show("To join different types use JOIN JOBS option. Read tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
               Else
                  MessageBox.Show("Para juntar diferentes tipos use JOIN JOBS. Leia o tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
               End If

               Me.Button1.Enabled = True
               Me.Button21.Enabled = True
               Exit Sub
            End If
         End If
      End If

      ' The file is listed only after every rate check passed; DoEvents lets the list repaint
      ' before the media reads that follow.
      Me.ListBox1.Items.Add(filme)
      Application.DoEvents()

      Me.GroupBox2.Enabled = True
      Me.TabCodificacao1.Enabled = True
      Me.TabLog.Enabled = True
      Me.TabAuthoring.Enabled = True
      Me.TabMenus.Enabled = True
      Me.TabCodificacao2.Enabled = True

      ' The file just added sits at index Count - 1, which is passed with its name to mediaInfoAC3
      ' and, for MKV sources, to getTrack; actualDelay is reset to 0 first.
      If ListBox1.Items.Count > 0 Then
         actualDelay = 0
         mediaInfoAC3(CStr(Me.ListBox1.Items.Item(ListBox1.Items.Count - 1)), ListBox1.Items.Count - 1)
         If otherThanAVI = True And VideoGen.tipo = "MKV" Then
            trackMKV = getTrack(CStr(Me.ListBox1.Items.Item(ListBox1.Items.Count - 1)), ListBox1.Items.Count - 1)
         End If
      End If

      Dim primeiroFilme As String
      ' AviInfo.getFrames is run on the first listed file just before defaults(), which takes its
      ' aspect from getDAR.
      If Me.ListBox1.Items.Count >= 1 Then
         primeiroFilme = CStr(Me.ListBox1.Items.Item(0))
         Dim ficheiroTotalFrames As String
         ficheiroTotalFrames = AviInfo.getFrames(primeiroFilme)
         defaults()
      End If

      ' With a single file its AudioRat becomes the reference tmpAudioRat; a later file with a
      ' different AudioRat is removed again from the end of ListBox1.
      If Me.ListBox1.Items.Count > 1 Then
         If tmpAudioRat <> AudioRat Then
            If language = "english" Then
               MessageBox.Show("To join different types use JOIN JOBS option. Read tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
               MessageBox.Show("Para juntar diferentes tipos use JOIN JOBS. Leia o tutorial", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            Me.ListBox1.Items.RemoveAt(Me.ListBox1.Items.Count - 1)
            ' Jumping ahead skips chapters, tree, upmix and bitrate for the rejected file. The
            ' subtitle search and matrix defaults below are skipped as well.
            GoTo fimAdicionar
         End If
      Else
         'ListBox1 has only one file = TMP has first file....or restart !!!!
         tmpAudioRat = AudioRat
      End If


      ' Chapters are reloaded and the tree is extended with the newest file and its index.
      If Me.ListBox1.Items.Count > 0 Then
         loadCapitulos()
         construirArvore(CStr(Me.ListBox1.Items.Item(ListBox1.Items.Count - 1)), ListBox1.Items.Count - 1)
      End If

      'Verificação Stereo Upmix
      If InStr(DR, "23") <> 0 Or InStr(DR, "25") <> 0 Then
         ' Within 23 or 25 rates upmix is offered for AVI, non-mono sources with either non-AC3,
         ' non-DTS audio at "48000" or two-channel AC3; every other case disables and unchecks it.
         If sourceAC3 = False And sourceDTS = False And otherThanAVI = False And AudioRat = "48000" And monoSource = False Then
            Me.StereoUpmix.Enabled = True
         Else
            If sourceAC3 = True And canaisAC3 = "2ch" And otherThanAVI = False And monoSource = False Then
               Me.StereoUpmix.Enabled = True
            Else
               Me.StereoUpmix.Enabled = False
               Me.StereoUpmix.Checked = False
            End If
         End If
      Else
         ' Outside those rates the box is also unchecked, so an earlier ticked upmix does not
         ' carry over to the new list.
         Me.StereoUpmix.Enabled = False
         Me.StereoUpmix.Checked = False
      End If
      'Fim de Verificação Stereo Upmix


      If Me.ListBox1.Items.Count > 0 And UCase(Microsoft.VisualBasic.Right(Me.OpenFileDialog1.FileName(), 4)) <> ".FLV" And UCase(Microsoft.VisualBasic.Right(Me.OpenFileDialog1.FileName(), 4)) <> ".WMV" Then
         ' lerInfoOthers refreshes non-AVI data before calcQfact and calcBitrate; this block is
         ' skipped when the dialog's last file is .FLV or .WMV.
         If otherThanAVI = True Then
            lerInfoOthers()
         End If
         calcQfact()
         calcBitrate()
      End If

      Me.info_imdb.Enabled = True
      Me.vcdQual.Enabled = True

verificarLegenda:
      '###VERIFICA SE HÁ FICHEIRO LEGENDA###

      ficheiroLegenda = Path.ChangeExtension(filme, ".srt")
      ' ChangeExtension keeps the folder, so File.Exists looks next to the video. A .srt is
      ' taken in preference to a .sub.
      legendaSUB = Path.ChangeExtension(filme, ".sub")

      ' GetFullPath makes the stored subtitle path absolute even when filme is relative.
      If File.Exists(ficheiroLegenda) = True Then
         adicionarLegenda(Path.GetFullPath(ficheiroLegenda))
      ElseIf File.Exists(legendaSUB) = True Then
         adicionarLegenda(Path.GetFullPath(legendaSUB))
      End If

      ' Unless tipoUser is 2, presets are reset on every add: "BVCD" with "8000" for two or more
      ' files, "FOX" with "8000" for one. FindStringExact returns -1 for an absent entry, which
      ' clears the selection.
      If tipoUser <> 2 Then
         If Me.ListBox1.Items.Count >= 2 Then
            Me.matrix.SelectedIndex = Me.matrix.FindStringExact("BVCD")
            Me.dropBitrate.SelectedIndex = Me.dropBitrate.FindStringExact("8000")
            Me.ajustarMatriz.Checked = False
            Me.roba.Checked = True
         Else
            If Me.ListBox1.Items.Count = 1 Then
               Me.matrix.SelectedIndex = Me.matrix.FindStringExact("FOX")
               Me.dropBitrate.SelectedIndex = Me.dropBitrate.FindStringExact("8000")
               Me.ajustarMatriz.Checked = False
               Me.roba.Checked = True
            End If
         End If
      End If
' Reached both normally and after an audio-rate rejection; it re-enables the two buttons and calls
' protegerOutros(True, True).
fimAdicionar:
      Application.DoEvents()
      Me.Button1.Enabled = True
      Me.Button21.Enabled = True
      protegerOutros(True, True)

   End Sub

   ''' <summary>
   ''' Validates a subtitle against its own upper-cased extension (e.g. ".SRT"); a valid file is
   ''' listed in ListBox2, enables the subtitle tab and is added to the subtitle tree, an invalid
   ''' one is only reported.
   ''' </summary>
   Private Sub adicionarLegenda(ByVal legenda As String)
      On Error Resume Next

      If legendaFormatoValido(legenda, UCase(System.IO.Path.GetExtension(legenda))) = True Then
         Me.ListBox2.Items.Add(legenda)
      Else
         If language = "english" Then
            MessageBox.Show("Subtitle not in format " & UCase(System.IO.Path.GetExtension(legenda)), "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
         Else
            MessageBox.Show("A legenda foi adulterada, não está no formato " & UCase(System.IO.Path.GetExtension(legenda)), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
         End If

         Exit Sub
      End If

      If Me.ListBox2.Items.Count > 0 Then
         Me.TabLegendas.Enabled = True
      End If

      construirArvoreSubs(legenda)
   End Sub

   ''' <summary>
   ''' Reads WorkingPath from the per-user settings key. An empty value, or any exception such as
   ''' OpenSubKey returning Nothing for a missing subkey, falls back to DesktopFolder() followed by
   ''' "output\".
   ''' </summary>
   Private Sub getWorkingPath()
      Try
         Dim workingDir As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", False).OpenSubKey("Freeware").OpenSubKey("AVI2ISO209")
         Me.TextBox1.Text = CStr(workingDir.GetValue("WorkingPath"))

         If Me.TextBox1.Text = "" Then
            Me.TextBox1.Text = DesktopFolder() & "output\"
         End If
      Catch ex As Exception
         Me.TextBox1.Text = DesktopFolder() & "output\"
      End Try
   End Sub

   ''' <summary>
   ''' Loads tool paths, headers and tipoUser from the same key; CStr turns a missing value into an
   ''' empty string. An exception shows the first-use reminder, and values read before it stay
   ''' assigned.
   ''' </summary>
   Private Sub lerDefs()
      Try
         Dim RSdoUser As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", False).OpenSubKey("Freeware").OpenSubKey("AVI2ISO209")
         Me.pathDefs.CCE1_exec = CStr(RSdoUser.GetValue("pathCCE1"))
         Me.pathDefs.CCE2_exec = CStr(RSdoUser.GetValue("pathCCE2"))
         Me.pathDefs.VSO_exec = CStr(RSdoUser.GetValue("pathVSO"))
         Me.pathDefs.ProjectX_exec = CStr(RSdoUser.GetValue("pathProjectX"))
         Me.pathDefs.DVDDecrypter_exec = CStr(RSdoUser.GetValue("pathDVDDecrypter"))
         Me.pathDefs.headerCCE1 = CStr(RSdoUser.GetValue("CCE1Header"))
         Me.pathDefs.headerCCE2 = CStr(RSdoUser.GetValue("CCE2Header"))
         Me.tipoUser = CInt(Val(RSdoUser.GetValue("TipoUser")))
      Catch ex As Exception
         If language = "english" Then
            MessageBox.Show("Don't forget to configure the program (Menu->Setup)", "First Time Use", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
         Else
            MessageBox.Show("Não esquecer de configurar no Menu Configurações", "Primeira Utilização", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
         End If
      End Try

   End Sub

   ''' <summary>
   ''' Builds a 10-point regular font from the chosen family for the preview label and shows its
   ''' file via fontFile. The old preview font is disposed only when it is not the parent's font,
   ''' since that one is still in use by the parent.
   ''' </summary>
   Private Sub fonteLegendas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fonteLegendas.SelectedIndexChanged
      On Error Resume Next
      Dim sysFont As System.Drawing.Font
      Dim StringSelected As String
      StringSelected = CStr(Me.fonteLegendas.Items.Item(Me.fonteLegendas.SelectedIndex))
      Dim SelectedFont As New System.Drawing.FontFamily(StringSelected)
      sysFont = New System.Drawing.Font(SelectedFont, 10, FontStyle.Regular)
      Me.ficheiroFonte.Text = "System Font : " & fontFile()
      Dim fonteAnterior As System.Drawing.Font = Me.exemploFonte.Font
      Me.exemploFonte.Font = New System.Drawing.Font(sysFont, FontStyle.Regular)
      sysFont.Dispose()
      SelectedFont.Dispose()
      If Me.exemploFonte.Font IsNot fonteAnterior AndAlso fonteAnterior IsNot Me.exemploFonte.Parent.Font Then
         fonteAnterior.Dispose()
      End If

   End Sub

   ''' <summary>
   ''' Runs a sample CInt/CStr calculation (barras "0" gives 576 - 0 * 2 = 576); any error jumps to
   ''' naoTemNumeros, which reports the regional separator problem and exits the application.
   ''' </summary>
   Private Sub testarNumeros()
      On Error GoTo naoTemNumeros

      Dim barras As String = "0"
      Dim aspectorio As String = "4:3"
      Dim informar As String
      informar = "DVD-PAL " & aspectorio & " 720x" & CStr(576 - (CInt(barras) * 2)) & "  barras : " & barras
      Exit Sub

naoTemNumeros:
      If language = "english" Then
         MessageBox.Show("Your system regional settings are invalid" & vbCrLf & vbCrLf & "Decimal and Group separator are identical", "Critical Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
      Else
         MessageBox.Show("O sistema tem o separador dos milhares e dos decimais idênticos" & vbCrLf & vbCrLf & "Verifique as definições regionais no Painel de Controle" & vbCrLf & vbCrLf & "O programa não funciona nestas condições", "Erro Crítico", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
      End If

      System.Windows.Forms.Application.Exit()

   End Sub

   ''' <summary>
   ''' Looks up the font file as the registry value named after the family plus " (TrueType)", e.g.
   ''' "Arial (TrueType)". getOSVer above 4 selects the Windows NT key; a missing value or any error
   ''' returns "Invalid".
   ''' </summary>
   Private Function fontFile() As String
      On Error GoTo noFonts

      Dim fontRegistryLocation As String
      If Fontes.getOSVer() > 4 Then
         fontRegistryLocation = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Fonts"
      Else
         fontRegistryLocation = "SOFTWARE\Microsoft\Windows\CurrentVersion\Fonts"
      End If

      ' This opens the path held in fontRegistryLocation.
      Dim registoFonts As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(fontRegistryLocation)
      Dim ficheiro As String = CStr(registoFonts.GetValue(CStr(Me.fonteLegendas.Items.Item(Me.fonteLegendas.SelectedIndex) & " (TrueType)")))
      registoFonts.Close()
      If ficheiro <> "" Then
         Return ficheiro
      Else
         Return "Invalid"
      End If

noFonts:
      ' registoFonts is still Nothing when the error came before OpenSubKey returned, hence the
      ' check before Close.
      If registoFonts IsNot Nothing Then registoFonts.Close()
      Return "Invalid"

   End Function

   ''' <summary>
   ''' Lists every installed family, skipping any that throws, and previews 10-point Arial if
   ''' present. The final SelectedIndex assignment raises SelectedIndexChanged when that family is
   ''' found, so the preview and file label follow it.
   ''' </summary>
   Private Sub loadFonts()
      Dim objFonts As New System.Drawing.Text.InstalledFontCollection()
      Dim fFamily As FontFamily

      For Each fFamily In objFonts.Families
         Try
            Me.fonteLegendas.Items.Add(fFamily.Name)
            If fFamily.Name = "Arial" Then
               Me.exemploFonte.Font = New Font(fFamily, 10)
            End If
         Catch ex As Exception
         End Try
      Next

      Me.fonteLegendas.SelectedIndex = Me.fonteLegendas.FindStringExact("Microsoft Sans Serif")
   End Sub

   ''' <summary>
   ''' Queries WMI Win32_LogicalDisk for the given drive (e.g. "C:") and maps DriveType 0 to 6 to a
   ''' localized label. Any other value returns an empty string; any failure, such as an unknown
   ''' drive, returns "#DRIVE ERROR#".
   ''' </summary>
   Private Function diskInfo(ByVal drive As String) As String

      On Error GoTo noDrive
      Dim strQuery As String = "Win32_logicaldisk='#DRIVE#'"
      Dim tipoDrive As String = ""
      strQuery = Replace(strQuery, "#DRIVE#", drive)

      Dim oManagementObject As New System.Management.ManagementObject(strQuery)

      oManagementObject.Get()

      Select Case System.Convert.ToInt32(oManagementObject.Properties.Item("DriveType").Value)

         Case 0 'Unknown
            If language = "english" Then
               tipoDrive = "Unknown"
            Else
               tipoDrive = "Desconhecido"
            End If

         Case 1 'Not Root Dir
            If language = "english" Then
               tipoDrive = "Not Root Dir"
            Else
               tipoDrive = "Not Root Dir"
            End If

         Case 2 'Removable disk
            If language = "english" Then
               tipoDrive = "Removable disk"
            Else
               tipoDrive = "Disco amovível"
            End If


         Case 3 'Local disk
            If language = "english" Then
               tipoDrive = "Local disk"
            Else
               tipoDrive = "Disco Local"
            End If

         Case 4 'Net disk
            If language = "english" Then
               tipoDrive = "Net disk"
            Else
               tipoDrive = "Disco de Rede"
            End If

         Case 5 'DVD or CD
            If language = "english" Then
               tipoDrive = "DVD or CD"
            Else
               tipoDrive = "DVD ou CD"
            End If

         Case 6 'RAM disk
            If language = "english" Then
               tipoDrive = "RAM disk"
            Else
               tipoDrive = "Disco RAM"
            End If

      End Select

      Return tipoDrive
noDrive:
      Return "#DRIVE ERROR#"
   End Function

   ''' <summary>
   ''' Width divided by height rounded to three places, from VideoGen for non-AVI and AviInfo for
   ''' AVI, e.g. 720x576 gives 1.25 and 1280x720 gives 1.778; any error returns 0.
   ''' </summary>
   Private Function getDAR() As Double
      On Error GoTo noDAR

      If otherThanAVI = True Then
         Return Math.Round(CInt(VideoGen.Width) / CInt(VideoGen.Height), 3)
      Else
         Return Math.Round(AviInfo.movieWidth / AviInfo.movieHeight, 3)
      End If

noDAR:
      Return 0
   End Function

   ''' <summary>
   ''' Maps the ratio to DVD options: below 1.4 is 4:3 (or kept original when ARWidescreen is set),
   ''' 1.4 up to 2 is option 2 with widescreen -1, 2 or more is kept original. E.g. 1.25 gives opcao
   ''' 0, 1.778 opcao 2, 2.35 opcao 1; a 0 from getDAR falls in the 4:3 branch.
   ''' </summary>
   Private Sub defaults()
      On Error Resume Next

      Dim quinzeNove As Double
      quinzeNove = getDAR()
      If (quinzeNove) < 1.7 Then
         Me.opcoesDVD.source_widescreen = 0  '<------4:3
      Else
         Me.opcoesDVD.source_widescreen = 1  '<------16:9
      End If

      If quinzeNove < 1.4 Then
         If ARWidescreen = False Then
            Me.opcoesDVD.opcao = 0  '<---------4:3 Normal
            Me.opcoesDVD.source_widescreen = 0 '-1 4:3 to 16:9 0 - 4:3 to 4:3 otehrwise 16:9
            Me.opcoesDVD.widescreen = 0
         Else
            Me.opcoesDVD.opcao = 1  '<-----------Permanecer Original-------
            Me.opcoesDVD.source_widescreen = 1
            Me.opcoesDVD.widescreen = 1
         End If
      Else
         If quinzeNove >= 1.4 And quinzeNove < 2 Then
            Me.opcoesDVD.opcao = 2
            Me.opcoesDVD.source_widescreen = 1 '<------16:9
            Me.opcoesDVD.widescreen = -1
         Else
            If quinzeNove >= 2 Then
               Me.opcoesDVD.opcao = 1  '<-----------Permanecer Original-------
               Me.opcoesDVD.source_widescreen = 1
               Me.opcoesDVD.widescreen = 1
            Else
               Me.opcoesDVD.opcao = 0  '<---------4:3 Normal
               Me.opcoesDVD.source_widescreen = 0 '-1 4:3 to 16:9 0 - 4:3 to 4:3 otehrwise 16:9
               Me.opcoesDVD.widescreen = 0
            End If
         End If
      End If

      ' regiaoOutput index 0 selects 720x576; any other index selects 720x480.
      If Me.regiaoOutput.SelectedIndex = 0 Then
         Me.opcoesDVD.width = 720
         Me.opcoesDVD.height = 576
      Else
         Me.opcoesDVD.width = 720
         Me.opcoesDVD.height = 480
      End If

   End Sub

   ''' <summary>
   ''' Any exception from DVDBurn.getDrives sets erroNero, disables UseNero and switches to
   ''' useImgBurn with DVDRW enabled.
   ''' </summary>
   Private Sub loadDrives()
      Try
         DVDBurn.getDrives(Me)
      Catch ex As Exception
         erroNero = True
         Me.UseNero.Enabled = False
         Me.useImgBurn.Checked = True
         Me.DVDRW.Enabled = True
      End Try
   End Sub

End Class
