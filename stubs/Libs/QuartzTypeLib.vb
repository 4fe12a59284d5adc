' Stand-in for QuartzTypeLib, DirectShow's playback graph. A renderer is not rebuilt here: the
' graph keeps the values it is given and plays nothing.
Namespace QuartzTypeLib

    Public Interface IMediaEvent
    End Interface

    Public Interface IMediaEventEx
        Inherits IMediaEvent
        Sub SetNotifyWindow(ByVal hwnd As Integer, ByVal lMsg As Integer, ByVal lInstanceData As Integer)
    End Interface

    Public Interface IBasicVideo
    End Interface

    Public Interface IMediaPosition
        ReadOnly Property Duration As Double
        Property CurrentPosition As Double
    End Interface

    Public Interface IVideoWindow
        Property Visible As Integer
        Property Owner As Integer
        Property AutoShow As Integer
        Property WindowStyle As Integer
        Property Left As Integer
        Property Width As Integer
        Property Top As Integer
        Property Height As Integer
    End Interface

    Public Interface FilgraphManager
        Sub Run()
        Sub [Stop]()
        Sub RenderFile(ByVal strFilename As String)
    End Interface

    Public Class FilgraphManagerClass
        Implements FilgraphManager, IVideoWindow, IBasicVideo, IMediaPosition, IMediaEventEx

        Private ficheiro As String

        Public Sub Run() Implements FilgraphManager.Run
        End Sub
        Public Sub [Stop]() Implements FilgraphManager.Stop
        End Sub
        Public Sub RenderFile(ByVal strFilename As String) Implements FilgraphManager.RenderFile
            ficheiro = strFilename
        End Sub
        Public Sub SetNotifyWindow(ByVal hwnd As Integer, ByVal lMsg As Integer, ByVal lInstanceData As Integer) Implements IMediaEventEx.SetNotifyWindow
        End Sub

        Public ReadOnly Property Duration As Double Implements IMediaPosition.Duration
            Get
                Dim detector As New DexterLib.MediaDet
                detector.Filename = ficheiro
                Return detector.StreamLength
            End Get
        End Property
        Public Property CurrentPosition As Double Implements IMediaPosition.CurrentPosition
        Public Property Visible As Integer Implements IVideoWindow.Visible
        Public Property Owner As Integer Implements IVideoWindow.Owner
        Public Property AutoShow As Integer Implements IVideoWindow.AutoShow
        Public Property WindowStyle As Integer Implements IVideoWindow.WindowStyle
        Public Property Left As Integer Implements IVideoWindow.Left
        Public Property Width As Integer Implements IVideoWindow.Width
        Public Property Top As Integer Implements IVideoWindow.Top
        Public Property Height As Integer Implements IVideoWindow.Height
    End Class

End Namespace
