''' <summary>
''' Shows a credits dialog whose language is set by the string given to the constructor, which is
''' stored before InitializeComponent so the Load handler can read it. On load, only the exact value
''' "english" shows the English credits panel and English captions; any other value, including
''' Nothing, falls back to Portuguese. The two link labels open web pages in the default handler,
''' and Button1 closes the form.
''' </summary>
Public Class frmCreditos

    Public Sub New(ByVal lang As String)
        Me.linguagem = lang
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()
    End Sub
    Private linguagem As String

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' On Error Resume Next swallows any failure of Process.Start, so the dialog stays open
        ' with no message if no page can be opened.
        On Error Resume Next
        System.Diagnostics.Process.Start("http://www.discmaker.example")
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        On Error Resume Next
        System.Diagnostics.Process.Start("http://www.discmaker.example/forum")
    End Sub

    Private Sub frmCreditos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If linguagem = "english" Then
            'traduzir pra english
            Me.creditsEng.Visible = True
            Me.creditsPor.Visible = False
            Me.Button1.Text = "Close"
            Me.Text = "Credits"
        Else
            'traduzir pra portugues
            Me.creditsEng.Visible = False
            Me.creditsPor.Visible = True
            Me.Button1.Text = "Fechar"
            Me.Text = "Créditos"
        End If
        ' Gives the close button the initial focus.
        Me.Button1.Select()
    End Sub
End Class
