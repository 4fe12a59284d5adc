' Identifies the running Windows release and reads string values from the registry. getOSVer fills
' a version structure through the kernel32 GetVersionEx call, then narrows the result by platform
' id, major and minor version, product type, suite mask and service-pack text, and returns
' Undetermined_OS for anything it does not match. RegValue maps a RegistryHive to its base key,
' opens the subkey read-only and returns the named value. RegValue reports failure through the
' optional ErrInfo text rather than by throwing. The two functions share no state.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Module Fontes

    Public Enum WindowsVersion
        Undetermined_OS
        Obsolete_OS
        Windows_98
        Windows_98_SE
        Windows_Me
        Windows_NT4_Workstation
        Windows_NT4_Server
        Windows_2000_Pro
        Windows_2000_Server
        Windows_XP_HomeEdition
        Windows_XP_Pro
        Windows_Net_Server
    End Enum

    ''' <summary>
    ''' Sequential layout follows the native extended version structure field by field.
    ''' CharSet.Auto, together with the Auto Declare, makes the fixed 128-character string match
    ''' whichever ANSI or Unicode entry point is chosen at run time.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, cHARSET:=Runtime.InteropServices.CharSet.Auto)> _
    Private Structure OSVERSIONINFOEX

        Public dwOSVersionInfoSize As Int32
        Public dwMajorVersion As Int32
        Public dwMinorVersion As Int32
        Public dwBuildNumber As Int32
        Public dwPlatformId As Int32
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128), VBFixedString(128)> Public szCSDVersion As String
        Public wServicePackMajor As Int16
        Public wServicePackMinor As Int16
        Public wSuiteMask As Int16
        Public wProductType As Byte
        Public wReserved As Byte
    End Structure

    Private Declare Auto Function GetVersionEx Lib "kernel32.dll" _
           (ByRef osinfo As OSVERSIONINFOEX) As Int32

    ''' <summary>
    ''' Platform ids compared with dwPlatformId; id 0 is reported as Obsolete_OS without further
    ''' checks.
    ''' </summary>
    Private Const VER_PLATFORM_WIN32s As Integer = 0
    Private Const VER_PLATFORM_WIN32_WINDOWS As Integer = 1
    Private Const VER_PLATFORM_WIN32_NT As Integer = 2

    ''' <summary>
    ''' Product type and suite mask values used by the NT branches; a product type of 2 matches
    ''' neither constant, and each branch below handles it differently.
    ''' </summary>
    Private Const VER_NT_WORKSTATION As Integer = 1
    Private Const VER_NT_SERVER As Integer = 3
    Private Const VER_SUITE_PERSONAL As Integer = &H200

    Private VER_SUITE_SINGLEUSERTS As Integer = &H100

    Public Function getOSVer() As WindowsVersion

        Dim osInf As OSVERSIONINFOEX = New OSVERSIONINFOEX
        Dim intWinSubVer As Integer
        Dim intResult As Integer

        ' The size field must be set before the call so the API knows it is receiving the extended
        ' structure; Marshal.SizeOf gives the unmanaged size, not the managed one.
        osInf.dwOSVersionInfoSize = Marshal.SizeOf(osInf)

        ' A result other than 1 skips all checks and ends at Undetermined_OS, as does a call that
        ' cannot run (no kernel32).
        On Error GoTo semKernel
        If GetVersionEx(osInf) = 1 Then
            Select Case osInf.dwPlatformId
                Case VER_PLATFORM_WIN32s
                    Return WindowsVersion.Obsolete_OS
                Case VER_PLATFORM_WIN32_WINDOWS
                    ' On this platform only the minor number tells releases apart: 0 is obsolete,
                    ' 10 is 98, and 90 is Me; any other minor value leaves the Select and falls
                    ' through to Undetermined_OS.
                    intWinSubVer = osInf.dwMinorVersion
                    If intWinSubVer = 0 Then
                        Return WindowsVersion.Obsolete_OS
                    ElseIf intWinSubVer = 10 Then
                        ' SE is chosen when the service-pack text contains the letter A in either
                        ' case.
                        If InStr(UCase(osInf.szCSDVersion), "A") > 0 Then
                            Return WindowsVersion.Windows_98_SE
                        Else
                            Return WindowsVersion.Windows_98
                        End If
                    ElseIf intWinSubVer = 90 Then
                        Return WindowsVersion.Windows_Me
                    End If
                Case VER_PLATFORM_WIN32_NT
                    ' Subtracting 3 turns majors 3, 4 and 5 into cases 0, 1 and 2; for example,
                    ' major 5 with minor 1 reaches the XP checks, while major 6 or higher gives 3
                    ' or more and falls through to Undetermined_OS.
                    intResult = osInf.dwMajorVersion - 3
                    Select Case intResult
                        Case 0
                            Return WindowsVersion.Obsolete_OS
                        Case 1
                            ' Any product type other than workstation, including 2, is reported as
                            ' NT4 Server.
                            If osInf.wProductType = VER_NT_WORKSTATION Then
                                Return WindowsVersion.Windows_NT4_Workstation
                            Else
                                Return WindowsVersion.Windows_NT4_Server
                            End If
                        Case 2
                            intResult = osInf.dwMinorVersion
                            Select Case intResult
                                Case 0
                                    ' Only product types 1 and 3 are named; a type of 2 matches
                                    ' neither case and ends at Undetermined_OS.
                                    Select Case osInf.wProductType
                                        Case 1
                                            Return WindowsVersion.Windows_2000_Pro
                                        Case 3
                                            Return WindowsVersion.Windows_2000_Server
                                    End Select

                                Case 1
                                    ' The suite mask must equal exactly &H200 or &H300 for Home
                                    ' Edition; any other combination, including &H200 with extra
                                    ' flags set, yields XP Pro.
                                    If osInf.wSuiteMask = VER_SUITE_PERSONAL Or _
                                        osInf.wSuiteMask = (VER_SUITE_PERSONAL + _
                                        VER_SUITE_SINGLEUSERTS) Then
                                        Return WindowsVersion.Windows_XP_HomeEdition
                                    Else
                                        Return WindowsVersion.Windows_XP_Pro
                                    End If

                                Case 2
                                    Return WindowsVersion.Windows_Net_Server
                            End Select
                    End Select
            End Select
        End If
