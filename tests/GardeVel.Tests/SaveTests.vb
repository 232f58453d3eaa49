' Save a page as an image, save text, save as TIFF, extract pages, password-protect a copy, save a
' copy.
Imports System.Drawing.Imaging
Imports BitMiracle.LibTiff.Classic

Public Class SaveTests

    <Fact>
    Public Sub SavesTheChosenPageAsAnImageAtTheResolutionAsked()
        Dim view As pdfview = Host()
        Dim png As String = NewPath("png")
        ' Saving an image fails while no document is open.
        Assert.False(view.SavePageAsImage(png))
        Assert.True(view.OpenPDF(MakePdf(3)))
        ' Page 4 of a three-page document is refused.
        Assert.False(view.SavePageAsImage(png, 4))
        Assert.True(view.SavePageAsImage(png, 2, ImageFormat.Png, 72))
        Dim jpeg As String = NewPath("jpg")
        Assert.True(view.SavePageAsImage(jpeg, 1, ImageFormat.Jpeg, 36))
        Using second As Image = Image.FromFile(png), first As Image = Image.FromFile(jpeg)
            ' Pixels are points times dpi over 72: Letter's 612 x 792 points give 612 x 792 at 72
            ' dpi and 306 x 396 at 36 dpi.
            Assert.Equal(New Size(612, 792), second.Size)
            Assert.Equal(New Size(306, 396), first.Size)
            ' The format is checked from the file's content, not its extension.
            Assert.Equal(ImageFormat.Jpeg.Guid, first.RawFormat.Guid)
            ' The page chosen, not the one shown: page 2 differs from page 1 at the same size.
            Assert.True(view.SavePageAsImage(jpeg, 1, ImageFormat.Png, 72))
            Using again As Image = Image.FromFile(jpeg)
                Assert.NotEqual(Fingerprint(again), Fingerprint(second))
            End Using
        End Using
        Close(view)
    End Sub

    <Fact>
    Public Sub SavesThePageTextOrTheWholeText()
        Dim view As pdfview = Host()
        ' Opened from a stream, so text saving is checked for stream documents.
        Assert.True(view.OpenPDF(New MemoryStream(File.ReadAllBytes(MakePdf(3)))))
        Dim text As String = NewPath("txt")
        Assert.True(view.SavePageAsText(text, 2))
        Assert.Contains(PageText(2), File.ReadAllText(text))
        Assert.DoesNotContain(PageText(1), File.ReadAllText(text))
        ' A page past the last one is refused.
        Assert.False(view.SavePageAsText(text, 4))
        Assert.True(view.SaveAsText(text, 1))
        ' The whole text is each page's text in page order, one line apart, with nothing else in
        ' the file.
        Assert.Equal(PageText(1) & " " & PageText(2) & " " & PageText(3), File.ReadAllText(text).Replace(Environment.NewLine, " "))
        Close(view)
    End Sub

    <Fact>
    Public Sub SavesEveryPageAsTiff()
        Dim view As pdfview = Host()
        Dim tiffFile As String = NewPath("tif")
        ' No TIFF is written while no document is open.
        Assert.False(view.SaveAsTIFF(tiffFile))
        Assert.True(view.OpenPDF(MakePdf(3)))
        Assert.True(view.SaveAsTIFF(tiffFile, 50))
        Using pages As Image = Image.FromFile(tiffFile)
            Assert.Equal(3, pages.GetFrameCount(FrameDimension.Page))
            ' 50 dpi turns 612 x 792 points into 425 x 550 pixels, with one frame per page.
            Assert.Equal(New Size(425, 550), pages.Size)
        End Using
        ' The fax size follows from 204 dpi across and 98 dpi down: 8.5 inches give 1734 pixels
        ' and 11 inches give 1078 lines.
        Assert.True(view.SaveAsTIFFClassF(tiffFile, 0, 204, 98))
        ' LibTiff reads each directory's tags, which show the bilevel, CCITT group 3 encoding.
        Using pages As Tiff = Tiff.Open(tiffFile, "r")
            Assert.Equal(3, pages.NumberOfDirectories())
            Assert.Equal(1, pages.GetField(TiffTag.BITSPERSAMPLE)(0).ToInt())
            Assert.Equal(Compression.CCITTFAX3, CType(pages.GetField(TiffTag.COMPRESSION)(0).ToInt(), Compression))
            Assert.Equal(1734, pages.GetField(TiffTag.IMAGEWIDTH)(0).ToInt())
            Assert.Equal(1078, pages.GetField(TiffTag.IMAGELENGTH)(0).ToInt())
        End Using
        Close(view)
    End Sub

    <Fact>
    Public Sub ExtractsARangeOfPages()
        Dim view As pdfview = Host()
        Dim part As String = NewPath("pdf")
        ' Extraction needs an open document.
        Assert.False(view.ExtractPages(1, 1, part))
        Assert.True(view.OpenPDF(MakePdf(3)))
        ' A start after the end, and an end past the last page, are both refused.
        Assert.False(view.ExtractPages(3, 2, part))
        Assert.False(view.ExtractPages(2, 4, part))
        Assert.True(view.ExtractPages(2, 3, part))
        Dim copy As New MemoryStream
        ' With an end of 0, the stream gets a document of one page.
        Assert.True(view.ExtractPages(3, 0, copy))
        ' TextOf reopens the view on the extract: its first page carries source page 2, and it has
        ' two pages.
        Assert.Contains(PageText(2), TextOf(view, part, 1))
        Assert.Equal(2, view.Pages)
        ' The stream was just written to, so it is rewound before opening.
        copy.Position = 0
        Assert.True(view.OpenPDF(copy))
        Assert.Equal(1, view.Pages)
        Close(view)
    End Sub

    <Fact>
    Public Sub ProtectsACopyWithTheNewPassword()
        Dim view As pdfview = Host()
        Dim locked As String = NewPath("pdf")
        ' Protecting fails while no document is open.
        Assert.False(view.SetPassword(locked, "", "user1", "owner1", True))
        Assert.True(view.OpenPDF(MakePdf(2)))
        Assert.True(view.SetPassword(locked, "", "user1", "owner1", True))
        Dim weaker As New MemoryStream
        Assert.True(view.SetPassword(weaker, "", "user2", "owner2", False))
        Assert.True(view.HasPassword(locked))
        Assert.True(view.HasPassword(New MemoryStream(weaker.ToArray())))
        ' Each copy has its own passwords: the second copy's user password does not open the
        ' first.
        Assert.False(view.OpenPDF(locked, 1, 0, "user2"))
        Assert.True(view.OpenPDF(locked, 1, 0, "user1"))
        Assert.Equal(2, view.Pages)
        Dim opened As String = NewPath("pdf")
        ' The stream copy is written to a file so it can be opened by path with its owner
        ' password.
        File.WriteAllBytes(opened, weaker.ToArray())
        ' The owner password opens the copy as well, here at page 2.
        Assert.True(view.OpenPDF(opened, 2, 0, "owner2"))
        Close(view)
    End Sub

    <Fact>
    Public Sub SavesAByteIdenticalCopy()
        Dim original As String = MakePdf(2)
        Dim view As pdfview = Host()
        Dim copy As String = NewPath("pdf")
        Assert.False(view.SaveCopy(copy))
        Assert.True(view.OpenPDF(original))
        Dim bytes As Byte() = File.ReadAllBytes(original)
        ' Saving a copy onto the open document's own file is refused and leaves its bytes
        ' unchanged.
        Assert.False(view.SaveCopy(original))
        Assert.Equal(bytes, File.ReadAllBytes(original))
        Assert.True(view.SaveCopy(copy))
        Assert.Equal(bytes, File.ReadAllBytes(copy))
        ' A stream handed over just after it was written, still at its end.
        Dim data As New MemoryStream
        data.Write(bytes, 0, bytes.Length)
        ' Opened without rewinding, so the copy below must not depend on the stream's position.
        Assert.True(view.OpenPDF(data))
        Dim firstPage As String = Fingerprint(Picture(view).Image)
        Assert.True(view.SaveCopy(copy))
        Assert.Equal(bytes, File.ReadAllBytes(copy))
        ' The stream document still turns pages and saves text after the copy.
        view.NextPage()
        ' Page turning after the copy renders a different picture, so the copy left the stream
        ' readable.
        Assert.NotEqual(firstPage, Fingerprint(Picture(view).Image))
        Assert.Contains(PageText(2), TextOf(view, 2))
        Close(view)
    End Sub

End Class
