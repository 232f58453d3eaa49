' Print, here to CUPS's cups-pdf printer, which writes each job as a PDF.
Imports System.Text.RegularExpressions

Public Class PrintTests

    ' Where cups-pdf writes its jobs: Out in its settings, ${HOME}/PDF by default.
    Private Shared ReadOnly Spool As String = Regex.Match(File.ReadAllText("/etc/cups/cups-pdf.conf") & vbLf & "Out ${HOME}/PDF", "(?m)^Out\s+(.+)$").Groups(1).Value.Trim().Replace("${HOME}", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile))

    ' Prints with print and returns the page count of the job that cups-pdf wrote.
    Private Shared Function PrintedPages(ByVal print As Func(Of Boolean)) As Integer
        Dim before As String() = If(Directory.Exists(Spool), Directory.GetFiles(Spool), New String() {})
        Assert.True(print())
        Dim reader As New pdfview
        Dim deadline As Date = Date.Now.AddSeconds(60)
        Do While Date.Now < deadline
            Threading.Thread.Sleep(500)
            Dim job As String = If(Directory.Exists(Spool), Directory.GetFiles(Spool).Except(before).FirstOrDefault(), Nothing)
            If job IsNot Nothing AndAlso reader.GetTotalPages(job) > 0 AndAlso Not reader.HasPassword(job) Then
                Threading.Thread.Sleep(500)
                Assert.True(reader.OpenPDF(job))
                PrintedPages = reader.Pages
                reader.Dispose()
                Return PrintedPages
            End If
        Loop
        Throw New TimeoutException("No job reached " & Spool)
    End Function

    <Fact>
    Public Sub PrintsEveryPage()
        Dim view As pdfview = Host()
        Assert.False(view.Print(150, False, True, True, False))
        Assert.True(view.OpenPDF(MakePdf(3)))
        Assert.Equal(3, PrintedPages(Function() view.Print(100, False, True, True, False)))
        Close(view)
    End Sub

    <Fact>
    Public Sub PrintsARangeOfPages()
        Dim view As pdfview = Host()
        Assert.True(view.OpenPDF(MakePdf(4)))
        Assert.Equal(2, PrintedPages(Function() view.PrintPages(2, 3, 100)))
        Close(view)
    End Sub

End Class
