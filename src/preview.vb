''' <summary>
''' Plays a video file inside this window through a DirectShow filter graph, with a scroll bar that
''' seeks in whole seconds. The constructor stores the file and window size; Load sizes the form and
''' bar, builds the graph in playvideo and starts it. Scrolling sets the graph's position, and
''' closing stops the graph, detaches its notifications and video window, and drops the references.
''' On Error Resume Next makes each handler carry on past failing steps.
''' </summary>
Public Class Preview

    ''' <summary>
    ''' playvideo casts one filter graph object to each of these interfaces.
    ''' </summary>
    Private pMC As QuartzTypeLib.FilgraphManager
    Private pVW As QuartzTypeLib.IVideoWindow
    Private info As QuartzTypeLib.IBasicVideo
    Private vScrool As QuartzTypeLib.IMediaPosition
    Private m_IMediaEvent As QuartzTypeLib.IMediaEvent
    Private m_IMediaEventEx As QuartzTypeLib.IMediaEventEx

    Private filme As String
    Private jWidth As Integer
    Private jHeight As Integer
    Public Sub New(ByVal ficheiro As String, ByVal width As Integer, ByVal height As Integer)
        InitializeComponent()
        filme = ficheiro
        jWidth = width
        jHeight = height
    End Sub
    Private caminho As String
    Private lW As Integer
    Private lH As Integer

    Private Const WM_APP As Integer = &H8000
    Private Const WS_CHILD As Integer = &H40000000
    Private Const WS_CLIPCHILDREN As Integer = &H2000000
    Private Const WS_CLIPSIBLINGS As Integer = &H4000000
    ''' <summary>
    ''' The message the graph posts to this form for its events, taken from the application-defined
    ''' range that starts at WM_APP.
    ''' </summary>
    Private Const WM_GRAPHNOTIFY As Integer = WM_APP + 1

    Private Sub Preview_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        pMC.Stop()
        ' A zero window handle stops event messages being sent to a form that is going away.
        m_IMediaEventEx.SetNotifyWindow(0, WM_GRAPHNOTIFY, 0)
        pVW.Visible = False
        ' Clearing Owner detaches the video window from the form before the form's handle goes.
        pVW.Owner = 0
        pMC = Nothing
        pVW = Nothing
        info = Nothing
        vScrool = Nothing
        Application.DoEvents()
        MyBase.Dispose(True)
    End Sub

    Private Sub Preview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        Me.Width = jWidth
        Me.Height = jHeight
        HScrollBar1.Location = New Point(9, Me.Height - 63)
        HScrollBar1.Width = Me.Width - 24
        Call playvideo()
        pMC.Run()
    End Sub

    Private Sub playvideo()
        On Error Resume Next

        pVW = Nothing
        pMC = Nothing
        pMC = New QuartzTypeLib.FilgraphManagerClass
        ' RenderFile builds the filter graph needed to play the file.
        pMC.RenderFile(filme)
        info = pMC
        pVW = pMC
        vScrool = pMC
        m_IMediaEventEx = pMC
        m_IMediaEventEx.SetNotifyWindow(Me.Handle.ToInt32, WM_GRAPHNOTIFY, 0)
        ' IMediaPosition.Duration is in seconds as a Double, and CInt rounds it. Maximum adds
        ' LargeChange - 1 so the bar can reach the end. Seeking therefore moves in whole seconds.
        ' For example, 95.6 s gives a last reachable value of 96.
        HScrollBar1.Maximum = CInt(vScrool.Duration) + HScrollBar1.LargeChange - 1

        pVW.AutoShow = -1
        pVW.AutoShow = -1
        ' The video window becomes a child that clips its own children and its siblings.
        pVW.WindowStyle = WS_CHILD Or WS_CLIPCHILDREN Or WS_CLIPSIBLINGS
        pVW.Left = 0
        pVW.Width = Me.Width
        pVW.Top = 0
        ' The video area stops short of the bottom of the form, leaving room for the scroll bar.
        pVW.Height = Me.Height - HScrollBar1.Height - 50
        ' Making the form the owner draws the video inside it.
        pVW.Owner = Me.Handle.ToInt32
        pVW.Visible = True
    End Sub
    Private Sub HScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
        On Error Resume Next
        ' The bar's Value is in seconds, the same unit as CurrentPosition.
        vScrool.CurrentPosition = HScrollBar1.Value
    End Sub
End Class
