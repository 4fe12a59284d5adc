Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Codigo Windows"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Stores the running executable's folder in startupfolder once the designer controls have
        ' been built.
        startupfolder = Application.StartupPath
        taskbarNotifier1 = New TaskBarNotifier
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' components is Nothing when the designer created none, so it is released only when
            ' present and only on explicit disposal.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
