Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Windows starts a program named in quotes, hands it the command line that its C runtime splits,
    ''' and runs a .BAT through the command interpreter COMSPEC names (cmd /c). Mono does none of this,
    ''' so every starter passes its StartInfo through here: the quotes go, a .BAT becomes
    ''' COMSPEC /c file, and each argument is quoted so that Mono splits the line as Windows would.
    ''' </summary>
    Friend Shared Sub comandoWindows(ByVal info As ProcessStartInfo)
        Dim programa As String = info.FileName.Trim().Trim(Chr(34))
        Dim args As String = info.Arguments
        If programa.ToUpper().EndsWith(".BAT") Then
            args = "/c " & Chr(34) & programa & Chr(34) & " " & args
            programa = Environment.GetEnvironmentVariable("COMSPEC")
        End If
        info.FileName = programa
        Dim linha As String = ""
        For Each a As String In argumentosWindows(args)
            linha &= " " & Chr(34) & a.Replace("\", "\\").Replace(Chr(34), "\" & Chr(34)) & Chr(34)
        Next
        info.Arguments = linha.Trim()
    End Sub

    ' The C runtime's rules: blanks separate, quotes group, backslashes count only before a quote.
    Private Shared Function argumentosWindows(ByVal s As String) As List(Of String)
        Dim lista As New List(Of String)
        Dim atual As String = ""
        Dim aspas As Boolean = False, tem As Boolean = False
        Dim i As Integer = 0
        Do While i < s.Length
            If s(i) = "\"c Then
                Dim n As Integer = 0
                Do While i < s.Length AndAlso s(i) = "\"c
                    n += 1 : i += 1
                Loop
                If i < s.Length AndAlso s(i) = Chr(34) Then
                    atual &= New String("\"c, n \ 2)
                    If n Mod 2 = 1 Then atual &= Chr(34) : i += 1
                Else
                    atual &= New String("\"c, n)
                End If
                Continue Do
            ElseIf s(i) = Chr(34) Then
                If aspas AndAlso i + 1 < s.Length AndAlso s(i + 1) = Chr(34) Then
                    atual &= Chr(34) : i += 1
                Else
                    aspas = Not aspas : tem = True
                End If
            ElseIf (s(i) = " "c OrElse s(i) = vbTab) AndAlso Not aspas Then
                If atual <> "" OrElse tem Then lista.Add(atual)
                atual = "" : tem = False
            Else
                atual &= s(i)
            End If
            i += 1
        Loop
        If atual <> "" OrElse tem Then lista.Add(atual)
        Return lista
    End Function

End Class
