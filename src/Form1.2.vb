Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Codigo Windows"

#End Region

End Class
