' Stand-in for Aspose.Pdf.Kit's License (our own code, not the paid library). There is no licence
' to be had for the stand-in, so SetLicense always refuses.
Public Class License

    Public Sub SetLicense(ByVal licenseFile As String)
        Throw New InvalidOperationException("No licence can be set: this is a stand-in for Aspose.Pdf.Kit.")
    End Sub

End Class
