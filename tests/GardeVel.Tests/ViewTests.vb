' Show a PDF file, passwords, turning pages, zoom, moving and turning the picture, metadata.
Public Class ViewTests

    <Fact>
    Public Sub OpensAFileAtTheResolutionAsked()
        Dim file As String = MakePdf(3)
        Dim view As pdfview = Host()
        Assert.True(view.OpenPDF(file))
        Assert.True(view.IsLoaded)
        Assert.Equal(3, view.Pages)
        Assert.Equal(1, view.Page)
        Assert.Equal(file, view.ActivePDF)
        ' Letter is 612 x 792 points; the first open renders at 100 dots per inch.
        Assert.Equal(New Size(850, 1100), Picture(view).Image.Size)
        ' Page 2 at 50 dpi gives 425 x 550, and the resolution asked is kept.
        Assert.True(view.OpenPDF(file, 2, 50))
        Assert.Equal(New Size(425, 550), Picture(view).Image.Size)
        Assert.Equal(50, view.Resolution)
        ' Asking for page 4 of 3 fails and leaves no document loaded.
        Assert.False(view.OpenPDF(file, 4))
        Assert.False(view.IsLoaded)
        Close(view)
    End Sub

    <Fact>
    Public Sub UnloadingDropsTheDocumentAndItsTempCopy()
        Dim view As pdfview = Host()
        ' A folder that cannot be made, under a file, leaves the temp path as it was.
        Dim temp As String = view.TempPath
        ' A folder under a file cannot be created, so the setter keeps the earlier path.
        view.TempPath = Path.Combine(MakePdf(1), "sub") & Path.DirectorySeparatorChar
        Assert.Equal(temp, view.TempPath)
        ' Appending "x" makes GetDirectoryName return the temp folder itself when TempPath ends in
        ' a separator.
        Dim before As Integer = Directory.GetFiles(Path.GetDirectoryName(view.TempPath & "x")).Length
        Assert.True(view.OpenPDF(MakePdf(1)))
        view.UnloadPDF()
        Assert.False(view.IsLoaded)
        Assert.Null(Picture(view).Image)
        ' An equal file count after unloading means the temp copy made on opening is gone.
        Assert.Equal(before, Directory.GetFiles(Path.GetDirectoryName(view.TempPath & "x")).Length)
        Close(view)
    End Sub

    <Fact>
    Public Sub OpensAPasswordProtectedFileWithTheRightPasswordOnly()
        Dim locked As String = MakePdf(3, "secret")
        Dim view As pdfview = Host()
        Assert.True(view.HasPassword(locked))
        Assert.False(view.HasPassword(MakePdf(1)))
        ' The page count is read without the password; a file that does not exist gives -1.
        Assert.Equal(3, view.GetTotalPages(locked))
        Assert.Equal(-1, view.GetTotalPages(NewPath("pdf")))
        Assert.False(view.OpenPDF(locked, 1, 0, "wrong"))
        Assert.True(view.OpenPDF(locked, 2, 0, "secret"))
        Assert.Equal(3, view.Pages)
        Assert.Equal(2, view.Page)
        view.Password = ""
        ' With Password cleared, an open that passes no password fails on the locked file.
        Assert.False(view.OpenPDF(locked))
        Close(view)
    End Sub

    <Fact>
    Public Sub TurnsPagesAndStaysPutAtEitherEnd()
        Dim view As pdfview = Host()
        Assert.True(view.OpenPDF(MakePdf(3)))
        Dim first As String = Fingerprint(Picture(view).Image)
        ' Going back from page 1 stays on page 1.
        view.PreviousPage()
        Assert.Equal(1, view.Page)
        view.NextPage()
        Assert.Equal(2, view.Page)
        Assert.NotEqual(first, Fingerprint(Picture(view).Image))
        view.LastPage()
        ' Going forward from the last page stays on page 3.
        view.NextPage()
        Assert.Equal(3, view.Page)
        view.PreviousPage()
        Assert.Equal(2, view.Page)
        view.FirstPage()
        Assert.Equal(1, view.Page)
        Assert.Equal(first, Fingerprint(Picture(view).Image))
        view.Page = 3
        Assert.Equal(3, view.Page)
        ' A page number past the end is ignored.
        view.Page = 4
        Assert.Equal(3, view.Page)
        Close(view)
    End Sub

    <Fact>
    Public Sub ZoomScalesThePicture()
        Dim view As pdfview = Host()
        Assert.True(view.OpenPDF(MakePdf(1)))
        Dim box As PictureBox = Picture(view)
        ' Zoom is absolute: 800 px at Zoom = 25 is 800 * 1.25.
        view.Zoom = 25
        ' Zoom 25 means 1.25 times the size at open, 850 x 1100.
        Assert.Equal(New Size(CInt(850 * 1.25), CInt(1100 * 1.25)), box.Size)
        view.Zoom = 20
        ' Zoom 20 after 25 gives 1.2 times the size at open, 1020 x 1320, not 1.2 times the zoomed
        ' size.
        Assert.Equal(New Size(1020, 1320), box.Size)
        view.ZoomOrigin()
        ' ZoomOrigin returns to the size at open.
        Assert.Equal(New Size(850, 1100), box.Size)
        ' ZoomIn compounds its steps, while the zoom value only adds them.
        view.ZoomIn()
        view.ZoomIn(10)
        ' Each step multiplies the current size by 1.1 and rounds it, e.g. height 1100 to 1210 to
        ' 1331.
        Assert.Equal(New Size(CInt(CInt(850 * 1.1) * 1.1), CInt(CInt(1100 * 1.1) * 1.1)), box.Size)
        ' The zoom value is the plain sum of the steps.
        Assert.Equal(20, view.Zoom)
        Dim zoomed As Size = box.Size
        view.ZoomOut(10)
        ' Zooming out divides the current size by 1.1, e.g. height 1331 back to 1210, and
        ' subtracts the step from the value.
        Assert.Equal(New Size(CInt(zoomed.Width / 1.1), CInt(zoomed.Height / 1.1)), box.Size)
        Assert.Equal(10, view.Zoom)
        ' A negative zoom is ignored.
        view.Zoom = -5
        Assert.Equal(10, view.Zoom)
        Close(view)
    End Sub

    <Fact>
    Public Sub MovesAndTurnsThePicture()
        Dim view As pdfview = Host()
        Assert.True(view.OpenPDF(MakePdf(1)))
        view.PagePosition = New Point(30, 40)
        ' The position set reads back negated.
        Assert.Equal(New Point(-30, -40), view.PagePosition)
        view.Rotate(RotateFlipType.Rotate90FlipNone)
        ' A quarter turn swaps the image's width and height.
        Assert.Equal(New Size(1100, 850), Picture(view).Image.Size)
        view.Border = BorderStyle.Fixed3D
        Assert.Equal(BorderStyle.Fixed3D, Picture(view).BorderStyle)
        Close(view)
    End Sub

    <Fact>
    Public Sub ReadsMetadataWhenAskedBeforeOpening()
        Dim file As String = MakePdf(1)
        Dim view As pdfview = Host()
        Assert.True(view.OpenPDF(file))
        ' Metadata is not read unless GetMetaData was set before opening.
        Assert.True(String.IsNullOrEmpty(view.Author))
        view.GetMetaData = True
        Assert.True(view.OpenPDF(file))
        Assert.Equal("Ada Author", view.Author)
        Assert.Equal("Fixture Title", view.Title)
        Assert.Equal("Fixture Subject", view.Subject)
        Assert.Equal("alpha, beta", view.Keywords)
        Assert.Equal("GardeVel tests", view.Creator)
        ' Both dates are in the PDF date format, which starts with "D:".
        Assert.StartsWith("D:", view.CreationDate)
        Assert.StartsWith("D:", view.ModDate)
        ' The fixtures are written by iTextSharp, which names itself as producer.
        Assert.Contains("iText", view.Producer)
        Close(view)
    End Sub

End Class
