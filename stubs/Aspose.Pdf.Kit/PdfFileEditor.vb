' Stand-in for Aspose.Pdf.Kit's PdfFileEditor (our own code, not the paid library): copies a
' range of pages into a new document with iTextSharp. Input and output are each a path or a
' Stream.
Public Class PdfFileEditor

    Public Function Extract(ByVal inputFile As Object, ByVal startPage As Integer, ByVal endPage As Integer, ByVal outputFile As Object) As Boolean
        Dim reader As iTextSharp.text.pdf.PdfReader = Source.Reader(inputFile)
        If startPage < 1 OrElse endPage > reader.NumberOfPages OrElse startPage > endPage Then Throw New ArgumentOutOfRangeException("startPage", "The document has no such range of pages.")
        reader.SelectPages(startPage & "-" & endPage)
        Dim result As New MemoryStream
        Dim stamper As New iTextSharp.text.pdf.PdfStamper(reader, result)
        stamper.Close()
        Source.Write(outputFile, result.ToArray())
        Return True
    End Function

End Class
