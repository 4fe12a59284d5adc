''' <summary>
''' Dialog that edits a comma-separated list of chapter times in a one-column grid and hands the
''' result back to the main form. The constructor splits the list before the form exists. Load turns
''' each piece into a row and sets English or Portuguese captions. Button1 rejoins the rows into
''' Form1.DVDCaps, while Button2 closes without writing.
''' </summary>
Public Class frmChapters
    Dim capitulos() As String
    Dim language As String
    Dim formObj As Form1

    Private Sub frmChapters_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ate As Integer
        For ate = 0 To UBound(capitulos)
            DataGridView1.Rows.Add(capitulos(ate))
        Next
        If language = "english" Then
            Me.Text = "Chapters"
            Label1.Text = "NOTE: Click 2x to edit/change"
            Button1.Text = "OK"
            Button2.Text = "Cancel"
            DataGridView1.Columns(0).HeaderText = "Timing ( HH:MM:SS )"
        Else
            Me.Text = "Capítulos"
            Label1.Text = "NOTA: Click 2x para editar/mudar"
            Button1.Text = "OK"
            Button2.Text = "Cancelar"
            DataGridView1.Columns(0).HeaderText = "Tempo ( HH:MM:SS )"
        End If
    End Sub

    Sub New(ByRef form As Form1, ByVal caps As String, ByVal lang As String)
        ' An empty caps string still splits into one element, which gives one empty row.
        capitulos = Split(caps, ",")
        formObj = form
        language = lang
        InitializeComponent()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error GoTo err
        Dim resultado As String = ""
        Dim lpp As Integer
        For lpp = 0 To DataGridView1.Rows.Count - 1
            resultado = resultado & DataGridView1.Rows(lpp).Cells(0).Value & ","
        Next
        ' Drops the trailing comma; with no rows the length becomes negative, Left raises an
        ' error, and the fallback 00:00:00 is stored instead.
        resultado = Microsoft.VisualBasic.Left(resultado, Len(resultado) - 1)
        GoTo okezao
err:
        resultado = "00:00:00"
okezao:
        formObj.DVDCaps = resultado
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
