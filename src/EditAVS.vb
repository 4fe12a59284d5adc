''' <summary>
''' Dialog that shows a script text in an editable box and, on Button1, writes the edited text to
''' the main form's AVSCodigo, while Button2 closes it without writing.
''' </summary>
Public Class EditAVS
    Private frm As Form1
    Private scriptAVS As String
    Private Sub EditAVS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        script.Text = scriptAVS
    End Sub
    Sub New(ByRef mainForm As Form1, ByVal avs As String)
        frm = mainForm
        scriptAVS = avs
        InitializeComponent()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Hide()
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Any error during the write-back skips it, and the dialog is still hidden and disposed.
        On Error GoTo err
        scriptAVS = script.Text
        frm.AVSCodigo = scriptAVS
err:
        Me.Hide()
        Me.Dispose()
    End Sub
End Class
