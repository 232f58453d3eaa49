' Stand-in for Aspose.Pdf.Kit's PdfConverter (our own code, not the paid library): renders the
' pages StartPage..EndPage (every page where unset) with PDFium, saves each as an image file
' through System.Drawing, or all of them as one multi-page TIFF through LibTiff.NET. The
' class F TIFF is 1 bit per pixel, CCITT Group 3 compressed, at resX by resY dots per inch.
Imports BitMiracle.LibTiff.Classic

Public Class PdfConverter
    Inherits BoundDocument
    Private f_data As Byte()
    Private f_next As Integer
    Private f_last As Integer

    ' Dots per inch.
    Public Property Resolution As Integer = 150
    Public Property StartPage As Integer
    Public Property EndPage As Integer

    Public Sub DoConvert()
        f_data = Source.Read(f_document)
        Using document As New PdfiumDocument(f_data)
            f_last = If(EndPage < 1 OrElse EndPage > document.PageCount, document.PageCount, EndPage)
        End Using
        f_next = Math.Max(1, StartPage)
    End Sub

    Public Function HasNextImage() As Boolean
        Return f_data IsNot Nothing AndAlso f_next <= f_last
    End Function

    Public Sub GetNextImage(ByVal outputFile As String, ByVal format As ImageFormat)
        Using document As New PdfiumDocument(f_data), image As Bitmap = document.Render(f_next, Resolution, Resolution), output As New FileStream(outputFile, FileMode.Create)
            image.Save(output, format)
        End Using
        f_next += 1
    End Sub

    Public Sub SaveAsTIFF(ByVal outputFile As String)
        WriteTiff(outputFile, Resolution, Resolution, False)
    End Sub

    Public Sub SaveAsTIFFClassF(ByVal outputFile As String, ByVal resX As Integer, ByVal resY As Integer)
        WriteTiff(outputFile, resX, resY, True)
    End Sub

    Private Sub WriteTiff(ByVal outputFile As String, ByVal resX As Integer, ByVal resY As Integer, ByVal blackAndWhite As Boolean)
        Using document As New PdfiumDocument(f_data), output As Tiff = Tiff.Open(outputFile, "w")
            For page As Integer = f_next To f_last
                Using image As Bitmap = document.Render(page, resX, resY)
                    output.SetField(TiffTag.SUBFILETYPE, FileType.PAGE)
                    output.SetField(TiffTag.PAGENUMBER, page - f_next, f_last - f_next + 1)
                    output.SetField(TiffTag.IMAGEWIDTH, image.Width)
                    output.SetField(TiffTag.IMAGELENGTH, image.Height)
                    output.SetField(TiffTag.XRESOLUTION, CDbl(resX))
                    output.SetField(TiffTag.YRESOLUTION, CDbl(resY))
                    output.SetField(TiffTag.RESOLUTIONUNIT, ResUnit.INCH)
                    output.SetField(TiffTag.PLANARCONFIG, PlanarConfig.CONTIG)
                    output.SetField(TiffTag.ROWSPERSTRIP, image.Height)
                    If blackAndWhite Then
                        output.SetField(TiffTag.BITSPERSAMPLE, 1)
                        output.SetField(TiffTag.SAMPLESPERPIXEL, 1)
                        output.SetField(TiffTag.PHOTOMETRIC, Photometric.MINISWHITE)
                        output.SetField(TiffTag.COMPRESSION, Compression.CCITTFAX3)
                    Else
                        output.SetField(TiffTag.BITSPERSAMPLE, 8)
                        output.SetField(TiffTag.SAMPLESPERPIXEL, 3)
                        output.SetField(TiffTag.PHOTOMETRIC, Photometric.RGB)
                        output.SetField(TiffTag.COMPRESSION, Compression.LZW)
                    End If
                    Dim bits As BitmapData = image.LockBits(New Rectangle(0, 0, image.Width, image.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                    Dim pixels(bits.Stride * image.Height - 1) As Byte
                    System.Runtime.InteropServices.Marshal.Copy(bits.Scan0, pixels, 0, pixels.Length)
                    image.UnlockBits(bits)
                    For y As Integer = 0 To image.Height - 1
                        output.WriteScanline(Scanline(pixels, y * bits.Stride, image.Width, blackAndWhite), y)
                    Next
                    output.WriteDirectory()
                End Using
            Next
        End Using
    End Sub

    ' One row of BGRA pixels as RGB bytes, or as bits set where the pixel is dark.
    Private Shared Function Scanline(ByVal pixels As Byte(), ByVal start As Integer, ByVal width As Integer, ByVal blackAndWhite As Boolean) As Byte()
        Dim row(If(blackAndWhite, (width + 7) \ 8, width * 3) - 1) As Byte
        For x As Integer = 0 To width - 1
            Dim blue As Integer = pixels(start + x * 4), green As Integer = pixels(start + x * 4 + 1), red As Integer = pixels(start + x * 4 + 2)
            If blackAndWhite Then
                If red * 299 + green * 587 + blue * 114 < 128000 Then row(x \ 8) = row(x \ 8) Or CByte(&H80 >> (x Mod 8))
            Else
                row(x * 3) = red : row(x * 3 + 1) = green : row(x * 3 + 2) = blue
            End If
        Next
        Return row
    End Function

End Class
