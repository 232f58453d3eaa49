' Stand-in for Aspose.Pdf.Kit's PdfBookmarkEditor, Bookmarks and Bookmark (our own code, not the
' paid library): a document's outline read with iTextSharp, as a flat list in document order
' (Level 1 for the top) or as nested XML with each title and its page.
Imports iTextSharp.text.pdf

Public Class PdfBookmarkEditor
    Inherits BoundDocument

    Public Function ExtractBookmarks() As Bookmarks
        Dim result As New Bookmarks
        Flatten(Outline(), 1, result)
        Return result
    End Function

    Public Sub ExportBookmarksToXML(ByVal outputFile As String)
        Using output As New FileStream(outputFile, FileMode.Create)
            SimpleBookmark.ExportToXml(Outline(), output, "UTF-8", False)
        End Using
    End Sub

    Private Function Outline() As IList(Of System.util.INullValueDictionary(Of String, Object))
        Dim reader As PdfReader = Source.Reader(f_document)
        Outline = If(SimpleBookmark.GetBookmark(reader), New List(Of System.util.INullValueDictionary(Of String, Object)))
        reader.Close()
    End Function

    Private Shared Sub Flatten(ByVal items As IList(Of System.util.INullValueDictionary(Of String, Object)), ByVal level As Integer, ByVal result As Bookmarks)
        For Each item As System.util.INullValueDictionary(Of String, Object) In items
            Dim page As String = CStr(item("Page"))
            result.Add(New Bookmark With {.Title = CStr(item("Title")), .Level = level, .PageNumber = If(page Is Nothing, 0, CInt(page.Split(" "c)(0)))})
            If item("Kids") IsNot Nothing Then Flatten(item("Kids"), level + 1, result)
        Next
    End Sub

End Class

Public Class Bookmarks
    Inherits List(Of Bookmark)
End Class

Public Class Bookmark
    Public Property Title As String
    Public Property Level As Integer
    Public Property PageNumber As Integer
End Class
