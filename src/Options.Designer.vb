Partial Class Options
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents automatic As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dar As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents resolution As System.Windows.Forms.TextBox
    Friend WithEvents fps As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents sugestao As System.Windows.Forms.RadioButton
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents reset As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents brilho As System.Windows.Forms.TrackBar
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cont As System.Windows.Forms.TrackBar
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents sat As System.Windows.Forms.TrackBar
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents hue As System.Windows.Forms.TrackBar
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents denoiser As System.Windows.Forms.ComboBox
    Friend WithEvents activarCores As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents activarDenoisers As System.Windows.Forms.CheckBox
    Friend WithEvents anamorfico As System.Windows.Forms.RadioButton
    Friend WithEvents suggestion As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Options))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.suggestion = New System.Windows.Forms.TextBox
        Me.fps = New System.Windows.Forms.TextBox
        Me.resolution = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.anamorfico = New System.Windows.Forms.RadioButton
        Me.sugestao = New System.Windows.Forms.RadioButton
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.activarCores = New System.Windows.Forms.CheckBox
        Me.reset = New System.Windows.Forms.Button
        Me.brilho = New System.Windows.Forms.TrackBar
        Me.cont = New System.Windows.Forms.TrackBar
        Me.sat = New System.Windows.Forms.TrackBar
        Me.hue = New System.Windows.Forms.TrackBar
        Me.activarDenoisers = New System.Windows.Forms.CheckBox
        Me.denoiser = New System.Windows.Forms.ComboBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.dar = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.automatic = New System.Windows.Forms.RadioButton
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox1.SuspendLayout()
        CType(Me.brilho, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cont, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.suggestion)
        Me.GroupBox1.Controls.Add(Me.fps)
        Me.GroupBox1.Controls.Add(Me.resolution)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 168)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Informação do Vídeo"
        '
        'suggestion
        '
        Me.suggestion.BackColor = System.Drawing.Color.White
        Me.suggestion.Location = New System.Drawing.Point(120, 56)
        Me.suggestion.Multiline = True
        Me.suggestion.Name = "suggestion"
        Me.suggestion.ReadOnly = True
        Me.suggestion.Size = New System.Drawing.Size(312, 96)
        Me.suggestion.TabIndex = 5
        '
        'fps
        '
        Me.fps.BackColor = System.Drawing.Color.White
        Me.fps.Location = New System.Drawing.Point(224, 24)
        Me.fps.Name = "fps"
        Me.fps.ReadOnly = True
        Me.fps.Size = New System.Drawing.Size(48, 20)
        Me.fps.TabIndex = 4
        Me.fps.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'resolution
        '
        Me.resolution.BackColor = System.Drawing.Color.White
        Me.resolution.Location = New System.Drawing.Point(88, 24)
        Me.resolution.Name = "resolution"
        Me.resolution.ReadOnly = True
        Me.resolution.Size = New System.Drawing.Size(70, 20)
        Me.resolution.TabIndex = 3
        Me.resolution.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Location = New System.Drawing.Point(16, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Definições actuais :"
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(184, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "FPS :"
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(16, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Resolução :"
        '
        'anamorfico
        '
        Me.anamorfico.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.anamorfico.Location = New System.Drawing.Point(16, 288)
        Me.anamorfico.Name = "anamorfico"
        Me.anamorfico.Size = New System.Drawing.Size(168, 24)
        Me.anamorfico.TabIndex = 1
        Me.anamorfico.Text = "16:9 com barras"
        '
        'sugestao
        '
        Me.sugestao.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.sugestao.Location = New System.Drawing.Point(16, 247)
        Me.sugestao.Name = "sugestao"
        Me.sugestao.Size = New System.Drawing.Size(216, 24)
        Me.sugestao.TabIndex = 2
        Me.sugestao.Text = "4:3 com barras ( recomendado )"
        '
        'Button1
        '
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button1.Location = New System.Drawing.Point(112, 432)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "OK"
        '
        'Button2
        '
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button2.Location = New System.Drawing.Point(272, 432)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "Cancelar"
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button3.Location = New System.Drawing.Point(345, 329)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(95, 26)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "Preview"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 8000
        Me.ToolTip1.InitialDelay = 100
        Me.ToolTip1.ReshowDelay = 100
        '
        'activarCores
        '
        Me.activarCores.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.activarCores.Location = New System.Drawing.Point(16, 32)
        Me.activarCores.Name = "activarCores"
        Me.activarCores.Size = New System.Drawing.Size(184, 24)
        Me.activarCores.TabIndex = 26
        Me.activarCores.Text = "Activar processamento das cores"
        Me.ToolTip1.SetToolTip(Me.activarCores, "Torna as cores mais vivas")
        '
        'reset
        '
        Me.reset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.reset.Location = New System.Drawing.Point(328, 32)
        Me.reset.Name = "reset"
        Me.reset.Size = New System.Drawing.Size(96, 23)
        Me.reset.TabIndex = 23
        Me.reset.Text = "Reset Defaults"
        '
        'brilho
        '
        Me.brilho.AutoSize = False
        Me.brilho.Location = New System.Drawing.Point(112, 144)
        Me.brilho.Minimum = -10
        Me.brilho.Name = "brilho"
        Me.brilho.Size = New System.Drawing.Size(320, 32)
        Me.brilho.TabIndex = 21
        '
        'cont
        '
        Me.cont.AutoSize = False
        Me.cont.LargeChange = 1
        Me.cont.Location = New System.Drawing.Point(112, 176)
        Me.cont.Maximum = 15
        Me.cont.Name = "cont"
        Me.cont.Size = New System.Drawing.Size(320, 32)
        Me.cont.TabIndex = 19
        Me.cont.Value = 1
        '
        'sat
        '
        Me.sat.AutoSize = False
        Me.sat.Location = New System.Drawing.Point(112, 112)
        Me.sat.Maximum = 25
        Me.sat.Minimum = 10
        Me.sat.Name = "sat"
        Me.sat.Size = New System.Drawing.Size(320, 32)
        Me.sat.TabIndex = 17
        Me.sat.Value = 10
        '
        'hue
        '
        Me.hue.AutoSize = False
        Me.hue.LargeChange = 1
        Me.hue.Location = New System.Drawing.Point(112, 80)
        Me.hue.Maximum = 20
        Me.hue.Minimum = -10
        Me.hue.Name = "hue"
        Me.hue.Size = New System.Drawing.Size(320, 32)
        Me.hue.TabIndex = 15
        Me.hue.Value = 1
        '
        'activarDenoisers
        '
        Me.activarDenoisers.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.activarDenoisers.Location = New System.Drawing.Point(16, 248)
        Me.activarDenoisers.Name = "activarDenoisers"
        Me.activarDenoisers.Size = New System.Drawing.Size(352, 16)
        Me.activarDenoisers.TabIndex = 28
        Me.activarDenoisers.Text = "Activar Denoisers ( remove artefactos e ruídos estranhos à imagem )"
        '
        'denoiser
        '
        Me.denoiser.BackColor = System.Drawing.Color.White
        Me.denoiser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.denoiser.Location = New System.Drawing.Point(128, 280)
        Me.denoiser.Name = "denoiser"
        Me.denoiser.Size = New System.Drawing.Size(160, 21)
        Me.denoiser.TabIndex = 29
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.denoiser)
        Me.GroupBox3.Controls.Add(Me.activarDenoisers)
        Me.GroupBox3.Controls.Add(Me.reset)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.brilho)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.cont)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.sat)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.hue)
        Me.GroupBox3.Controls.Add(Me.activarCores)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(440, 328)
        Me.GroupBox3.TabIndex = 13
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Qualidade da Imagem (MAIS LENTO, mas de excelente resultado)"
        '
        'Label9
        '
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Location = New System.Drawing.Point(40, 282)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 16)
        Me.Label9.TabIndex = 30
        Me.Label9.Text = "Template a usar"
        '
        'Label10
        '
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Location = New System.Drawing.Point(16, 152)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 16)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Brilho"
        '
        'Label8
        '
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Location = New System.Drawing.Point(16, 184)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "Contraste"
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(16, 120)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Saturação da cor"
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(16, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 16)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Tonalidade da cor"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 16)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(464, 400)
        Me.TabControl1.TabIndex = 27
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.dar)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.automatic)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.anamorfico)
        Me.TabPage1.Controls.Add(Me.sugestao)
        Me.TabPage1.Controls.Add(Me.Button3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(456, 374)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Imagem"
        '
        'dar
        '
        Me.dar.Location = New System.Drawing.Point(85, 203)
        Me.dar.Name = "dar"
        Me.dar.ReadOnly = True
        Me.dar.Size = New System.Drawing.Size(64, 20)
        Me.dar.TabIndex = 15
        Me.dar.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 206)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Aspect ratio"
        '
        'automatic
        '
        Me.automatic.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.automatic.Location = New System.Drawing.Point(16, 329)
        Me.automatic.Name = "automatic"
        Me.automatic.Size = New System.Drawing.Size(168, 24)
        Me.automatic.TabIndex = 13
        Me.automatic.Text = "Ecrã inteiro"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(456, 374)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Qualidade"
        '
        'Options
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(474, 468)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Options"
        Me.Text = "Atributos do DVD"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.brilho, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cont, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.hue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
