Imports System.Reflection

''' <summary>The main window's controls reach their handlers.</summary>
Public Class LigacoesTests
    Inherits Teste

    <Fact>
    Public Sub EscolherOEncoderMostraAsSuasOpcoesEAAjudaApareceAoPassar()
        Dim f As AVI2ISO.Form1 = NovoForm1()
        Try
            ' Encoder_SelectedIndexChanged -> protegerEncoder: only HCEnc's options tab is left.
            f.Encoder.SelectedIndex = 4
            Assert.Contains(f.TabHCEnc, f.TabEncodersOptions.TabPages.Cast(Of TabPage))
            Assert.DoesNotContain(f.TabCCE, f.TabEncodersOptions.TabPages.Cast(Of TabPage))

            ' roba_MouseHover shows the balloon help, roba_MouseLeave hides it.
            GetType(Control).GetMethod("OnMouseHover", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.roba, {EventArgs.Empty})
            Assert.True(f.BaloonToolTip1.Visible)
            Assert.Contains("QFactor", f.BaloonToolTip1.Text)
            GetType(Control).GetMethod("OnMouseLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.roba, {EventArgs.Empty})
            Assert.False(f.BaloonToolTip1.Visible)
        Finally
            f.Close()
        End Try
    End Sub

End Class
