' Holds the state of a Windows Forms main window whose code is split across partial class parts:
' flags, counters, paths and settings for a chain of audio, video and disc steps, fixed-capacity
' string tables, DirectShow playback interfaces, external process objects and worker threads. It
' declares only fields, constants and external functions, so every part of Form1 shares these
' values, and a field set by one handler, thread or timer is what the others read next. Worker
' threads and the System.Timers.Timer run off the UI thread, while the designer controls belong to
' it. The Win32 declarations give the other parts volume and disk-space queries, short path names,
' window lookup, message posting, forced process termination and native timers.
#Region "Imports"
Imports System
Imports System.Xml.XPath
Imports microsoft.win32
Imports System.Threading
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Text
Imports System.Management
Imports System.Media

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents BaloonToolTip1 As BaloonToolTip.BaloonToolTip

    ''' <summary>
    ''' The three threads are Public, so code outside the form can reach them. A Thread does nothing
    ''' until Start is called. Any code these threads run has to reach the form's controls through
    ''' Invoke, because Windows Forms controls belong to the thread that created them.
    ''' </summary>
    Public Thread1 As Threading.Thread
    Public Thread2 As Threading.Thread
    Public Thread3 As Threading.Thread

    Public tipoUser As Integer
    Public totalStreamsAudio As Integer
    Public computadorFAT As Boolean
    ''' <summary>
    ''' At class level Dim means Private. An upper bound of 1000 gives 1001 slots, with indices 0 to
    ''' 1000. The same holds for delaysAC3, SubFiles and framesOthers, so a loop written with &lt;
    ''' 1000 leaves the last slot unused.
    ''' </summary>
    Dim JobsMPG(1000) As String
    Public AVSCodigo As String
    Private totalFrames As Integer
    Private frameCount As Integer
    ''' <summary>
    ''' Declared without bounds, dic stays Nothing until a ReDim or an assignment sizes it, so
    ''' indexing it before that throws NullReferenceException. duracoes and job behave the same way.
    ''' </summary>
    Private dic() As String

    ''' <summary>
    ''' Unlike Timer1 and Timer2, a System.Timers.Timer raises Elapsed on a thread-pool thread
    ''' unless SynchronizingObject is set. A handler that touches controls must then marshal back to
    ''' the UI thread. Elapsed can also fire again while an earlier handler is still running.
    ''' </summary>
    Private tempo As System.Timers.Timer
    Private alarmCounter As Integer
    Dim monitor As Boolean
    Private totalEpisodios As Integer

    Dim qchar As String
    Dim trackMKV As String
    Private bugPlaytime As String
    Private bugFrames As Integer
    Private saltaSimul As Boolean
    Dim MPEG1SOURCE As Boolean

    Private audioBitrate As Integer
    Private oldAudioBitrate As Integer
    Private qFactor As Integer
    Private audioIndex As Integer

    ''' <summary>
    ''' These are DirectShow COM interop types. The filter graph manager object also implements
    ''' IVideoWindow and IBasicVideo, so pVW and info can be obtained by casting the same graph
    ''' object. They then share its lifetime and become invalid together when the graph is released.
    ''' </summary>
    Private pMC As QuartzTypeLib.FilgraphManager
    Private pVW As QuartzTypeLib.IVideoWindow
    Private info As QuartzTypeLib.IBasicVideo

    ''' <summary>
    ''' These are Win32 window style bits. Each is a single distinct bit, so they combine with Or
    ''' without interfering: &amp;H40000000 Or &amp;H2000000 Or &amp;H4000000 = &amp;H46000000.
    ''' </summary>
    Private Const WS_CHILD As Integer = &H40000000
    Private Const WS_CLIPCHILDREN As Integer = &H2000000
    Private Const WS_CLIPSIBLINGS As Integer = &H4000000

    Private ficheirosAVI As Boolean
    Private ImagemISO As Boolean
    Private pastaDVD As Boolean
    Private erroVDUB As Boolean
    Private criticalError As Boolean
    Private audioPronto As Boolean
    Private rateFilme As String
    Private mp3AudioDelayGrave As Boolean
    Private manterTemporarios As Boolean
    Private Multiplex As Boolean
    Private expand As Boolean
    Private expandCCE As Boolean
    Public colarLegendas As Boolean

    Private v_corcaixa As String
    Private v_corlegendas As String
    Private delaysAC3(1000) As String
    ''' <summary>
    ''' In VB.NET the trailing As String applies to every name in the list, so both pathMenuCaps and
    ''' pathMenuMain are String.
    ''' </summary>
    Public pathMenuCaps, pathMenuMain As String
    Private tipoAudio1 As String
    Private tipoAudio2 As String
    Private videoCodec As String

    Private realAudioB As String

    Private stat As String

    ''' <summary>
    ''' Bounds (1000, 3) make a rectangular table of 1001 rows by 4 columns, which is 4004 strings,
    ''' with the second index running 0 to 3.
    ''' </summary>
    Private AviFiles(1000, 3) As String
    Private SubFiles(1000) As String
    Private VideoFile As String
    Private bitrate As String
    Private maxbitrate As String
    Private minbitrate As String
    Private AudioFile As String
    Private CCEAudioFile As String
    ''' <summary>
    ''' Double keeps fractional values, so a figure such as 5400.48 is not rounded the way an
    ''' Integer field would round it.
    ''' </summary>
    Private duracaoFilme As Double
    Public DVDCaps As String

    ''' <summary>
    ''' The Integer type matches Process.ExitCode. Reading ExitCode before the process has exited
    ''' throws InvalidOperationException, so it can only be copied here after WaitForExit or
    ''' HasExited confirms the process has ended.
    ''' </summary>
    Dim pExitCode As Integer
    Dim pExitCode2 As Integer
    Dim saltaVBRAudio As Boolean
    Dim directAudio As Boolean

    ''' <summary>
    ''' A started Process holds an operating-system handle until Close or Dispose is called.
    ''' Replacing these fields with a new Process without closing the old one leaves the old handle
    ''' open.
    ''' </summary>
    Private myProcess As Diagnostics.Process
    Private myProcess2 As Diagnostics.Process
    Private monoSource As Boolean
    Private canaisAC3 As String
    Private erroLegendas As Boolean
    Private erroDVD As Boolean
    Private wavFile As String
    Private erroNero As Boolean
    Private isRealMedia As Boolean
    Private burnWithNero As Boolean
    Private burnWithImgburn As Boolean
    Private nomeAC3 As String
    Private tamanhoCD1 As String
    Private NTSCsource As Boolean

    Private AudioSkew As Integer
    Private actualDelay As Integer
    Private AudioRat As String
    Private tmpAudioRat As String
    Private audioLayer3 As Boolean
    Private duracoes() As Double
    Public besPronto As Boolean
    Public language As String
    Public DVDPronto As Boolean
    Public startupfolder As String
    Public WorkingPath As String
    Public PreviewcomAudio As Boolean
    Private sourceAC3 As Boolean
    Private sourceDTS As Boolean
    Private originalDTS As Boolean
    Private sourceAAC As Boolean
    Private otherRateINI As String
    Private rateINI As String
    Private resINI As String
    Private AudioCodec As String
    Private otherThanAVI As Boolean
    Private framesOthers(1000) As String
    Private badResolution As Boolean
    Private ARWidescreen As Boolean
    Public jobsMenuDefs As jobsMenuStruct
    Public VideoGen As VideoGenerico
    Public opcoesDVD As opDVD
    Public processo As rsProc
    Public dadosEnvio As rsSMS
    Public pathDefs As rsDefs
    Public registoStatus As rsStatus
    ''' <summary>
    ''' job carries no count of its own apart from its length. totalJobs is a separate field, so
    ''' code that adds or removes jobs has to keep the two consistent. An index at or past totalJobs
    ''' may still fall inside the array.
    ''' </summary>
    Public totalJobs As Integer
    Public job() As rsJOBS
    ''' <summary>
    ''' Long is 64-bit, the same type as the byte counts GetDiskFreeSpaceEx returns. Sizes above
    ''' 2,147,483,647 bytes, about 2 GB, fit here where an Integer would overflow.
    ''' </summary>
    Public jobsSpace As Long
#Region "Designer"
    ''' <summary>
    ''' WithEvents lets handlers elsewhere in Form1 attach through Handles clauses. Assigning a
    ''' different control to one of these fields detaches the handlers from the old control and
    ''' attaches them to the new one.
    ''' </summary>
    Friend WithEvents fonteLegendas As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents margem As System.Windows.Forms.ComboBox
    Friend WithEvents subsize As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents velocidade As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents alinhamentoVertical As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents alinhamentoHorizontal As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents UseNero As System.Windows.Forms.RadioButton
    Friend WithEvents DVDRW As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Mkc_ColorCombobox1 As mkc_ColorCombobox.mkc_ColorCombobox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Mkc_ColorCombobox2 As mkc_ColorCombobox.mkc_ColorCombobox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents tamanhoCaixa As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents userTempo As System.Windows.Forms.ComboBox
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents series As System.Windows.Forms.RadioButton
    Friend WithEvents incluirUserCaps As System.Windows.Forms.RadioButton
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents languageText As System.Windows.Forms.TextBox
    Friend WithEvents TabCodificacao2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents regiaoOutput As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pass3 As System.Windows.Forms.RadioButton
    Friend WithEvents pass1 As System.Windows.Forms.RadioButton
    Friend WithEvents Encoder As System.Windows.Forms.ComboBox
    Friend WithEvents metodoEncoding As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents gEspecial As System.Windows.Forms.GroupBox
    Friend WithEvents lP2 As System.Windows.Forms.Label
    Friend WithEvents principal2 As System.Windows.Forms.ComboBox
    Friend WithEvents lP1 As System.Windows.Forms.Label
    Friend WithEvents principal1 As System.Windows.Forms.ComboBox
    Friend WithEvents dualcore As System.Windows.Forms.CheckBox
    Friend WithEvents usarVDUB As System.Windows.Forms.CheckBox
    Friend WithEvents optionsAudio As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents audioExterno As System.Windows.Forms.TextBox
    Friend WithEvents boostStereo As System.Windows.Forms.CheckBox
    Friend WithEvents volumeStereo As System.Windows.Forms.TrackBar
    Friend WithEvents boostAC3 As System.Windows.Forms.CheckBox
    Friend WithEvents volumeAC3 As System.Windows.Forms.TrackBar
    Friend WithEvents qfactor_recomendado As System.Windows.Forms.TextBox
    Friend WithEvents label_qfactor As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents dropABit As System.Windows.Forms.ComboBox
    Friend WithEvents trellis As System.Windows.Forms.CheckBox
    Friend WithEvents bestQuality As System.Windows.Forms.CheckBox
    Friend WithEvents dropHCTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents extremeQ As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents construirMenus As System.Windows.Forms.Button
    Friend WithEvents DVDFullMenus As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents dropBitrate As System.Windows.Forms.ComboBox
    Friend WithEvents grupoPassagens As System.Windows.Forms.GroupBox
    Friend WithEvents txtBitrate As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents mnuCaps As System.Windows.Forms.CheckBox
    Friend WithEvents EclCCE As System.Windows.Forms.CheckBox
    Friend WithEvents btnDic As System.Windows.Forms.Button
    Friend WithEvents useDic As System.Windows.Forms.CheckBox
    Friend WithEvents AviMonitor As System.Windows.Forms.CheckBox
    Friend WithEvents interlaced As System.Windows.Forms.CheckBox
    Friend WithEvents DVD5 As System.Windows.Forms.ComboBox
    Friend WithEvents lDVD5 As System.Windows.Forms.Label
    Friend WithEvents roba As System.Windows.Forms.CheckBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents matrix As System.Windows.Forms.ComboBox
    Friend WithEvents Button14 As System.Windows.Forms.Button
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread through the message loop. Its handler can
    ''' touch controls directly, but a long-running handler freezes the window and delays the next
    ''' tick.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents SubXML_Other As System.Windows.Forms.TextBox
    Friend WithEvents keepMatroska As System.Windows.Forms.CheckBox
    Friend WithEvents JuntarJobs As System.Windows.Forms.CheckBox
    Friend WithEvents DVDMultiJobs As System.Windows.Forms.TextBox
    Friend WithEvents pass4 As System.Windows.Forms.RadioButton
    Friend WithEvents ajustarMatriz As System.Windows.Forms.CheckBox
    Friend WithEvents basicNTSC As System.Windows.Forms.RadioButton
    Friend WithEvents basicPAL As System.Windows.Forms.RadioButton
    Friend WithEvents fastEncode As System.Windows.Forms.CheckBox
    Friend WithEvents DVDDrives As System.Windows.Forms.ComboBox
    Friend WithEvents pass2 As System.Windows.Forms.RadioButton
    Friend WithEvents muxman As System.Windows.Forms.TextBox
    Friend WithEvents info_imdb As System.Windows.Forms.Button
    Friend WithEvents vcdQual As System.Windows.Forms.Button
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents StereoUpmix As System.Windows.Forms.CheckBox
    Friend WithEvents UpmixBat As System.Windows.Forms.TextBox
    Friend WithEvents LabelFunc As System.Windows.Forms.Label
    Friend WithEvents metodoUpmix As System.Windows.Forms.ComboBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lP3 As System.Windows.Forms.Label
    Friend WithEvents principal3 As System.Windows.Forms.ComboBox
    Friend WithEvents TabEncodersOptions As System.Windows.Forms.TabControl
    Friend WithEvents TabCCE As System.Windows.Forms.TabPage
    Friend WithEvents TabQuENC As System.Windows.Forms.TabPage
    Friend WithEvents TabHCEnc As System.Windows.Forms.TabPage
    Friend WithEvents JoinQFactor As System.Windows.Forms.TrackBar
    Friend WithEvents joinQLabel As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents matrixHCEnc As System.Windows.Forms.ComboBox
    Friend WithEvents txtBitrateJobs As System.Windows.Forms.TextBox
    Friend WithEvents lblJobsBitrate As System.Windows.Forms.Label
    Friend WithEvents youtube As System.Windows.Forms.Button
    Friend WithEvents TabVSO As System.Windows.Forms.TabPage
    Friend WithEvents vsoQuality As System.Windows.Forms.ComboBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents VSO_TEMPLATE As System.Windows.Forms.TextBox
    Friend WithEvents TabFFMPEG As System.Windows.Forms.TabPage
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents legendasDivX As System.Windows.Forms.Button
    Friend WithEvents IntelQuad As System.Windows.Forms.CheckBox
    Friend WithEvents mapAAC As System.Windows.Forms.TextBox
    Friend WithEvents mkvINFO As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents QuantCHAR As System.Windows.Forms.ComboBox
    Friend WithEvents srtCharset As System.Windows.Forms.ComboBox
    Friend WithEvents lblCharset As System.Windows.Forms.Label
    Friend WithEvents hcSilent As System.Windows.Forms.CheckBox
    Friend WithEvents remItalics As System.Windows.Forms.CheckBox
    Friend WithEvents jobsMenu As System.Windows.Forms.CheckBox
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents menuDefs As System.Windows.Forms.Button
    Friend WithEvents HCQuant As System.Windows.Forms.ComboBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents SubsXML As System.Windows.Forms.TextBox
    Friend WithEvents DVDJobsMenu As System.Windows.Forms.TextBox
    Friend WithEvents showScript As System.Windows.Forms.CheckBox
    Friend WithEvents lblOverscan As System.Windows.Forms.Label
    Friend WithEvents overscan As System.Windows.Forms.ComboBox
    Friend WithEvents jobsList As NishBox.MultiLineListBox
    ''' <summary>
    ''' The designer adds components such as timers, tool tips and image lists to this container,
    ''' and they are disposed together with it when the form is disposed.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents CCL As System.Windows.Forms.TextBox
    Friend WithEvents SubXML As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents DVDAuthorXML As System.Windows.Forms.TextBox
    Friend WithEvents iso As System.Windows.Forms.TextBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents AVIMUX As System.Windows.Forms.TextBox
    Friend WithEvents MPEG As System.Windows.Forms.TextBox
    Friend WithEvents DVDChapters As System.Windows.Forms.TextBox
    Friend WithEvents UserBox As System.Windows.Forms.ListBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents legenda As System.Windows.Forms.TextBox
    Friend WithEvents statusLista As System.Windows.Forms.ListView
    Friend WithEvents TabProgramMain As System.Windows.Forms.TabControl
    Friend WithEvents TabCodificacao1 As System.Windows.Forms.TabPage
    Friend WithEvents TabLog As System.Windows.Forms.TabPage
    Friend WithEvents shutdown As System.Windows.Forms.CheckBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GSPOT As System.Windows.Forms.TextBox
    Friend WithEvents temporarios As System.Windows.Forms.CheckBox
    Friend WithEvents TabLegendas As System.Windows.Forms.TabPage
    Friend WithEvents TabAuthoring As System.Windows.Forms.TabPage
    Friend WithEvents TabMenus As System.Windows.Forms.TabPage
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents exemploFonte As System.Windows.Forms.Label
    Friend WithEvents ficheiroFonte As System.Windows.Forms.Label
    Friend WithEvents gravacao As System.Windows.Forms.GroupBox
    Friend WithEvents useImgBurn As System.Windows.Forms.RadioButton
    Friend WithEvents donate As System.Windows.Forms.TextBox
    Friend WithEvents legendasColadas As System.Windows.Forms.CheckBox
    Friend WithEvents subStyle As System.Windows.Forms.TextBox
    Friend WithEvents TabInputs As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents jobsPanel As System.Windows.Forms.Button
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents addJob As System.Windows.Forms.Button
    Friend WithEvents delJob As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents numeroTelemovel As System.Windows.Forms.TextBox
    Friend WithEvents indicativo As System.Windows.Forms.ComboBox
    Friend WithEvents testarSMS As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents TreeView2 As System.Windows.Forms.TreeView
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents VIDEOMUX As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents prioridade1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents fazerMultiplex As System.Windows.Forms.CheckBox
    Friend WithEvents DVDAuthoring As System.Windows.Forms.CheckBox
    Friend WithEvents fazerISO As System.Windows.Forms.CheckBox
    Friend WithEvents burn As System.Windows.Forms.CheckBox
#End Region

    Private PopHide As Boolean
    Private Notify As Boolean

    Private errosJOBS As Integer

    ''' <summary>
    ''' The Alias names the ANSI export. A VB Declare with no Ansi, Unicode or Auto modifier
    ''' marshals String as ANSI, which matches it. The function returns nonzero on success.
    ''' </summary>
    Private Declare Function GetVolumeInformation Lib "kernel32.dll" Alias "GetVolumeInformationA" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Integer, ByVal lpVolumeSerialNumber As Integer, ByVal lpMaximumComponentLength As Integer, ByVal lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer
    ''' <summary>
    ''' On success the three ByRef Long arguments receive byte counts: the space available to the
    ''' calling user, the total size of the volume, and the free space on the volume. The first can
    ''' be smaller than the third when disk quotas apply.
    ''' </summary>
    Private Declare Function GetDiskFreeSpaceEx Lib "kernel32" Alias "GetDiskFreeSpaceExA" (ByVal lpDirectoryName As String, ByRef lpFreeBytesAvailableToCaller As Long, ByRef lpTotalNumberOfBytes As Long, ByRef lpTotalNumberOfFreeBytes As Long) As Long
    ''' <summary>
    ''' The caller supplies lpszShortPath as a buffer of cchBuffer characters. The return value is
    ''' the number of characters written, or the size needed if the buffer is too small, or 0 on
    ''' failure. The result has to be cut to that length before use.
    ''' </summary>
    Public Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" _
    (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer

    ''' <summary>
    ''' This blocks the calling thread for the given number of milliseconds. Called on the UI
    ''' thread, it stops the form from repainting or responding to input for that time.
    ''' </summary>
    Private Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Long)

    ''' <summary>
    ''' Nothing passed for either argument matches any value of that argument. The function returns
    ''' 0 when no top-level window matches, and that 0 should be checked before the handle is passed
    ''' on.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    ''' <summary>
    ''' The ByRef argument receives the id of the process that owns the window. The return value is
    ''' the id of the creating thread.
    ''' </summary>
    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer
    ''' <summary>
    ''' The function returns 0 on failure, for example when the requested access is denied. Any
    ''' nonzero handle it returns has to be released with CloseHandle once it is no longer needed.
    ''' </summary>
    Private Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    ''' <summary>
    ''' This ends the process at once with the given exit code. The process gets no chance to save
    ''' state or clean up, unlike a window asked to close through PostMessage with WM_CLOSE. The
    ''' handle has to have been opened with PROCESS_TERMINATE access.
    ''' </summary>
    Private Declare Function TerminateProcess Lib "kernel32" (ByVal hProcess As Integer, ByVal uExitCode As Integer) As Integer

    ''' <summary>
    ''' PostMessage queues the message and returns without waiting for it to be processed. A nonzero
    ''' result means only that the message was queued, not that the target window acted on it.
    ''' </summary>
    Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' SYNCHRONIZE and PROCESS_TERMINATE are Win32 process access rights for OpenProcess, and they
    ''' combine with Or. SYNCHRONIZE allows waiting on the process handle. WM_CLOSE is the message
    ''' that asks a window to close.
    ''' </summary>
    Private Const SYNCHRONIZE = &H100000
    Private Const PROCESS_TERMINATE = 1
    Private Const WM_CLOSE = &H10
    Private Const NV_CLOSEMSGBOX As Long = &H5000

    ''' <summary>
    ''' Windows can refuse to bring a window to the foreground when the calling process is not the
    ''' active one. A zero result then means the window stayed where it was.
    ''' </summary>
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Long) As Long
    ''' <summary>
    ''' uElapse is in milliseconds. With lpTimerFunc set to 0, WM_TIMER messages carrying nIDEvent
    ''' are posted to the window's queue and are handled only while that window's thread pumps
    ''' messages.
    ''' </summary>
    Private Declare Function SetTimer Lib "user32" (ByVal hWnd As Long, ByVal nIDEvent As Long, ByVal uElapse As Long, ByVal lpTimerFunc As Long) As Long

End Class