' Reached both through the error handler and by every path that matched no case above.
semKernel:
        Return WindowsVersion.Undetermined_OS
    End Function

    ''' <summary>
    ''' ErrInfo is only written here: it is left empty on success, set to the exception message on
    ''' failure, or set to a fixed message when nothing was read. A caller that passes a non-empty
    ''' ErrInfo suppresses the fixed message.
    ''' </summary>
    Public Function RegValue(ByVal Hive As Microsoft.Win32.RegistryHive, _
                    ByVal Key As String, ByVal ValueName As String, _
                    Optional ByRef ErrInfo As String = "") As String
        Dim SubKey As Microsoft.Win32.RegistryKey = Nothing
        Dim BaseKey As Microsoft.Win32.RegistryKey
        Dim Value As String = ""

        ' A hive outside these cases leaves BaseKey as Nothing, so the OpenSubKey call below
        ' throws and the message goes to ErrInfo.
        Select Case Hive
            Case RegistryHive.ClassesRoot
                BaseKey = Microsoft.Win32.Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                BaseKey = Microsoft.Win32.Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                BaseKey = Microsoft.Win32.Registry.CurrentUser
            Case RegistryHive.DynData
                BaseKey = Microsoft.Win32.Registry.DynData
            Case RegistryHive.LocalMachine
                BaseKey = Microsoft.Win32.Registry.LocalMachine
            Case RegistryHive.PerformanceData
                BaseKey = Microsoft.Win32.Registry.PerformanceData
            Case RegistryHive.Users
                BaseKey = Microsoft.Win32.Registry.Users
        End Select

        Try
            ' OpenSubKey returns Nothing for a missing key, which leaves Value empty instead of
            ' raising an error.
            SubKey = BaseKey.OpenSubKey(Key)
            If Not SubKey Is Nothing Then
                ' GetValue returns Nothing when the name is absent, and the result is converted to
                ' String implicitly; a value that cannot convert raises an error, which is caught
                ' below.
                Value = SubKey.GetValue(ValueName)
            End If
        Catch ex As Exception
            ErrInfo = ex.Message
        Finally
            If Not SubKey Is Nothing Then
                SubKey.Close()
            End If
            ' Runs after both success and failure; in VB a Nothing string compares equal to "", so
            ' a missing value also gets the fixed message.
            If ErrInfo = "" And Value = "" Then
                ErrInfo = "No value found for requested registry key"
            End If
        End Try

        Return Value

    End Function

End Module
