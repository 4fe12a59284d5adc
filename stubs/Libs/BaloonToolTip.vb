' Stand-in for BaloonToolTip.BaloonToolTip: a small yellow panel that shows a help text at the
' point it is given, over the other controls of its form.
Namespace BaloonToolTip

    Public Class BaloonToolTip
        Inherits System.Windows.Forms.Control

        ' bold: the text is drawn in bold.
        Public Sub ShowBaloonToolTip(ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal bold As Boolean)
            Me.Text = text
            Me.Font = New Font(Me.Font, If(bold, FontStyle.Bold, FontStyle.Regular))
            Dim medida As Size = TextRenderer.MeasureText(text, Me.Font, New Size(Math.Max(Me.Width, 172) - 10, 0), TextFormatFlags.WordBreak)
            Me.Size = New Size(Math.Max(Me.Width, 172), medida.Height + 12)
            Me.Location = New Point(x, y)
            Me.Visible = True
            Me.BringToFront()
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.DrawRectangle(Pens.Black, 0, 0, Me.Width - 1, Me.Height - 1)
            TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, New Rectangle(5, 6, Me.Width - 10, Me.Height - 10), Color.Black, TextFormatFlags.WordBreak)
        End Sub
    End Class

End Namespace
