''' <summary>The start: Form1 made and loaded as ModMain starts it.</summary>
Public Class ArranqueTests
    Inherits Teste

    <Fact>
    Public Sub Form1AbreComOsSeusSeparadoresEControlos()
        Dim f As AVI2ISO.Form1 = NovoForm1()
        Try
            Assert.True(f.Visible)
            Assert.Equal(Pasta & "\", f.startupfolder)
            ' Form1_Load ran: the encoders and regions are listed, the default menus chosen.
            Assert.Equal(7, f.Encoder.Items.Count)
            Assert.Equal(2, f.regiaoOutput.Items.Count)
            Assert.Equal(Pasta & "\bins\menu_main.mpg", f.pathMenuMain)
            Assert.Contains(f.TabInputs, f.TabProgramMain.TabPages.Cast(Of TabPage))
            Assert.Contains(f.TabLog, f.TabProgramMain.TabPages.Cast(Of TabPage))
            Assert.True(f.Button1.Enabled)
            Assert.Equal(0, f.ListBox1.Items.Count)
        Finally
            f.Close()
        End Try
    End Sub

End Class
