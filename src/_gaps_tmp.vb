' TEMPORARY: declarations of gaps still to be written; each is removed as its real code lands.
Partial Public Class Form1
    Private Sub ProcessAll()
    End Sub
End Class

Partial Public Class Form1
    Private Function tudoOK() As Boolean
    End Function
    Private Function capitulos() As String
    End Function
    Private Sub prepareLegendas(ByVal x As Boolean)
    End Sub
End Class
Public Class MovieFrames
    Inherits Form
    Public Sub New(ByVal f As Form1, ByVal w As Integer, ByVal h As Integer, ByVal file As String, ByVal lang As String)
    End Sub
End Class
Public Class update
    Inherits Form
    Public Sub New(ByVal lang As String)
    End Sub
End Class
Public Class vbYouTube
    Inherits Form
End Class
Public Class DVDRip
    Inherits Form
    Public Sub New(ByVal d As Form1.rsDefs, ByVal lang As String)
    End Sub
End Class
Namespace My.Resources
    Friend Module Resources
        Friend ReadOnly Property FLGPORT As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(16, 16)
            End Get
        End Property
        Friend ReadOnly Property FLGUK As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(16, 16)
            End Get
        End Property
    End Module
End Namespace
