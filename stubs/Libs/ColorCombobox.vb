' Stand-in for mkc_ColorCombobox.mkc_ColorCombobox: a drop-down list of colours, each drawn with
' a swatch; picking one sets SelectedColor and raises SelectedColorChanged.
Namespace mkc_ColorCombobox

    Public Class mkc_ColorCombobox
        Inherits System.Windows.Forms.ComboBox

        Public Enum ColorEnum
            StandardColors
        End Enum

        Public Enum FocusStyleEnum
            FullDropDown
        End Enum

        Public Event SelectedColorChanged(ByVal SelectedColor As Color)

        Public Property FocusStyle As FocusStyleEnum = FocusStyleEnum.FullDropDown
        Private tipo As ColorEnum = ColorEnum.StandardColors

        Public Sub New()
            Me.DrawMode = DrawMode.OwnerDrawFixed
            Me.DropDownStyle = ComboBoxStyle.DropDownList
            ColorType = ColorEnum.StandardColors
        End Sub

        ' StandardColors: the named colours that are not system colours.
        Public Property ColorType As ColorEnum
            Get
                Return tipo
            End Get
            Set(ByVal value As ColorEnum)
                tipo = value
                Items.Clear()
                For Each nome As KnownColor In [Enum].GetValues(GetType(KnownColor))
                    Dim cor As Color = Color.FromKnownColor(nome)
                    If Not cor.IsSystemColor AndAlso cor.A = 255 Then Items.Add(cor)
                Next
            End Set
        End Property

        Public Property SelectedColor As Color
            Get
                If SelectedItem Is Nothing Then Return Color.Empty
                Return CType(SelectedItem, Color)
            End Get
            Set(ByVal value As Color)
                For i As Integer = 0 To Items.Count - 1
                    If CType(Items(i), Color).ToArgb() = value.ToArgb() Then
                        SelectedIndex = i
                        Return
                    End If
                Next
                SelectedIndex = Items.Add(value)
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent SelectedColorChanged(SelectedColor)
        End Sub

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                Dim cor As Color = CType(Items(e.Index), Color)
                Using pincel As New SolidBrush(cor)
                    e.Graphics.FillRectangle(pincel, e.Bounds.X + 2, e.Bounds.Y + 2, 20, e.Bounds.Height - 4)
                End Using
                e.Graphics.DrawRectangle(Pens.Black, e.Bounds.X + 2, e.Bounds.Y + 2, 20, e.Bounds.Height - 4)
                TextRenderer.DrawText(e.Graphics, cor.Name, Font, New Point(e.Bounds.X + 26, e.Bounds.Y + 1), e.ForeColor)
            End If
            e.DrawFocusRectangle()
        End Sub
    End Class

End Namespace
