Public Class progressForm

    Private WithEvents audioConsola As New LameShell

    Private frm As Form1
    Private prg As String
    Private arg As String
    Private pri As Integer

    Public Sub New(ByVal programa As String, ByVal argumentos As String, ByVal prioridade As Integer, ByRef mainForm As Form1)

        frm = mainForm
        prg = programa
        arg = argumentos
        pri = prioridade

        InitializeComponent()
    End Sub

    Private Sub audioConsola_Done() Handles audioConsola.Done
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(AddressOf audioConsola_Done))
            Return
        End If
        ' The main form's flag is set before closing, so the caller can see that encoding has
        ' ended.
        frm.besPronto = True 'passa a bandeira a true
        Me.Close()
    End Sub

    Private Sub audioConsola_Progress(ByRef Progress As LameProgress) Handles audioConsola.Progress
        If Me.InvokeRequired Then
            Dim texto As String = Progress.PercentDone
            Me.BeginInvoke(New Action(Of String)(AddressOf MostrarProgresso), texto)
            Return
        End If
        Label1.Text = Progress.PercentDone
    End Sub

    Private Sub MostrarProgresso(ByVal texto As String)
        Label1.Text = texto
    End Sub

    Private Sub progressForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Done and Progress pass their work to the UI thread before changing controls. This turns
        ' off the check that would throw if controls were touched from another thread.
        CheckForIllegalCrossThreadCalls = False

        audioConsola.executarPrograma = prg
        audioConsola.argumentos = arg
        audioConsola.prior = pri
        audioConsola.Start()
    End Sub
End Class
