' Stand-in for NEROLib, the burning program's COM library. A burner is a device, which this
' machine does not have: the one drive it lists burns nothing and reports that it failed.
Namespace NEROLib

    Public Enum NERO_MEDIA_TYPE
        NERO_MEDIA_DVD_ANY = &H3E0
    End Enum

    Public Enum NERO_BURN_FLAGS
        NERO_BURN_FLAG_WRITE = 4
    End Enum

    Public Enum NERO_BURN_ERROR
        NERO_BURN_OK = 0
        NERO_BURN_FAILED = 5
    End Enum

    Public Enum NERO_WAITCD_TYPE
        NERO_WAITCD_MEDIA = 0
    End Enum

    Public Class Nero
        Public Event OnWaitCD(ByRef WaitCD As NERO_WAITCD_TYPE, ByRef WaitCDLocalizedText As String)
        Public Event OnWaitCDMediaInfo(ByRef LastDetectedMedia As NERO_MEDIA_TYPE, ByRef LastDetectedMediaName As String, ByRef RequestedMedia As NERO_MEDIA_TYPE, ByRef RequestedMediaName As String)

        Public Property LastError As String = ""

        Public Function GetDrives(ByVal mediaType As NERO_MEDIA_TYPE) As NeroDrives
            Dim drives As New NeroDrives
            drives.Add(New NeroDrive(Me, "X", "Stand-in DVD writer (no device)"))
            Return drives
        End Function
    End Class

    Public Class NeroDrives
        Private ReadOnly lista As New List(Of NeroDrive)

        Friend Sub Add(ByVal drive As NeroDrive)
            lista.Add(drive)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return lista.Count
            End Get
        End Property

        Public ReadOnly Property Item(ByVal index As Integer) As NeroDrive
            Get
                Return lista(index)
            End Get
        End Property
    End Class

    Public Class NeroDrive
        Public Event OnDoneBurn(ByRef StatusCode As NERO_BURN_ERROR)
        Public Event OnProgress(ByRef ProgressInPercent As Integer, ByRef Abort As Boolean)
        Public Event OnSetPhase(ByRef Text As String)

        Private ReadOnly dono As Nero
        Public ReadOnly Property DriveLetter As String
        Public ReadOnly Property DeviceName As String

        Friend Sub New(ByVal owner As Nero, ByVal letter As String, ByVal name As String)
            dono = owner
            DriveLetter = letter
            DeviceName = name
        End Sub

        Public Sub BurnImage2(ByVal imageFile As String, ByVal flags As NERO_BURN_FLAGS, ByVal speed As Integer, ByVal mediaType As NERO_MEDIA_TYPE)
            Dim fase As String = "no burner on this machine: " & imageFile & " was not written"
            Dim estado As NERO_BURN_ERROR = NERO_BURN_ERROR.NERO_BURN_FAILED
            dono.LastError = fase
            RaiseEvent OnSetPhase(fase)
            RaiseEvent OnDoneBurn(estado)
        End Sub
    End Class

End Namespace
