' Stamp a copy with a watermark image, a background image or text.
Imports System.Drawing.Imaging

Public Class StampTests

    ' A 40 x 40 pixel red square, 40 x 40 points once stamped.
    Private Shared Function RedSquare() As String
        ' Each call writes a new file, so every stamp call gets its own image.
        Dim file As String = NewPath("png")
        Using square As New Bitmap(40, 40), paint As Graphics = Graphics.FromImage(square)
            paint.Clear(Color.Red)
            square.Save(file, ImageFormat.Png)
        End Using
        Return file
    End Function

    ' The colour at (x, y) points from the lower left of page, rendered from pdf at 72 dpi.
    Private Shared Function ColourAt(ByVal view As pdfview, ByVal pdf As String, ByVal page As Integer, ByVal x As Integer, ByVal y As Integer) As Color
        Assert.True(view.OpenPDF(pdf))
        Dim png As String = NewPath("png")
        Assert.True(view.SavePageAsImage(png, page, ImageFormat.Png, 72))
        Using image As New Bitmap(png)
            ' Bitmap rows count down from the top while PDF y counts up, so the row is Height - y;
            ' y must be 1 to Height, and at 72 dpi one pixel is one point.
            Return image.GetPixel(x, image.Height - y)
        End Using
    End Function

    <Fact>
    Public Sub StampsTextOnTheListedPagesOnly()
        Dim source As String = MakePdf(3)
        Dim view As pdfview = Host()
        Dim stamped As String = NewPath("pdf")
        Assert.True(view.OpenPDF(source))
        ' Empty text is refused.
        Assert.False(view.StampWithText("", Color.Red, "Helvetica", 20, 0, 1, stamped, 50, 50, Nothing))
        ' An empty font name is accepted; only pages 1 and 3 are listed, so page 2 must stay
        ' unstamped.
        Assert.True(view.StampWithText("APPROVED", Color.Blue, "", 30, 45, 0.5, stamped, 100, 200, New Integer() {1, 3}))
        Assert.Contains("APPROVED", TextOf(view, stamped, 1))
        Assert.DoesNotContain("APPROVED", TextOf(view, stamped, 2))
        Assert.Contains("APPROVED", TextOf(view, stamped, 3))
        Close(view)
    End Sub

    <Fact>
    Public Sub StampsAWatermarkImageWhereAsked()
        Dim view As pdfview = Host()
        Dim stamped As String = NewPath("pdf")
        ' Stamping fails while no document is open.
        Assert.False(view.StampWithWatermark(RedSquare(), stamped))
        Assert.True(view.OpenPDF(MakePdf(2)))
        ' A path that was never written is refused.
        Assert.False(view.StampWithWatermark(NewPath("png"), stamped))
        ' Origin (300, 100) puts the 40-point square over 300 to 340 across and 100 to 140 up, so
        ' (320, 120) is its centre; only page 2 is listed.
        Assert.True(view.StampWithWatermark(RedSquare(), 0, 1, stamped, 300, 100, New Integer() {2}))
        Assert.Equal(Color.White.ToArgb(), ColourAt(view, stamped, 1, 320, 120).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), ColourAt(view, stamped, 2, 320, 120).ToArgb())
        ' Without an origin the stamp goes a third of the way up and across page 1.
        Assert.True(view.StampWithWatermark(RedSquare(), stamped))
        ' A third of Letter is 612 \ 3 = 204 across and 792 \ 3 = 264 up; adding half the square,
        ' 20, gives the centre point (224, 284).
        Assert.Equal(Color.Red.ToArgb(), ColourAt(view, stamped, 1, 612 \ 3 + 20, 792 \ 3 + 20).ToArgb())
        Close(view)
    End Sub

    <Fact>
    Public Sub StampsABackgroundImageUnderEveryPage()
        Dim view As pdfview = Host()
        Dim stamped As String = NewPath("pdf")
        Assert.True(view.OpenPDF(MakePdf(2)))
        ' Half opacity under every page, with no page list given.
        Assert.True(view.StampWithBackgroundImage(RedSquare(), 0, 0.5, stamped, Nothing))
        For page As Integer = 1 To 2
            ' (20, 20) lies inside the square only if it sits at the page's lower left corner.
            Dim shade As Color = ColourAt(view, stamped, page, 20, 20)
            Assert.Equal(255, CInt(shade.R))
            ' Red at half opacity over white keeps red at 255 and leaves green near 128, so a
            ' range allows for rounding in the blend.
            Assert.InRange(CInt(shade.G), 100, 160)
        Next
        Close(view)
    End Sub

End Class
