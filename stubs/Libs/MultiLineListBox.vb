' Stand-in for NishBox.MultiLineListBox: an owner-drawn ListBox whose items wrap over as many
' lines as their text needs.
Namespace NishBox

    Public Class MultiLineListBox
        Inherits System.Windows.Forms.ListBox

        Public Sub New()
            Me.DrawMode = DrawMode.OwnerDrawVariable
        End Sub

        Protected Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)
            MyBase.OnMeasureItem(e)
            If e.Index < 0 OrElse e.Index >= Items.Count Then Return
            Dim medida As Size = TextRenderer.MeasureText(Items(e.Index).ToString(), Font, New Size(ClientSize.Width - 4, 0), TextFormatFlags.WordBreak)
            e.ItemHeight = Math.Min(255, medida.Height + 4)
        End Sub

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 AndAlso e.Index < Items.Count Then
                Dim cor As Color = If((e.State And DrawItemState.Selected) = DrawItemState.Selected, SystemColors.HighlightText, ForeColor)
                TextRenderer.DrawText(e.Graphics, Items(e.Index).ToString(), Font, New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, e.Bounds.Width - 4, e.Bounds.Height - 4), cor, TextFormatFlags.WordBreak)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub
    End Class

End Namespace
