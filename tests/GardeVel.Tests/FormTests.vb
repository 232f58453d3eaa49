' Import and export form data, fill and flatten a form.
Imports System.Xml.Linq

Public Class FormTests

    ' Every field of the document with its value, as the control exports them to XML.
    Private Shared Function Values(ByVal view As pdfview, ByVal pdf As Object) As Dictionary(Of String, String)
        ' One helper serves both kinds of result: a Stream goes to the stream overload of OpenPDF,
        ' anything else is taken as a path.
        Assert.True(If(TypeOf pdf Is Stream, view.OpenPDF(CType(pdf, Stream)), view.OpenPDF(CStr(pdf))))
        Dim xml As New MemoryStream
        Assert.True(view.ExportFieldsToXML(xml))
        ' The XML is reread from a new stream over the buffer's bytes, which starts at position 0
        ' while xml is left at its end; field names become keys, and a repeated name would make
        ' ToDictionary throw.
        Return XDocument.Load(New MemoryStream(xml.ToArray())).Root.Elements("field").ToDictionary(Function(f) f.Attribute("name").Value, Function(f) f.Value)
    End Function

    ''' <summary>
    ''' The call order the form API needs: open a document, name the output with SetForm, fill
    ''' fields, then SaveForm; zip is left empty on purpose.
    ''' </summary>
    Private Shared Function Filled(ByVal view As pdfview) As String
        Dim out As String = NewPath("pdf")
        Assert.True(view.OpenPDF(MakeForm()))
        Assert.True(view.SetForm(out))
        Assert.True(view.FillFormField("name", "Ada"))
        Assert.True(view.FillFormField("city", "Leeds"))
        Assert.True(view.SaveForm())
        Return out
    End Function

    <Fact>
    Public Sub ExportedDataImportsIntoAnEmptyForm()
        Dim view As pdfview = Host()
        ' Exporting fields fails while no document is open.
        Assert.False(view.ExportFieldsToFDF(NewPath("fdf")))
        Assert.True(view.OpenPDF(Filled(view)))
        Dim fdf As String = NewPath("fdf"), xfdf As String = NewPath("xfdf")
        Dim xml As New MemoryStream
        Assert.True(view.ExportFieldsToFDF(fdf))
        Assert.True(view.ExportFieldsToXFDF(xfdf))
        Assert.True(view.ExportFieldsToXML(xml))
        Dim empty As String = MakeForm()
        Dim fromFdf As String = NewPath("pdf"), fromXml As String = NewPath("pdf")
        Dim fromXfdf As New MemoryStream, fromFdfStream As New MemoryStream
        Assert.True(view.OpenPDF(empty))
        ' The three imports run against the one empty form opened above, each writing its own
        ' filled copy to a path or a stream.
        Assert.True(view.ImportFieldsFromFDF(fdf, fromFdf))
        Assert.True(view.ImportFieldsFromXML(New MemoryStream(xml.ToArray()), fromXml))
        Assert.True(view.ImportFieldsFromXFDF(xfdf, fromXfdf))
        ' The empty form is opened again from a stream, so the stream overloads of OpenPDF and
        ' ImportFieldsFromFDF are covered too.
        Assert.True(view.OpenPDF(New MemoryStream(File.ReadAllBytes(empty))))
        Assert.True(view.ImportFieldsFromFDF(New FileStream(fdf, FileMode.Open), fromFdfStream))
        ' The two stream results are wrapped in new streams over their bytes, so Values reads each
        ' from the start.
        For Each result As Object In {fromFdf, fromXml, New MemoryStream(fromXfdf.ToArray()), New MemoryStream(fromFdfStream.ToArray())}
            Dim fields As Dictionary(Of String, String) = Values(view, result)
            Assert.Equal("Ada", fields("name"))
            Assert.Equal("Leeds", fields("city"))
            ' The unfilled field survives every round trip and comes back as an empty string, not
            ' as a missing key.
            Assert.Equal("", fields("zip"))
        Next
        Close(view)
    End Sub

    <Fact>
    Public Sub FillsKnownFieldsOnly()
        Dim view As pdfview = Host()
        ' SetForm needs an open document.
        Assert.False(view.SetForm(NewPath("pdf")))
        Dim out As String = Filled(view)
        ' Filling a name the form lacks fails rather than adding a field.
        Assert.False(view.FillFormField("nickname", "x"))
        view.CloseForm()
        ' After CloseForm neither filling nor saving works; the checks below show the file saved
        ' earlier kept its value and its three fields.
        Assert.False(view.FillFormField("name", "Bea"))
        Assert.False(view.SaveForm())
        Dim fields As Dictionary(Of String, String) = Values(view, out)
        Assert.Equal("Ada", fields("name"))
        Assert.Equal(3, fields.Count)
        Close(view)
    End Sub

    <Fact>
    Public Sub FlattenedFieldsAreNoLongerEditable()
        Dim view As pdfview = Host()
        Dim one As String = NewPath("pdf"), all As String = NewPath("pdf")
        Assert.True(view.OpenPDF(MakeForm()))
        Assert.True(view.SetForm(one))
        Assert.True(view.FillFormField("name", "Ada"))
        ' Flattening one field before saving removes it from the field list of the output but
        ' leaves its value printed on the page.
        Assert.True(view.FlattenFormField("name"))
        Assert.True(view.SaveForm())
        Assert.True(view.SetForm(all))
        Assert.True(view.FillFormField("city", "Leeds"))
        ' SaveForm(True) flattens every field, so the second output has no fields at all while its
        ' text still shows the filled value.
        Assert.True(view.SaveForm(True))
        Assert.Equal({"city", "zip"}, Values(view, one).Keys.OrderBy(Function(k) k))
        Assert.Contains("Ada", TextOf(view, one, 1))
        Assert.Empty(Values(view, all))
        Assert.Contains("Leeds", TextOf(view, all, 1))
        Close(view)
    End Sub

End Class
