' A splash window that slides in from the right edge, shows the application name, version, user
' and registration text over a GIF, waits, then opens Form1 modally. Load sizes the form and
' places it off-screen. Paint does the drawing, the slide, the pause and the launch of Form1, so
' Paint returns only after Form1 is closed.
Imports System

Public Class frmSplash

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Sleep blocks the calling thread, which here is the UI thread inside Paint, so the form
    ''' processes no other messages during the slide or the three-second pause.
    ''' </summary>
    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    Private Sub frmSplash_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim WinRec As New Rectangle
        Dim Temp As Integer
        Dim nStep As Integer
        Dim X As Integer

        ' The empty rectangle at the origin selects the screen containing that point. For example,
        ' a width of 1920 with Width 700 gives X = 610, so the loop moves Left through 1920, 1770,
        ' down to 720 and stops there, because 570 is past X.
        Temp = Screen.GetWorkingArea(WinRec).Width
        X = CInt(Temp / 2 - (Me.Width) / 2)
        Me.Left = Temp
        e.Graphics.DrawImage(PictureBox2.Image, 0, 0)
        Dim titu As String
        Dim fonte As New Font("Comic Sans MS", 12)
        Dim escreva As New SolidBrush(Color.Black)
        titu = ModMain.appName
        Dim xP, yP As Single
        xP = 100
        yP = 8.5
        Dim fmt As New StringFormat
        fmt.FormatFlags = StringFormatFlags.DisplayFormatControl
        e.Graphics.DrawString(titu, fonte, escreva, xP, yP, fmt)

        titu = ModMain.verNum
        xP = 75
        yP = 28
        e.Graphics.DrawString(titu, fonte, escreva, xP, yP, fmt)

        titu = ModMain.userName
        xP = 95
        yP = 48
        e.Graphics.DrawString(titu, fonte, escreva, xP, yP, fmt)

        titu = ModMain.RegNum
        xP = 105
        yP = 68
        e.Graphics.DrawString(titu, fonte, escreva, xP, yP, fmt)

        xP = 90
        yP = 88

        e.Graphics.DrawString(titu, fonte, escreva, xP, yP, fmt)
        fmt.Dispose()
        escreva.Dispose()
        fonte.Dispose()

        For nStep = Temp To X Step -150
            Me.Left = nStep
            Sleep(10)
        Next nStep
        Sleep(3000)
        Me.Hide()

        Dim nFRM As New Form1
        nFRM.ShowDialog()
        nFRM.Dispose()

    End Sub

    Private Sub frmSplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim WinRec As New Rectangle
        Dim PicPath As String = Application.StartupPath
        ' Ensures a trailing backslash so "dvdauthor\splash.gif" joins the startup path correctly.
        If Microsoft.VisualBasic.Right(PicPath, 1) <> "\" Then PicPath = PicPath & "\"

        PictureBox2.Image = Image.FromFile(PicPath & "dvdauthor\splash.gif")
        Me.Top = CInt(Screen.GetWorkingArea(WinRec).Height / 2 - Me.Height / 2 - 50)

        Me.Left = Screen.GetWorkingArea(WinRec).Width
        ' Pixels in the form's BackColor become see-through, leaving only the drawn image and text
        ' visible.
        Me.TransparencyKey = Me.BackColor
        Me.btnExit.Left = 288
        Me.btnExit.Top = 92
        Me.btnExit.Width = 32
        Me.btnExit.Height = 24
        Me.Width = 700
        Me.Height = 400

    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Hide()
    End Sub

End Class
