' Stand-in for Aspose.Pdf.Kit's Stamp, PdfFileStamp, FormattedText and EncodingType (our own
' code, not the paid library): an image or a line of text drawn with iTextSharp on the pages
' listed in Pages (1-based; every page where unset), from SetOrigin in points from the page's
' lower left, turned by Rotation degrees about that point, at Opacity (0..1), over the page's
' content or, with IsBackground, under it. An image is drawn at 72 pixels to the inch. The font
' is one of the 14 standard PDF fonts (Helvetica, Times-Roman, Courier, …) or a font file's path.
Imports iTextSharp.text.pdf

Public Enum EncodingType
    Winansi
End Enum

Public Class FormattedText
    Friend ReadOnly Text As String
    Friend ReadOnly Color As System.Drawing.Color
    Friend ReadOnly Font As BaseFont
    Friend ReadOnly Size As Single

    Public Sub New(ByVal text As String, ByVal color As System.Drawing.Color, ByVal fontName As String, ByVal encoding As EncodingType, ByVal embedded As Boolean, ByVal fontSize As Single)
        Me.Text = text
        Me.Color = color
        Size = fontSize
        Font = BaseFont.CreateFont(fontName, BaseFont.WINANSI, embedded)
    End Sub
End Class

Public Class Stamp
    Private f_image As String
    Private f_text As FormattedText
    Private f_x As Single
    Private f_y As Single

    Public Property Rotation As Single
    Public Property Pages As Integer()
    Public Property Opacity As Single = 1
    Public Property IsBackground As Boolean

    Public Sub BindImage(ByVal imageFile As String)
        f_image = imageFile
    End Sub

    Public Sub BindLogo(ByVal text As FormattedText)
        f_text = text
    End Sub

    Public Sub SetOrigin(ByVal originX As Single, ByVal originY As Single)
        f_x = originX
        f_y = originY
    End Sub

    Friend Function OnPage(ByVal page As Integer) As Boolean
        Return Pages Is Nothing OrElse Array.IndexOf(Pages, page) >= 0
    End Function

    Friend Sub Draw(ByVal content As PdfContentByte)
        content.SaveState()
        content.SetGState(New PdfGState With {.FillOpacity = Opacity, .StrokeOpacity = Opacity})
        If f_text IsNot Nothing Then
            content.BeginText()
            content.SetFontAndSize(f_text.Font, f_text.Size)
            content.SetColorFill(New iTextSharp.text.BaseColor(f_text.Color))
            content.ShowTextAligned(PdfContentByte.ALIGN_LEFT, f_text.Text, f_x, f_y, Rotation)
            content.EndText()
        ElseIf f_image IsNot Nothing Then
            Dim image As iTextSharp.text.Image = iTextSharp.text.Image.GetInstance(File.ReadAllBytes(f_image))
            Dim angle As Double = Rotation * Math.PI / 180
            Dim cos As Single = Math.Cos(angle), sin As Single = Math.Sin(angle)
            content.AddImage(image, image.Width * cos, image.Width * sin, -image.Height * sin, image.Height * cos, f_x, f_y)
        End If
        content.RestoreState()
    End Sub
End Class

Public Class PdfFileStamp
    Private ReadOnly f_input As String
    Private ReadOnly f_output As String
    Private ReadOnly f_stamps As New List(Of Stamp)

    Public Sub New(ByVal inputFile As String, ByVal outputFile As String)
        f_input = inputFile
        f_output = outputFile
    End Sub

    Public Sub AddStamp(ByVal stamp As Stamp)
        f_stamps.Add(stamp)
    End Sub

    ' Writes the stamped document to the output file.
    Public Sub Close()
        Dim reader As PdfReader = Source.Reader(f_input)
        Dim result As New MemoryStream
        Dim stamper As New PdfStamper(reader, result)
        For Each stamp As Stamp In f_stamps
            For page As Integer = 1 To reader.NumberOfPages
                If stamp.OnPage(page) Then stamp.Draw(If(stamp.IsBackground, stamper.GetUnderContent(page), stamper.GetOverContent(page)))
            Next
        Next
        stamper.Close()
        File.WriteAllBytes(f_output, result.ToArray())
    End Sub
End Class
