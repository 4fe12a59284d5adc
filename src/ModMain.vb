' Starts the application by running Form1 as the main window; Application.Run returns only after
' that form closes. OtherInstanceOfApp looks for other running processes with the same executable
' name.
Imports System.IO
Module ModMain
    Public CopyrightInfo As String = "2006, Joao Exemplo (OMEGA)"
    Public appName As String = "WWW.DVDTOOL.EXAMPLE"
    Public verNum As String = "2.02"
    Public userName As String
    Public RegNum As String


    Private objMutex As System.Threading.Mutex


    Public Sub Main(ByVal sArgs() As String)

        System.Windows.Forms.Application.Run(New Form1)
    End Sub

    ''' <summary>
    ''' Finds processes named like this executable without its extension. The current process is
    ''' always among them, so a count above one means another copy is running. Both names are shown
    ''' in message boxes first.
    ''' </summary>
    Private Function OtherInstanceOfApp() As Boolean
        Dim pcs() As Process

        Dim processName As String
        Dim processFileName As String

        Dim rv As Boolean

        rv = False

        processFileName = Diagnostics.Process.GetCurrentProcess.MainModule.ModuleName
        processName = System.IO.Path.GetFileNameWithoutExtension(processFileName)

        MsgBox(processFileName)
        MsgBox(processName)

        pcs = Diagnostics.Process.GetProcessesByName(processName)

        If pcs.Length > 1 Then
            rv = True
        Else
            rv = False
        End If

        Return rv
    End Function

End Module
