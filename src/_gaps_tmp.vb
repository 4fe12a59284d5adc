' TEMPORARY: declarations of gaps still to be written; each is removed as its real code lands.
Partial Public Class Form1
    Private Function JoinScripts() As String
    End Function
    Private Function juntarScripts() As String
    End Function
    Private Function JoinBadResVideos(ByVal x As Boolean) As String
    End Function
    Private Function JoinBadResAudios(ByVal x As Boolean) As String
    End Function
    Private Function JoinBadResFFMPEG(ByVal x As Boolean) As String
    End Function
    Private Function getCLSID_1() As String
    End Function
    Private Function getCLSID_2() As String
    End Function
    Private Sub prepareECL_SP1()
    End Sub
    Private Sub prepareECL_SP1_Other()
    End Sub
    Private Sub prepareECL_SP1_MKV()
    End Sub
    Private Sub prepareECL_SP1_upmix()
    End Sub
    Private Sub prepareECL_SP2()
    End Sub
    Private Sub prepareECL_SP2_Other()
    End Sub
    Private Sub prepareECL_SP2_upmix()
    End Sub
    Private Sub Trata_FreeEnc()
    End Sub
    Private Sub Trata_HCEnc()
    End Sub
End Class
