' Form1 holds the data shapes for the conversion job system, plus the hover help and menu-settings
' handlers for several controls. The delegate types describe callback signatures for status text,
' SMS data, tree entries, a job index and script text. The structures group per-job settings,
' video properties, DVD picture options, tool paths, process launch data, status rows and menu
' assets. Each hover handler places and shows the single shared BaloonToolTip1 with English or
' Portuguese text, and the matching MouseLeave hides it. Checking jobsMenu enables menuDefs, whose
' click opens the JTemplates dialog.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An instance of any of these delegate types can only wrap a Sub whose parameter list matches
    ''' exactly, such as a String and a Boolean for Relatorio_delegate.
    ''' </summary>
    Public Delegate Sub Contador(ByVal activar As Boolean)
    Public Delegate Sub Relatorio_delegate(ByVal status As String, ByVal novo As Boolean)
    Public Delegate Sub SMS_delegate(ByVal infoSMS As rsSMS)
    Public Delegate Sub arvoreSubs_delegate(ByVal legenda As String)
    Public Delegate Sub arvore_delegate(ByVal filme As String, ByVal inx As Integer)
    Public Delegate Sub delegate_CarregarJob(ByVal jobInx As Integer)
    Public Delegate Sub delegate_protegerEncoder()
    Public Delegate Sub delegate_showAVSScript(ByVal avs As String)
    Public Delegate Sub subs_arvore_delegate(ByVal filme As String)

    ''' <summary>
    ''' Most fields are strings, so callers must parse FrameRate, Width or FrameCount before doing
    ''' arithmetic with them. maxWidth, maxHeight and PlayTime are already numeric.
    ''' </summary>
    Public Structure VideoGenerico
        Dim tipo As String
        Dim FrameRate As String
        Dim VideoSize As String
        Dim FrameCount As String
        Dim Width As String
        Dim Height As String
        Dim maxWidth As Integer
        Dim maxHeight As Integer
        Dim VCodec As String
        Dim ACodec As String
        Dim PlayTime As Double

    End Structure

    ''' <summary>
    ''' The four i_ fields are kept as strings, while the other picture settings are integers or
    ''' flags.
    ''' </summary>
    Public Structure opDVD
        Dim opcao As Integer
        Dim source_widescreen As Integer
        Dim widescreen As Integer
        Dim width As Integer
        Dim height As Integer
        Dim cores As Boolean
        Dim denoiser As Boolean
        Dim TemplateDenoiser As Integer
        Dim i_hue As String
        Dim i_sat As String
        Dim i_cont As String
        Dim i_brilho As String
    End Structure

    ''' <summary>
    ''' Executable paths for external tools and two header strings, grouped so that one value
    ''' carries the whole tool configuration.
    ''' </summary>
    Public Structure rsDefs
        Dim CCE1_exec As String
        Dim CCE2_exec As String
        Dim VSO_exec As String
        Dim ProjectX_exec As String
        Dim DVDDecrypter_exec As String
        Dim headerCCE1 As String
        Dim headerCCE2 As String
    End Structure

    ''' <summary>
    ''' Describes one external process launch: the program path, a single argument string, and
    ''' whether its window is hidden.
    ''' </summary>
    Public Structure rsProc
        Dim programa As String
        Dim args As String
        Dim hide As Boolean
    End Structure

    ''' <summary>
    ''' SMS payload: the phone number, the message text and the country code are held separately.
    ''' </summary>
    Public Structure rsSMS
        Dim phoneNUMBER As String
        Dim mensagemSMS As String
        Dim indicativoPais As String
    End Structure

    ''' <summary>
    ''' Full settings of one queued conversion job. Because this is a Structure, assigning it copies
    ''' the scalar fields and the nested vgen and opcoes values. The array fields, however, still
    ''' refer to the same arrays, so changing an element through a copy also changes the original.
    ''' </summary>
    Public Structure rsJOBS
        Dim pastaTrabalho As String
        Dim hcSilent As Boolean
        Dim lCharset As Integer
        Dim quantchar As Integer
        Dim arWide As Boolean
        Dim trackMKV As String
        Dim bugPlaytime As String
        Dim HCEncQuad As Boolean
        Dim mono As Boolean
        Dim mp3DelayGrave As Boolean
        Dim ajustarMat As Boolean
        Dim ValorAudioB As Integer
        Dim FrmRate As Double
        Dim kMatroska As Boolean
        Dim vgen As VideoGenerico
        Dim jo_sourceAC3 As Boolean
        Dim jo_sourceDTS As Boolean
        Dim jo_sourceAAC As Boolean
        Dim jo_originalDTS As Boolean
        Dim jo_otherRateINI As String
        Dim jo_rateINI As String
        Dim jo_resINI As String
        Dim jo_AudioCodec As String
        Dim jo_otherThanAVI As Boolean
        Dim tamanhoDVD As Integer
        Dim difResolution As Boolean
        Dim AC3Canais As String
        Dim usarDicionario As Boolean
        Dim usarEclCCE As Boolean
        ''' <summary>
        ''' In a new rsJOBS, array fields such as delays and frmOthers start as Nothing. They must
        ''' be ReDim'd or assigned before indexing, otherwise a NullReferenceException is raised.
        ''' </summary>
        Dim delays() As String
        Dim frmOthers() As String


        Dim audioSk As Integer
        Dim encoder As Integer
        Dim passagens As Integer
        Dim metodo As Integer
        Dim regiao As Integer

        Dim dropBit As Integer
        Dim dropAB As Integer
        Dim iMatrix As Integer
        Dim hcMatrix As Integer
        Dim realAudio As String
        Dim faixaAudio As Integer
        Dim boostStereo As Boolean
        Dim volumeStereo As Integer
        Dim boostAC3 As Boolean
        Dim volumeAC3 As Integer
        Dim audioExterno As String
        Dim qfactor As String
        Dim avgBitr As String
        Dim maxBitr As Integer
        Dim dropHC As Integer
        Dim bestquality As Boolean
        Dim extreme As Boolean
        Dim trellis As Boolean
        Dim colarLegendas As Boolean
        Dim fonteLeg As Integer
        Dim margemLeg As Integer
        Dim tamanhoLeg As Integer
        Dim horizontalLeg As Integer
        Dim verticalLeg As Integer

        ''' <summary>
        ''' Five output-stage flags. The cr-prefixed group below repeats the same five names as a
        ''' separate set of values.
        ''' </summary>
        Dim Multiplex As Boolean
        Dim pastaDVD As Boolean
        Dim ImagemISO As Boolean
        Dim burn As Boolean
        Dim gravacao As Boolean

        Dim crMultiplex As Boolean
        Dim crpastaDVD As Boolean
        Dim crImagemISO As Boolean
        Dim crburn As Boolean
        Dim crgravacao As Boolean

        Dim filmes() As String
        Dim legendas() As String
        Dim opcoes As opDVD
        Dim usarVDUB As Boolean
        Dim VDUBChecked As Boolean
        Dim audioBitrate As Integer
        Dim oldAudioBitrate As Integer
        Dim upmix As Boolean
        Dim funcaoUpmix As Integer
        Dim jFrameCount As Integer
        Dim pathMenuCaps As String
        Dim pathMenuMain As String
        Dim rSeries As Boolean
        Dim duracaoFilme As Double
        Dim isRealMedia As Boolean
        Dim burnWithNero As Boolean
        Dim burnWithImgburn As Boolean
        Dim sourceAC3 As Boolean
        Dim tamanhoCD1 As String
        Dim NTSCsource As Boolean
        Dim jTotalFrames As Integer
        Dim duracoes() As Double
        Dim sRoba As Boolean
        Dim DVDMenus As Boolean
        Dim incluirUserCaps As Boolean
        Dim enableUserCaps As Boolean
        Dim userTempo As Integer
        Dim DVDCaps As String
        Dim series As Boolean
        Dim enableSeries As Boolean
        Dim dvdrw As Integer
        ''' <summary>
        ''' space is a Long, so it can hold values above Integer's maximum of 2,147,483,647.
        ''' </summary>
        Dim space As Long
        Dim dualCore As Boolean
        Dim thVideo As Integer
        Dim thAudio As Integer
        Dim thOutros As Integer
        Dim vCodec As String
        Dim interlac As Boolean
        Dim audioRate As String


    End Structure

    ''' <summary>
    ''' One status row: the message, whether it starts a new item, the start and end times as text,
    ''' and the job label.
    ''' </summary>
    Public Structure rsStatus
        Dim status As String
        Dim novoItem As Boolean
        Dim timeINI As String
        Dim timeFIM As String
        Dim job As String
    End Structure

    ''' <summary>
    ''' Menu assets: image and audio paths, whether the audio needs conversion, the working audio
    ''' name, the two menu names, and an error flag.
    ''' </summary>
    Public Structure jobsMenuStruct
        Dim pathImagem As String
        Dim pathAudio As String
        Dim converterAudio As Boolean
        Dim workAudio As String
        Dim mainMenu As String
        Dim titlesMenu As String
        Dim erro As Boolean
    End Structure

    ''' <summary>
    ''' The balloon is placed 120 pixels right of and 240 below the control's top-left corner, in
    ''' form coordinates. Left and Top equal Location.X and Location.Y, so both calls name the same
    ''' point; a control at (10, 50) gives (130, 290).
    ''' </summary>
    Private Sub QuantCHAR_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuantCHAR.MouseHover
        Me.BaloonToolTip1.Location = New Point(Me.QuantCHAR.Location.X + 120, Me.QuantCHAR.Location.Y + 240)
        ' Only the string "english" selects English text; any other language value falls through
        ' to the Portuguese text.
        If language = "english" Then
            Me.BaloonToolTip1.ShowBaloonToolTip("Affects picture quality.", Me.QuantCHAR.Left + 120, Me.QuantCHAR.Top + 240, False)
        Else
            Me.BaloonToolTip1.ShowBaloonToolTip("Afecta qualidade imagem.", Me.QuantCHAR.Left + 120, Me.QuantCHAR.Top + 240, False)
        End If
    End Sub

    ''' <summary>
    ''' Hides the shared balloon, whichever hover handler showed it last.
    ''' </summary>
    Private Sub QuantCHAR_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuantCHAR.MouseLeave
        Me.BaloonToolTip1.Hide()
    End Sub

    ''' <summary>
    ''' Same pattern with offsets of 130 and 70. The boostAC3 handler below uses identical offsets
    ''' and text.
    ''' </summary>
    Private Sub boostStereo_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles boostStereo.MouseHover
        Me.BaloonToolTip1.Location = New Point(Me.boostStereo.Location.X + 130, Me.boostStereo.Location.Y + 70)
        If language = "english" Then
            Me.BaloonToolTip1.ShowBaloonToolTip("Volume increase/gain", Me.boostStereo.Left + 130, Me.boostStereo.Top + 70, False)
        Else
            Me.BaloonToolTip1.ShowBaloonToolTip("Aumento/ganho de volume", Me.boostStereo.Left + 130, Me.boostStereo.Top + 70, False)
        End If
    End Sub

    Private Sub boostStereo_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles boostStereo.MouseLeave
        Me.BaloonToolTip1.Hide()
    End Sub

    Private Sub boostAC3_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles boostAC3.MouseHover
        Me.BaloonToolTip1.Location = New Point(Me.boostAC3.Location.X + 130, Me.boostAC3.Location.Y + 70)
        If language = "english" Then
            Me.BaloonToolTip1.ShowBaloonToolTip("Volume increase/gain", Me.boostAC3.Left + 130, Me.boostAC3.Top + 70, False)
        Else
            Me.BaloonToolTip1.ShowBaloonToolTip("Aumento/ganho de volume", Me.boostAC3.Left + 130, Me.boostAC3.Top + 70, False)
        End If
    End Sub

    Private Sub boostAC3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles boostAC3.MouseLeave
        Me.BaloonToolTip1.Hide()
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the templates dialog closes. Using then disposes it, even if an
    ''' exception is thrown while the dialog is open.
    ''' </summary>
    Private Sub Button13_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDefs.Click
        Using t As New JTemplates(language, Me, jobsMenuDefs)
            t.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Keeps the menu-settings button usable only while jobsMenu is checked.
    ''' </summary>
    Private Sub jobsMenu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles jobsMenu.CheckedChanged
        menuDefs.Enabled = jobsMenu.Checked
    End Sub


    ''' <summary>
    ''' Each matrix change reruns calcBitrate. SelectedIndexChanged also fires when code sets the
    ''' index, not only when the user picks an entry.
    ''' </summary>
    Private Sub matrixHCEnc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles matrixHCEnc.SelectedIndexChanged
        calcBitrate()
    End Sub

    ''' <summary>
    ''' Offsets here are 140 and 240, wider than those used for QuantCHAR.
    ''' </summary>
    Private Sub HCQuant_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles HCQuant.MouseHover
        Me.BaloonToolTip1.Location = New Point(Me.HCQuant.Location.X + 140, Me.HCQuant.Location.Y + 240)
        If language = "english" Then
            Me.BaloonToolTip1.ShowBaloonToolTip("Afects Quality / DVD size", Me.HCQuant.Left + 140, Me.HCQuant.Top + 240, False)
        Else
            Me.BaloonToolTip1.ShowBaloonToolTip("Afecta qualidade / Tamanho DVD", Me.HCQuant.Left + 140, Me.HCQuant.Top + 240, False)
        End If
    End Sub

    Private Sub HCQuant_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles HCQuant.MouseLeave
        Me.BaloonToolTip1.Hide()
    End Sub

    ''' <summary>
    ''' Offsets of 120 and 300; showScript below uses the same placement.
    ''' </summary>
    Private Sub overscan_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles overscan.MouseHover
        Me.BaloonToolTip1.Location = New Point(Me.overscan.Location.X + 120, Me.overscan.Location.Y + 300)
        If language = "english" Then
            Me.BaloonToolTip1.ShowBaloonToolTip("Begin with small values", Me.overscan.Left + 120, Me.overscan.Top + 300, False)
        Else
            Me.BaloonToolTip1.ShowBaloonToolTip("Começar por valores baixos", Me.overscan.Left + 120, Me.overscan.Top + 300, False)
        End If
    End Sub

    Private Sub overscan_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles overscan.MouseLeave
        Me.BaloonToolTip1.Hide()
    End Sub

    Private Sub showScript_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles showScript.MouseHover
        Me.BaloonToolTip1.Location = New Point(Me.showScript.Location.X + 120, Me.showScript.Location.Y + 300)
        If language = "english" Then
            Me.BaloonToolTip1.ShowBaloonToolTip("Edits AVS script before conversion", Me.showScript.Left + 120, Me.showScript.Top + 300, False)
        Else
            Me.BaloonToolTip1.ShowBaloonToolTip("Edita Script AVS antes da conversão", Me.showScript.Left + 120, Me.showScript.Top + 300, False)
        End If

    End Sub

    Private Sub showScript_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles showScript.MouseLeave
        Me.BaloonToolTip1.Hide()
    End Sub
End Class
