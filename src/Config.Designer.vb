Partial Class Config
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Config))
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.headerCCE2 = New System.Windows.Forms.ComboBox()
		Me.headerCCE1 = New System.Windows.Forms.ComboBox()
		Me.Button3 = New System.Windows.Forms.Button()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.pathCCE2 = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.pathCCE1 = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.GroupBox2 = New System.Windows.Forms.GroupBox()
		Me.Button6 = New System.Windows.Forms.Button()
		Me.pathDVDDecrypter = New System.Windows.Forms.TextBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Button5 = New System.Windows.Forms.Button()
		Me.pathProjectX = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Button2 = New System.Windows.Forms.Button()
		Me.Button4 = New System.Windows.Forms.Button()
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
		Me.GroupBox3 = New System.Windows.Forms.GroupBox()
		Me.userExperiente = New System.Windows.Forms.RadioButton()
		Me.userMedio = New System.Windows.Forms.RadioButton()
		Me.userSimples = New System.Windows.Forms.RadioButton()
		Me.GroupBox4 = New System.Windows.Forms.GroupBox()
		Me.Button8 = New System.Windows.Forms.Button()
		Me.pathVSO = New System.Windows.Forms.TextBox()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.GroupBox4.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.headerCCE2)
		Me.GroupBox1.Controls.Add(Me.headerCCE1)
		Me.GroupBox1.Controls.Add(Me.Button3)
		Me.GroupBox1.Controls.Add(Me.Button1)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Controls.Add(Me.pathCCE2)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.pathCCE1)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox1.Location = New System.Drawing.Point(8, 99)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(624, 224)
		Me.GroupBox1.TabIndex = 13
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Definições CCE"
		'
		'headerCCE2
		'
		Me.headerCCE2.Location = New System.Drawing.Point(16, 184)
		Me.headerCCE2.Name = "headerCCE2"
		Me.headerCCE2.Size = New System.Drawing.Size(384, 21)
		Me.headerCCE2.TabIndex = 25
		'
		'headerCCE1
		'
		Me.headerCCE1.Location = New System.Drawing.Point(16, 88)
		Me.headerCCE1.Name = "headerCCE1"
		Me.headerCCE1.Size = New System.Drawing.Size(384, 21)
		Me.headerCCE1.TabIndex = 24
		'
		'Button3
		'
		Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Button3.Location = New System.Drawing.Point(536, 136)
		Me.Button3.Name = "Button3"
		Me.Button3.Size = New System.Drawing.Size(75, 23)
		Me.Button3.TabIndex = 23
		Me.Button3.Text = "Procurar"
		'
		'Button1
		'
		Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Button1.Location = New System.Drawing.Point(539, 38)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(75, 23)
		Me.Button1.TabIndex = 21
		Me.Button1.Text = "Procurar"
		'
		'Label4
		'
		Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label4.Location = New System.Drawing.Point(16, 168)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(376, 16)
		Me.Label4.TabIndex = 20
		Me.Label4.Text = "Header do CCE-SP2 Control List para compatibilidade com a versão instalada"
		'
		'Label3
		'
		Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label3.Location = New System.Drawing.Point(16, 72)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(376, 16)
		Me.Label3.TabIndex = 17
		Me.Label3.Text = "Header do CCE-SP1 Control List para compatibilidade com a versão instalada"
		'
		'pathCCE2
		'
		Me.pathCCE2.Location = New System.Drawing.Point(16, 136)
		Me.pathCCE2.Name = "pathCCE2"
		Me.pathCCE2.Size = New System.Drawing.Size(504, 20)
		Me.pathCCE2.TabIndex = 16
		'
		'Label2
		'
		Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label2.Location = New System.Drawing.Point(16, 121)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(263, 15)
		Me.Label2.TabIndex = 15
		Me.Label2.Text = "Caminho do CCE-SP2"
		'
		'pathCCE1
		'
		Me.pathCCE1.Location = New System.Drawing.Point(16, 40)
		Me.pathCCE1.Name = "pathCCE1"
		Me.pathCCE1.Size = New System.Drawing.Size(504, 20)
		Me.pathCCE1.TabIndex = 14
		'
		'Label1
		'
		Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label1.Location = New System.Drawing.Point(16, 25)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(288, 15)
		Me.Label1.TabIndex = 13
		Me.Label1.Text = "Caminho do CCE-SP1"
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.Button6)
		Me.GroupBox2.Controls.Add(Me.pathDVDDecrypter)
		Me.GroupBox2.Controls.Add(Me.Label6)
		Me.GroupBox2.Controls.Add(Me.Button5)
		Me.GroupBox2.Controls.Add(Me.pathProjectX)
		Me.GroupBox2.Controls.Add(Me.Label5)
		Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox2.Location = New System.Drawing.Point(183, 533)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(104, 136)
		Me.GroupBox2.TabIndex = 14
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Definições DVD para AVI"
		'
		'Button6
		'
		Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Button6.Location = New System.Drawing.Point(536, 96)
		Me.Button6.Name = "Button6"
		Me.Button6.Size = New System.Drawing.Size(75, 23)
		Me.Button6.TabIndex = 27
		Me.Button6.Text = "Procurar"
		'
		'pathDVDDecrypter
		'
		Me.pathDVDDecrypter.Location = New System.Drawing.Point(13, 96)
		Me.pathDVDDecrypter.Name = "pathDVDDecrypter"
		Me.pathDVDDecrypter.Size = New System.Drawing.Size(504, 20)
		Me.pathDVDDecrypter.TabIndex = 26
		'
		'Label6
		'
		Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label6.Location = New System.Drawing.Point(13, 80)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(291, 13)
		Me.Label6.TabIndex = 25
		Me.Label6.Text = "Caminho do DVD Decrypter"
		'
		'Button5
		'
		Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Button5.Location = New System.Drawing.Point(536, 45)
		Me.Button5.Name = "Button5"
		Me.Button5.Size = New System.Drawing.Size(75, 23)
		Me.Button5.TabIndex = 24
		Me.Button5.Text = "Procurar"
		'
		'pathProjectX
		'
		Me.pathProjectX.Location = New System.Drawing.Point(13, 47)
		Me.pathProjectX.Name = "pathProjectX"
		Me.pathProjectX.Size = New System.Drawing.Size(504, 20)
		Me.pathProjectX.TabIndex = 23
		'
		'Label5
		'
		Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label5.Location = New System.Drawing.Point(13, 31)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(266, 16)
		Me.Label5.TabIndex = 22
		Me.Label5.Text = "Caminho do ProjectX"
		'
		'Button2
		'
		Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Button2.Location = New System.Drawing.Point(264, 446)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(134, 32)
		Me.Button2.TabIndex = 15
		Me.Button2.Text = "Aceitar esta configuração"
		'
		'Button4
		'
		Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Button4.Location = New System.Drawing.Point(24, 614)
		Me.Button4.Name = "Button4"
		Me.Button4.Size = New System.Drawing.Size(88, 32)
		Me.Button4.TabIndex = 16
		Me.Button4.Text = "Cancelar"
		'
		'GroupBox3
		'
		Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
		Me.GroupBox3.Controls.Add(Me.userExperiente)
		Me.GroupBox3.Controls.Add(Me.userMedio)
		Me.GroupBox3.Controls.Add(Me.userSimples)
		Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.GroupBox3.Location = New System.Drawing.Point(8, 12)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(624, 68)
		Me.GroupBox3.TabIndex = 28
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "USER PROFILE SELECTION"
		'
		'userExperiente
		'
		Me.userExperiente.AutoSize = True
		Me.userExperiente.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.userExperiente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.userExperiente.Location = New System.Drawing.Point(449, 30)
		Me.userExperiente.Name = "userExperiente"
		Me.userExperiente.Size = New System.Drawing.Size(116, 18)
		Me.userExperiente.TabIndex = 2
		Me.userExperiente.Text = "Sou experiente"
		Me.userExperiente.UseVisualStyleBackColor = True
		'
		'userMedio
		'
		Me.userMedio.AutoSize = True
		Me.userMedio.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.userMedio.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.userMedio.Location = New System.Drawing.Point(256, 30)
		Me.userMedio.Name = "userMedio"
		Me.userMedio.Size = New System.Drawing.Size(156, 18)
		Me.userMedio.TabIndex = 1
		Me.userMedio.Text = "Percebo alguma coisa"
		Me.userMedio.UseVisualStyleBackColor = True
		'
		'userSimples
		'
		Me.userSimples.AutoSize = True
		Me.userSimples.Checked = True
		Me.userSimples.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.userSimples.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.userSimples.Location = New System.Drawing.Point(74, 30)
		Me.userSimples.Name = "userSimples"
		Me.userSimples.Size = New System.Drawing.Size(167, 18)
		Me.userSimples.TabIndex = 0
		Me.userSimples.TabStop = True
		Me.userSimples.Text = "Não percebo nada disto"
		Me.userSimples.UseVisualStyleBackColor = True
		'
		'GroupBox4
		'
		Me.GroupBox4.Controls.Add(Me.Button8)
		Me.GroupBox4.Controls.Add(Me.pathVSO)
		Me.GroupBox4.Controls.Add(Me.Label10)
		Me.GroupBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox4.Location = New System.Drawing.Point(8, 338)
		Me.GroupBox4.Name = "GroupBox4"
		Me.GroupBox4.Size = New System.Drawing.Size(624, 92)
		Me.GroupBox4.TabIndex = 29
		Me.GroupBox4.TabStop = False
		Me.GroupBox4.Text = "Definições VSO ConvertXtoDVD"
		'
		'Button8
		'
		Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Button8.Location = New System.Drawing.Point(539, 38)
		Me.Button8.Name = "Button8"
		Me.Button8.Size = New System.Drawing.Size(75, 23)
		Me.Button8.TabIndex = 21
		Me.Button8.Text = "Procurar"
		'
		'pathVSO
		'
		Me.pathVSO.Location = New System.Drawing.Point(16, 40)
		Me.pathVSO.Name = "pathVSO"
		Me.pathVSO.Size = New System.Drawing.Size(504, 20)
		Me.pathVSO.TabIndex = 14
		'
		'Label10
		'
		Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label10.Location = New System.Drawing.Point(16, 25)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(288, 15)
		Me.Label10.TabIndex = 13
		Me.Label10.Text = "Caminho do VSO ConvertXtoDVD"
		'
		'Config
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(638, 495)
		Me.ControlBox = False
		Me.Controls.Add(Me.GroupBox4)
		Me.Controls.Add(Me.GroupBox3)
		Me.Controls.Add(Me.Button4)
		Me.Controls.Add(Me.Button2)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.GroupBox1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Config"
		Me.Text = "Configurações"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox2.PerformLayout()
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox3.PerformLayout()
		Me.GroupBox4.ResumeLayout(False)
		Me.GroupBox4.PerformLayout()
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Button3 As System.Windows.Forms.Button
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents Button5 As System.Windows.Forms.Button
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Button6 As System.Windows.Forms.Button
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents Button4 As System.Windows.Forms.Button
	Friend WithEvents pathCCE2 As System.Windows.Forms.TextBox
	Friend WithEvents pathCCE1 As System.Windows.Forms.TextBox
	Friend WithEvents pathDVDDecrypter As System.Windows.Forms.TextBox
	Friend WithEvents pathProjectX As System.Windows.Forms.TextBox
	Friend WithEvents headerCCE1 As System.Windows.Forms.ComboBox
	Friend WithEvents headerCCE2 As System.Windows.Forms.ComboBox
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents GroupBox3 As GroupBox
	Friend WithEvents userExperiente As RadioButton
	Friend WithEvents userMedio As RadioButton
	Friend WithEvents userSimples As RadioButton
	Friend WithEvents GroupBox4 As GroupBox
	Friend WithEvents Button8 As Button
	Friend WithEvents pathVSO As TextBox
	Friend WithEvents Label10 As Label
End Class
