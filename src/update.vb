''' <summary>
''' The update window: the version of this program and where a newer one is published. It
''' checks nothing over the network.
''' </summary>
Public Class update

    Private language As String

    Public Sub New(ByVal lang As String)
        language = lang
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub update_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If language = "english" Then
            Me.Text = "AVI2ISO Update"
            Label1.Text = "This is version " & verNum & "." & vbCrLf & vbCrLf & "Newer versions are published at:"
            Button1.Text = "Close"
        Else
            Me.Text = "Actualização do AVI2ISO"
            Label1.Text = "Esta é a versão " & verNum & "." & vbCrLf & vbCrLf & "As versões mais recentes são publicadas em:"
            Button1.Text = "Fechar"
        End If
        LinkLabel1.Text = appName
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        On Error Resume Next
        System.Diagnostics.Process.Start("http://" & appName)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
