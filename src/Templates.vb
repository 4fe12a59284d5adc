Imports System.Management
Imports System.Drawing.Imaging

Public Class Templates

#Region " API declarations "

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' API Declarations
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Structure AVI_RECT
        Dim left As Int32
        Dim top As Int32
        Dim right As Int32
        Dim bottom As Int32
    End Structure

    Private Structure AVI_STREAM_INFO
        Dim fccType As Int32
        Dim fccHandler As Int32
        Dim dwFlags As Int32
        Dim dwCaps As Int32
        Dim wPriority As Int16
        Dim wLanguage As Int16
        Dim dwScale As Int32
        Dim dwRate As Int32                ' dwRate / dwScale == samples/second
        Dim dwStart As Int32
        Dim dwLength As Int32
        Dim dwInitialFrames As Int32
        Dim dwSuggestedBufferSize As Int32
        Dim dwQuality As Int32
        Dim dwSampleSize As Int32
        Dim rcFrame As RECT
        Dim dwEditCount As Int32
        Dim dwFormatChangeCount As Int32
        <VBFixedString(64), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=64)> Public szName As String
    End Structure

    Private Structure AVI_FILE_INFO
        Dim dwMaxBytesPerSec As Int32
        Dim dwFlags As Int32
        Dim dwCaps As Int32
        Dim dwStreams As Int32
        Dim dwSuggestedBufferSize As Int32
        Dim dwWidth As Int32
        Dim dwHeight As Int32
        Dim dwScale As Int32
        Dim dwRate As Int32            ' dwRate / dwScale == samples/second
        Dim dwLength As Int32
        Dim dwEditCount As Int32
        <VBFixedString(64), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=64)> Public szFileType As String
    End Structure

    Private Structure BITMAPINFOHEADER_MJPEG
        Dim biSize As Int32
        Dim biWidth As Int32
        Dim biHeight As Int32
        Dim biPlanes As Int16
        Dim biBitCount As Int16
        Dim biCompression As Int32
        Dim biSizeImage As Int32
        Dim biXPelsPerMeter As Int32
        Dim biYPelsPerMeter As Int32
        Dim biClrUsed As Int32
        Dim biClrImportant As Int32
        Dim biExtDataOffset As Int32
        Dim JPEGSize As Int32
        Dim JPEGProcess As Int32
        Dim JPEGColorSpaceID As Int32
        Dim JPEGBitsPerSample As Int32
        Dim JPEGHSubSampling As Int32
        Dim JPEGVSubSampling As Int32
    End Structure

    Public Structure BITMAPINFOHEADER
        Dim biSize As Int32
        Dim biWidth As Int32
        Dim biHeight As Int32
        Dim biPlanes As Int16
        Dim biBitCount As Int16
        Dim biCompression As Int32
        Dim biSizeImage As Int32
        Dim biXPelsPerMeter As Int32
        Dim biYPelsPerMeter As Int32
        Dim biClrUsed As Int32
        Dim biClrImportant As Int32
    End Structure

    Private Structure BITMAPFILEHEADER
        Dim bfType As Short
        Dim bfSize As Int32
        Dim bfReserved1 As Short
        Dim bfReserved2 As Short
        Dim bfOffBits As Int32
    End Structure

    Private Structure RECT
        Dim left As Int32
        Dim top As Int32
        Dim right As Int32
        Dim bottom As Int32
    End Structure

    ' Bitmap file type: BM
    Private Const BMP_MAGIC_COOKIE As Short = &H4D42

    ' File mode used for opening AVI file
    Private Const OF_SHARE_DENY_WRITE As Integer = &H20

    ' Data types for AVIStreamOpen
    Private Const streamtypeVIDEO As Integer = &H73646976       '  dwFcc  0x73646976  equals "vids"
    Private Const streamtypeAUDIO As Integer = &H73647561       '  dwFcc  0x73647561  equals "auds"
    Private Const streamtypeMIDI As Integer = &H7364696D       '  dwFcc  0x7364696D  equals "mids"
    Private Const streamtypeTEXT As Integer = &H73747874       '  dwFcc  0x73747874  equals "txts"

    ' standard AVIERR return codes
    Private Const AVIERR_OK As Integer = 0

    ' Bitmap compression
    Private Const BI_RGB As Integer = 0

    ' Size of a palette entry
    Private Const PALETTE_SIZE As Integer = 1024

    ' Error codes, etc.
    Private formObj As Form1
    Private res As Integer, szFile As String = ""
    Private pAVIFile As Integer       ' Pointer to AVI file type
    Private pAVIStream As Integer     ' Pointer to AVI stream type
    Private numFrames As Integer
    Private firstFrame As Integer
    Private fileInfo As AVI_FILE_INFO
    Private streamInfo As AVI_STREAM_INFO

    Private bih As BITMAPINFOHEADER
    Private bfh As BITMAPFILEHEADER

    Private STREAM As Int32
    Private pGetFrameObj As Int32

    ' AVI file functions
    Private Declare Function AVIFileOpen Lib "avifil32" Alias "AVIFileOpenA" (ByRef ppfile As Int32, ByVal szFile As String, ByVal mode As Int32, ByVal pclsidHandler As Int32) As Int32
    Private Declare Function AVIStreamInfo Lib "avifil32" Alias "AVIStreamInfo" (ByVal pAVIStream As Int32, ByRef pfi As AVI_STREAM_INFO, ByVal lSize As Int32) As Int32
    Private Declare Function AVIFileRelease Lib "avifil32" (ByVal pfile As Int32) As Int32
    Private Declare Function AVIFileGetStream Lib "avifil32" (ByVal pfile As Int32, ByRef pStream As Int32, ByVal fccType As Int32, ByVal lParam As Int32) As Int32

    ' AVI file functions
    Private Declare Function AVIFileInfo Lib "avifil32" Alias "AVIFileInfoA" (ByVal pfile As Int32, ByRef pfi As AVI_FILE_INFO, ByRef lSize As Int32) As Int32

    ' AVI stream functions
    Private Declare Function AVIStreamStart Lib "avifil32.dll" (ByVal pavi As Int32) As Int32
    Private Declare Function AVIStreamLength Lib "avifil32.dll" (ByVal pavi As Int32) As Int32
    Private Declare Function AVIStreamRelease Lib "avifil32.dll" (ByVal pavi As Int32) As Int32
    Private Declare Function AVIStreamClose Lib "avifil32.dll" Alias "AVIStreamRelease" (ByVal pavi As Int32) As Int32
    Private Declare Function AVIFileClose Lib "avifil32.dll" Alias "AVIFileRelease" (ByVal pfile As Int32) As Int32

    ' open and close AVI API's
    Private Declare Function AVIStreamGetFrameOpen Lib "avifil32.dll" (ByVal pAVIStream As IntPtr, ByRef bih As BITMAPINFOHEADER) As Int32
    Private Declare Function AVIStreamGetFrameClose Lib "avifil32.dll" (ByVal pGetFrameObj As Int32) As Int32
    Private Declare Function AVIStreamGetFrame Lib "avifil32.dll" (ByVal pGetFrameObj As Int32, ByVal lPos As Int32) As Int32

    ' initialization and cleanup
    Private Declare Sub AVIFileInit Lib "avifil32" ()
    Private Declare Sub AVIFileExit Lib "avifil32" ()

    Private Structure rsProc
        Dim programa As String
        Dim args As String
        Dim hide As Boolean
    End Structure

