' Stand-in for Aspose.Pdf.Kit's Form (our own code, not the paid library): a document's AcroForm
' fields through iTextSharp. Input and output are each a path or a Stream. FDF and XFDF are
' Adobe's formats; the XML is the stand-in's own: <fields><field name="…">value</field></fields>.
Imports System.Xml
Imports iTextSharp.text.pdf

Public Class Form
    Private Const XfdfNamespace As String = "http://ns.adobe.com/xfdf/"
    Private ReadOnly f_reader As PdfReader
    Private ReadOnly f_output As Object
    Private ReadOnly f_result As New MemoryStream
    Private f_stamper As PdfStamper
    Private f_flattenAll As Boolean
    Private ReadOnly f_flatten As New List(Of String)

    Public Sub New(ByVal inputFile As Object)
        f_reader = Source.Reader(inputFile)
    End Sub

    Public Sub New(ByVal inputFile As Object, ByVal outputFile As Object)
        Me.New(inputFile)
        f_output = outputFile
        f_stamper = New PdfStamper(f_reader, f_result)
    End Sub

    Private ReadOnly Property Fields As AcroFields
        Get
            If f_stamper Is Nothing Then Return f_reader.AcroFields
            Return f_stamper.AcroFields
        End Get
    End Property

    Public Sub ImportFdf(ByVal input As Stream)
        Fields.SetFields(New FdfReader(input))
    End Sub

    Public Sub ImportXfdf(ByVal input As Stream)
        Dim data As New MemoryStream
        input.CopyTo(data)
        Fields.SetFields(New XfdfReader(data.ToArray()))
    End Sub

    Public Sub ImportXml(ByVal input As Stream)
        Dim xml As New XmlDocument
        xml.Load(input)
        For Each field As XmlElement In xml.SelectNodes("/fields/field")
            Fields.SetField(field.GetAttribute("name"), field.InnerText)
        Next
    End Sub

    Public Sub ExportFdf(ByVal output As Stream)
        Dim writer As New FdfWriter
        writer.SetFields(Fields)
        Dim data As New MemoryStream
        writer.WriteTo(data)
        Dim bytes As Byte() = data.ToArray()
        output.Write(bytes, 0, bytes.Length)
    End Sub

    Public Sub ExportXfdf(ByVal output As Stream)
        WriteFields(output, "xfdf", XfdfNamespace, True)
    End Sub

    Public Sub ExportXml(ByVal output As Stream)
        WriteFields(output, "fields", "", False)
    End Sub

    ' True when the field exists and took the value.
    Public Function FillField(ByVal fieldName As String, ByVal fieldValue As String) As Boolean
        Return Fields.SetField(fieldName, fieldValue)
    End Function

    Public Sub FlattenField(ByVal fieldName As String)
        f_flatten.Add(fieldName)
    End Sub

    Public Sub FlattenAllFields()
        f_flattenAll = True
    End Sub

    ' Writes the filled form to the output.
    Public Sub Save()
        If Not f_flattenAll Then f_flatten.ForEach(Function(name) f_stamper.PartialFormFlattening(name))
        f_stamper.FormFlattening = f_flattenAll OrElse f_flatten.Count > 0
        f_stamper.Close()
        Source.Write(f_output, f_result.ToArray())
    End Sub

    Private Sub WriteFields(ByVal output As Stream, ByVal root As String, ByVal space As String, ByVal xfdf As Boolean)
        Using writer As XmlWriter = XmlWriter.Create(output, New XmlWriterSettings With {.Indent = True, .CloseOutput = False})
            writer.WriteStartElement(root, space)
            If xfdf Then writer.WriteStartElement("fields", space)
            For Each name As String In Fields.Fields.Keys
                writer.WriteStartElement("field", space)
                writer.WriteAttributeString("name", name)
                If xfdf Then
                    writer.WriteElementString("value", space, Fields.GetField(name))
                Else
                    writer.WriteString(Fields.GetField(name))
                End If
                writer.WriteEndElement()
            Next
            writer.WriteEndDocument()
        End Using
    End Sub

End Class
