' Stand-in for Aspose.Pdf.Kit (our own code, not the paid library): reads a document given as a
' path or a Stream, and writes a result to a path or a Stream. A Stream is read from its start
' each time and left open at the position it was found at.
Friend Module Source

    Public Function Read(ByVal document As Object) As Byte()
        If TypeOf document Is Stream Then
            Dim input As Stream = document
            Dim position As Long = input.Position
            Dim copy As New MemoryStream
            input.Position = 0
            input.CopyTo(copy)
            input.Position = position
            Return copy.ToArray()
        End If
        Return File.ReadAllBytes(document)
    End Function

    Public Sub Write(ByVal target As Object, ByVal data As Byte())
        If TypeOf target Is Stream Then
            CType(target, Stream).Write(data, 0, data.Length)
        Else
            File.WriteAllBytes(target, data)
        End If
    End Sub

    Public Function Reader(ByVal document As Object, Optional ByVal password As String = "") As iTextSharp.text.pdf.PdfReader
        Return New iTextSharp.text.pdf.PdfReader(Read(document), System.Text.Encoding.UTF8.GetBytes(password))
    End Function

End Module