#End Region
    Private frm As Form1
    Private filmes() As String
    Private total As Int32
    Private pathAudio As String = ""
    Private language As String
    Dim PastaMenu As String = ""
    Dim FolderINI As String = Application.StartupPath
    Private ImagemCaps As String = ""
    Private converterAudio As Boolean = False
    Private AudioCaps As String = ""
    Private pExitCode As Integer = 0
    Private processo As rsProc
    Private myProcess As Process
    Private Thread1 As Threading.Thread

    Public Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer

    Public Sub New(ByVal lang As String, ByRef mainForm As Form1, ByVal f() As String, ByVal t As Integer)
        MyBase.New()
        filmes = f
        language = lang
        total = t
        frm = mainForm
        InitializeComponent()
    End Sub

    Private Sub startProcess(ByVal proc As rsProc)
        myProcess = New Process()

        Try
            myProcess.StartInfo.FileName = proc.programa

            myProcess.StartInfo.Arguments = proc.args
            Form1.comandoWindows(myProcess.StartInfo)
            If (proc.hide) Then
                myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            Else
                myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
            End If
            myProcess.StartInfo.UseShellExecute = True
            myProcess.StartInfo.CreateNoWindow = False

            myProcess.Start()
            myProcess.WaitForExit()

            pExitCode = myProcess.ExitCode

            myProcess.Dispose()
            myProcess.Close()

        Catch ex As System.ComponentModel.Win32Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub audio2AC3()
        Dim AudioNormalized As String = ""
        Dim tmpLimiter As String
        Dim tmpBesweet As String
        Dim tmp As String

        AudioNormalized = GetDosPath(PastaMenu)
        If AudioNormalized = "" Then
            AudioNormalized = """" & PastaMenu & "audio.ac3"""
        Else
            AudioNormalized = AudioNormalized & "audio.ac3"
        End If

        tmp = " -core( -input " & AudioCaps & " -output " & AudioNormalized & " ) -ssrc( --rate 48000 ) -ac3enc( -b 256 ) "
        If (language = "english") Then
            TextBox2.Text = TextBox2.Text & vbNewLine & "Converting Audio to DVD format..."
        Else
            TextBox2.Text = TextBox2.Text & vbNewLine & "A converter o Audio para formato DVD..."
        End If

        tmpBesweet = """" & FolderINI & "Besweet\besweet.exe" & """" & tmp

        Dim oWrite As System.IO.StreamWriter
        Dim oRead As System.IO.FileInfo
        oWrite = New System.IO.StreamWriter("C:\BESA.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            oWrite.Write(tmpBesweet)
        Finally
            oWrite.Close()
        End Try

        processo.programa = "C:\BESA.BAT"
        processo.args = ""
        processo.hide = False
        startProcess(processo)

        AudioCaps = GetDosPath(PastaMenu & "audio.ac3")
        If AudioCaps = "" Then
            AudioCaps = """" & PastaMenu & "audio.ac3"""
        End If

    End Sub

    Private Sub gerarMenu()
        Dim tmp, tmpIMG, c_img, tmpAUD As String
        Dim xml As String
        Dim AUDIO As String = ""
        Dim VIDEO As String = ""
        Dim MENU As String = ""
        Dim c_aud As String
        Dim c_vid As String
        Dim oWrite As System.IO.StreamWriter
        Dim sWrite As System.IO.StreamWriter
        Dim oRead As System.IO.FileInfo

        Control.CheckForIllegalCrossThreadCalls = False
        tmpIMG = """" & FolderINI & "dvdauthor\jpeg2yuv"" -n 50 -I p -f 25 -j #IMAGEM# | """ & FolderINI & "dvdauthor\mpeg2enc"" -n p -f 8 -o #IMAGEMVIDEO#"
        c_img = ""

        c_img = GetDosPath(PastaMenu)
        If c_img = "" Then
            c_img = """" & PastaMenu & "menu_background.m2v"""
        Else
            c_img = c_img & "menu_background.m2v"
        End If

        tmpIMG = Replace(tmpIMG, "#IMAGEM#", ImagemCaps)
        tmpIMG = Replace(tmpIMG, "#IMAGEMVIDEO#", c_img)

        If language = "english" Then
            TextBox2.Text = "Converting image to MPEG-2 stream..."
        Else
            TextBox2.Text = "A converter imagem para formato MPEG-2..."
        End If

        oWrite = New System.IO.StreamWriter("C:\IMGBAT.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            oWrite.Write(tmpIMG)
        Finally
            oWrite.Close()
        End Try

        processo.programa = "C:\IMGBAT.BAT"
        processo.args = ""
        processo.hide = True
        startProcess(processo)


        If Not pExitCode = 0 Then
            GoTo ErrorMenu
        End If


        If FileSize(PastaMenu & "menu_background.m2v") <= 0 Then
            GoTo ErrorMenu
        End If

        'Convert AUDIO
        If converterAudio Then
            audio2AC3()

            If FileSize(PastaMenu & "audio.ac3") <= 0 Then
                GoTo ErrorMenu
            End If
        End If

        If Not AudioCaps = "" Then
            If language = "english" Then
                TextBox2.Text = TextBox2.Text & vbNewLine & "Muxing audio and video..."
            Else
                TextBox2.Text = TextBox2.Text & vbNewLine & "A fazer o multiplex do audio e video..."
            End If
        Else
            If language = "english" Then
                TextBox2.Text = TextBox2.Text & vbNewLine & "Making DVD compliant Stream..."
            Else
                TextBox2.Text = TextBox2.Text & vbNewLine & "A construir vídeo DVD..."
            End If
        End If

        tmpAUD = """" & FolderINI & "dvdauthor\mplex"" -f 8 -o #MUXED_MENU# #MENU_BACKGROUND# #AUDIO#"
        AUDIO = GetDosPath(PastaMenu)
        MENU = GetDosPath(PastaMenu)

        If AUDIO = "" Then
            AUDIO = """" & PastaMenu & "muxed_menu.mpg"""
        Else
            AUDIO = AUDIO & "muxed_menu.mpg"
        End If

        If MENU = "" Then
            MENU = """" & PastaMenu & "menu_background.m2v"""
        Else
            MENU = MENU & "menu_background.m2v"
        End If

        tmpAUD = Replace(tmpAUD, "#MUXED_MENU#", AUDIO)
        tmpAUD = Replace(tmpAUD, "#MENU_BACKGROUND#", MENU)
        tmpAUD = Replace(tmpAUD, "#AUDIO#", AudioCaps)

        oWrite = New System.IO.StreamWriter("C:\AUDIO.BAT", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            oWrite.Write(tmpAUD)
        Finally
            oWrite.Close()
        End Try

        processo.programa = "C:\AUDIO.BAT"
        processo.args = ""
        processo.hide = True
        startProcess(processo)

        If Not pExitCode = 0 Then
            GoTo ErrorMenu
        End If

        If FileSize(PastaMenu & "muxed_menu.mpg") <= 0 Then
            GoTo ErrorMenu
        End If

        If language = "english" Then
            TextBox2.Text = TextBox2.Text & vbNewLine & "Making menu entries..."
        Else
            TextBox2.Text = TextBox2.Text & vbNewLine & "A construir as opções de menu..."
        End If

        c_vid = ""
        xml = SubsXML.Text
        If RadioButton1.Checked Then
            xml = Replace(xml, "#menu1#", GetDosPath(FolderINI & "bins\main1.png"))
            xml = Replace(xml, "#menu2#", GetDosPath(FolderINI & "bins\main2.png"))
        Else
            xml = Replace(xml, "#menu1#", GetDosPath(FolderINI & "bins\caps1.png"))
            xml = Replace(xml, "#menu2#", GetDosPath(FolderINI & "bins\caps2.png"))
        End If
        sWrite = New System.IO.StreamWriter("c:\spm.xml")
        Try
            sWrite.Write(xml)
        Finally
            sWrite.Close()
        End Try

        tmp = """" & FolderINI & "dvdauthor\spumux"" C:\SPM.XML < #MUXED_MENU# > #MENU_FINAL#"

        MENU = GetDosPath(PastaMenu)
        If RadioButton1.Checked Then
            If MENU = "" Then
                MENU = """" & PastaMenu & "main_menu.mpg"""
            Else
                MENU = MENU & "main_menu.mpg"
            End If
        Else
            If MENU = "" Then
                MENU = """" & PastaMenu & "chapters_menu.mpg"""
            Else
                MENU = MENU & "chapters_menu.mpg"
            End If
        End If
        tmp = Replace(tmp, "#MUXED_MENU#", AUDIO)
        tmp = Replace(tmp, "#MENU_FINAL#", MENU)

        oWrite = New System.IO.StreamWriter("C:\spm.bat", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            oWrite.Write(tmp)
        Finally
            oWrite.Close()
        End Try

        processo.programa = "C:\SPM.BAT"
        processo.args = ""
        processo.hide = True
        startProcess(processo)

        If Not pExitCode = 0 Then
            GoTo ErrorMenu
        End If

        If RadioButton1.Checked Then
            If FileSize(PastaMenu & "main_menu.mpg") <= 0 Then
                GoTo ErrorMenu
            End If
        Else
            If FileSize(PastaMenu & "chapters_menu.mpg") <= 0 Then
                GoTo ErrorMenu
            End If
        End If

        apagarFicheiro("C:\IMGBAT.BAT")
        apagarFicheiro("C:\AUDIO.BAT")
        apagarFicheiro("C:\SPM.BAT")
        apagarFicheiro("C:\SPM.XML")
        apagarFicheiro("C:\BESA.BAT")

        apagarFicheiro(PastaMenu & "*.jpg")
        apagarFicheiro(PastaMenu & "audio.ac3")
        apagarFicheiro(PastaMenu & "muxed_menu.mpg")
        apagarFicheiro(PastaMenu & "menu_background.m2v")

        If language = "english" Then
            TextBox2.Text = TextBox2.Text & vbNewLine & "MENU READY ! PLEASE VERIFY !!"
        Else
            TextBox2.Text = TextBox2.Text & vbNewLine & "MENU PRONTO ! VERIFIQUE"
        End If
        Exit Sub

ErrorMenu:
        apagarFicheiro("C:\IMGBAT.BAT")
        apagarFicheiro("C:\AUDIO.BAT")
        apagarFicheiro("C:\SPM.BAT")
        apagarFicheiro("C:\SPM.XML")
        apagarFicheiro("C:\BESA.BAT")

        apagarFicheiro("c:\imagem.jpg")

        apagarFicheiro(PastaMenu & "*.jpg")
        apagarFicheiro(PastaMenu & "audio.ac3")
        apagarFicheiro(PastaMenu & "muxed_menu.mpg")
        apagarFicheiro(PastaMenu & "menu_background.m2v")

        If language = "english" Then
            TextBox2.Text = TextBox2.Text & vbNewLine & "!!! ERROR MAKING MENU !!!"
        Else
            TextBox2.Text = TextBox2.Text & vbNewLine & "!!! ERRO NA CRIAÇÃO DO MENU !!!"
        End If
    End Sub

    Private Function totalFicheiros(ByVal folder As String) As Int32
        Dim FolderName, filename As String
        Dim filenames As String()
        Dim countColunas As Int32
        Dim count As Int32 = 0
        Dim FileItem As ListViewItem
        FolderName = System.IO.Path.GetFullPath(folder)
        filenames = IO.Directory.GetFiles(FolderName)
        For Each filename In filenames
            FileItem = New ListViewItem() ' reinstantiate each loop
            Dim filepath As String = System.IO.Path.GetFileName(filename)
            filepath = UCase(filepath)
            If Not filepath = "THUMBS.DB" Then
                count = count + 1
            End If
        Next filename
        totalFicheiros = count
    End Function


    Private Sub Gerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Gerar.Click
        On Error GoTo ERRO_EXEC
        Dim img As System.Drawing.Image

        Control.CheckForIllegalCrossThreadCalls = False


        If Not (CapsImagem.Image.Width = 720) Or Not (CapsImagem.Image.Height = 576) Then
            If language = "english" Then
                MessageBox.Show("GIF Image out of valid resolution (720x576)", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else
                MessageBox.Show("Imagem GIF fora das dimensões padrão para um vídeo DVD-PAL (720x576)", "Erro Crítico", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If
            Exit Sub
        End If

        If PastaMenu = "" Then
            If Not TextBox1.Text = "" Then
                PastaMenu = TextBox1.Text

                If Strings.Right(PastaMenu, 1) <> "\" Then
                    PastaMenu = PastaMenu & "\"
                End If
            End If
        End If

        If PastaMenu = "" Then
            If language = "english" Then
                MessageBox.Show("No working folder selected", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else
                MessageBox.Show("Nenhuma pasta de trabalho seleccionada", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If
            Exit Sub
        End If

        CapsImagem.Image.Save(IO.Path.GetFullPath(PastaMenu & "imagem.jpg"), ImageFormat.Jpeg)
        ImagemCaps = GetDosPath(PastaMenu & "imagem.jpg")
        If ImagemCaps = "" Then
            ImagemCaps = PastaMenu & "imagem.jpg"
        End If

        If (Not pathAudio = "") Then
            AudioCaps = GetDosPath(pathAudio)

            If AudioCaps = "" Then
                AudioCaps = """" & pathAudio & """"
            End If
        Else
            AudioCaps = ""
        End If

        Thread1 = New System.Threading.Thread(AddressOf gerarMenu)
        Thread1.Start()

        Exit Sub
ERRO_EXEC:
    End Sub

    Private Function FileSize(ByVal f As String) As Long
        On Error GoTo ERRO_FS
        Dim myFileInfo As New System.IO.FileInfo(f)
        Return myFileInfo.Length()
ERRO_FS:
        Return 0
    End Function

    Private Sub apagarFicheiro(ByVal f As String)
        On Error Resume Next
        Kill(f)
    End Sub

    Private Sub Templates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        If Not total = 0 Then
            GroupBox2.Enabled = True
            For i As Int32 = 1 To total
                ComboBox2.Items.Add(i)
            Next
            ComboBox2.SelectedIndex = 0

            szFile = filmes(ComboBox2.SelectedIndex)
        Else
            GroupBox2.Enabled = False
        End If

        If Not Strings.Right(FolderINI, 1) = "\" Then
            FolderINI = FolderINI & "\"
        End If

        CapsImagem.Image = Image.FromFile(IO.Path.GetFullPath(FolderINI & "\bins\menu.jpg"))

        ImagemCaps = """" & FolderINI & "\bins\menu.jpg" & """"
        AudioCaps = ""

        If language = "english" Then
            Gerar.Text = "Make Menu"
            Button6.Text = "Exit/Save"
            Button2.Text = "Open GIF Background Image (720x576)"
            Button4.Text = "Open Audio"
            Label1.Text = "Working folder"
            Label2.Text = "Process Log"
            Button8.Text = "Browse"
            Me.Text = "DVD-Menus"
            GroupBox1.Text = "Menu type"
        Else
            Gerar.Text = "Gerar Menu"
            Button6.Text = "Sair/Gravar"
            Button2.Text = "Abrir Imagem GIF para background (720x576)"
            Button4.Text = "Abrir Audio"
            Label1.Text = "Pasta de trabalho"
            Label2.Text = "Relatório do processo"
            Button8.Text = "Procurar"
            Me.Text = "DVD-Menus"
            Button1.Text = "Ver"
            GroupBox1.Text = "Tipo de Menu"
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim drr As DialogResult
        Dim msg As String = ""

        FolderBrowserDialog1 = New FolderBrowserDialog
        If (language = "english") Then
            msg = "Select a empty working folder"
        Else
            msg = "Seleccione uma pasta de trabalho"
        End If

        With FolderBrowserDialog1
            .Description = msg
            .RootFolder = System.Environment.SpecialFolder.MyComputer
        End With

        drr = FolderBrowserDialog1.ShowDialog()

        If (drr = DialogResult.OK) Then
            TextBox1.Text = FolderBrowserDialog1.SelectedPath
            PastaMenu = GetDosPath(TextBox1.Text & "\")
            If PastaMenu = "" Then
                PastaMenu = TextBox1.Text & "\"
            End If
        End If
    End Sub

    Private Function GetDosPath(ByVal LongPath As String) As String
        ' Where kernel32 cannot run, the long path is kept, as the other forms' GetDosPath keep it.
        On Error GoTo semKernel
        Dim ShortPath As String
        Dim X As Integer
        Dim lG As Long
        lG = Len(LongPath) + 1
        ShortPath = Space(lG)
        X = GetShortPathName(LongPath, ShortPath, lG)
        X = GetShortPathName(LongPath, ShortPath, lG) ' This is not a repeated line, required by Win95?
        GetDosPath = Strings.Left(ShortPath, X)
        Exit Function
semKernel:
        GetDosPath = LongPath
    End Function


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        Dim result As DialogResult
        Dim img As System.Drawing.Image
        Dim ofd As OpenFileDialog = New OpenFileDialog()
        Dim title As String = ""
        Dim filter As String = ""

        If (language = "english") Then
            title = "Open a image for background"
            filter = "Image (*.GIF) |*.GIF"
        Else
            title = "Abrir a imagem para o menu"
            filter = "Imagem (*.GIF) |*.GIF"
        End If

        ofd.Title = title
        ofd.InitialDirectory = "C:\"
        ofd.Filter = filter
        ofd.FilterIndex = 2
        ofd.RestoreDirectory = False
        result = ofd.ShowDialog()

        If (result = Windows.Forms.DialogResult.OK) Then
            img = Drawing.Image.FromFile(ofd.FileName)

            CapsImagem.Image = img

            CapsImagem.Image.Save("c:\imagem.jpg", ImageFormat.Jpeg)
            ImagemCaps = "c:\imagem.jpg"
        End If

        Me.Refresh()
        Me.Update()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        On Error Resume Next
        Dim result As DialogResult
        Dim ofd As OpenFileDialog = New OpenFileDialog()
        Dim title As String = ""
        Dim filter As String = ""
        Dim ficheiros() As String

        If (language = "english") Then
            title = "Open audio for menu"
        Else
            title = "Abrir o audio para o menu"
        End If

        ofd.Title = title
        ofd.InitialDirectory = "C:\"
        ofd.Filter = "Audio (*.AC3;*.MP2;*.MP3) |*.AC3;*.MP2;*.MP3"
        ofd.FilterIndex = 2
        ofd.RestoreDirectory = False
        result = ofd.ShowDialog()

        If (result = Windows.Forms.DialogResult.OK) Then
            pathAudio = ofd.FileName

            ficheiros = Split(pathAudio, "\")
            Button4.Text = ficheiros(UBound(ficheiros))

            If (InStr(UCase(Button4.Text), ".WAV") <> 0) Or (InStr(UCase(Button4.Text), ".MP3") <> 0) Then
                converterAudio = True
            End If
        End If

    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        On Error GoTo ERRO_BTN
        If Not PastaMenu = "" Then
            If RadioButton1.Checked Then
                If System.IO.File.Exists(PastaMenu & "main_menu.mpg") Then
                    frm.TextBox4.Text = System.IO.Path.GetFullPath(PastaMenu & "main_menu.mpg")
                    frm.pathMenuMain = System.IO.Path.GetFullPath(PastaMenu & "main_menu.mpg")
                End If
            End If
            If RadioButton2.Checked Then
                If System.IO.File.Exists(PastaMenu & "chapters_menu.mpg") Then
                    frm.TextBox2.Text = System.IO.Path.GetFullPath(PastaMenu & "chapters_menu.mpg")
                    frm.pathMenuCaps = System.IO.Path.GetFullPath(PastaMenu & "chapters_menu.mpg")
                End If
            End If
        End If
ERRO_BTN:
        Me.Hide()
        Me.Dispose()
    End Sub

    Private Sub carregarTotalFrames()
        'avifil32.dll
        Dim i As Int32

        TextBox3.Text = "0"
        ' Where avifil32 cannot run, the frame count is read from the AVI header (AviInfo).
        On Error GoTo semAvifil

        res = AVIFileOpen(pAVIFile, szFile, OF_SHARE_DENY_WRITE, 0&)
        If res <> AVIERR_OK Then
            Exit Sub
        End If

        res = AVIFileGetStream(pAVIFile, pAVIStream, streamtypeVIDEO, 0&)
        If res <> AVIERR_OK Then
            Exit Sub
        End If

        firstFrame = AVIStreamStart(pAVIStream)
        If firstFrame = -1 Then
            Exit Sub
        End If

        numFrames = AVIStreamLength(pAVIStream)
        If numFrames = -1 Then
            Exit Sub
        End If

carregar:
        On Error GoTo 0
        ComboBox1.Items.Clear()
        For i = 1 To numFrames
            ComboBox1.Items.Add(i)
        Next i

        ComboBox1.SelectedIndex = 0
        Exit Sub
semAvifil:
        numFrames = CInt(AviInfo.getFrames(szFile))
        Resume carregar
    End Sub

    Private Sub carregarFrame()
        On Error GoTo errLabel
        Dim tmpHBITMAP As System.Drawing.Bitmap = ExportBitmap.AviBase.GetBitmap(szFile, ComboBox1.Text)
        Dim imagem As System.Drawing.Bitmap

        Dim obuscar As FormatBitmap = New FormatBitmap
        obuscar.m_nCaptionFontHeight = 12
        obuscar.m_nCaptionFontLeftSpace = 8

        imagem = obuscar.GetMenuBitmap(tmpHBITMAP, 720, 576)

        CapsImagem.Image = imagem
        CapsImagem.Refresh()
        tmpHBITMAP.Dispose()

errLabel:
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        carregarFrame()
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        szFile = filmes(ComboBox2.SelectedIndex)
        ComboBox1.Items.Clear()
        carregarTotalFrames()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        On Error Resume Next
        CapsImagem.Image = Image.FromFile(IO.Path.GetFullPath(FolderINI & "\bins\menu.jpg"))
        ImagemCaps = """" & FolderINI & "\bins\menu.jpg" & """"
    End Sub
End Class
