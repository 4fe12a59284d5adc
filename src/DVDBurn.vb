''' <summary>
''' Lists DVD-capable drives through the Nero COM engine, burns an image file on the chosen drive,
''' and relays burn status to the form. getDrives must run first: it stores the form, fills mDrives
''' and the DVDDrives list in the same order, and puts the first drive in dvdDrive, which burnImage
''' then uses. Progress, phase, media-wait and completion events from dvdDrive and mNero are passed
''' as text to the form's DelegateRelatorio. Only a successful completion sets the form's DVDPronto
''' flag.
''' </summary>
Public Module DVDBurn

    Private WithEvents mNero As New NEROLib.Nero
    Private mDrives As NEROLib.NeroDrives
    Private percentComplete As Integer
    ''' <summary>
    ''' Because this field is WithEvents, assigning another drive to it moves the handlers below
    ''' onto that drive's events.
    ''' </summary>
    Private WithEvents dvdDrive As NEROLib.NeroDrive

    Private formObj As Form1
    Private currDriver As NEROLib.NeroDrive
    Private velocidade As String

    Public Sub getDrives(ByRef frm As Form1)
        Dim counter As Integer

        formObj = frm

        'Find all DVD-R(W) drives
        mDrives = mNero.GetDrives(NEROLib.NERO_MEDIA_TYPE.NERO_MEDIA_DVD_ANY)

        For counter = 0 To mDrives.Count - 1
            ' Items are added in mDrives order, so a list index equals a drive index; for example,
            ' drive letter "d" shows as "D: " followed by the device name.
            formObj.DVDDrives.Items.Add(UCase(mDrives.Item(counter).DriveLetter) + ": " + mDrives.Item(counter).DeviceName)
        Next

        ' With no DVD drive found the list is empty, so there is nothing to select.
        If mDrives.Count = 0 Then Exit Sub
        formObj.DVDDrives.SelectedIndex = 0

        dvdDrive = changeDrive(formObj.DVDDrives.SelectedIndex)
    End Sub

    Public Function changeDrive(ByVal device As Integer) As NEROLib.NeroDrive
        ' The index must lie in 0 to mDrives.Count - 1, and mDrives is only filled by getDrives.
        changeDrive = mDrives.Item(device)
    End Function


    Public Sub burnImage(ByRef frm As Form1, ByVal imagefile As String, ByVal speed As Integer)
        formObj = frm

        Try
            ' The outcome arrives later through OnDoneBurn; only COM errors are shown here.
            dvdDrive.BurnImage2(imagefile, NEROLib.NERO_BURN_FLAGS.NERO_BURN_FLAG_WRITE, speed, NEROLib.NERO_MEDIA_TYPE.NERO_MEDIA_DVD_ANY)
        Catch e As System.Runtime.InteropServices.COMException
            MsgBox(e.Message)
        End Try

    End Sub

    Private Sub dvdDrive_OnDoneBurn(ByRef StatusCode As NEROLib.NERO_BURN_ERROR) Handles dvdDrive.OnDoneBurn
        If StatusCode <> NEROLib.NERO_BURN_ERROR.NERO_BURN_OK Then
            formObj.DelegateRelatorio("(ERROR) DVD burn failed " & mNero.LastError + "!", True)
            Exit Sub
        End If
        formObj.DelegateRelatorio("(OK) DVD ready " & mNero.LastError + "!", True)
        formObj.DVDPronto = True
    End Sub

    Private Sub dvdDrive_OnProgress(ByRef ProgressInPercent As Integer, ByRef Abort As Boolean) Handles dvdDrive.OnProgress
        ' Leaving Abort False on every progress event lets the burn continue.
        Abort = False

        percentComplete = ProgressInPercent

        formObj.DelegateRelatorio("Nero info : " & ProgressInPercent & " %  ...", False)
    End Sub

    Private Sub dvdDrive_OnSetPhase(ByRef Text As String) Handles dvdDrive.OnSetPhase
        formObj.DelegateRelatorio("Nero info : (" + Text + ")  ...", False)
    End Sub

    Private Sub mNero_OnWaitCD(ByRef WaitCD As NEROLib.NERO_WAITCD_TYPE, ByRef WaitCDLocalizedText As String) Handles mNero.OnWaitCD
        formObj.DelegateRelatorio("Nero info : (" + WaitCDLocalizedText + ") ...", False)
    End Sub

    Private Sub mNero_OnWaitCDMediaInfo(ByRef LastDetectedMedia As NEROLib.NERO_MEDIA_TYPE, ByRef LastDetectedMediaName As String, ByRef RequestedMedia As NEROLib.NERO_MEDIA_TYPE, ByRef RequestedMediaName As String) Handles mNero.OnWaitCDMediaInfo
        formObj.DelegateRelatorio("Nero info : (" + RequestedMediaName + ") ...", False)
    End Sub

End Module
