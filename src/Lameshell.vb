' Runs an external command-line program on a background thread and reports its progress through
' events. Start creates the "LameReader" thread, which calls AudioProcess to launch the program
' with redirected output and the priority chosen through prior. The thread then reads standard
' output line by line, raising Progress for each line holding a time stamp like "00:01:23:456",
' and raises Done when the output ends. Cancel kills the process. Events are raised on the worker
' thread, so handlers that touch controls must marshal to the UI thread.
Imports System
Imports System.Diagnostics
Imports System.Threading
Imports System.Text.RegularExpressions

Public Class LameShell

    Private _lameProcess As Process
    Private _lameThread As Thread
    Private _percentDone As Integer
    Private _isRunning As Boolean = False
    Private _startInfo As New ProcessStartInfo
    Private programa As String
    Private args As String
    Private prioridade As Integer
    Public Event Done()
    Public Event Progress(ByRef Progress As LameProgress)
    Public Event IgnoredLine(ByVal Line As String)
    Public Event Canceled()

    Private Shared _regLine As New Regex( _
        "(\d{2}):(\d{2}):(\d{2}):(\d{3})", _
        RegexOptions.Compiled Or RegexOptions.IgnoreCase Or _
        RegexOptions.CultureInvariant Or RegexOptions.IgnorePatternWhitespace)

    Public Property executarPrograma() As String
        Get
            Return programa
        End Get
        Set(ByVal Value As String)
            programa = Value
        End Set
    End Property

    Public Property argumentos() As String
        Get
            Return args
        End Get
        Set(ByVal Value As String)
            args = Value
        End Set
    End Property

    Public Property prior() As Integer
        Get
            Return prioridade
        End Get
        Set(ByVal Value As Integer)
            prioridade = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True as soon as the thread starts, without waiting for the program. Failures inside
    ''' the thread surface through MsgBox, not through this return value.
    ''' </summary>
    Public Function Start() As Boolean
        Try
            _lameThread = New Thread(New ThreadStart(AddressOf LameReader))
            _lameThread.Name = "LameReader"
            _lameThread.Start()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Sub AudioProcess()
        _lameProcess = New Process
        Try
            With _lameProcess.StartInfo
                .FileName = programa
                .Arguments = args
                .RedirectStandardError = True
                .RedirectStandardOutput = True
                .UseShellExecute = False
                .CreateNoWindow = True

            End With
            _lameProcess.Start()
            ' Draining the redirected standard error asynchronously keeps the child from blocking
            ' on a full error pipe while this thread reads standard output.
            _lameProcess.BeginErrorReadLine()

            If _lameProcess.HasExited = False Then
                ' Values 0 to 4 map to AboveNormal, BelowNormal, High, Normal and RealTime, and
                ' any other value keeps the default priority. The HasExited check avoids setting a
                ' priority class on a process that has already ended, which would throw.
                Select Case prioridade
                    Case 0
                        _lameProcess.PriorityClass = ProcessPriorityClass.AboveNormal
                    Case 1
                        _lameProcess.PriorityClass = ProcessPriorityClass.BelowNormal
                    Case 2
                        _lameProcess.PriorityClass = ProcessPriorityClass.High
                    Case 3
                        _lameProcess.PriorityClass = ProcessPriorityClass.Normal
                    Case 4
                        _lameProcess.PriorityClass = ProcessPriorityClass.RealTime

                End Select
            End If
            Application.DoEvents()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub LameReader()
        Try
            Dim match As Match
            Dim line As String

            Try
                AudioProcess()

                line = _lameProcess.StandardOutput.ReadLine
                While Not line Is Nothing
                    match = _regLine.Match(line)
                    If match.Success Then
                        ' Only lines matching the hh:mm:ss:mmm pattern produce an event. Other
                        ' lines are skipped, and IgnoredLine is not raised for them.
                        RaiseEvent Progress(New LameProgress(match))
                    End If
                    line = _lameProcess.StandardOutput.ReadLine
                End While

                _lameProcess.Close()
                _lameProcess = Nothing
                ' This is also reached after Cancel, because killing the process closes its output
                ' and ReadLine then returns Nothing.
                RaiseEvent Done()

            Catch ex As Exception
                If Not _lameProcess Is Nothing Then
                    _lameProcess.Close()
                    _lameProcess = Nothing
                End If
                MsgBox(ex.Message)
            End Try
        Finally
            ' Runs on every exit path of the thread, including after an exception reported by
            ' MsgBox.
            _isRunning = False
        End Try

    End Sub

    Public Sub Cancel()
        Try
            If Not _lameProcess Is Nothing Then _lameProcess.Kill()
        Catch ex As Exception
        End Try
    End Sub

End Class

Public Class LameProgress
    Private _m As Match

    Public ReadOnly Property PercentDone() As String
        Get
            ' Groups(0) is the whole match, so the value is the full time stamp text, such as
            ' "00:01:23:456", not a percentage.
            Return _m.Groups(0).ToString
        End Get
    End Property

    Public Sub New(ByVal m As Match)
        _m = m
    End Sub

End Class
