''' <summary>
''' Builds new bitmaps from a source frame. One copies the frame onto a canvas sized from AviInfo
''' with extra rows below, and one scales it to a requested menu size. Both methods dispose the
''' source bitmap they receive and return Nothing on any error.
''' </summary>
Public Class FormatBitmap
    Public m_CaptionString() As String
    Public m_Radio As Single = 0.75F
    Public m_nCaptionFontHeight As Integer = 12
    Public m_nCaptionFontLineSpace As Integer = 4
    Public m_nCaptionFontLeftSpace As Integer = 8
    Public m_CaptionFontBackColor As Color = Color.Gray
    Public m_CaptionFontColor As Color = Color.DarkBlue

    Public Function GetFormattedBitmap(ByVal bmp As Bitmap, ByVal CaptionString() As String) As Bitmap
        m_CaptionString = CaptionString
        Return GetFormattedBitmap(bmp)
    End Function

    Private Function GetFormattedBitmap(ByVal bmp As Bitmap) As Bitmap
        On Error GoTo err
        Dim newImage As Bitmap
        Dim g As Graphics
        Dim ImageWidth As Integer = AviInfo.movieWidth
        ' The canvas is 48 pixel rows taller than the movie frame; the frame is drawn at the top
        ' and the extra rows stay blank.
        Dim ImageHeight As Integer = AviInfo.movieHeight + (4 * 12)

        newImage = New Bitmap(ImageWidth, ImageHeight)
        g = Graphics.FromImage(newImage)

        g.DrawImage(bmp, 0, 0)

        g.Dispose()
        bmp.Dispose()

        Return newImage
err:
        Return Nothing
    End Function

    Public Function GetMenuBitmap(ByVal bmp As Bitmap, ByVal nWidth As Integer, ByVal nheight As Integer) As Bitmap
        Dim nCaptionHeight As Integer
        On Error GoTo err
        Dim newImage As Bitmap
        Dim g As Graphics

        newImage = New Bitmap(nWidth, nheight)
        g = Graphics.FromImage(newImage)

        ' The scale factors stretch the source over the whole target; for example, 640x480 into
        ' 160x120 gives 0.25 on both axes, since nCaptionHeight stays 0.
        g.ScaleTransform(CSng(newImage.Width / bmp.Width), CSng((nheight - nCaptionHeight) / bmp.Height))
        g.DrawImage(bmp, 0, nCaptionHeight)
        g.DrawImage(bmp, 0, 0)

        g.Dispose()
        bmp.Dispose()

        Return newImage
err:
        Return Nothing
    End Function

End Class
