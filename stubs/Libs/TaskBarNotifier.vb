' Stand-in for TaskBarNotifier: a small pop-up window in the lower right corner of the screen with
' a title, a text and a close box. It slides in, stays, then slides out; its clicks raise events.
Public Class TaskBarNotifier
    Inherits System.Windows.Forms.Form

    Public Event CloseButtonClick As EventHandler
    Public Event TitleClick As EventHandler
    Public Event TextClick As EventHandler

    Public Property CloseButtonClickEnabled As Boolean = True
    Public Property TitleClickEnabled As Boolean
    Public Property TextClickEnabled As Boolean
    Public Property DrawTextFocusRect As Boolean
    Public Property KeepVisibleOnMouseOver As Boolean = True
    Public Property ReShowOnMouseOver As Boolean

    Private ReadOnly titulo As New Label With {.Dock = DockStyle.Top, .Height = 22, .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)}
    Private ReadOnly texto As New Label With {.Dock = DockStyle.Fill}
    Private ReadOnly fechar As New Label With {.Text = "x", .Size = New Size(16, 16), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
    Private WithEvents relogio As New Timer
    Private fase As Integer ' 1 showing, 2 staying, 3 hiding
    Private passos As Integer
    Private tempoMostrar, tempoFicar, tempoEsconder As Integer

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        TopMost = True
        StartPosition = FormStartPosition.Manual
        Size = New Size(230, 110)
        BackColor = Color.LightSteelBlue
        Padding = New Padding(6)
        Controls.Add(texto)
        Controls.Add(titulo)
        Controls.Add(fechar)
        fechar.Location = New Point(Width - 20, 4)
        fechar.BringToFront()
        AddHandler fechar.Click, Sub() If CloseButtonClickEnabled Then RaiseEvent CloseButtonClick(Me, EventArgs.Empty)
        AddHandler titulo.Click, Sub() If TitleClickEnabled Then RaiseEvent TitleClick(Me, EventArgs.Empty)
        AddHandler texto.Click, Sub() If TextClickEnabled Then RaiseEvent TextClick(Me, EventArgs.Empty)
    End Sub

    ' Times in milliseconds: to appear, to stay, to disappear.
    Public Overloads Sub Show(ByVal title As String, ByVal text As String, ByVal timeToShow As Integer, ByVal timeToStay As Integer, ByVal timeToHide As Integer)
        titulo.Text = title
        texto.Text = text
        tempoMostrar = timeToShow
        tempoFicar = timeToStay
        tempoEsconder = timeToHide
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Location = New Point(area.Right - Width - 8, area.Bottom - Height - 8)
        Opacity = 0
        fase = 1
        passos = 0
        relogio.Interval = 50
        MyBase.Show()
        relogio.Start()
    End Sub

    Private Sub relogio_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles relogio.Tick
        passos += 1
        Select Case fase
            Case 1
                Opacity = Math.Min(1.0, passos * 50.0 / Math.Max(tempoMostrar, 1))
                If Opacity >= 1.0 Then fase = 2 : passos = 0
            Case 2
                Dim rato As Boolean = Bounds.Contains(Cursor.Position)
                If rato AndAlso KeepVisibleOnMouseOver Then passos = 0
                If passos * 50 >= tempoFicar Then fase = 3 : passos = 0
            Case 3
                If ReShowOnMouseOver AndAlso Bounds.Contains(Cursor.Position) Then fase = 1 : passos = 0 : Return
                Opacity = Math.Max(0.0, 1.0 - passos * 50.0 / Math.Max(tempoEsconder, 1))
                If Opacity <= 0.0 Then relogio.Stop() : MyBase.Hide()
        End Select
    End Sub
End Class
