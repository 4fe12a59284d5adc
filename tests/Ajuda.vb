Imports System.Reflection

''' <summary>
''' What the tests share: Form1 opened as ModMain opens it, events pumped, the message boxes the
''' program shows (closed at once and their texts kept), private members, and short test media.
''' </summary>
Module Ajuda

    Public Caixas As New List(Of String)
    Public RespostaCaixa As DialogResult = DialogResult.OK
    Private WithEvents fechador As Timer

    Public ReadOnly Pasta As String = Application.StartupPath

    ''' <summary>Form1 as ModMain starts it, with these command-line arguments (the runner's own are not the program's).</summary>
    Public Function NovoForm1(ByVal ParamArray argumentos() As String) As AVI2ISO.Form1
        Dim aplicacao As Object = GetType(AVI2ISO.Form1).Assembly.GetType("AVI2ISO.My.MyProject").GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        aplicacao.GetType().GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(aplicacao, New ObjectModel.ReadOnlyCollection(Of String)(argumentos))
        If fechador Is Nothing Then
            fechador = New Timer With {.Interval = 100}
            fechador.Start()
        End If
        Caixas.Clear()
        Dim f As New AVI2ISO.Form1
        f.Show()
        Processar(300)
        Return f
    End Function

    ''' <summary>Lets the form handle its events for the given time.</summary>
    Public Sub Processar(Optional ByVal ms As Integer = 100)
        Dim fim As Date = Date.Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Date.Now < fim
    End Sub

    ''' <summary>Pumps events until the condition holds or the time runs out.</summary>
    Public Function Esperar(ByVal condicao As Func(Of Boolean), ByVal segundos As Integer) As Boolean
        Dim fim As Date = Date.Now.AddSeconds(segundos)
        Do Until condicao()
            If Date.Now > fim Then Return False
            Processar(50)
        Loop
        Return True
    End Function

    Private Sub fechador_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles fechador.Tick
        For Each janela As Form In Application.OpenForms.Cast(Of Form).ToList()
            If janela.GetType().Name = "MessageBoxForm" Then
                Dim texto As FieldInfo = janela.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Caixas.Add(CStr(texto.GetValue(janela)))
                janela.DialogResult = RespostaCaixa
            End If
        Next
    End Sub

    Public Function Campo(ByVal obj As Object, ByVal nome As String) As Object
        Return obj.GetType().GetField(nome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(obj)
    End Function

    Public Sub DefinirCampo(ByVal obj As Object, ByVal nome As String, ByVal valor As Object)
        obj.GetType().GetField(nome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).SetValue(obj, valor)
    End Sub

    Public Function Chamar(ByVal obj As Object, ByVal nome As String, ByVal ParamArray args() As Object) As Object
        Return obj.GetType().GetMethod(nome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(obj, args)
    End Function

    ''' <summary>A new empty folder under the system's temporary folder.</summary>
    Public Function PastaNova() As String
        Dim p As String = IO.Path.Combine(IO.Path.GetTempPath(), "avi2iso_" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(p)
        Return p
    End Function

    ''' <summary>A short video made by ffmpeg: seconds of test picture and tone.</summary>
    Public Function Video(ByVal nome As String, ByVal opcoes As String, Optional ByVal segundos As Integer = 3, Optional ByVal fps As String = "25", Optional ByVal tamanho As String = "320x240") As String
        Dim ficheiro As String = IO.Path.Combine(PastaNova(), nome)
        Dim info As New ProcessStartInfo("ffmpeg", "-v error -y -f lavfi -i testsrc=size=" & tamanho & ":rate=" & fps & ":duration=" & segundos & " -f lavfi -i sine=frequency=440:duration=" & segundos & " " & opcoes & " """ & ficheiro & """")
        info.UseShellExecute = False
        Process.Start(info).WaitForExit()
        Return ficheiro
    End Function

    ''' <summary>What a program prints on its standard output.</summary>
    Public Function Correr(ByVal programa As String, ByVal argumentos As String) As String
        Dim info As New ProcessStartInfo(programa, argumentos) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            Dim saida As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return saida
        End Using
    End Function

    ''' <summary>The file list of an ISO image (isoinfo).</summary>
    Public Function ListaIso(ByVal iso As String) As String
        Return Correr("isoinfo", "-l -i """ & iso & """")
    End Function

End Module

''' <summary>Each test starts as a new user of the program: no preferences file, no settings.</summary>
Public MustInherit Class Teste
    Protected Sub New()
        ' An earlier test's windows finish closing first (Form1 writes its preferences as it closes).
        For Each janela As Form In Application.OpenForms.Cast(Of Form).ToList()
            janela.Close()
        Next
        Processar(300)
        IO.File.Delete(IO.Path.Combine(Pasta, "prefs.tpl"))
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Freeware\AVI2ISO209", False)
    End Sub
End Class
