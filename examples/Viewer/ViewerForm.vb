' A program hosting the pdfview control: it opens the PDF named on its command line.
' PageUp, PageDown, Home and End turn pages; + and - zoom.
Public Class ViewerForm
    Inherits Form

    Private ReadOnly f_view As New GardeVel.pdfview With {.Dock = DockStyle.Fill}

    Public Sub New(ByVal file As String)
        Text = "GardeVel Viewer - " & file
        ClientSize = New Size(900, 700)
        Controls.Add(f_view)
        AddHandler Shown, Sub() f_view.OpenPDF(file)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Select Case keyData And Keys.KeyCode
            Case Keys.PageDown : f_view.NextPage()
            Case Keys.PageUp : f_view.PreviousPage()
            Case Keys.Home : f_view.FirstPage()
            Case Keys.End : f_view.LastPage()
            Case Keys.Add, Keys.Oemplus : f_view.ZoomIn()
            Case Keys.Subtract, Keys.OemMinus : f_view.ZoomOut()
            Case Else : Return MyBase.ProcessCmdKey(msg, keyData)
        End Select
        Return True
    End Function

    <STAThread>
    Public Shared Sub Main(ByVal args As String())
        Application.Run(New ViewerForm(args(0)))
    End Sub
End Class
