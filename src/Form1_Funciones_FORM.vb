Imports System.Drawing.Bitmap
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Function EditarScriptAVS(ByVal avs As String) As String
        ' The encoders call this on the conversion thread; the dialog opens on the form's own thread.
        If Me.InvokeRequired Then Return Me.Invoke(New Func(Of String, String)(AddressOf EditarScriptAVS), avs)
        Dim Editar As New AVI2ISO.EditAVS(Me, avs)
        Select Case Editar.ShowDialog
            ' On OK the result is read from AVSCodigo, not from avs.
            Case DialogResult.OK : Return AVSCodigo
        End Select
        ' Any other dialog result keeps the original script.
        Return avs
    End Function
End Class
