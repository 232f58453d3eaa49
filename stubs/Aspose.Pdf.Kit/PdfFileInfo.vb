' Stand-in for Aspose.Pdf.Kit's PdfFileInfo (our own code, not the paid library): a document's
' information dictionary and page sizes, read with iTextSharp from a path or a Stream.
Public Class PdfFileInfo
    Private ReadOnly f_info As IDictionary(Of String, String)
    Private ReadOnly f_sizes As New List(Of iTextSharp.text.Rectangle)

    Public Sub New(ByVal inputFile As String)
        Me.New(CObj(inputFile))
    End Sub

    Public Sub New(ByVal inputStream As Stream)
        Me.New(CObj(inputStream))
    End Sub

    Private Sub New(ByVal document As Object)
        Dim reader As iTextSharp.text.pdf.PdfReader = Source.Reader(document)
        f_info = reader.Info
        For page As Integer = 1 To reader.NumberOfPages
            f_sizes.Add(reader.GetPageSize(page))
        Next
        reader.Close()
    End Sub

    Public ReadOnly Property Author As String
        Get
            Return Entry("Author")
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return Entry("Title")
        End Get
    End Property

    Public ReadOnly Property Subject As String
        Get
            Return Entry("Subject")
        End Get
    End Property

    Public ReadOnly Property Keywords As String
        Get
            Return Entry("Keywords")
        End Get
    End Property

    Public ReadOnly Property Creator As String
        Get
            Return Entry("Creator")
        End Get
    End Property

    Public ReadOnly Property CreationDate As String
        Get
            Return Entry("CreationDate")
        End Get
    End Property

    Public ReadOnly Property ModDate As String
        Get
            Return Entry("ModDate")
        End Get
    End Property

    Public ReadOnly Property Producer As String
        Get
            Return Entry("Producer")
        End Get
    End Property

    ' Width and height of page (1-based) in points.
    Public Function GetPageWidth(ByVal page As Integer) As Single
        Return f_sizes(page - 1).Width
    End Function

    Public Function GetPageHeight(ByVal page As Integer) As Single
        Return f_sizes(page - 1).Height
    End Function

    Private Function Entry(ByVal key As String) As String
        Dim value As String = Nothing
        If f_info.TryGetValue(key, value) Then Return value
        Return ""
    End Function

End Class
