' Stand-in for Aspose.Pdf.Kit (our own code, not the paid library): the document that a
' facade's BindPdf binds, a path or the caller's Stream.
Public MustInherit Class BoundDocument
    Protected f_document As Object

    Public Sub BindPdf(ByVal inputFile As String)
        f_document = inputFile
    End Sub

    Public Sub BindPdf(ByVal inputStream As Stream)
        f_document = inputStream
    End Sub

End Class
