' Stand-in for Aspose.Pdf.Kit's PdfViewer (our own code, not the paid library): prints a document
' through System.Drawing.Printing, each page rendered by PDFium at Resolution dots per inch and
' drawn in PrintPage. AutoResize fits the page to the printable area; AutoRotate turns a page
' whose orientation differs from the paper's. PrintPageDialog is kept without effect.
Imports System.Drawing.Printing

Public Class PdfViewer
    Private f_data As Byte()

    Public Property Resolution As Integer = 150
    Public Property PrintPageDialog As Boolean
    Public Property AutoResize As Boolean
    Public Property AutoRotate As Boolean

    Public Sub OpenPdfFile(ByVal inputFile As String)
        f_data = Source.Read(inputFile)
    End Sub

    Public Sub OpenPdfFile(ByVal inputStream As Stream)
        f_data = Source.Read(inputStream)
    End Sub

    ' Every page to the default printer.
    Public Sub PrintDocument()
        Print(New PrinterSettings)
    End Sub

    ' The pages FromPage..ToPage of the settings, on their printer.
    Public Sub PrintDocumentWithSettings(ByVal settings As PrinterSettings)
        Print(settings)
    End Sub

    Public Sub PrintDocumentWithSetup()
        Using dialog As New System.Windows.Forms.PrintDialog With {.PrinterSettings = New PrinterSettings, .AllowSomePages = True}
            If dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Print(dialog.PrinterSettings)
        End Using
    End Sub

    Public Sub PrintLargePdf(ByVal inputFile As String)
        OpenPdfFile(inputFile)
        PrintDocument()
        ClosePdfFile()
    End Sub

    Public Sub ClosePdfFile()
        f_data = Nothing
    End Sub

    Private Sub Print(ByVal settings As PrinterSettings)
        Using document As New PdfiumDocument(f_data), job As New System.Drawing.Printing.PrintDocument
            Dim page As Integer = If(settings.FromPage > 0, settings.FromPage, 1)
            Dim last As Integer = If(settings.ToPage > 0, Math.Min(settings.ToPage, document.PageCount), document.PageCount)
            If page > last Then Throw New ArgumentOutOfRangeException("settings", "The document has no such range of pages.")
            job.PrinterSettings = settings
            job.PrintController = New StandardPrintController
            AddHandler job.PrintPage,
                Sub(sender As Object, e As PrintPageEventArgs)
                    Using image As Bitmap = document.Render(page, Resolution, Resolution)
                        Dim area As Rectangle = e.MarginBounds
                        If AutoRotate AndAlso (image.Width > image.Height) <> (area.Width > area.Height) Then image.RotateFlip(RotateFlipType.Rotate90FlipNone)
                        ' Page units are hundredths of an inch.
                        Dim size As New SizeF(image.Width * 100.0F / Resolution, image.Height * 100.0F / Resolution)
                        If AutoResize Then
                            Dim scale As Single = Math.Min(area.Width / size.Width, area.Height / size.Height)
                            size = New SizeF(size.Width * scale, size.Height * scale)
                        End If
                        e.Graphics.DrawImage(image, New RectangleF(area.Location, size))
                    End Using
                    page += 1
                    e.HasMorePages = page <= last
                End Sub
            job.Print()
        End Using
    End Sub

End Class
