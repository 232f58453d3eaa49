' Stand-in for Aspose.Pdf.Kit's PdfFileSecurity (our own code, not the paid library): removes a
' document's security with PDFium and sets new passwords with iTextSharp. Input and output are
' each a path or a Stream. Without a privilege, ChangePassword allows everything with 40-bit
' encryption: that is the stand-in's default.
Imports iTextSharp.text.pdf

Public Class PdfFileSecurity
    Private ReadOnly f_input As Object
    Private ReadOnly f_output As Object

    Public Sub New(ByVal inputFile As Object, ByVal outputFile As Object)
        f_input = inputFile
        f_output = outputFile
    End Sub

    ' Writes the output without security, opened with password (user or owner; "" when none).
    Public Function DecryptFile(ByVal password As String) As Boolean
        Using document As New PdfiumDocument(Source.Read(f_input), password)
            Source.Write(f_output, document.SaveWithoutSecurity())
        End Using
        Return True
    End Function

    Public Function ChangePassword(ByVal ownerPassword As String, ByVal newUserPassword As String, ByVal newOwnerPassword As String) As Boolean
        Return ChangePassword(ownerPassword, newUserPassword, newOwnerPassword, DocumentPrivilege.AllowAll, False)
    End Function

    Public Function ChangePassword(ByVal ownerPassword As String, ByVal newUserPassword As String, ByVal newOwnerPassword As String, ByVal privilege As DocumentPrivilege, ByVal is128BitsEncrypted As Boolean) As Boolean
        Dim result As New MemoryStream
        Dim utf8 As System.Text.Encoding = System.Text.Encoding.UTF8
        PdfEncryptor.Encrypt(Source.Reader(f_input, ownerPassword), result, utf8.GetBytes(newUserPassword), utf8.GetBytes(newOwnerPassword), privilege.Permissions, is128BitsEncrypted)
        Source.Write(f_output, result.ToArray())
        Return True
    End Function

End Class

' Stand-in for Aspose.Pdf.Kit's DocumentPrivilege: the permissions an encrypted copy grants.
Public Class DocumentPrivilege
    Friend ReadOnly Permissions As Integer

    Private Sub New(ByVal permissions As Integer)
        Me.Permissions = permissions
    End Sub

    Public Shared ReadOnly Property AllowAll As New DocumentPrivilege(PdfWriter.AllowPrinting Or PdfWriter.AllowModifyContents Or PdfWriter.AllowCopy Or PdfWriter.AllowModifyAnnotations Or PdfWriter.AllowFillIn Or PdfWriter.AllowScreenReaders Or PdfWriter.AllowAssembly Or PdfWriter.AllowDegradedPrinting)
End Class
