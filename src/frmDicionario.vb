''' <summary>
''' Edits a substitution dictionary for subtitle text, kept in custom.dic inside the folder given to
''' the constructor. The constructor stores the folder and the language. Load reads the file as
''' ISO-8859-1 and fills the grid with one row per CRLF line, splitting each line on colons. It then
''' sets the captions in English or Portuguese. Save rebuilds the text from the rows and overwrites
''' the file, and both buttons close the form.
''' </summary>
Public Class frmDicionario


    Private Sub frmDicionario_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objReader As System.IO.StreamReader
        Dim conteudo As String

        Try
            ' The folder is concatenated directly, so it must end with a path separator. If the
            ' file is missing, the Catch shows the message and the grid stays empty, but the
            ' captions below are still set.
            objReader = New System.IO.StreamReader(Me.startupFolder & "custom.dic", System.Text.Encoding.GetEncoding("iso-8859-1"))
            conteudo = objReader.ReadToEnd()
            objReader.Close()
            objReader = Nothing
            dic = Split(conteudo, vbCrLf)
            For i As Integer = 0 To UBound(dic)
                ' A line such as "teh:the" fills the two columns, while an empty line gives a
                ' single empty value.
                Me.DataGridView1.Rows.Add(Split(dic(i), ":"))
            Next

        Catch X As Exception
            MessageBox.Show(X.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try


        If language = "english" Then
            Me.Text = "Subtitles custom dictionary"
            Me.Label1.Text = "NOTES: Click twice to edit/change  - Select Row and click DEL to Delete"
            Me.Button1.Text = "Save"
            Me.Button2.Text = "Cancel"
            Me.DataGridView1.Columns(0).HeaderText = "Subtitle text"
            Me.DataGridView1.Columns(1).HeaderText = "Change to"
        Else
            Me.Text = "Dicionário para legendas"
            Me.Label1.Text = "NOTAS: Click 2x para editar/mudar - Seleccionar linha e click DEL para remover"
            Me.Button1.Text = "Gravar"
            Me.Button2.Text = "Cancelar"
            Me.DataGridView1.Columns(0).HeaderText = "Texto na legenda"
            Me.DataGridView1.Columns(1).HeaderText = "Substituir para"
        End If
    End Sub


    Public Sub New(ByVal pasta As String, ByVal lang As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.startupFolder = pasta
        Me.language = lang
    End Sub
    Dim dic() As String
    Dim startupFolder As String
    Dim language As String

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim dict As String
        Dim objWriter As System.IO.StreamWriter
        dict = ""
        Try
            With DataGridView1
                For rowNum As Integer = 0 To .Rows.Count - 1
                    ' A row is skipped when either cell is Nothing, as in an unfilled new row.
                    If Not IsNothing(.Rows(rowNum).Cells(0).Value) And Not IsNothing(.Rows(rowNum).Cells(1).Value) Then
                        dict &= .Rows(rowNum).Cells(0).Value.ToString & ":" & .Rows(rowNum).Cells(1).Value.ToString
                    End If
                    ' A CRLF is added only when the next row will be written. For rows "a:b"
                    ' followed by an empty new row, this yields "a:b" with no trailing separator.
                    If rowNum < .Rows.Count - 1 Then
                        If Not IsNothing(.Rows(rowNum + 1).Cells(0).Value) And Not IsNothing(.Rows(rowNum + 1).Cells(1).Value) Then
                            dict &= vbCrLf
                        End If
                    End If
                Next
            End With

            ' Passing False overwrites rather than appends, and the same encoding as Load lets
            ' accented characters round-trip.
            objWriter = New System.IO.StreamWriter(Me.startupFolder & "custom.dic", False, System.Text.Encoding.GetEncoding("iso-8859-1"))
            Try
                objWriter.Write(dict)
            Finally
                objWriter.Close()
            End Try
        Catch x As Exception
            MessageBox.Show(x.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The form closes even when saving fails, after the error message has been shown.
            Me.Close()
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
