' Stand-in for Aspose.Pdf.Kit's PdfPageEditor (our own code, not the paid library): counts the
' pages of a bound document with iTextSharp.
Public Class PdfPageEditor
    Inherits BoundDocument

    ' Throws where the document needs a password or is no PDF.
    Public Function GetPages() As Integer
        Dim reader As iTextSharp.text.pdf.PdfReader = Source.Reader(f_document)
        GetPages = reader.NumberOfPages
        reader.Close()
    End Function

End Class
