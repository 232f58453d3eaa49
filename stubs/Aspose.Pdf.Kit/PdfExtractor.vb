' Stand-in for Aspose.Pdf.Kit's PdfExtractor (our own code, not the paid library): the text of
' the pages StartPage..EndPage (every page where unset), read with PDFium, written page by page
' or whole as UTF-8 text. ExtractTextMode 0 keeps the lines as they stand on the page; 1 gives
' the raw run of text, with every stretch of white space folded into one space.
Public Class PdfExtractor
    Inherits BoundDocument
    Private ReadOnly f_pages As New Queue(Of String)
    Private f_all As String = ""

    Public Property StartPage As Integer
    Public Property EndPage As Integer
    Public Property ExtractTextMode As Integer

    Public Sub ExtractText()
        f_pages.Clear()
        Using document As New PdfiumDocument(Source.Read(f_document))
            Dim last As Integer = If(EndPage < 1 OrElse EndPage > document.PageCount, document.PageCount, EndPage)
            For page As Integer = Math.Max(1, StartPage) To last
                Dim text As String = document.Text(page)
                If ExtractTextMode = 1 Then text = System.Text.RegularExpressions.Regex.Replace(text, "\s+", " ").Trim()
                f_pages.Enqueue(text)
            Next
        End Using
        f_all = String.Join(Environment.NewLine, f_pages)
    End Sub

    Public Function HasNextPageText() As Boolean
        Return f_pages.Count > 0
    End Function

    Public Sub GetNextPageText(ByVal outputFile As String)
        File.WriteAllText(outputFile, f_pages.Dequeue())
    End Sub

    Public Sub GetText(ByVal outputFile As String)
        File.WriteAllText(outputFile, f_all)
    End Sub

End Class
