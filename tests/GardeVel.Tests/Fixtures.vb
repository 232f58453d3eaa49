' Makes the fixture PDFs at run time, and hosts the control on a form as a program would.
Imports iTextSharp.text
Imports iTextSharp.text.pdf

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Fixtures
    Public ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "GardeVel.Tests." & Process.GetCurrentProcess().Id)).FullName

    Public Function NewPath(ByVal extension As String) As String
        Return Path.Combine(Folder, Guid.NewGuid().ToString("N") & "." & extension)
    End Function

    ' The text that page n of a fixture carries.
    Public Function PageText(ByVal page As Integer) As String
        Return "Fixture page " & ChrW(64 + page) & " text"
    End Function

    ' A Letter-size document of count pages, each with its own text, with metadata, and
    ' protected by userPassword where one is given.
    Public Function MakePdf(ByVal count As Integer, Optional ByVal userPassword As String = Nothing, Optional ByVal build As Action(Of PdfWriter, Document) = Nothing) As String
        Dim file As String = NewPath("pdf")
        Dim document As New Document(PageSize.LETTER)
        Dim writer As PdfWriter = PdfWriter.GetInstance(document, New FileStream(file, FileMode.Create))
        If userPassword IsNot Nothing Then writer.SetEncryption(System.Text.Encoding.UTF8.GetBytes(userPassword), System.Text.Encoding.UTF8.GetBytes("owner"), PdfWriter.AllowPrinting, PdfWriter.STRENGTH128BITS)
        document.AddAuthor("Ada Author")
        document.AddTitle("Fixture Title")
        document.AddSubject("Fixture Subject")
        document.AddKeywords("alpha, beta")
        document.AddCreator("GardeVel tests")
        document.Open()
        For page As Integer = 1 To count
            If page > 1 Then document.NewPage()
            document.Add(New Paragraph(PageText(page), FontFactory.GetFont(FontFactory.HELVETICA, 24)))
            If build IsNot Nothing Then build(writer, document)
        Next
        document.Close()
        Return file
    End Function

    ' A one-page document with the empty AcroForm text fields name, city and zip.
    Public Function MakeForm() As String
        Return MakePdf(1, build:=Sub(writer, document)
                                     Dim top As Integer = 600
                                     For Each name As String In {"name", "city", "zip"}
                                         Dim field As New TextField(writer, New Rectangle(72, top, 300, top + 24), name)
                                         writer.AddAnnotation(field.GetTextField())
                                         top -= 40
                                     Next
                                 End Sub)
    End Function

    ' Three pages with the outline A (page 1), B (2), B.1 (2), B.1.a (3), B.2 (3).
    Public Function MakeOutlined() As String
        Dim open As New Dictionary(Of String, PdfOutline)
        Return MakePdf(3, build:=Sub(writer, document)
                                     Dim root As PdfOutline = writer.DirectContent.RootOutline
                                     For Each title As String In {"A", "B", "B.1", "B.1.a", "B.2"}.Skip({0, 1, 3}(writer.PageNumber - 1)).Take({1, 2, 2}(writer.PageNumber - 1))
                                         Dim parent As PdfOutline = If(title.Contains("."), open(title.Substring(0, title.LastIndexOf("."c))), root)
                                         open(title) = New PdfOutline(parent, New PdfDestination(PdfDestination.FIT), title)
                                     Next
                                 End Sub)
    End Function

    ' The text of page of pdf, as the control saves it.
    Public Function TextOf(ByVal view As pdfview, ByVal pdf As String, ByVal page As Integer) As String
        Assert.True(view.OpenPDF(pdf))
        Return TextOf(view, page)
    End Function

    ' The text of page of the open document, as the control saves it.
    Public Function TextOf(ByVal view As pdfview, ByVal page As Integer) As String
        Dim text As String = NewPath("txt")
        Assert.True(view.SavePageAsText(text, page))
        Return File.ReadAllText(text)
    End Function

    ' A pdfview docked on a shown form, as a host program places it.
    Public Function Host() As pdfview
        Dim form As New Form With {.Width = 400, .Height = 300}
        Dim view As New pdfview With {.Dock = DockStyle.Fill}
        form.Controls.Add(view)
        form.Show()
        Application.DoEvents()
        Return view
    End Function

    Public Sub Close(ByVal view As pdfview)
        view.UnloadPDF()
        view.FindForm().Dispose()
    End Sub

    ' The picture box that shows the page: the only control in the control's panel.
    Public Function Picture(ByVal view As pdfview) As PictureBox
        Return view.Controls(0).Controls(0)
    End Function

    ' A fingerprint of the shown image, to tell one rendered page from another.
    Public Function Fingerprint(ByVal image As System.Drawing.Image) As String
        Using data As New MemoryStream
            image.Save(data, System.Drawing.Imaging.ImageFormat.Bmp)
            Return Convert.ToBase64String(System.Security.Cryptography.SHA1.Create().ComputeHash(data.ToArray()))
        End Using
    End Function
End Module
