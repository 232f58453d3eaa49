' Stand-in for Aspose.Pdf.Kit (our own code, not the paid library): the few calls into PDFium's
' native library (libpdfium.so from the bblanchon.PDFium.Linux package, copied beside this
' assembly) that open a document, render its pages, read their text and save a copy without
' its security.
Imports System.Runtime.InteropServices

Friend Class PdfiumDocument
    Implements IDisposable

    Private Declare Sub FPDF_InitLibrary Lib "pdfium" ()
    Private Declare Function FPDF_LoadMemDocument Lib "pdfium" (ByVal data As IntPtr, ByVal size As Integer, ByVal password As String) As IntPtr
    Private Declare Function FPDF_GetLastError Lib "pdfium" () As Integer
    Private Declare Sub FPDF_CloseDocument Lib "pdfium" (ByVal document As IntPtr)
    Private Declare Function FPDF_GetPageCount Lib "pdfium" (ByVal document As IntPtr) As Integer
    Private Declare Function FPDF_LoadPage Lib "pdfium" (ByVal document As IntPtr, ByVal index As Integer) As IntPtr
    Private Declare Sub FPDF_ClosePage Lib "pdfium" (ByVal page As IntPtr)
    Private Declare Function FPDF_GetPageWidthF Lib "pdfium" (ByVal page As IntPtr) As Single
    Private Declare Function FPDF_GetPageHeightF Lib "pdfium" (ByVal page As IntPtr) As Single
    Private Declare Function FPDFBitmap_CreateEx Lib "pdfium" (ByVal width As Integer, ByVal height As Integer, ByVal format As Integer, ByVal firstScan As IntPtr, ByVal stride As Integer) As IntPtr
    Private Declare Function FPDFBitmap_FillRect Lib "pdfium" (ByVal bitmap As IntPtr, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer, ByVal color As UInteger) As Integer
    Private Declare Sub FPDFBitmap_Destroy Lib "pdfium" (ByVal bitmap As IntPtr)
    Private Declare Sub FPDF_RenderPageBitmap Lib "pdfium" (ByVal bitmap As IntPtr, ByVal page As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal rotate As Integer, ByVal flags As Integer)
    Private Declare Function FPDFText_LoadPage Lib "pdfium" (ByVal page As IntPtr) As IntPtr
    Private Declare Sub FPDFText_ClosePage Lib "pdfium" (ByVal textPage As IntPtr)
    Private Declare Function FPDFText_CountChars Lib "pdfium" (ByVal textPage As IntPtr) As Integer
    Private Declare Function FPDFText_GetText Lib "pdfium" (ByVal textPage As IntPtr, ByVal start As Integer, ByVal count As Integer, ByVal result As Byte()) As Integer
    Private Declare Function FPDF_SaveAsCopy Lib "pdfium" (ByVal document As IntPtr, ByRef writer As FileWrite, ByVal flags As Integer) As Integer

    <UnmanagedFunctionPointer(CallingConvention.Cdecl)>
    Private Delegate Function WriteBlock(ByVal self As IntPtr, ByVal data As IntPtr, ByVal size As UIntPtr) As Integer

    <StructLayout(LayoutKind.Sequential)>
    Private Structure FileWrite
        Public Version As Integer
        Public Write As WriteBlock
    End Structure

    Private Const BitmapBGRA As Integer = 4
    Private Const RenderAnnotations As Integer = 1
    Private Const RemoveSecurity As Integer = 3
    Private Const PasswordError As Integer = 4

    Private Shared s_started As Boolean
    Private ReadOnly f_buffer As IntPtr
    Private ReadOnly f_handle As IntPtr

    ' PDFium reads from the buffer for as long as the document is open.
    Public Sub New(ByVal data As Byte(), Optional ByVal password As String = "")
        If Not s_started Then FPDF_InitLibrary() : s_started = True
        f_buffer = Marshal.AllocHGlobal(data.Length)
        Marshal.Copy(data, 0, f_buffer, data.Length)
        f_handle = FPDF_LoadMemDocument(f_buffer, data.Length, password)
        If f_handle = IntPtr.Zero Then
            Dim failure As Integer = FPDF_GetLastError()
            Marshal.FreeHGlobal(f_buffer)
            If failure = PasswordError Then Throw New UnauthorizedAccessException("The document needs a password, and none that opens it was given.")
            Throw New InvalidDataException("The document is not a PDF that can be read.")
        End If
    End Sub

    Public ReadOnly Property PageCount() As Integer
        Get
            Return FPDF_GetPageCount(f_handle)
        End Get
    End Property

    ' Renders page (1-based) on white at resolutionX by resolutionY dots per inch.
    Public Function Render(ByVal page As Integer, ByVal resolutionX As Integer, ByVal resolutionY As Integer) As Bitmap
        Dim handle As IntPtr = LoadPage(page)
        Try
            Dim width As Integer = Math.Max(1, CInt(FPDF_GetPageWidthF(handle) * resolutionX / 72))
            Dim height As Integer = Math.Max(1, CInt(FPDF_GetPageHeightF(handle) * resolutionY / 72))
            Dim image As New Bitmap(width, height, PixelFormat.Format32bppArgb)
            image.SetResolution(resolutionX, resolutionY)
            Dim bits As BitmapData = image.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
            Dim target As IntPtr = FPDFBitmap_CreateEx(width, height, BitmapBGRA, bits.Scan0, bits.Stride)
            FPDFBitmap_FillRect(target, 0, 0, width, height, &HFFFFFFFFUI)
            FPDF_RenderPageBitmap(target, handle, 0, 0, width, height, 0, RenderAnnotations)
            FPDFBitmap_Destroy(target)
            image.UnlockBits(bits)
            Return image
        Finally
            FPDF_ClosePage(handle)
        End Try
    End Function

    ' The text of page (1-based) in the order PDFium reads it.
    Public Function Text(ByVal page As Integer) As String
        Dim handle As IntPtr = LoadPage(page)
        Dim textPage As IntPtr = FPDFText_LoadPage(handle)
        Try
            Dim count As Integer = FPDFText_CountChars(textPage)
            If count <= 0 Then Return ""
            Dim buffer(count * 2 + 1) As Byte
            FPDFText_GetText(textPage, 0, count, buffer)
            Return System.Text.Encoding.Unicode.GetString(buffer, 0, count * 2)
        Finally
            FPDFText_ClosePage(textPage)
            FPDF_ClosePage(handle)
        End Try
    End Function

    ' The whole document saved again without its encryption.
    Public Function SaveWithoutSecurity() As Byte()
        Dim result As New MemoryStream
        Dim writer As New FileWrite With {.Version = 1, .Write = Function(self, data, size)
                                                                      Dim chunk(CInt(size.ToUInt64()) - 1) As Byte
                                                                      Marshal.Copy(data, chunk, 0, chunk.Length)
                                                                      result.Write(chunk, 0, chunk.Length)
                                                                      Return 1
                                                                  End Function}
        If FPDF_SaveAsCopy(f_handle, writer, RemoveSecurity) = 0 Then Throw New IOException("The document could not be saved.")
        Return result.ToArray()
    End Function

    Private Function LoadPage(ByVal page As Integer) As IntPtr
        Dim handle As IntPtr = FPDF_LoadPage(f_handle, page - 1)
        If handle = IntPtr.Zero Then Throw New ArgumentOutOfRangeException("page", page, "The document has no such page.")
        Return handle
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        FPDF_CloseDocument(f_handle)
        Marshal.FreeHGlobal(f_buffer)
    End Sub
End Class
