Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.jobsList = New NishBox.MultiLineListBox
        Me.BaloonToolTip1 = New BaloonToolTip.BaloonToolTip
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.youtube = New System.Windows.Forms.Button
        Me.vcdQual = New System.Windows.Forms.Button
        Me.info_imdb = New System.Windows.Forms.Button
        Me.fastEncode = New System.Windows.Forms.CheckBox
        Me.basicNTSC = New System.Windows.Forms.RadioButton
        Me.basicPAL = New System.Windows.Forms.RadioButton
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button21 = New System.Windows.Forms.Button
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button1 = New System.Windows.Forms.Button
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.UserBox = New System.Windows.Forms.ListBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TreeView2 = New System.Windows.Forms.TreeView
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.legendasDivX = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.CCL = New System.Windows.Forms.TextBox
        Me.SubXML = New System.Windows.Forms.TextBox
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.DVDAuthorXML = New System.Windows.Forms.TextBox
        Me.iso = New System.Windows.Forms.TextBox
        Me.Button9 = New System.Windows.Forms.Button
        Me.AVIMUX = New System.Windows.Forms.TextBox
        Me.MPEG = New System.Windows.Forms.TextBox
        Me.DVDChapters = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.jobsPanel = New System.Windows.Forms.Button
        Me.numeroTelemovel = New System.Windows.Forms.TextBox
        Me.indicativo = New System.Windows.Forms.ComboBox
        Me.shutdown = New System.Windows.Forms.CheckBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.temporarios = New System.Windows.Forms.CheckBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.fonteLegendas = New System.Windows.Forms.ComboBox
        Me.velocidade = New System.Windows.Forms.ComboBox
        Me.UseNero = New System.Windows.Forms.RadioButton
        Me.useImgBurn = New System.Windows.Forms.RadioButton
        Me.DVDRW = New System.Windows.Forms.ComboBox
        Me.DVDDrives = New System.Windows.Forms.ComboBox
        Me.legendasColadas = New System.Windows.Forms.CheckBox
        Me.addJob = New System.Windows.Forms.Button
        Me.delJob = New System.Windows.Forms.Button
        Me.Button12 = New System.Windows.Forms.Button
        Me.Button16 = New System.Windows.Forms.Button
        Me.fazerMultiplex = New System.Windows.Forms.CheckBox
        Me.DVDAuthoring = New System.Windows.Forms.CheckBox
        Me.fazerISO = New System.Windows.Forms.CheckBox
        Me.burn = New System.Windows.Forms.CheckBox
        Me.margem = New System.Windows.Forms.ComboBox
        Me.subsize = New System.Windows.Forms.ComboBox
        Me.alinhamentoVertical = New System.Windows.Forms.ComboBox
        Me.alinhamentoHorizontal = New System.Windows.Forms.ComboBox
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.legenda = New System.Windows.Forms.TextBox
        Me.statusLista = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.TabProgramMain = New System.Windows.Forms.TabControl
        Me.TabInputs = New System.Windows.Forms.TabPage
        Me.TabCodificacao1 = New System.Windows.Forms.TabPage
        Me.grupoPassagens = New System.Windows.Forms.GroupBox
        Me.pass4 = New System.Windows.Forms.RadioButton
        Me.pass3 = New System.Windows.Forms.RadioButton
        Me.pass1 = New System.Windows.Forms.RadioButton
        Me.pass2 = New System.Windows.Forms.RadioButton
        Me.TabEncodersOptions = New System.Windows.Forms.TabControl
        Me.TabCCE = New System.Windows.Forms.TabPage
        Me.Label32 = New System.Windows.Forms.Label
        Me.QuantCHAR = New System.Windows.Forms.ComboBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.EclCCE = New System.Windows.Forms.CheckBox
        Me.ajustarMatriz = New System.Windows.Forms.CheckBox
        Me.roba = New System.Windows.Forms.CheckBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.label_qfactor = New System.Windows.Forms.Label
        Me.matrix = New System.Windows.Forms.ComboBox
        Me.qfactor_recomendado = New System.Windows.Forms.TextBox
        Me.TabQuENC = New System.Windows.Forms.TabPage
        Me.Label28 = New System.Windows.Forms.Label
        Me.extremeQ = New System.Windows.Forms.CheckBox
        Me.trellis = New System.Windows.Forms.CheckBox
        Me.bestQuality = New System.Windows.Forms.CheckBox
        Me.TabHCEnc = New System.Windows.Forms.TabPage
        Me.HCQuant = New System.Windows.Forms.ComboBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.hcSilent = New System.Windows.Forms.CheckBox
        Me.IntelQuad = New System.Windows.Forms.CheckBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.matrixHCEnc = New System.Windows.Forms.ComboBox
        Me.dropHCTemplate = New System.Windows.Forms.ComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.TabVSO = New System.Windows.Forms.TabPage
        Me.Label30 = New System.Windows.Forms.Label
        Me.vsoQuality = New System.Windows.Forms.ComboBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.TabFFMPEG = New System.Windows.Forms.TabPage
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.GroupBox18 = New System.Windows.Forms.GroupBox
        Me.DVD5 = New System.Windows.Forms.ComboBox
        Me.lDVD5 = New System.Windows.Forms.Label
        Me.txtBitrate = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.dropBitrate = New System.Windows.Forms.ComboBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.testarSMS = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.regiaoOutput = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Encoder = New System.Windows.Forms.ComboBox
        Me.metodoEncoding = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button8 = New System.Windows.Forms.Button
        Me.TabCodificacao2 = New System.Windows.Forms.TabPage
        Me.gEspecial = New System.Windows.Forms.GroupBox
        Me.lblOverscan = New System.Windows.Forms.Label
        Me.overscan = New System.Windows.Forms.ComboBox
        Me.showScript = New System.Windows.Forms.CheckBox
        Me.lP3 = New System.Windows.Forms.Label
        Me.principal3 = New System.Windows.Forms.ComboBox
        Me.AviMonitor = New System.Windows.Forms.CheckBox
        Me.interlaced = New System.Windows.Forms.CheckBox
        Me.lP2 = New System.Windows.Forms.Label
        Me.principal2 = New System.Windows.Forms.ComboBox
        Me.lP1 = New System.Windows.Forms.Label
        Me.principal1 = New System.Windows.Forms.ComboBox
        Me.dualcore = New System.Windows.Forms.CheckBox
        Me.optionsAudio = New System.Windows.Forms.GroupBox
        Me.LabelFunc = New System.Windows.Forms.Label
        Me.metodoUpmix = New System.Windows.Forms.ComboBox
        Me.StereoUpmix = New System.Windows.Forms.CheckBox
        Me.keepMatroska = New System.Windows.Forms.CheckBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.dropABit = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Button17 = New System.Windows.Forms.Button
        Me.audioExterno = New System.Windows.Forms.TextBox
        Me.boostStereo = New System.Windows.Forms.CheckBox
        Me.usarVDUB = New System.Windows.Forms.CheckBox
        Me.volumeStereo = New System.Windows.Forms.TrackBar
        Me.boostAC3 = New System.Windows.Forms.CheckBox
        Me.volumeAC3 = New System.Windows.Forms.TrackBar
        Me.TabLegendas = New System.Windows.Forms.TabPage
        Me.remItalics = New System.Windows.Forms.CheckBox
        Me.srtCharset = New System.Windows.Forms.ComboBox
        Me.lblCharset = New System.Windows.Forms.Label
        Me.btnDic = New System.Windows.Forms.Button
        Me.useDic = New System.Windows.Forms.CheckBox
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.tamanhoCaixa = New System.Windows.Forms.ComboBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Mkc_ColorCombobox2 = New mkc_ColorCombobox.mkc_ColorCombobox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Mkc_ColorCombobox1 = New mkc_ColorCombobox.mkc_ColorCombobox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.ficheiroFonte = New System.Windows.Forms.Label
        Me.exemploFonte = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.TabMenus = New System.Windows.Forms.TabPage
        Me.GroupBox17 = New System.Windows.Forms.GroupBox
        Me.mnuCaps = New System.Windows.Forms.CheckBox
        Me.construirMenus = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.Button11 = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Button10 = New System.Windows.Forms.Button
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.series = New System.Windows.Forms.RadioButton
        Me.incluirUserCaps = New System.Windows.Forms.RadioButton
        Me.Button18 = New System.Windows.Forms.Button
        Me.Label19 = New System.Windows.Forms.Label
        Me.userTempo = New System.Windows.Forms.ComboBox
        Me.TabAuthoring = New System.Windows.Forms.TabPage
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.gravacao = New System.Windows.Forms.GroupBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.TabLog = New System.Windows.Forms.TabPage
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.GSPOT = New System.Windows.Forms.TextBox
        Me.donate = New System.Windows.Forms.TextBox
        Me.subStyle = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.txtBitrateJobs = New System.Windows.Forms.TextBox
        Me.jobsMenu = New System.Windows.Forms.CheckBox
        Me.lblJobsBitrate = New System.Windows.Forms.Label
        Me.joinQLabel = New System.Windows.Forms.Label
        Me.JoinQFactor = New System.Windows.Forms.TrackBar
        Me.JuntarJobs = New System.Windows.Forms.CheckBox
        Me.menuDefs = New System.Windows.Forms.Button
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.VIDEOMUX = New System.Windows.Forms.TextBox
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.prioridade1 = New System.Windows.Forms.ComboBox
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.languageText = New System.Windows.Forms.TextBox
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.DVDFullMenus = New System.Windows.Forms.TextBox
        Me.Button14 = New System.Windows.Forms.Button
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.SubXML_Other = New System.Windows.Forms.TextBox
        Me.DVDMultiJobs = New System.Windows.Forms.TextBox
        Me.muxman = New System.Windows.Forms.TextBox
        Me.UpmixBat = New System.Windows.Forms.TextBox
        Me.VSO_TEMPLATE = New System.Windows.Forms.TextBox
        Me.mapAAC = New System.Windows.Forms.TextBox
        Me.mkvINFO = New System.Windows.Forms.TextBox
        Me.Button19 = New System.Windows.Forms.Button
        Me.Button20 = New System.Windows.Forms.Button
        Me.SubsXML = New System.Windows.Forms.TextBox
        Me.DVDJobsMenu = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabProgramMain.SuspendLayout()
        Me.TabInputs.SuspendLayout()
        Me.TabCodificacao1.SuspendLayout()
        Me.grupoPassagens.SuspendLayout()
        Me.TabEncodersOptions.SuspendLayout()
        Me.TabCCE.SuspendLayout()
        Me.TabQuENC.SuspendLayout()
        Me.TabHCEnc.SuspendLayout()
        Me.TabVSO.SuspendLayout()
        Me.TabFFMPEG.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.TabCodificacao2.SuspendLayout()
        Me.gEspecial.SuspendLayout()
        Me.optionsAudio.SuspendLayout()
        CType(Me.volumeStereo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.volumeAC3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabLegendas.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabMenus.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.TabAuthoring.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.gravacao.SuspendLayout()
        Me.TabLog.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.JoinQFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox10.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'jobsList
        '
        Me.jobsList.Dock = System.Windows.Forms.DockStyle.Top
        Me.jobsList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.jobsList.Location = New System.Drawing.Point(3, 16)
        Me.jobsList.Name = "jobsList"
        Me.jobsList.ScrollAlwaysVisible = True
        Me.jobsList.Size = New System.Drawing.Size(147, 172)
        Me.jobsList.TabIndex = 0
        '
        'BaloonToolTip1
        '
        Me.BaloonToolTip1.BackColor = System.Drawing.Color.Yellow
        Me.BaloonToolTip1.Location = New System.Drawing.Point(8, 510)
        Me.BaloonToolTip1.Name = "BaloonToolTip1"
        Me.BaloonToolTip1.Size = New System.Drawing.Size(172, 122)
        Me.BaloonToolTip1.TabIndex = 2
        Me.BaloonToolTip1.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.youtube)
        Me.GroupBox1.Controls.Add(Me.vcdQual)
        Me.GroupBox1.Controls.Add(Me.info_imdb)
        Me.GroupBox1.Controls.Add(Me.fastEncode)
        Me.GroupBox1.Controls.Add(Me.basicNTSC)
        Me.GroupBox1.Controls.Add(Me.basicPAL)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button21)
        Me.GroupBox1.Controls.Add(Me.TreeView1)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.ListBox1)
        Me.GroupBox1.Controls.Add(Me.UserBox)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(528, 215)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ficheiros de vídeo AVI,  MPG, RMVB ou WMV"
        '
        'youtube
        '
        Me.youtube.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.youtube.Cursor = System.Windows.Forms.Cursors.Default
        Me.youtube.ForeColor = System.Drawing.Color.Blue
        Me.youtube.Image = CType(resources.GetObject("youtube.Image"), System.Drawing.Image)
        Me.youtube.Location = New System.Drawing.Point(444, 182)
        Me.youtube.Name = "youtube"
        Me.youtube.Size = New System.Drawing.Size(68, 24)
        Me.youtube.TabIndex = 14
        Me.youtube.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.youtube.UseVisualStyleBackColor = True
        '
        'vcdQual
        '
        Me.vcdQual.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.vcdQual.Cursor = System.Windows.Forms.Cursors.Default
        Me.vcdQual.Enabled = False
        Me.vcdQual.ForeColor = System.Drawing.Color.Blue
        Me.vcdQual.Image = CType(resources.GetObject("vcdQual.Image"), System.Drawing.Image)
        Me.vcdQual.Location = New System.Drawing.Point(340, 182)
        Me.vcdQual.Name = "vcdQual"
        Me.vcdQual.Size = New System.Drawing.Size(98, 24)
        Me.vcdQual.TabIndex = 13
        Me.vcdQual.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.vcdQual.UseVisualStyleBackColor = True
        '
        'info_imdb
        '
        Me.info_imdb.Cursor = System.Windows.Forms.Cursors.Default
        Me.info_imdb.Enabled = False
        Me.info_imdb.ForeColor = System.Drawing.Color.Blue
        Me.info_imdb.Image = CType(resources.GetObject("info_imdb.Image"), System.Drawing.Image)
        Me.info_imdb.Location = New System.Drawing.Point(281, 182)
        Me.info_imdb.Name = "info_imdb"
        Me.info_imdb.Size = New System.Drawing.Size(53, 24)
        Me.info_imdb.TabIndex = 12
        Me.info_imdb.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'fastEncode
        '
        Me.fastEncode.AutoSize = True
        Me.fastEncode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fastEncode.Location = New System.Drawing.Point(471, 186)
        Me.fastEncode.Name = "fastEncode"
        Me.fastEncode.Size = New System.Drawing.Size(52, 18)
        Me.fastEncode.TabIndex = 11
        Me.fastEncode.Text = "Fast"
        Me.fastEncode.UseVisualStyleBackColor = True
        Me.fastEncode.Visible = False
        '
        'basicNTSC
        '
        Me.basicNTSC.AutoSize = True
        Me.basicNTSC.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.basicNTSC.Location = New System.Drawing.Point(405, 186)
        Me.basicNTSC.Name = "basicNTSC"
        Me.basicNTSC.Size = New System.Drawing.Size(60, 18)
        Me.basicNTSC.TabIndex = 10
        Me.basicNTSC.Text = "NTSC"
        Me.basicNTSC.UseVisualStyleBackColor = True
        Me.basicNTSC.Visible = False
        '
        'basicPAL
        '
        Me.basicPAL.AutoSize = True
        Me.basicPAL.Checked = True
        Me.basicPAL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.basicPAL.Location = New System.Drawing.Point(348, 186)
        Me.basicPAL.Name = "basicPAL"
        Me.basicPAL.Size = New System.Drawing.Size(51, 18)
        Me.basicPAL.TabIndex = 9
        Me.basicPAL.TabStop = True
        Me.basicPAL.Text = "PAL"
        Me.basicPAL.UseVisualStyleBackColor = True
        Me.basicPAL.Visible = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.Enabled = False
        Me.Button2.ForeColor = System.Drawing.Color.Blue
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(184, 182)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(91, 24)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "AVI Frames"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button21
        '
        Me.Button21.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button21.ForeColor = System.Drawing.Color.Blue
        Me.Button21.Image = CType(resources.GetObject("Button21.Image"), System.Drawing.Image)
        Me.Button21.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button21.Location = New System.Drawing.Point(96, 182)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(82, 24)
        Me.Button21.TabIndex = 7
        Me.Button21.Text = "Remover"
        Me.Button21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button21.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.BackColor = System.Drawing.Color.White
        Me.TreeView1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView1.ImageIndex = 2
        Me.TreeView1.ImageList = Me.ImageList2
        Me.TreeView1.Location = New System.Drawing.Point(8, 16)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(512, 160)
        Me.TreeView1.TabIndex = 5
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "tree_default.JPG")
        Me.ImageList2.Images.SetKeyName(1, "tree_filme.JPG")
        Me.ImageList2.Images.SetKeyName(2, "tree_audio.JPG")
        Me.ImageList2.Images.SetKeyName(3, "subtitles.jpg")
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.Color.Blue
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(8, 182)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(82, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Adicionar"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.AllowDrop = True
        Me.ListBox1.BackColor = System.Drawing.SystemColors.Control
        Me.ListBox1.Location = New System.Drawing.Point(8, 16)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.ScrollAlwaysVisible = True
        Me.ListBox1.Size = New System.Drawing.Size(500, 82)
        Me.ListBox1.TabIndex = 0
        '
        'UserBox
        '
        Me.UserBox.AllowDrop = True
        Me.UserBox.BackColor = System.Drawing.SystemColors.Control
        Me.UserBox.Location = New System.Drawing.Point(8, 16)
        Me.UserBox.Name = "UserBox"
        Me.UserBox.ScrollAlwaysVisible = True
        Me.UserBox.Size = New System.Drawing.Size(500, 82)
        Me.UserBox.TabIndex = 4
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TreeView2)
        Me.GroupBox2.Controls.Add(Me.ListBox2)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Enabled = False
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(8, 240)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(528, 156)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Legendas (Opcional)"
        '
        'TreeView2
        '
        Me.TreeView2.BackColor = System.Drawing.Color.White
        Me.TreeView2.ImageIndex = 0
        Me.TreeView2.ImageList = Me.ImageList2
        Me.TreeView2.Location = New System.Drawing.Point(8, 19)
        Me.TreeView2.Name = "TreeView2"
        Me.TreeView2.SelectedImageIndex = 0
        Me.TreeView2.Size = New System.Drawing.Size(512, 96)
        Me.TreeView2.TabIndex = 9
        '
        'ListBox2
        '
        Me.ListBox2.BackColor = System.Drawing.SystemColors.Control
        Me.ListBox2.Location = New System.Drawing.Point(8, 45)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.ScrollAlwaysVisible = True
        Me.ListBox2.Size = New System.Drawing.Size(504, 30)
        Me.ListBox2.TabIndex = 8
        Me.ListBox2.Visible = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button4.ForeColor = System.Drawing.Color.Blue
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.Location = New System.Drawing.Point(96, 121)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(82, 24)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "Remover"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.Color.Blue
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.Location = New System.Drawing.Point(8, 121)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(82, 24)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Adicionar"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button3.UseVisualStyleBackColor = True
        '
        'legendasDivX
        '
        Me.legendasDivX.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.legendasDivX.Location = New System.Drawing.Point(8, 394)
        Me.legendasDivX.Name = "legendasDivX"
        Me.legendasDivX.Size = New System.Drawing.Size(82, 23)
        Me.legendasDivX.TabIndex = 10
        Me.legendasDivX.Text = "LegendasDivX"
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.SystemColors.Control
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button5.ForeColor = System.Drawing.Color.Blue
        Me.Button5.Location = New System.Drawing.Point(8, 50)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(80, 23)
        Me.Button5.TabIndex = 4
        Me.Button5.Text = "Iniciar"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.Enabled = False
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button6.Location = New System.Drawing.Point(8, 79)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(80, 23)
        Me.Button6.TabIndex = 5
        Me.Button6.Text = "Cancelar"
        '
        'Button7
        '
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button7.Location = New System.Drawing.Point(8, 167)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(80, 23)
        Me.Button7.TabIndex = 6
        Me.Button7.Text = "Créditos"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CCL)
        Me.GroupBox5.Location = New System.Drawing.Point(108, 584)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(183, 48)
        Me.GroupBox5.TabIndex = 7
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "CCE ECL template"
        '
        'CCL
        '
        Me.CCL.Location = New System.Drawing.Point(8, 16)
        Me.CCL.Multiline = True
        Me.CCL.Name = "CCL"
        Me.CCL.Size = New System.Drawing.Size(528, 24)
        Me.CCL.TabIndex = 0
        '
        'SubXML
        '
        Me.SubXML.Location = New System.Drawing.Point(316, 600)
        Me.SubXML.Multiline = True
        Me.SubXML.Name = "SubXML"
        Me.SubXML.Size = New System.Drawing.Size(122, 40)
        Me.SubXML.TabIndex = 0
        Me.SubXML.Text = resources.GetString("SubXML.Text")
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.DVDAuthorXML)
        Me.GroupBox7.Location = New System.Drawing.Point(104, 696)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(552, 56)
        Me.GroupBox7.TabIndex = 9
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "DVDAuthor XML"
        '
        'DVDAuthorXML
        '
        Me.DVDAuthorXML.Location = New System.Drawing.Point(8, 16)
        Me.DVDAuthorXML.Multiline = True
        Me.DVDAuthorXML.Name = "DVDAuthorXML"
        Me.DVDAuthorXML.Size = New System.Drawing.Size(536, 32)
        Me.DVDAuthorXML.TabIndex = 0
        Me.DVDAuthorXML.Text = resources.GetString("DVDAuthorXML.Text")
        '
        'iso
        '
        Me.iso.Location = New System.Drawing.Point(734, 638)
        Me.iso.Name = "iso"
        Me.iso.Size = New System.Drawing.Size(88, 20)
        Me.iso.TabIndex = 4
        Me.iso.Text = "-dvd-video -V ""AVI2DVD"" -o ""#ISOFILE#"" ""#SOURCE#"""
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.Color.AntiqueWhite
        Me.Button9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button9.Location = New System.Drawing.Point(29, 328)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(45, 32)
        Me.Button9.TabIndex = 13
        Me.Button9.Text = "tests"
        Me.Button9.UseVisualStyleBackColor = False
        Me.Button9.Visible = False
        '
        'AVIMUX
        '
        Me.AVIMUX.Location = New System.Drawing.Point(697, 530)
        Me.AVIMUX.Multiline = True
        Me.AVIMUX.Name = "AVIMUX"
        Me.AVIMUX.Size = New System.Drawing.Size(88, 32)
        Me.AVIMUX.TabIndex = 14
        Me.AVIMUX.Text = resources.GetString("AVIMUX.Text")
        '
        'MPEG
        '
        Me.MPEG.Location = New System.Drawing.Point(697, 568)
        Me.MPEG.Multiline = True
        Me.MPEG.Name = "MPEG"
        Me.MPEG.Size = New System.Drawing.Size(88, 32)
        Me.MPEG.TabIndex = 15
        Me.MPEG.Text = resources.GetString("MPEG.Text")
        '
        'DVDChapters
        '
        Me.DVDChapters.Location = New System.Drawing.Point(316, 549)
        Me.DVDChapters.Multiline = True
        Me.DVDChapters.Name = "DVDChapters"
        Me.DVDChapters.Size = New System.Drawing.Size(103, 32)
        Me.DVDChapters.TabIndex = 16
        Me.DVDChapters.Text = resources.GetString("DVDChapters.Text")
        '
        'ToolTip1
        '
        Me.ToolTip1.AutomaticDelay = 0
        Me.ToolTip1.AutoPopDelay = 9000
        Me.ToolTip1.InitialDelay = 0
        Me.ToolTip1.ReshowDelay = 0
        Me.ToolTip1.ShowAlways = True
        '
        'jobsPanel
        '
        Me.jobsPanel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.jobsPanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.jobsPanel.ForeColor = System.Drawing.Color.Blue
        Me.jobsPanel.Location = New System.Drawing.Point(654, 219)
        Me.jobsPanel.Name = "jobsPanel"
        Me.jobsPanel.Size = New System.Drawing.Size(24, 48)
        Me.jobsPanel.TabIndex = 27
        Me.jobsPanel.Text = ">>"
        Me.jobsPanel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.jobsPanel, "Abre/Fecha painel de Jobs")
        '
        'numeroTelemovel
        '
        Me.numeroTelemovel.BackColor = System.Drawing.Color.Silver
        Me.numeroTelemovel.Location = New System.Drawing.Point(488, 432)
        Me.numeroTelemovel.Name = "numeroTelemovel"
        Me.numeroTelemovel.Size = New System.Drawing.Size(16, 20)
        Me.numeroTelemovel.TabIndex = 43
        Me.ToolTip1.SetToolTip(Me.numeroTelemovel, "Após conclusão da conversão, envia mensagem SMS para o telemóvel")
        Me.numeroTelemovel.Visible = False
        '
        'indicativo
        '
        Me.indicativo.BackColor = System.Drawing.Color.Silver
        Me.indicativo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.indicativo.Location = New System.Drawing.Point(456, 432)
        Me.indicativo.Name = "indicativo"
        Me.indicativo.Size = New System.Drawing.Size(24, 21)
        Me.indicativo.TabIndex = 44
        Me.ToolTip1.SetToolTip(Me.indicativo, "Indicativo do país")
        Me.indicativo.Visible = False
        '
        'shutdown
        '
        Me.shutdown.BackColor = System.Drawing.SystemColors.Control
        Me.shutdown.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.shutdown.Location = New System.Drawing.Point(16, 19)
        Me.shutdown.Name = "shutdown"
        Me.shutdown.Size = New System.Drawing.Size(96, 16)
        Me.shutdown.TabIndex = 26
        Me.shutdown.Text = "Desligar o PC"
        Me.shutdown.UseVisualStyleBackColor = False
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.Location = New System.Drawing.Point(12, 371)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(424, 20)
        Me.TextBox1.TabIndex = 19
        '
        'temporarios
        '
        Me.temporarios.BackColor = System.Drawing.SystemColors.Control
        Me.temporarios.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.temporarios.Location = New System.Drawing.Point(16, 40)
        Me.temporarios.Name = "temporarios"
        Me.temporarios.Size = New System.Drawing.Size(112, 16)
        Me.temporarios.TabIndex = 35
        Me.temporarios.Text = "Manter temporários"
        Me.temporarios.UseVisualStyleBackColor = False
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.White
        Me.TextBox2.Location = New System.Drawing.Point(6, 104)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(424, 20)
        Me.TextBox2.TabIndex = 36
        '
        'TextBox4
        '
        Me.TextBox4.BackColor = System.Drawing.Color.White
        Me.TextBox4.Location = New System.Drawing.Point(6, 39)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(424, 20)
        Me.TextBox4.TabIndex = 40
        '
        'fonteLegendas
        '
        Me.fonteLegendas.BackColor = System.Drawing.Color.White
        Me.fonteLegendas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.fonteLegendas.Location = New System.Drawing.Point(88, 16)
        Me.fonteLegendas.Name = "fonteLegendas"
        Me.fonteLegendas.Size = New System.Drawing.Size(202, 21)
        Me.fonteLegendas.TabIndex = 13
        '
        'velocidade
        '
        Me.velocidade.BackColor = System.Drawing.Color.White
        Me.velocidade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.velocidade.Location = New System.Drawing.Point(80, 41)
        Me.velocidade.Name = "velocidade"
        Me.velocidade.Size = New System.Drawing.Size(43, 21)
        Me.velocidade.TabIndex = 39
        '
        'UseNero
        '
        Me.UseNero.Checked = True
        Me.UseNero.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.UseNero.Location = New System.Drawing.Point(18, 82)
        Me.UseNero.Name = "UseNero"
        Me.UseNero.Size = New System.Drawing.Size(96, 18)
        Me.UseNero.TabIndex = 48
        Me.UseNero.TabStop = True
        Me.UseNero.Text = "Usar o NERO"
        '
        'useImgBurn
        '
        Me.useImgBurn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.useImgBurn.Location = New System.Drawing.Point(18, 124)
        Me.useImgBurn.Name = "useImgBurn"
        Me.useImgBurn.Size = New System.Drawing.Size(105, 19)
        Me.useImgBurn.TabIndex = 47
        Me.useImgBurn.Text = "Usar o IMGBURN"
        '
        'DVDRW
        '
        Me.DVDRW.BackColor = System.Drawing.Color.White
        Me.DVDRW.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DVDRW.DropDownWidth = 120
        Me.DVDRW.Location = New System.Drawing.Point(129, 122)
        Me.DVDRW.Name = "DVDRW"
        Me.DVDRW.Size = New System.Drawing.Size(127, 21)
        Me.DVDRW.TabIndex = 46
        '
        'DVDDrives
        '
        Me.DVDDrives.BackColor = System.Drawing.Color.White
        Me.DVDDrives.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DVDDrives.Location = New System.Drawing.Point(129, 82)
        Me.DVDDrives.Name = "DVDDrives"
        Me.DVDDrives.Size = New System.Drawing.Size(248, 21)
        Me.DVDDrives.TabIndex = 45
        '
        'legendasColadas
        '
        Me.legendasColadas.BackColor = System.Drawing.SystemColors.Control
        Me.legendasColadas.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.legendasColadas.Location = New System.Drawing.Point(12, 167)
        Me.legendasColadas.Name = "legendasColadas"
        Me.legendasColadas.Size = New System.Drawing.Size(336, 17)
        Me.legendasColadas.TabIndex = 40
        Me.legendasColadas.Text = "Usar método rápido para incluir legendas ( legendas fixas )"
        Me.legendasColadas.UseVisualStyleBackColor = False
        '
        'addJob
        '
        Me.addJob.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.addJob.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.addJob.Location = New System.Drawing.Point(13, 194)
        Me.addJob.Name = "addJob"
        Me.addJob.Size = New System.Drawing.Size(24, 23)
        Me.addJob.TabIndex = 24
        Me.addJob.Text = "+"
        '
        'delJob
        '
        Me.delJob.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.delJob.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.delJob.Location = New System.Drawing.Point(43, 194)
        Me.delJob.Name = "delJob"
        Me.delJob.Size = New System.Drawing.Size(24, 23)
        Me.delJob.TabIndex = 26
        Me.delJob.Text = "-"
        '
        'Button12
        '
        Me.Button12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button12.Location = New System.Drawing.Point(82, 194)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(65, 23)
        Me.Button12.TabIndex = 27
        Me.Button12.Text = "Alterar"
        '
        'Button16
        '
        Me.Button16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button16.Location = New System.Drawing.Point(8, 196)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(80, 23)
        Me.Button16.TabIndex = 32
        Me.Button16.Text = "Ajuda"
        Me.Button16.Visible = False
        '
        'fazerMultiplex
        '
        Me.fazerMultiplex.BackColor = System.Drawing.SystemColors.Control
        Me.fazerMultiplex.Checked = True
        Me.fazerMultiplex.CheckState = System.Windows.Forms.CheckState.Checked
        Me.fazerMultiplex.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fazerMultiplex.Location = New System.Drawing.Point(16, 32)
        Me.fazerMultiplex.Name = "fazerMultiplex"
        Me.fazerMultiplex.Size = New System.Drawing.Size(155, 24)
        Me.fazerMultiplex.TabIndex = 52
        Me.fazerMultiplex.Text = "Fazer multiplexing"
        Me.fazerMultiplex.UseVisualStyleBackColor = False
        '
        'DVDAuthoring
        '
        Me.DVDAuthoring.BackColor = System.Drawing.SystemColors.Control
        Me.DVDAuthoring.Checked = True
        Me.DVDAuthoring.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DVDAuthoring.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DVDAuthoring.Location = New System.Drawing.Point(16, 72)
        Me.DVDAuthoring.Name = "DVDAuthoring"
        Me.DVDAuthoring.Size = New System.Drawing.Size(155, 24)
        Me.DVDAuthoring.TabIndex = 51
        Me.DVDAuthoring.Text = "Compilar o DVD"
        Me.DVDAuthoring.UseVisualStyleBackColor = False
        '
        'fazerISO
        '
        Me.fazerISO.BackColor = System.Drawing.SystemColors.Control
        Me.fazerISO.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.fazerISO.Location = New System.Drawing.Point(192, 32)
        Me.fazerISO.Name = "fazerISO"
        Me.fazerISO.Size = New System.Drawing.Size(176, 24)
        Me.fazerISO.TabIndex = 50
        Me.fazerISO.Text = "Fazer a Imagem do DVD ( ISO )"
        Me.fazerISO.UseVisualStyleBackColor = False
        '
        'burn
        '
        Me.burn.BackColor = System.Drawing.SystemColors.Control
        Me.burn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.burn.Location = New System.Drawing.Point(192, 72)
        Me.burn.Name = "burn"
        Me.burn.Size = New System.Drawing.Size(115, 24)
        Me.burn.TabIndex = 49
        Me.burn.Text = "Gravar o DVD"
        Me.burn.UseVisualStyleBackColor = False
        '
        'margem
        '
        Me.margem.BackColor = System.Drawing.Color.White
        Me.margem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.margem.Location = New System.Drawing.Point(98, 27)
        Me.margem.Name = "margem"
        Me.margem.Size = New System.Drawing.Size(48, 21)
        Me.margem.TabIndex = 10
        '
        'subsize
        '
        Me.subsize.BackColor = System.Drawing.Color.White
        Me.subsize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.subsize.Location = New System.Drawing.Point(288, 27)
        Me.subsize.Name = "subsize"
        Me.subsize.Size = New System.Drawing.Size(40, 21)
        Me.subsize.TabIndex = 9
        '
        'alinhamentoVertical
        '
        Me.alinhamentoVertical.BackColor = System.Drawing.Color.White
        Me.alinhamentoVertical.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.alinhamentoVertical.Location = New System.Drawing.Point(401, 67)
        Me.alinhamentoVertical.Name = "alinhamentoVertical"
        Me.alinhamentoVertical.Size = New System.Drawing.Size(103, 21)
        Me.alinhamentoVertical.TabIndex = 17
        '
        'alinhamentoHorizontal
        '
        Me.alinhamentoHorizontal.BackColor = System.Drawing.Color.White
        Me.alinhamentoHorizontal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.alinhamentoHorizontal.Location = New System.Drawing.Point(133, 68)
        Me.alinhamentoHorizontal.Name = "alinhamentoHorizontal"
        Me.alinhamentoHorizontal.Size = New System.Drawing.Size(103, 21)
        Me.alinhamentoHorizontal.TabIndex = 19
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        '
        'legenda
        '
        Me.legenda.Location = New System.Drawing.Point(212, 546)
        Me.legenda.Multiline = True
        Me.legenda.Name = "legenda"
        Me.legenda.Size = New System.Drawing.Size(86, 32)
        Me.legenda.TabIndex = 17
        '
        'statusLista
        '
        Me.statusLista.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.statusLista.AutoArrange = False
        Me.statusLista.BackColor = System.Drawing.Color.Silver
        Me.statusLista.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.statusLista.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.statusLista.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.statusLista.LabelWrap = False
        Me.statusLista.Location = New System.Drawing.Point(8, 16)
        Me.statusLista.MultiSelect = False
        Me.statusLista.Name = "statusLista"
        Me.statusLista.Size = New System.Drawing.Size(528, 353)
        Me.statusLista.SmallImageList = Me.ImageList1
        Me.statusLista.TabIndex = 3
        Me.statusLista.UseCompatibleStateImageBehavior = False
        Me.statusLista.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 520
        '
        'TabProgramMain
        '
        Me.TabProgramMain.AccessibleRole = System.Windows.Forms.AccessibleRole.Client
        Me.TabProgramMain.CausesValidation = False
        Me.TabProgramMain.Controls.Add(Me.TabInputs)
        Me.TabProgramMain.Controls.Add(Me.TabCodificacao1)
        Me.TabProgramMain.Controls.Add(Me.TabCodificacao2)
        Me.TabProgramMain.Controls.Add(Me.TabLegendas)
        Me.TabProgramMain.Controls.Add(Me.TabMenus)
        Me.TabProgramMain.Controls.Add(Me.TabAuthoring)
        Me.TabProgramMain.Controls.Add(Me.TabLog)
        Me.TabProgramMain.HotTrack = True
        Me.TabProgramMain.Location = New System.Drawing.Point(96, 31)
        Me.TabProgramMain.Name = "TabProgramMain"
        Me.TabProgramMain.SelectedIndex = 0
        Me.TabProgramMain.ShowToolTips = True
        Me.TabProgramMain.Size = New System.Drawing.Size(552, 438)
        Me.TabProgramMain.TabIndex = 18
        '
        'TabInputs
        '
        Me.TabInputs.BackColor = System.Drawing.SystemColors.Control
        Me.TabInputs.Controls.Add(Me.GroupBox2)
        Me.TabInputs.Controls.Add(Me.GroupBox1)
        Me.TabInputs.Location = New System.Drawing.Point(4, 22)
        Me.TabInputs.Name = "TabInputs"
        Me.TabInputs.Size = New System.Drawing.Size(544, 412)
        Me.TabInputs.TabIndex = 5
        Me.TabInputs.Text = "Inputs"
        '
        'TabCodificacao1
        '
        Me.TabCodificacao1.BackColor = System.Drawing.SystemColors.Control
        Me.TabCodificacao1.Controls.Add(Me.grupoPassagens)
        Me.TabCodificacao1.Controls.Add(Me.TabEncodersOptions)
        Me.TabCodificacao1.Controls.Add(Me.GroupBox18)
        Me.TabCodificacao1.Controls.Add(Me.testarSMS)
        Me.TabCodificacao1.Controls.Add(Me.indicativo)
        Me.TabCodificacao1.Controls.Add(Me.numeroTelemovel)
        Me.TabCodificacao1.Controls.Add(Me.Label6)
        Me.TabCodificacao1.Controls.Add(Me.GroupBox8)
        Me.TabCodificacao1.Controls.Add(Me.TextBox1)
        Me.TabCodificacao1.Controls.Add(Me.Label1)
        Me.TabCodificacao1.Controls.Add(Me.Button8)
        Me.TabCodificacao1.Location = New System.Drawing.Point(4, 22)
        Me.TabCodificacao1.Name = "TabCodificacao1"
        Me.TabCodificacao1.Size = New System.Drawing.Size(544, 412)
        Me.TabCodificacao1.TabIndex = 0
        Me.TabCodificacao1.Text = "Codificação Vídeo"
        '
        'grupoPassagens
        '
        Me.grupoPassagens.Controls.Add(Me.pass4)
        Me.grupoPassagens.Controls.Add(Me.pass3)
        Me.grupoPassagens.Controls.Add(Me.pass1)
        Me.grupoPassagens.Controls.Add(Me.pass2)
        Me.grupoPassagens.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grupoPassagens.Location = New System.Drawing.Point(204, 7)
        Me.grupoPassagens.Name = "grupoPassagens"
        Me.grupoPassagens.Size = New System.Drawing.Size(136, 134)
        Me.grupoPassagens.TabIndex = 49
        Me.grupoPassagens.TabStop = False
        '
        'pass4
        '
        Me.pass4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.pass4.Location = New System.Drawing.Point(6, 102)
        Me.pass4.Name = "pass4"
        Me.pass4.Size = New System.Drawing.Size(124, 20)
        Me.pass4.TabIndex = 29
        Me.pass4.Text = "4  Passagens"
        '
        'pass3
        '
        Me.pass3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.pass3.Location = New System.Drawing.Point(6, 76)
        Me.pass3.Name = "pass3"
        Me.pass3.Size = New System.Drawing.Size(124, 18)
        Me.pass3.TabIndex = 17
        Me.pass3.Text = "3  Passagens"
        '
        'pass1
        '
        Me.pass1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.pass1.Location = New System.Drawing.Point(6, 25)
        Me.pass1.Name = "pass1"
        Me.pass1.Size = New System.Drawing.Size(124, 15)
        Me.pass1.TabIndex = 28
        Me.pass1.Text = "1 Passagem (OPV)"
        '
        'pass2
        '
        Me.pass2.Checked = True
        Me.pass2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.pass2.Location = New System.Drawing.Point(6, 49)
        Me.pass2.Name = "pass2"
        Me.pass2.Size = New System.Drawing.Size(124, 20)
        Me.pass2.TabIndex = 16
        Me.pass2.TabStop = True
        Me.pass2.Text = "2  Passagens"
        '
        'TabEncodersOptions
        '
        Me.TabEncodersOptions.Controls.Add(Me.TabCCE)
        Me.TabEncodersOptions.Controls.Add(Me.TabQuENC)
        Me.TabEncodersOptions.Controls.Add(Me.TabHCEnc)
        Me.TabEncodersOptions.Controls.Add(Me.TabVSO)
        Me.TabEncodersOptions.Controls.Add(Me.TabFFMPEG)
        Me.TabEncodersOptions.Location = New System.Drawing.Point(8, 156)
        Me.TabEncodersOptions.Name = "TabEncodersOptions"
        Me.TabEncodersOptions.SelectedIndex = 0
        Me.TabEncodersOptions.Size = New System.Drawing.Size(528, 176)
        Me.TabEncodersOptions.TabIndex = 50
        '
        'TabCCE
        '
        Me.TabCCE.BackColor = System.Drawing.SystemColors.Control
        Me.TabCCE.Controls.Add(Me.Label32)
        Me.TabCCE.Controls.Add(Me.QuantCHAR)
        Me.TabCCE.Controls.Add(Me.Label27)
        Me.TabCCE.Controls.Add(Me.EclCCE)
        Me.TabCCE.Controls.Add(Me.ajustarMatriz)
        Me.TabCCE.Controls.Add(Me.roba)
        Me.TabCCE.Controls.Add(Me.Label23)
        Me.TabCCE.Controls.Add(Me.label_qfactor)
        Me.TabCCE.Controls.Add(Me.matrix)
        Me.TabCCE.Controls.Add(Me.qfactor_recomendado)
        Me.TabCCE.Location = New System.Drawing.Point(4, 22)
        Me.TabCCE.Name = "TabCCE"
        Me.TabCCE.Padding = New System.Windows.Forms.Padding(3)
        Me.TabCCE.Size = New System.Drawing.Size(520, 150)
        Me.TabCCE.TabIndex = 0
        Me.TabCCE.Text = "Cinema Craft (CCE) Encoding Settings"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label32.Location = New System.Drawing.Point(13, 85)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(123, 13)
        Me.Label32.TabIndex = 41
        Me.Label32.Text = "Quantizer characteristics"
        '
        'QuantCHAR
        '
        Me.QuantCHAR.BackColor = System.Drawing.Color.White
        Me.QuantCHAR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.QuantCHAR.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.QuantCHAR.FormattingEnabled = True
        Me.QuantCHAR.Items.AddRange(New Object() {"16", "27", "30"})
        Me.QuantCHAR.Location = New System.Drawing.Point(149, 82)
        Me.QuantCHAR.Name = "QuantCHAR"
        Me.QuantCHAR.Size = New System.Drawing.Size(40, 21)
        Me.QuantCHAR.TabIndex = 40
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.Red
        Me.Label27.Location = New System.Drawing.Point(340, 79)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(167, 63)
        Me.Label27.TabIndex = 39
        Me.Label27.Text = "If this encoder doesn't work for you, select another"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EclCCE
        '
        Me.EclCCE.AutoSize = True
        Me.EclCCE.BackColor = System.Drawing.SystemColors.Control
        Me.EclCCE.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.EclCCE.Location = New System.Drawing.Point(16, 18)
        Me.EclCCE.Name = "EclCCE"
        Me.EclCCE.Size = New System.Drawing.Size(102, 18)
        Me.EclCCE.TabIndex = 34
        Me.EclCCE.Text = "Usar o EclCCE"
        Me.EclCCE.UseVisualStyleBackColor = False
        '
        'ajustarMatriz
        '
        Me.ajustarMatriz.AutoSize = True
        Me.ajustarMatriz.BackColor = System.Drawing.SystemColors.Control
        Me.ajustarMatriz.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ajustarMatriz.Location = New System.Drawing.Point(207, 53)
        Me.ajustarMatriz.Name = "ajustarMatriz"
        Me.ajustarMatriz.Size = New System.Drawing.Size(64, 18)
        Me.ajustarMatriz.TabIndex = 38
        Me.ajustarMatriz.Text = "Ajustar"
        Me.ajustarMatriz.UseVisualStyleBackColor = False
        '
        'roba
        '
        Me.roba.AutoSize = True
        Me.roba.BackColor = System.Drawing.SystemColors.Control
        Me.roba.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.roba.Location = New System.Drawing.Point(132, 116)
        Me.roba.Name = "roba"
        Me.roba.Size = New System.Drawing.Size(104, 18)
        Me.roba.TabIndex = 35
        Me.roba.Text = "Usar simulação"
        Me.roba.UseVisualStyleBackColor = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label23.Location = New System.Drawing.Point(13, 53)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(35, 13)
        Me.Label23.TabIndex = 37
        Me.Label23.Text = "Matriz"
        '
        'label_qfactor
        '
        Me.label_qfactor.AutoSize = True
        Me.label_qfactor.BackColor = System.Drawing.SystemColors.Control
        Me.label_qfactor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.label_qfactor.Location = New System.Drawing.Point(13, 117)
        Me.label_qfactor.Name = "label_qfactor"
        Me.label_qfactor.Size = New System.Drawing.Size(48, 13)
        Me.label_qfactor.TabIndex = 32
        Me.label_qfactor.Text = "QFactor "
        '
        'matrix
        '
        Me.matrix.BackColor = System.Drawing.Color.White
        Me.matrix.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.matrix.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.matrix.FormattingEnabled = True
        Me.matrix.Items.AddRange(New Object() {"DVD HIGH", "HIGH BITRATE", "FOX", "STANDARD", "BVCD"})
        Me.matrix.Location = New System.Drawing.Point(67, 50)
        Me.matrix.Name = "matrix"
        Me.matrix.Size = New System.Drawing.Size(122, 21)
        Me.matrix.TabIndex = 36
        '
        'qfactor_recomendado
        '
        Me.qfactor_recomendado.BackColor = System.Drawing.Color.White
        Me.qfactor_recomendado.Location = New System.Drawing.Point(67, 114)
        Me.qfactor_recomendado.Name = "qfactor_recomendado"
        Me.qfactor_recomendado.Size = New System.Drawing.Size(37, 20)
        Me.qfactor_recomendado.TabIndex = 33
        '
        'TabQuENC
        '
        Me.TabQuENC.BackColor = System.Drawing.SystemColors.Control
        Me.TabQuENC.Controls.Add(Me.Label28)
        Me.TabQuENC.Controls.Add(Me.extremeQ)
        Me.TabQuENC.Controls.Add(Me.trellis)
        Me.TabQuENC.Controls.Add(Me.bestQuality)
        Me.TabQuENC.Location = New System.Drawing.Point(4, 22)
        Me.TabQuENC.Name = "TabQuENC"
        Me.TabQuENC.Padding = New System.Windows.Forms.Padding(3)
        Me.TabQuENC.Size = New System.Drawing.Size(520, 150)
        Me.TabQuENC.TabIndex = 1
        Me.TabQuENC.Text = "QuENC/FreeEnc Encoding Settings"
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.Color.Red
        Me.Label28.Location = New System.Drawing.Point(340, 79)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(167, 63)
        Me.Label28.TabIndex = 40
        Me.Label28.Text = "If this encoder doesn't work for you, select another"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'extremeQ
        '
        Me.extremeQ.AutoSize = True
        Me.extremeQ.BackColor = System.Drawing.SystemColors.Control
        Me.extremeQ.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.extremeQ.Location = New System.Drawing.Point(22, 105)
        Me.extremeQ.Name = "extremeQ"
        Me.extremeQ.Size = New System.Drawing.Size(70, 18)
        Me.extremeQ.TabIndex = 3
        Me.extremeQ.Text = "Extreme"
        Me.extremeQ.UseVisualStyleBackColor = False
        '
        'trellis
        '
        Me.trellis.AutoSize = True
        Me.trellis.BackColor = System.Drawing.SystemColors.Control
        Me.trellis.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.trellis.Location = New System.Drawing.Point(22, 63)
        Me.trellis.Name = "trellis"
        Me.trellis.Size = New System.Drawing.Size(152, 18)
        Me.trellis.TabIndex = 2
        Me.trellis.Text = "Trellis ( Improves Quality )"
        Me.trellis.UseVisualStyleBackColor = False
        '
        'bestQuality
        '
        Me.bestQuality.AutoSize = True
        Me.bestQuality.BackColor = System.Drawing.SystemColors.Control
        Me.bestQuality.Checked = True
        Me.bestQuality.CheckState = System.Windows.Forms.CheckState.Checked
        Me.bestQuality.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.bestQuality.Location = New System.Drawing.Point(22, 21)
        Me.bestQuality.Name = "bestQuality"
        Me.bestQuality.Size = New System.Drawing.Size(88, 18)
        Me.bestQuality.TabIndex = 1
        Me.bestQuality.Text = "Best Quality"
        Me.bestQuality.UseVisualStyleBackColor = False
        '
        'TabHCEnc
        '
        Me.TabHCEnc.BackColor = System.Drawing.SystemColors.Control
        Me.TabHCEnc.Controls.Add(Me.HCQuant)
        Me.TabHCEnc.Controls.Add(Me.Label33)
        Me.TabHCEnc.Controls.Add(Me.hcSilent)
        Me.TabHCEnc.Controls.Add(Me.IntelQuad)
        Me.TabHCEnc.Controls.Add(Me.Label29)
        Me.TabHCEnc.Controls.Add(Me.Label25)
        Me.TabHCEnc.Controls.Add(Me.matrixHCEnc)
        Me.TabHCEnc.Controls.Add(Me.dropHCTemplate)
        Me.TabHCEnc.Controls.Add(Me.Label20)
        Me.TabHCEnc.Location = New System.Drawing.Point(4, 22)
        Me.TabHCEnc.Name = "TabHCEnc"
        Me.TabHCEnc.Size = New System.Drawing.Size(520, 150)
        Me.TabHCEnc.TabIndex = 2
        Me.TabHCEnc.Text = "HCEnc Encoding Settings"
        '
        'HCQuant
        '
        Me.HCQuant.BackColor = System.Drawing.Color.White
        Me.HCQuant.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HCQuant.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HCQuant.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30"})
        Me.HCQuant.Location = New System.Drawing.Point(71, 79)
        Me.HCQuant.Name = "HCQuant"
        Me.HCQuant.Size = New System.Drawing.Size(41, 21)
        Me.HCQuant.TabIndex = 44
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label33.Location = New System.Drawing.Point(17, 82)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(52, 13)
        Me.Label33.TabIndex = 43
        Me.Label33.Text = "Quantizer"
        '
        'hcSilent
        '
        Me.hcSilent.AutoSize = True
        Me.hcSilent.Location = New System.Drawing.Point(168, 19)
        Me.hcSilent.Name = "hcSilent"
        Me.hcSilent.Size = New System.Drawing.Size(208, 17)
        Me.hcSilent.TabIndex = 42
        Me.hcSilent.Text = "Silent encoding ( marginal speed gain )"
        Me.hcSilent.UseVisualStyleBackColor = True
        '
        'IntelQuad
        '
        Me.IntelQuad.AutoSize = True
        Me.IntelQuad.Location = New System.Drawing.Point(17, 19)
        Me.IntelQuad.Name = "IntelQuad"
        Me.IntelQuad.Size = New System.Drawing.Size(122, 17)
        Me.IntelQuad.TabIndex = 41
        Me.IntelQuad.Text = "Quad CPU - 4 Cores"
        Me.IntelQuad.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.Red
        Me.Label29.Location = New System.Drawing.Point(340, 79)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(167, 63)
        Me.Label29.TabIndex = 40
        Me.Label29.Text = "If this encoder doesn't work for you, select another"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label25.Location = New System.Drawing.Point(17, 114)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(35, 13)
        Me.Label25.TabIndex = 39
        Me.Label25.Text = "Matriz"
        '
        'matrixHCEnc
        '
        Me.matrixHCEnc.BackColor = System.Drawing.Color.White
        Me.matrixHCEnc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.matrixHCEnc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.matrixHCEnc.FormattingEnabled = True
        Me.matrixHCEnc.Items.AddRange(New Object() {"DVD HIGH", "HIGH BITRATE", "FOX", "STANDARD", "BVCD"})
        Me.matrixHCEnc.Location = New System.Drawing.Point(71, 111)
        Me.matrixHCEnc.Name = "matrixHCEnc"
        Me.matrixHCEnc.Size = New System.Drawing.Size(113, 21)
        Me.matrixHCEnc.TabIndex = 38
        '
        'dropHCTemplate
        '
        Me.dropHCTemplate.BackColor = System.Drawing.Color.White
        Me.dropHCTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.dropHCTemplate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.dropHCTemplate.Items.AddRange(New Object() {"Fast", "Normal", "Best"})
        Me.dropHCTemplate.Location = New System.Drawing.Point(71, 49)
        Me.dropHCTemplate.Name = "dropHCTemplate"
        Me.dropHCTemplate.Size = New System.Drawing.Size(88, 21)
        Me.dropHCTemplate.TabIndex = 33
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label20.Location = New System.Drawing.Point(17, 52)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(51, 13)
        Me.Label20.TabIndex = 32
        Me.Label20.Text = "Template"
        '
        'TabVSO
        '
        Me.TabVSO.BackColor = System.Drawing.SystemColors.Control
        Me.TabVSO.Controls.Add(Me.Label30)
        Me.TabVSO.Controls.Add(Me.vsoQuality)
        Me.TabVSO.Controls.Add(Me.Label24)
        Me.TabVSO.Location = New System.Drawing.Point(4, 22)
        Me.TabVSO.Name = "TabVSO"
        Me.TabVSO.Size = New System.Drawing.Size(520, 150)
        Me.TabVSO.TabIndex = 3
        Me.TabVSO.Text = "VSO ConvertXtoDVD Encoding Settings"
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.Red
        Me.Label30.Location = New System.Drawing.Point(340, 79)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(167, 63)
        Me.Label30.TabIndex = 40
        Me.Label30.Text = "If this encoder doesn't work for you, select another"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'vsoQuality
        '
        Me.vsoQuality.BackColor = System.Drawing.Color.White
        Me.vsoQuality.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.vsoQuality.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.vsoQuality.Items.AddRange(New Object() {"High quality", "Medium quality", "Low quality"})
        Me.vsoQuality.Location = New System.Drawing.Point(74, 29)
        Me.vsoQuality.Name = "vsoQuality"
        Me.vsoQuality.Size = New System.Drawing.Size(98, 21)
        Me.vsoQuality.TabIndex = 35
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label24.Location = New System.Drawing.Point(17, 32)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(51, 13)
        Me.Label24.TabIndex = 34
        Me.Label24.Text = "Template"
        '
        'TabFFMPEG
        '
        Me.TabFFMPEG.BackColor = System.Drawing.SystemColors.Control
        Me.TabFFMPEG.Controls.Add(Me.Label31)
        Me.TabFFMPEG.Controls.Add(Me.Label26)
        Me.TabFFMPEG.Location = New System.Drawing.Point(4, 22)
        Me.TabFFMPEG.Name = "TabFFMPEG"
        Me.TabFFMPEG.Size = New System.Drawing.Size(520, 150)
        Me.TabFFMPEG.TabIndex = 4
        Me.TabFFMPEG.Text = "FFMPEG Encoding Settings"
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.Red
        Me.Label31.Location = New System.Drawing.Point(340, 79)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(167, 63)
        Me.Label31.TabIndex = 40
        Me.Label31.Text = "If this encoder doesn't work for you, select another"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.DarkGray
        Me.Label26.Location = New System.Drawing.Point(174, 26)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(167, 25)
        Me.Label26.TabIndex = 25
        Me.Label26.Text = "Automatic Options"
        '
        'GroupBox18
        '
        Me.GroupBox18.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox18.Controls.Add(Me.DVD5)
        Me.GroupBox18.Controls.Add(Me.lDVD5)
        Me.GroupBox18.Controls.Add(Me.txtBitrate)
        Me.GroupBox18.Controls.Add(Me.Label22)
        Me.GroupBox18.Controls.Add(Me.dropBitrate)
        Me.GroupBox18.Controls.Add(Me.Label21)
        Me.GroupBox18.Location = New System.Drawing.Point(346, 7)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(186, 134)
        Me.GroupBox18.TabIndex = 48
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "Opções Avançadas"
        '
        'DVD5
        '
        Me.DVD5.BackColor = System.Drawing.Color.White
        Me.DVD5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DVD5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DVD5.FormattingEnabled = True
        Me.DVD5.Items.AddRange(New Object() {"4100", "4300", "4400", "8100"})
        Me.DVD5.Location = New System.Drawing.Point(65, 98)
        Me.DVD5.Name = "DVD5"
        Me.DVD5.Size = New System.Drawing.Size(51, 21)
        Me.DVD5.TabIndex = 47
        '
        'lDVD5
        '
        Me.lDVD5.BackColor = System.Drawing.SystemColors.Control
        Me.lDVD5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lDVD5.Location = New System.Drawing.Point(6, 101)
        Me.lDVD5.Name = "lDVD5"
        Me.lDVD5.Size = New System.Drawing.Size(53, 19)
        Me.lDVD5.TabIndex = 46
        Me.lDVD5.Text = "DVD (MB)"
        '
        'txtBitrate
        '
        Me.txtBitrate.BackColor = System.Drawing.Color.White
        Me.txtBitrate.Location = New System.Drawing.Point(65, 66)
        Me.txtBitrate.Name = "txtBitrate"
        Me.txtBitrate.Size = New System.Drawing.Size(35, 20)
        Me.txtBitrate.TabIndex = 45
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label22.Location = New System.Drawing.Point(6, 69)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(53, 19)
        Me.Label22.TabIndex = 44
        Me.Label22.Text = "Avg Bitrate"
        '
        'dropBitrate
        '
        Me.dropBitrate.BackColor = System.Drawing.Color.White
        Me.dropBitrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.dropBitrate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.dropBitrate.FormattingEnabled = True
        Me.dropBitrate.Items.AddRange(New Object() {"6500", "8000", "8500", "9000", "9800"})
        Me.dropBitrate.Location = New System.Drawing.Point(65, 32)
        Me.dropBitrate.Name = "dropBitrate"
        Me.dropBitrate.Size = New System.Drawing.Size(51, 21)
        Me.dropBitrate.TabIndex = 43
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label21.Location = New System.Drawing.Point(6, 35)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(53, 19)
        Me.Label21.TabIndex = 42
        Me.Label21.Text = "Max Bitrate"
        '
        'testarSMS
        '
        Me.testarSMS.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.testarSMS.Location = New System.Drawing.Point(504, 432)
        Me.testarSMS.Name = "testarSMS"
        Me.testarSMS.Size = New System.Drawing.Size(32, 23)
        Me.testarSMS.TabIndex = 45
        Me.testarSMS.Text = "Testar"
        Me.testarSMS.Visible = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(416, 432)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 23)
        Me.Label6.TabIndex = 42
        Me.Label6.Text = "TLM"
        Me.Label6.Visible = False
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label8)
        Me.GroupBox8.Controls.Add(Me.regiaoOutput)
        Me.GroupBox8.Controls.Add(Me.Label2)
        Me.GroupBox8.Controls.Add(Me.Encoder)
        Me.GroupBox8.Controls.Add(Me.metodoEncoding)
        Me.GroupBox8.Controls.Add(Me.Label11)
        Me.GroupBox8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox8.Location = New System.Drawing.Point(8, 7)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(190, 134)
        Me.GroupBox8.TabIndex = 41
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Codificação"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(8, 70)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 39
        Me.Label8.Text = "Região"
        '
        'regiaoOutput
        '
        Me.regiaoOutput.BackColor = System.Drawing.Color.White
        Me.regiaoOutput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.regiaoOutput.Location = New System.Drawing.Point(56, 66)
        Me.regiaoOutput.Name = "regiaoOutput"
        Me.regiaoOutput.Size = New System.Drawing.Size(96, 21)
        Me.regiaoOutput.TabIndex = 38
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(8, 104)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 16)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Encoder"
        '
        'Encoder
        '
        Me.Encoder.BackColor = System.Drawing.Color.White
        Me.Encoder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Encoder.Location = New System.Drawing.Point(56, 101)
        Me.Encoder.Name = "Encoder"
        Me.Encoder.Size = New System.Drawing.Size(120, 21)
        Me.Encoder.TabIndex = 22
        '
        'metodoEncoding
        '
        Me.metodoEncoding.BackColor = System.Drawing.Color.White
        Me.metodoEncoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.metodoEncoding.Location = New System.Drawing.Point(56, 32)
        Me.metodoEncoding.Name = "metodoEncoding"
        Me.metodoEncoding.Size = New System.Drawing.Size(120, 21)
        Me.metodoEncoding.TabIndex = 36
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label11.Location = New System.Drawing.Point(8, 36)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 15)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "Método "
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(13, 348)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(202, 20)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Pasta de trabalho"
        '
        'Button8
        '
        Me.Button8.ForeColor = System.Drawing.Color.Blue
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button8.Location = New System.Drawing.Point(447, 369)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(72, 23)
        Me.Button8.TabIndex = 20
        Me.Button8.Text = "Procurar"
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabCodificacao2
        '
        Me.TabCodificacao2.BackColor = System.Drawing.SystemColors.Control
        Me.TabCodificacao2.Controls.Add(Me.gEspecial)
        Me.TabCodificacao2.Controls.Add(Me.optionsAudio)
        Me.TabCodificacao2.Location = New System.Drawing.Point(4, 22)
        Me.TabCodificacao2.Name = "TabCodificacao2"
        Me.TabCodificacao2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabCodificacao2.Size = New System.Drawing.Size(544, 412)
        Me.TabCodificacao2.TabIndex = 6
        Me.TabCodificacao2.Text = "Codificação Audio"
        '
        'gEspecial
        '
        Me.gEspecial.Controls.Add(Me.lblOverscan)
        Me.gEspecial.Controls.Add(Me.overscan)
        Me.gEspecial.Controls.Add(Me.showScript)
        Me.gEspecial.Controls.Add(Me.lP3)
        Me.gEspecial.Controls.Add(Me.principal3)
        Me.gEspecial.Controls.Add(Me.AviMonitor)
        Me.gEspecial.Controls.Add(Me.interlaced)
        Me.gEspecial.Controls.Add(Me.lP2)
        Me.gEspecial.Controls.Add(Me.principal2)
        Me.gEspecial.Controls.Add(Me.lP1)
        Me.gEspecial.Controls.Add(Me.principal1)
        Me.gEspecial.Controls.Add(Me.dualcore)
        Me.gEspecial.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gEspecial.Location = New System.Drawing.Point(8, 256)
        Me.gEspecial.Name = "gEspecial"
        Me.gEspecial.Size = New System.Drawing.Size(528, 150)
        Me.gEspecial.TabIndex = 58
        Me.gEspecial.TabStop = False
        Me.gEspecial.Text = "Outros"
        '
        'lblOverscan
        '
        Me.lblOverscan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOverscan.Location = New System.Drawing.Point(10, 25)
        Me.lblOverscan.Name = "lblOverscan"
        Me.lblOverscan.Size = New System.Drawing.Size(59, 21)
        Me.lblOverscan.TabIndex = 62
        Me.lblOverscan.Text = "Overscan"
        Me.lblOverscan.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'overscan
        '
        Me.overscan.BackColor = System.Drawing.Color.White
        Me.overscan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.overscan.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.overscan.Location = New System.Drawing.Point(75, 21)
        Me.overscan.Name = "overscan"
        Me.overscan.Size = New System.Drawing.Size(45, 21)
        Me.overscan.TabIndex = 61
        '
        'showScript
        '
        Me.showScript.AutoSize = True
        Me.showScript.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.showScript.Location = New System.Drawing.Point(16, 58)
        Me.showScript.Name = "showScript"
        Me.showScript.Size = New System.Drawing.Size(136, 18)
        Me.showScript.TabIndex = 51
        Me.showScript.Text = "Show AVISynth Script"
        Me.showScript.UseVisualStyleBackColor = True
        '
        'lP3
        '
        Me.lP3.Enabled = False
        Me.lP3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lP3.Location = New System.Drawing.Point(348, 118)
        Me.lP3.Name = "lP3"
        Me.lP3.Size = New System.Drawing.Size(41, 19)
        Me.lP3.TabIndex = 49
        Me.lP3.Text = "Outros"
        '
        'principal3
        '
        Me.principal3.BackColor = System.Drawing.Color.White
        Me.principal3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.principal3.Enabled = False
        Me.principal3.Location = New System.Drawing.Point(395, 115)
        Me.principal3.Name = "principal3"
        Me.principal3.Size = New System.Drawing.Size(107, 21)
        Me.principal3.TabIndex = 50
        '
        'AviMonitor
        '
        Me.AviMonitor.AutoSize = True
        Me.AviMonitor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AviMonitor.Location = New System.Drawing.Point(293, 58)
        Me.AviMonitor.Name = "AviMonitor"
        Me.AviMonitor.Size = New System.Drawing.Size(218, 18)
        Me.AviMonitor.TabIndex = 48
        Me.AviMonitor.Text = "AVISynth Monitor (  Encoding Preview )"
        Me.AviMonitor.UseVisualStyleBackColor = True
        '
        'interlaced
        '
        Me.interlaced.AutoSize = True
        Me.interlaced.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.interlaced.Location = New System.Drawing.Point(180, 58)
        Me.interlaced.Name = "interlaced"
        Me.interlaced.Size = New System.Drawing.Size(86, 18)
        Me.interlaced.TabIndex = 47
        Me.interlaced.Text = "Deinterlace"
        Me.interlaced.UseVisualStyleBackColor = True
        '
        'lP2
        '
        Me.lP2.Enabled = False
        Me.lP2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lP2.Location = New System.Drawing.Point(188, 118)
        Me.lP2.Name = "lP2"
        Me.lP2.Size = New System.Drawing.Size(33, 19)
        Me.lP2.TabIndex = 28
        Me.lP2.Text = "Audio"
        '
        'principal2
        '
        Me.principal2.BackColor = System.Drawing.Color.White
        Me.principal2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.principal2.Enabled = False
        Me.principal2.Location = New System.Drawing.Point(227, 116)
        Me.principal2.Name = "principal2"
        Me.principal2.Size = New System.Drawing.Size(107, 21)
        Me.principal2.TabIndex = 29
        '
        'lP1
        '
        Me.lP1.Enabled = False
        Me.lP1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lP1.Location = New System.Drawing.Point(24, 118)
        Me.lP1.Name = "lP1"
        Me.lP1.Size = New System.Drawing.Size(33, 19)
        Me.lP1.TabIndex = 26
        Me.lP1.Text = "Video"
        '
        'principal1
        '
        Me.principal1.BackColor = System.Drawing.Color.White
        Me.principal1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.principal1.Enabled = False
        Me.principal1.Location = New System.Drawing.Point(63, 115)
        Me.principal1.Name = "principal1"
        Me.principal1.Size = New System.Drawing.Size(107, 21)
        Me.principal1.TabIndex = 27
        '
        'dualcore
        '
        Me.dualcore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.dualcore.Location = New System.Drawing.Point(16, 91)
        Me.dualcore.Name = "dualcore"
        Me.dualcore.Size = New System.Drawing.Size(238, 18)
        Me.dualcore.TabIndex = 1
        Me.dualcore.Text = "Multi Core CPU"
        '
        'optionsAudio
        '
        Me.optionsAudio.Controls.Add(Me.LabelFunc)
        Me.optionsAudio.Controls.Add(Me.metodoUpmix)
        Me.optionsAudio.Controls.Add(Me.StereoUpmix)
        Me.optionsAudio.Controls.Add(Me.keepMatroska)
        Me.optionsAudio.Controls.Add(Me.Label18)
        Me.optionsAudio.Controls.Add(Me.dropABit)
        Me.optionsAudio.Controls.Add(Me.Label7)
        Me.optionsAudio.Controls.Add(Me.Button17)
        Me.optionsAudio.Controls.Add(Me.audioExterno)
        Me.optionsAudio.Controls.Add(Me.boostStereo)
        Me.optionsAudio.Controls.Add(Me.usarVDUB)
        Me.optionsAudio.Controls.Add(Me.volumeStereo)
        Me.optionsAudio.Controls.Add(Me.boostAC3)
        Me.optionsAudio.Controls.Add(Me.volumeAC3)
        Me.optionsAudio.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optionsAudio.Location = New System.Drawing.Point(8, 10)
        Me.optionsAudio.Name = "optionsAudio"
        Me.optionsAudio.Size = New System.Drawing.Size(528, 240)
        Me.optionsAudio.TabIndex = 57
        Me.optionsAudio.TabStop = False
        Me.optionsAudio.Text = "Audio"
        '
        'LabelFunc
        '
        Me.LabelFunc.Enabled = False
        Me.LabelFunc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LabelFunc.Location = New System.Drawing.Point(316, 114)
        Me.LabelFunc.Name = "LabelFunc"
        Me.LabelFunc.Size = New System.Drawing.Size(56, 21)
        Me.LabelFunc.TabIndex = 60
        Me.LabelFunc.Text = "Method"
        Me.LabelFunc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'metodoUpmix
        '
        Me.metodoUpmix.BackColor = System.Drawing.Color.White
        Me.metodoUpmix.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.metodoUpmix.Enabled = False
        Me.metodoUpmix.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.metodoUpmix.Items.AddRange(New Object() {"UpMixGeneral", "UpmixSOS", "UpMixMultisonic", "UpMixGerzen", "UpMixFarina", "UpMixJagger", "UpMixHeadphones"})
        Me.metodoUpmix.Location = New System.Drawing.Point(381, 111)
        Me.metodoUpmix.Name = "metodoUpmix"
        Me.metodoUpmix.Size = New System.Drawing.Size(121, 21)
        Me.metodoUpmix.TabIndex = 59
        '
        'StereoUpmix
        '
        Me.StereoUpmix.Enabled = False
        Me.StereoUpmix.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.StereoUpmix.Location = New System.Drawing.Point(16, 112)
        Me.StereoUpmix.Name = "StereoUpmix"
        Me.StereoUpmix.Size = New System.Drawing.Size(297, 18)
        Me.StereoUpmix.TabIndex = 58
        Me.StereoUpmix.Text = "Upmix Stereo 2.0 -> Dolby 5.1 ( By SampleUser1, SampleUser2 )"
        '
        'keepMatroska
        '
        Me.keepMatroska.BackColor = System.Drawing.SystemColors.Control
        Me.keepMatroska.Enabled = False
        Me.keepMatroska.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.keepMatroska.Location = New System.Drawing.Point(21, 298)
        Me.keepMatroska.Name = "keepMatroska"
        Me.keepMatroska.Size = New System.Drawing.Size(99, 18)
        Me.keepMatroska.TabIndex = 57
        Me.keepMatroska.Text = "(MKV) Keep Matroska original audio"
        Me.keepMatroska.UseVisualStyleBackColor = False
        Me.keepMatroska.Visible = False
        '
        'Label18
        '
        Me.Label18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label18.Location = New System.Drawing.Point(5, 72)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(80, 21)
        Me.Label18.TabIndex = 56
        Me.Label18.Text = "Audio bitrate"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dropABit
        '
        Me.dropABit.BackColor = System.Drawing.Color.White
        Me.dropABit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.dropABit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.dropABit.Items.AddRange(New Object() {"32", "40", "48", "56", "64", "80", "96", "112", "128", "160", "192", "224", "256", "320", "384", "448", "512", "576", "640", "753", "768", "900", "1100", "1500 "})
        Me.dropABit.Location = New System.Drawing.Point(96, 70)
        Me.dropABit.Name = "dropABit"
        Me.dropABit.Size = New System.Drawing.Size(62, 21)
        Me.dropABit.TabIndex = 55
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 30)
        Me.Label7.TabIndex = 54
        Me.Label7.Text = "Audio Externo  ( opcional )"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button17
        '
        Me.Button17.Image = CType(resources.GetObject("Button17.Image"), System.Drawing.Image)
        Me.Button17.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button17.Location = New System.Drawing.Point(430, 23)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(72, 23)
        Me.Button17.TabIndex = 53
        Me.Button17.Text = "Procurar"
        Me.Button17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'audioExterno
        '
        Me.audioExterno.BackColor = System.Drawing.Color.White
        Me.audioExterno.Location = New System.Drawing.Point(96, 24)
        Me.audioExterno.Name = "audioExterno"
        Me.audioExterno.ReadOnly = True
        Me.audioExterno.Size = New System.Drawing.Size(328, 20)
        Me.audioExterno.TabIndex = 52
        '
        'boostStereo
        '
        Me.boostStereo.BackColor = System.Drawing.SystemColors.Control
        Me.boostStereo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.boostStereo.Location = New System.Drawing.Point(16, 159)
        Me.boostStereo.Name = "boostStereo"
        Me.boostStereo.Size = New System.Drawing.Size(88, 16)
        Me.boostStereo.TabIndex = 51
        Me.boostStereo.Text = "Stereo Boost"
        Me.boostStereo.UseVisualStyleBackColor = False
        '
        'usarVDUB
        '
        Me.usarVDUB.Enabled = False
        Me.usarVDUB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.usarVDUB.Location = New System.Drawing.Point(197, 304)
        Me.usarVDUB.Name = "usarVDUB"
        Me.usarVDUB.Size = New System.Drawing.Size(116, 18)
        Me.usarVDUB.TabIndex = 0
        Me.usarVDUB.Text = "Usar VDUB para descomprirmir audio MP3 (->PCM)"
        '
        'volumeStereo
        '
        Me.volumeStereo.AutoSize = False
        Me.volumeStereo.Enabled = False
        Me.volumeStereo.LargeChange = 1
        Me.volumeStereo.Location = New System.Drawing.Point(134, 151)
        Me.volumeStereo.Minimum = 1
        Me.volumeStereo.Name = "volumeStereo"
        Me.volumeStereo.Size = New System.Drawing.Size(377, 32)
        Me.volumeStereo.TabIndex = 50
        Me.volumeStereo.Value = 3
        '
        'boostAC3
        '
        Me.boostAC3.BackColor = System.Drawing.SystemColors.Control
        Me.boostAC3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.boostAC3.Location = New System.Drawing.Point(16, 202)
        Me.boostAC3.Name = "boostAC3"
        Me.boostAC3.Size = New System.Drawing.Size(104, 16)
        Me.boostAC3.TabIndex = 49
        Me.boostAC3.Text = "Dolby AC3 Boost"
        Me.boostAC3.UseVisualStyleBackColor = False
        '
        'volumeAC3
        '
        Me.volumeAC3.AutoSize = False
        Me.volumeAC3.Enabled = False
        Me.volumeAC3.LargeChange = 1
        Me.volumeAC3.Location = New System.Drawing.Point(134, 198)
        Me.volumeAC3.Minimum = 1
        Me.volumeAC3.Name = "volumeAC3"
        Me.volumeAC3.Size = New System.Drawing.Size(377, 32)
        Me.volumeAC3.TabIndex = 48
        Me.volumeAC3.Value = 4
        '
        'TabLegendas
        '
        Me.TabLegendas.BackColor = System.Drawing.SystemColors.Control
        Me.TabLegendas.Controls.Add(Me.remItalics)
        Me.TabLegendas.Controls.Add(Me.srtCharset)
        Me.TabLegendas.Controls.Add(Me.lblCharset)
        Me.TabLegendas.Controls.Add(Me.btnDic)
        Me.TabLegendas.Controls.Add(Me.useDic)
        Me.TabLegendas.Controls.Add(Me.GroupBox11)
        Me.TabLegendas.Controls.Add(Me.legendasColadas)
        Me.TabLegendas.Controls.Add(Me.GroupBox3)
        Me.TabLegendas.Controls.Add(Me.fonteLegendas)
        Me.TabLegendas.Controls.Add(Me.Label10)
        Me.TabLegendas.Location = New System.Drawing.Point(4, 22)
        Me.TabLegendas.Name = "TabLegendas"
        Me.TabLegendas.Size = New System.Drawing.Size(544, 412)
        Me.TabLegendas.TabIndex = 2
        Me.TabLegendas.Text = "Legendas"
        '
        'remItalics
        '
        Me.remItalics.BackColor = System.Drawing.SystemColors.Control
        Me.remItalics.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.remItalics.Location = New System.Drawing.Point(12, 188)
        Me.remItalics.Name = "remItalics"
        Me.remItalics.Size = New System.Drawing.Size(150, 21)
        Me.remItalics.TabIndex = 46
        Me.remItalics.Text = "Remover italicos <I>...</I>"
        Me.remItalics.UseVisualStyleBackColor = False
        '
        'srtCharset
        '
        Me.srtCharset.BackColor = System.Drawing.Color.White
        Me.srtCharset.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.srtCharset.Items.AddRange(New Object() {"Afrikaans (af)", "Albanian (sq)", "Arabic (ar)", "Basque (eu)", "Bulgarian (bg)", "Byelorussian (be)", "Catalan (ca)", "Croatian (hr)", "Czech (cs)", "Danish (da)", "Dutch (nl)", "English (en)", "Esperanto (eo)", "Estonian (et)", "Faroese (fo)", "Finnish (fi)", "French (fr)", "Galician (gl)", "German (de)", "Greek (el)", "Hebrew (iw)", "Hungarian (hu)", "Icelandic (is)", "Inuit (Eskimo)", "Irish (ga)", "Italian (it)", "Japanese (ja)", "Korean (ko)", "Lapp", "Latvian (lv)", "Lithuanian (lt)", "Macedonian (mk)", "Maltese (mt)", "Norwegian (no)", "Polish (pl)", "Portuguese (pt)", "Romanian (ro)", "Russian (ru)", "Scottish (gd)", "Serbian (sr) cyrillic", "Serbian (sr) latin", "Slovak (sk)", "Slovenian (sl)", "Spanish (es)", "Swedish (sv)", "Turkish (tr)", "Ukrainian (uk)"})
        Me.srtCharset.Location = New System.Drawing.Point(376, 15)
        Me.srtCharset.Name = "srtCharset"
        Me.srtCharset.Size = New System.Drawing.Size(135, 21)
        Me.srtCharset.TabIndex = 45
        '
        'lblCharset
        '
        Me.lblCharset.BackColor = System.Drawing.SystemColors.Control
        Me.lblCharset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCharset.Location = New System.Drawing.Point(322, 18)
        Me.lblCharset.Name = "lblCharset"
        Me.lblCharset.Size = New System.Drawing.Size(51, 17)
        Me.lblCharset.TabIndex = 44
        Me.lblCharset.Text = "Charset"
        '
        'btnDic
        '
        Me.btnDic.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDic.Location = New System.Drawing.Point(442, 211)
        Me.btnDic.Name = "btnDic"
        Me.btnDic.Size = New System.Drawing.Size(90, 23)
        Me.btnDic.TabIndex = 43
        Me.btnDic.Text = "Dicionário"
        Me.btnDic.UseVisualStyleBackColor = True
        '
        'useDic
        '
        Me.useDic.BackColor = System.Drawing.SystemColors.Control
        Me.useDic.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.useDic.Location = New System.Drawing.Point(12, 211)
        Me.useDic.Name = "useDic"
        Me.useDic.Size = New System.Drawing.Size(203, 21)
        Me.useDic.TabIndex = 42
        Me.useDic.Text = "Aplicar dicionário às legendas"
        Me.useDic.UseVisualStyleBackColor = False
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label17)
        Me.GroupBox11.Controls.Add(Me.tamanhoCaixa)
        Me.GroupBox11.Controls.Add(Me.Label16)
        Me.GroupBox11.Controls.Add(Me.Mkc_ColorCombobox2)
        Me.GroupBox11.Controls.Add(Me.Label14)
        Me.GroupBox11.Controls.Add(Me.Mkc_ColorCombobox1)
        Me.GroupBox11.Controls.Add(Me.Label4)
        Me.GroupBox11.Controls.Add(Me.Label3)
        Me.GroupBox11.Controls.Add(Me.margem)
        Me.GroupBox11.Controls.Add(Me.subsize)
        Me.GroupBox11.Controls.Add(Me.alinhamentoVertical)
        Me.GroupBox11.Controls.Add(Me.alinhamentoHorizontal)
        Me.GroupBox11.Controls.Add(Me.Label13)
        Me.GroupBox11.Controls.Add(Me.Label12)
        Me.GroupBox11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox11.Location = New System.Drawing.Point(8, 240)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(528, 156)
        Me.GroupBox11.TabIndex = 41
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Propriedades"
        '
        'Label17
        '
        Me.Label17.Enabled = False
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label17.Location = New System.Drawing.Point(364, 30)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(93, 18)
        Me.Label17.TabIndex = 24
        Me.Label17.Text = "Tamanho da caixa"
        '
        'tamanhoCaixa
        '
        Me.tamanhoCaixa.BackColor = System.Drawing.Color.White
        Me.tamanhoCaixa.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tamanhoCaixa.Enabled = False
        Me.tamanhoCaixa.Location = New System.Drawing.Point(463, 27)
        Me.tamanhoCaixa.Name = "tamanhoCaixa"
        Me.tamanhoCaixa.Size = New System.Drawing.Size(40, 21)
        Me.tamanhoCaixa.TabIndex = 25
        '
        'Label16
        '
        Me.Label16.Enabled = False
        Me.Label16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label16.Location = New System.Drawing.Point(268, 109)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(79, 19)
        Me.Label16.TabIndex = 23
        Me.Label16.Text = "Cor da Caixa"
        '
        'Mkc_ColorCombobox2
        '
        Me.Mkc_ColorCombobox2.ColorType = mkc_ColorCombobox.mkc_ColorCombobox.ColorEnum.StandardColors
        Me.Mkc_ColorCombobox2.Enabled = False
        Me.Mkc_ColorCombobox2.FocusStyle = mkc_ColorCombobox.mkc_ColorCombobox.FocusStyleEnum.FullDropDown
        Me.Mkc_ColorCombobox2.Location = New System.Drawing.Point(353, 106)
        Me.Mkc_ColorCombobox2.Name = "Mkc_ColorCombobox2"
        Me.Mkc_ColorCombobox2.SelectedColor = System.Drawing.Color.Empty
        Me.Mkc_ColorCombobox2.Size = New System.Drawing.Size(150, 24)
        Me.Mkc_ColorCombobox2.TabIndex = 22
        '
        'Label14
        '
        Me.Label14.Enabled = False
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label14.Location = New System.Drawing.Point(16, 109)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 19)
        Me.Label14.TabIndex = 21
        Me.Label14.Text = "Cor da fonte"
        '
        'Mkc_ColorCombobox1
        '
        Me.Mkc_ColorCombobox1.ColorType = mkc_ColorCombobox.mkc_ColorCombobox.ColorEnum.StandardColors
        Me.Mkc_ColorCombobox1.Enabled = False
        Me.Mkc_ColorCombobox1.FocusStyle = mkc_ColorCombobox.mkc_ColorCombobox.FocusStyleEnum.FullDropDown
        Me.Mkc_ColorCombobox1.Location = New System.Drawing.Point(86, 106)
        Me.Mkc_ColorCombobox1.Name = "Mkc_ColorCombobox1"
        Me.Mkc_ColorCombobox1.SelectedColor = System.Drawing.Color.Empty
        Me.Mkc_ColorCombobox1.Size = New System.Drawing.Size(150, 24)
        Me.Mkc_ColorCombobox1.TabIndex = 20
        '
        'Label4
        '
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(16, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 19)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Margem inferior"
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(191, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(91, 18)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Tamanho da fonte"
        '
        'Label13
        '
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label13.Location = New System.Drawing.Point(16, 70)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(111, 19)
        Me.Label13.TabIndex = 18
        Me.Label13.Text = "Alinhamento horizontal"
        '
        'Label12
        '
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label12.Location = New System.Drawing.Point(297, 69)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(96, 19)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "Alinhamento vertical"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.ficheiroFonte)
        Me.GroupBox3.Controls.Add(Me.exemploFonte)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(12, 43)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(528, 113)
        Me.GroupBox3.TabIndex = 15
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Exemplo de estilo da Fonte"
        '
        'ficheiroFonte
        '
        Me.ficheiroFonte.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ficheiroFonte.Location = New System.Drawing.Point(8, 58)
        Me.ficheiroFonte.Name = "ficheiroFonte"
        Me.ficheiroFonte.Size = New System.Drawing.Size(512, 32)
        Me.ficheiroFonte.TabIndex = 18
        Me.ficheiroFonte.Text = "System Font :"
        '
        'exemploFonte
        '
        Me.exemploFonte.Location = New System.Drawing.Point(8, 27)
        Me.exemploFonte.Name = "exemploFonte"
        Me.exemploFonte.Size = New System.Drawing.Size(512, 24)
        Me.exemploFonte.TabIndex = 17
        Me.exemploFonte.Text = "AVI2ISO Sample Author (aka SAMPLE)"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Location = New System.Drawing.Point(16, 18)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(63, 16)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Fonte a usar "
        '
        'TabMenus
        '
        Me.TabMenus.BackColor = System.Drawing.SystemColors.Control
        Me.TabMenus.Controls.Add(Me.GroupBox17)
        Me.TabMenus.Controls.Add(Me.RadioButton4)
        Me.TabMenus.Controls.Add(Me.series)
        Me.TabMenus.Controls.Add(Me.incluirUserCaps)
        Me.TabMenus.Controls.Add(Me.Button18)
        Me.TabMenus.Controls.Add(Me.Label19)
        Me.TabMenus.Controls.Add(Me.userTempo)
        Me.TabMenus.Location = New System.Drawing.Point(4, 22)
        Me.TabMenus.Name = "TabMenus"
        Me.TabMenus.Size = New System.Drawing.Size(544, 412)
        Me.TabMenus.TabIndex = 4
        Me.TabMenus.Text = "Menus/Capítulos"
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.mnuCaps)
        Me.GroupBox17.Controls.Add(Me.construirMenus)
        Me.GroupBox17.Controls.Add(Me.Label9)
        Me.GroupBox17.Controls.Add(Me.TextBox4)
        Me.GroupBox17.Controls.Add(Me.Button11)
        Me.GroupBox17.Controls.Add(Me.Label5)
        Me.GroupBox17.Controls.Add(Me.TextBox2)
        Me.GroupBox17.Controls.Add(Me.Button10)
        Me.GroupBox17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox17.Location = New System.Drawing.Point(12, 36)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(518, 195)
        Me.GroupBox17.TabIndex = 55
        Me.GroupBox17.TabStop = False
        '
        'mnuCaps
        '
        Me.mnuCaps.AutoSize = True
        Me.mnuCaps.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.mnuCaps.Location = New System.Drawing.Point(6, 151)
        Me.mnuCaps.Name = "mnuCaps"
        Me.mnuCaps.Size = New System.Drawing.Size(165, 18)
        Me.mnuCaps.TabIndex = 44
        Me.mnuCaps.Text = "Ajustar capítulos para séries"
        Me.mnuCaps.UseVisualStyleBackColor = True
        '
        'construirMenus
        '
        Me.construirMenus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.construirMenus.Location = New System.Drawing.Point(203, 143)
        Me.construirMenus.Name = "construirMenus"
        Me.construirMenus.Size = New System.Drawing.Size(109, 38)
        Me.construirMenus.TabIndex = 43
        Me.construirMenus.Text = "Personalizar menus"
        '
        'Label9
        '
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Location = New System.Drawing.Point(8, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(200, 16)
        Me.Label9.TabIndex = 42
        Me.Label9.Text = "Caminho completo do Menu de Capa"
        '
        'Button11
        '
        Me.Button11.ForeColor = System.Drawing.Color.Blue
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button11.Location = New System.Drawing.Point(436, 37)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(72, 23)
        Me.Button11.TabIndex = 41
        Me.Button11.Text = "Procurar"
        Me.Button11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(5, 85)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(280, 16)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "Caminho completo do Menu de capítulos"
        '
        'Button10
        '
        Me.Button10.ForeColor = System.Drawing.Color.Blue
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button10.Location = New System.Drawing.Point(436, 102)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(72, 23)
        Me.Button10.TabIndex = 37
        Me.Button10.Text = "Procurar"
        Me.Button10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton4.Location = New System.Drawing.Point(8, 12)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(89, 18)
        Me.RadioButton4.TabIndex = 52
        Me.RadioButton4.Text = "DVD Menus"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'series
        '
        Me.series.AutoSize = True
        Me.series.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.series.Location = New System.Drawing.Point(8, 318)
        Me.series.Name = "series"
        Me.series.Size = New System.Drawing.Size(278, 18)
        Me.series.TabIndex = 51
        Me.series.Text = "Inserir capítulos para séries / episódios ( sem menu )"
        Me.series.UseVisualStyleBackColor = True
        '
        'incluirUserCaps
        '
        Me.incluirUserCaps.AutoSize = True
        Me.incluirUserCaps.Checked = True
        Me.incluirUserCaps.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.incluirUserCaps.Location = New System.Drawing.Point(8, 267)
        Me.incluirUserCaps.Name = "incluirUserCaps"
        Me.incluirUserCaps.Size = New System.Drawing.Size(142, 18)
        Me.incluirUserCaps.TabIndex = 50
        Me.incluirUserCaps.TabStop = True
        Me.incluirUserCaps.Text = "Inserir capítulos a cada"
        Me.incluirUserCaps.UseVisualStyleBackColor = True
        '
        'Button18
        '
        Me.Button18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button18.Location = New System.Drawing.Point(405, 359)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(115, 27)
        Me.Button18.TabIndex = 48
        Me.Button18.Text = "Editar capítulos"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label19.Location = New System.Drawing.Point(222, 270)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(42, 18)
        Me.Label19.TabIndex = 47
        Me.Label19.Text = "minutos"
        '
        'userTempo
        '
        Me.userTempo.BackColor = System.Drawing.Color.White
        Me.userTempo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.userTempo.Items.AddRange(New Object() {"1", "5", "10", "15", "20", "30"})
        Me.userTempo.Location = New System.Drawing.Point(173, 267)
        Me.userTempo.Name = "userTempo"
        Me.userTempo.Size = New System.Drawing.Size(43, 21)
        Me.userTempo.TabIndex = 45
        '
        'TabAuthoring
        '
        Me.TabAuthoring.BackColor = System.Drawing.SystemColors.Control
        Me.TabAuthoring.Controls.Add(Me.GroupBox13)
        Me.TabAuthoring.Controls.Add(Me.gravacao)
        Me.TabAuthoring.Location = New System.Drawing.Point(4, 22)
        Me.TabAuthoring.Name = "TabAuthoring"
        Me.TabAuthoring.Size = New System.Drawing.Size(544, 412)
        Me.TabAuthoring.TabIndex = 3
        Me.TabAuthoring.Text = "Authoring"
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.fazerMultiplex)
        Me.GroupBox13.Controls.Add(Me.DVDAuthoring)
        Me.GroupBox13.Controls.Add(Me.fazerISO)
        Me.GroupBox13.Controls.Add(Me.burn)
        Me.GroupBox13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox13.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(528, 120)
        Me.GroupBox13.TabIndex = 49
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Authoring"
        '
        'gravacao
        '
        Me.gravacao.Controls.Add(Me.UseNero)
        Me.gravacao.Controls.Add(Me.useImgBurn)
        Me.gravacao.Controls.Add(Me.Label15)
        Me.gravacao.Controls.Add(Me.velocidade)
        Me.gravacao.Controls.Add(Me.DVDRW)
        Me.gravacao.Controls.Add(Me.DVDDrives)
        Me.gravacao.Enabled = False
        Me.gravacao.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gravacao.Location = New System.Drawing.Point(8, 160)
        Me.gravacao.Name = "gravacao"
        Me.gravacao.Size = New System.Drawing.Size(528, 236)
        Me.gravacao.TabIndex = 46
        Me.gravacao.TabStop = False
        Me.gravacao.Text = "Gravação do DVD"
        '
        'Label15
        '
        Me.Label15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label15.Location = New System.Drawing.Point(18, 44)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(56, 24)
        Me.Label15.TabIndex = 45
        Me.Label15.Text = "Velocidade"
        '
        'TabLog
        '
        Me.TabLog.BackColor = System.Drawing.SystemColors.Control
        Me.TabLog.Controls.Add(Me.ProgressBar1)
        Me.TabLog.Controls.Add(Me.statusLista)
        Me.TabLog.Location = New System.Drawing.Point(4, 22)
        Me.TabLog.Name = "TabLog"
        Me.TabLog.Size = New System.Drawing.Size(544, 412)
        Me.TabLog.TabIndex = 1
        Me.TabLog.Text = "Relatório"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 380)
        Me.ProgressBar1.Maximum = 10
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(528, 23)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 4
        '
        'GSPOT
        '
        Me.GSPOT.Location = New System.Drawing.Point(108, 549)
        Me.GSPOT.Multiline = True
        Me.GSPOT.Name = "GSPOT"
        Me.GSPOT.Size = New System.Drawing.Size(84, 29)
        Me.GSPOT.TabIndex = 19
        '
        'donate
        '
        Me.donate.Location = New System.Drawing.Point(726, 604)
        Me.donate.Multiline = True
        Me.donate.Name = "donate"
        Me.donate.Size = New System.Drawing.Size(88, 28)
        Me.donate.TabIndex = 22
        Me.donate.Text = resources.GetString("donate.Text")
        '
        'subStyle
        '
        Me.subStyle.Location = New System.Drawing.Point(791, 568)
        Me.subStyle.Multiline = True
        Me.subStyle.Name = "subStyle"
        Me.subStyle.Size = New System.Drawing.Size(88, 32)
        Me.subStyle.TabIndex = 23
        Me.subStyle.Text = resources.GetString("subStyle.Text")
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox4.Controls.Add(Me.Splitter1)
        Me.GroupBox4.Controls.Add(Me.jobsList)
        Me.GroupBox4.Controls.Add(Me.txtBitrateJobs)
        Me.GroupBox4.Controls.Add(Me.jobsMenu)
        Me.GroupBox4.Controls.Add(Me.lblJobsBitrate)
        Me.GroupBox4.Controls.Add(Me.delJob)
        Me.GroupBox4.Controls.Add(Me.joinQLabel)
        Me.GroupBox4.Controls.Add(Me.addJob)
        Me.GroupBox4.Controls.Add(Me.Button12)
        Me.GroupBox4.Controls.Add(Me.JoinQFactor)
        Me.GroupBox4.Controls.Add(Me.JuntarJobs)
        Me.GroupBox4.Controls.Add(Me.menuDefs)
        Me.GroupBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox4.Location = New System.Drawing.Point(690, 31)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(153, 360)
        Me.GroupBox4.TabIndex = 26
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Lista de Jobs"
        '
        'Splitter1
        '
        Me.Splitter1.Cursor = System.Windows.Forms.Cursors.NoMoveVert
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(3, 188)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(147, 3)
        Me.Splitter1.TabIndex = 52
        Me.Splitter1.TabStop = False
        '
        'txtBitrateJobs
        '
        Me.txtBitrateJobs.Enabled = False
        Me.txtBitrateJobs.Location = New System.Drawing.Point(220, 284)
        Me.txtBitrateJobs.Name = "txtBitrateJobs"
        Me.txtBitrateJobs.Size = New System.Drawing.Size(35, 20)
        Me.txtBitrateJobs.TabIndex = 47
        '
        'jobsMenu
        '
        Me.jobsMenu.BackColor = System.Drawing.SystemColors.Control
        Me.jobsMenu.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.jobsMenu.Location = New System.Drawing.Point(6, 326)
        Me.jobsMenu.Name = "jobsMenu"
        Me.jobsMenu.Size = New System.Drawing.Size(74, 16)
        Me.jobsMenu.TabIndex = 50
        Me.jobsMenu.Text = "Join Menu"
        Me.jobsMenu.UseVisualStyleBackColor = False
        '
        'lblJobsBitrate
        '
        Me.lblJobsBitrate.BackColor = System.Drawing.SystemColors.Control
        Me.lblJobsBitrate.Enabled = False
        Me.lblJobsBitrate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblJobsBitrate.Location = New System.Drawing.Point(217, 262)
        Me.lblJobsBitrate.Name = "lblJobsBitrate"
        Me.lblJobsBitrate.Size = New System.Drawing.Size(53, 19)
        Me.lblJobsBitrate.TabIndex = 46
        Me.lblJobsBitrate.Text = "Avg Bitrate"
        '
        'joinQLabel
        '
        Me.joinQLabel.AutoSize = True
        Me.joinQLabel.Enabled = False
        Me.joinQLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.joinQLabel.Location = New System.Drawing.Point(10, 257)
        Me.joinQLabel.Name = "joinQLabel"
        Me.joinQLabel.Size = New System.Drawing.Size(67, 13)
        Me.joinQLabel.TabIndex = 49
        Me.joinQLabel.Text = "Ratio Quality"
        '
        'JoinQFactor
        '
        Me.JoinQFactor.Enabled = False
        Me.JoinQFactor.Location = New System.Drawing.Point(13, 275)
        Me.JoinQFactor.Maximum = 1
        Me.JoinQFactor.Minimum = -40
        Me.JoinQFactor.Name = "JoinQFactor"
        Me.JoinQFactor.Size = New System.Drawing.Size(111, 45)
        Me.JoinQFactor.SmallChange = 10
        Me.JoinQFactor.TabIndex = 48
        Me.JoinQFactor.TickFrequency = 11
        Me.JoinQFactor.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.JoinQFactor.Value = -10
        '
        'JuntarJobs
        '
        Me.JuntarJobs.BackColor = System.Drawing.SystemColors.Control
        Me.JuntarJobs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.JuntarJobs.Location = New System.Drawing.Point(6, 228)
        Me.JuntarJobs.Name = "JuntarJobs"
        Me.JuntarJobs.Size = New System.Drawing.Size(122, 26)
        Me.JuntarJobs.TabIndex = 36
        Me.JuntarJobs.Text = "Join Jobs"
        Me.JuntarJobs.UseVisualStyleBackColor = False
        '
        'menuDefs
        '
        Me.menuDefs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.menuDefs.Location = New System.Drawing.Point(86, 322)
        Me.menuDefs.Name = "menuDefs"
        Me.menuDefs.Size = New System.Drawing.Size(46, 22)
        Me.menuDefs.TabIndex = 53
        Me.menuDefs.Text = "Defs"
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 472)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(686, 32)
        Me.StatusBar1.TabIndex = 28
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Text = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 97
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Text = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 550
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 50
        '
        'VIDEOMUX
        '
        Me.VIDEOMUX.Location = New System.Drawing.Point(791, 530)
        Me.VIDEOMUX.Multiline = True
        Me.VIDEOMUX.Name = "VIDEOMUX"
        Me.VIDEOMUX.Size = New System.Drawing.Size(88, 32)
        Me.VIDEOMUX.TabIndex = 36
        Me.VIDEOMUX.Text = resources.GetString("VIDEOMUX.Text")
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.temporarios)
        Me.GroupBox10.Controls.Add(Me.shutdown)
        Me.GroupBox10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox10.Location = New System.Drawing.Point(690, 393)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(153, 61)
        Me.GroupBox10.TabIndex = 37
        Me.GroupBox10.TabStop = False
        '
        'prioridade1
        '
        Me.prioridade1.BackColor = System.Drawing.Color.White
        Me.prioridade1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.prioridade1.Location = New System.Drawing.Point(208, 24)
        Me.prioridade1.Name = "prioridade1"
        Me.prioridade1.Size = New System.Drawing.Size(88, 21)
        Me.prioridade1.TabIndex = 25
        '
        'languageText
        '
        Me.languageText.Location = New System.Drawing.Point(448, 549)
        Me.languageText.Multiline = True
        Me.languageText.Name = "languageText"
        Me.languageText.Size = New System.Drawing.Size(84, 29)
        Me.languageText.TabIndex = 40
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripSeparator1, Me.ToolStripButton4, Me.ToolStripButton2})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(686, 25)
        Me.ToolStrip1.TabIndex = 41
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(65, 22)
        Me.ToolStripButton1.Text = "Imagem"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(96, 22)
        Me.ToolStripButton4.Text = "Configurações"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(106, 22)
        Me.ToolStripButton2.Text = "AVI2ISO Update"
        Me.ToolStripButton2.Visible = False
        '
        'DVDFullMenus
        '
        Me.DVDFullMenus.Location = New System.Drawing.Point(469, 600)
        Me.DVDFullMenus.Multiline = True
        Me.DVDFullMenus.Name = "DVDFullMenus"
        Me.DVDFullMenus.Size = New System.Drawing.Size(103, 32)
        Me.DVDFullMenus.TabIndex = 42
        Me.DVDFullMenus.Text = resources.GetString("DVDFullMenus.Text")
        '
        'Button14
        '
        Me.Button14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button14.Location = New System.Drawing.Point(8, 108)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(80, 23)
        Me.Button14.TabIndex = 43
        Me.Button14.Text = "Limpar Form"
        '
        'Timer2
        '
        Me.Timer2.Enabled = True
        Me.Timer2.Interval = 40
        '
        'SubXML_Other
        '
        Me.SubXML_Other.Location = New System.Drawing.Point(598, 630)
        Me.SubXML_Other.Multiline = True
        Me.SubXML_Other.Name = "SubXML_Other"
        Me.SubXML_Other.Size = New System.Drawing.Size(122, 40)
        Me.SubXML_Other.TabIndex = 44
        Me.SubXML_Other.Text = resources.GetString("SubXML_Other.Text")
        '
        'DVDMultiJobs
        '
        Me.DVDMultiJobs.Location = New System.Drawing.Point(108, 658)
        Me.DVDMultiJobs.Multiline = True
        Me.DVDMultiJobs.Name = "DVDMultiJobs"
        Me.DVDMultiJobs.Size = New System.Drawing.Size(245, 32)
        Me.DVDMultiJobs.TabIndex = 45
        Me.DVDMultiJobs.Text = resources.GetString("DVDMultiJobs.Text")
        '
        'muxman
        '
        Me.muxman.Location = New System.Drawing.Point(763, 669)
        Me.muxman.Multiline = True
        Me.muxman.Name = "muxman"
        Me.muxman.Size = New System.Drawing.Size(103, 32)
        Me.muxman.TabIndex = 46
        Me.muxman.Text = resources.GetString("muxman.Text")
        '
        'UpmixBat
        '
        Me.UpmixBat.Location = New System.Drawing.Point(554, 549)
        Me.UpmixBat.Multiline = True
        Me.UpmixBat.Name = "UpmixBat"
        Me.UpmixBat.Size = New System.Drawing.Size(103, 32)
        Me.UpmixBat.TabIndex = 47
        Me.UpmixBat.Text = resources.GetString("UpmixBat.Text")
        '
        'VSO_TEMPLATE
        '
        Me.VSO_TEMPLATE.Location = New System.Drawing.Point(12, 592)
        Me.VSO_TEMPLATE.Multiline = True
        Me.VSO_TEMPLATE.Name = "VSO_TEMPLATE"
        Me.VSO_TEMPLATE.Size = New System.Drawing.Size(81, 32)
        Me.VSO_TEMPLATE.TabIndex = 48
        Me.VSO_TEMPLATE.Text = resources.GetString("VSO_TEMPLATE.Text")
        '
        'mapAAC
        '
        Me.mapAAC.Location = New System.Drawing.Point(429, 510)
        Me.mapAAC.Multiline = True
        Me.mapAAC.Name = "mapAAC"
        Me.mapAAC.Size = New System.Drawing.Size(103, 32)
        Me.mapAAC.TabIndex = 49
        Me.mapAAC.Text = resources.GetString("mapAAC.Text")
        '
        'mkvINFO
        '
        Me.mkvINFO.Location = New System.Drawing.Point(124, 510)
        Me.mkvINFO.Multiline = True
        Me.mkvINFO.Name = "mkvINFO"
        Me.mkvINFO.Size = New System.Drawing.Size(84, 29)
        Me.mkvINFO.TabIndex = 50
        '
        'Button19
        '
        Me.Button19.BackgroundImage = My.Resources.Resources.FLGPORT
        Me.Button19.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Button19.Location = New System.Drawing.Point(53, 424)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(37, 37)
        Me.Button19.TabIndex = 38
        Me.Button19.UseVisualStyleBackColor = True
        '
        'Button20
        '
        Me.Button20.BackgroundImage = My.Resources.Resources.FLGUK
        Me.Button20.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Button20.Location = New System.Drawing.Point(8, 424)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(37, 37)
        Me.Button20.TabIndex = 39
        Me.Button20.UseVisualStyleBackColor = True
        '
        'SubsXML
        '
        Me.SubsXML.Location = New System.Drawing.Point(578, 584)
        Me.SubsXML.Multiline = True
        Me.SubsXML.Name = "SubsXML"
        Me.SubsXML.Size = New System.Drawing.Size(108, 42)
        Me.SubsXML.TabIndex = 51
        Me.SubsXML.Text = resources.GetString("SubsXML.Text")
        '
        'DVDJobsMenu
        '
        Me.DVDJobsMenu.Location = New System.Drawing.Point(456, 647)
        Me.DVDJobsMenu.Multiline = True
        Me.DVDJobsMenu.Name = "DVDJobsMenu"
        Me.DVDJobsMenu.Size = New System.Drawing.Size(103, 32)
        Me.DVDJobsMenu.TabIndex = 52
        Me.DVDJobsMenu.Text = resources.GetString("DVDJobsMenu.Text")
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(686, 504)
        Me.Controls.Add(Me.DVDJobsMenu)
        Me.Controls.Add(Me.SubsXML)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.legendasDivX)
        Me.Controls.Add(Me.mkvINFO)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.mapAAC)
        Me.Controls.Add(Me.Button20)
        Me.Controls.Add(Me.VSO_TEMPLATE)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.UpmixBat)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.muxman)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.BaloonToolTip1)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.DVDMultiJobs)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.SubXML_Other)
        Me.Controls.Add(Me.SubXML)
        Me.Controls.Add(Me.DVDFullMenus)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.languageText)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.VIDEOMUX)
        Me.Controls.Add(Me.subStyle)
        Me.Controls.Add(Me.donate)
        Me.Controls.Add(Me.GSPOT)
        Me.Controls.Add(Me.legenda)
        Me.Controls.Add(Me.DVDChapters)
        Me.Controls.Add(Me.MPEG)
        Me.Controls.Add(Me.AVIMUX)
        Me.Controls.Add(Me.iso)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.jobsPanel)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.TabProgramMain)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox5)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "AVI2ISO Version 2.09.00"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.TabProgramMain.ResumeLayout(False)
        Me.TabInputs.ResumeLayout(False)
        Me.TabCodificacao1.ResumeLayout(False)
        Me.TabCodificacao1.PerformLayout()
        Me.grupoPassagens.ResumeLayout(False)
        Me.TabEncodersOptions.ResumeLayout(False)
        Me.TabCCE.ResumeLayout(False)
        Me.TabCCE.PerformLayout()
        Me.TabQuENC.ResumeLayout(False)
        Me.TabQuENC.PerformLayout()
        Me.TabHCEnc.ResumeLayout(False)
        Me.TabHCEnc.PerformLayout()
        Me.TabVSO.ResumeLayout(False)
        Me.TabVSO.PerformLayout()
        Me.TabFFMPEG.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.TabCodificacao2.ResumeLayout(False)
        Me.gEspecial.ResumeLayout(False)
        Me.gEspecial.PerformLayout()
        Me.optionsAudio.ResumeLayout(False)
        Me.optionsAudio.PerformLayout()
        CType(Me.volumeStereo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.volumeAC3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabLegendas.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.TabMenus.ResumeLayout(False)
        Me.TabMenus.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.TabAuthoring.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.gravacao.ResumeLayout(False)
        Me.TabLog.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.JoinQFactor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox10.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
