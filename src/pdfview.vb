Option Explicit On

Imports Aspose.Pdf
Imports Aspose.Pdf.Kit
Imports System.IO
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

<System.Drawing.ToolboxBitmap(GetType(pdfview))> _
Public Class pdfview

    'EVENTS        
    Public Event pageClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event pageDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event pageMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event pageMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event pageMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event pageMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event pageMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event pageMouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event pageMouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    Public Event pageGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event pageInvalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs)
    Public Event pageLostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event pagePaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    Public Event pageResize(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Event pageDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Event pageDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Event pageDragLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event pageDragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Event pageCursorChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Event pageSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Event pageMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event pageMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    'VARIABLES

    Private Shared f_instance As Int32 'static counter
    Private f_ratio As Single
    Private f_loaded As Boolean
    Private f_pages As Integer
    Private f_currentPage As Integer
    ''' <summary>
    ''' The default folder sits under the current directory at construction time. Every instance
    ''' that keeps this default shares it, and their temp files differ only by the random number
    ''' in the name.
    ''' </summary>
    Private f_tempPath As String = System.Environment.CurrentDirectory & "\GardeVel Temp Files\"
    Private f_tempFile As String = ""
    Private f_currentPDF As Object = Nothing
    Private f_activePDF As Object = Nothing
    Private f_currentResolution As Int32
    Private f_pageBorder As System.Windows.Forms.BorderStyle

    Private f_password As String

    Private f_getMetaData As Boolean
    Private f_author As String
    Private f_title As String
    Private f_subject As String
    Private f_keywords As String
    Private f_creator As String
    Private f_creationDate As String
    Private f_modDate As String
    Private f_producer As String
    Private f_stream As Boolean

    Private m_PanStartPoint As New Point
    Private f_form As Aspose.Pdf.Kit.Form
    Private f_zoom As Integer

    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Int32, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Int32) As Int32

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Each setup step below may fail on its own without stopping the rest. This covers a
        ' missing license file, a folder that cannot be created, and Kill finding no old PNGs,
        ' which raises an error. Kill matches only _tmp_*.png, so leftover _tmp_*.pdf copies
        ' are not removed.
        On Error Resume Next
        'create temp dir
        If Not Directory.Exists(f_tempPath) Then
            Directory.CreateDirectory(f_tempPath)
        End If

        'picturebox 
        PictureBox1.BorderStyle = BorderStyle.FixedSingle

        'make panel scrollable
        Panel1.AutoScroll = True
        PictureBox1.SizeMode = PictureBoxSizeMode.AutoSize

        'increase static counter
        f_instance += 1

        'kill all temp files in the folder
        Kill(f_tempPath & "_tmp_*.png")

        'set license for Aspose.Pdf.Kit
        Dim t As Aspose.Pdf.Kit.License = New Aspose.Pdf.Kit.License
        t.SetLicense("Aspose.Pdf.Kit.lic")

        AddHandler PictureBox1.MouseDown, AddressOf PictureBox1_MouseDown1
    End Sub

#Region "CORE METHODS"

    'release resource from pdf file and picture
    Public Sub UnloadPDF()
        Try
            ' Forces collection and finalization before the delete. The converters, editors
            ' and forms in this class are released only by dropping references, so any handle
            ' they still keep on the temp copy goes away first.
            GC.Collect()
            GC.WaitForPendingFinalizers()

            'release pdf file
            If Not f_stream Then
                ' For a stream document f_currentPDF is the caller's Stream, not a temp path,
                ' so nothing is deleted here.
                If File.Exists(f_currentPDF) Then File.Delete(f_currentPDF)
            End If

            ResetVars()
            PictureBox1.Image = Nothing
        Catch : End Try
    End Sub

    '/ <summary>
    '/ Gets or sets the zoom ratio
    '/ </summary>
    '/ <value>The percent value of the zoom.</value>
    Public Property Zoom() As Int32
        Get
            Return f_zoom
        End Get
        Set(ByVal Value As Int32)
            'if is not laoded
            If Not f_loaded Then Exit Property

            'if set zoom value < 0
            If Value < 0 Then Exit Property

            'reset zoom value
            f_zoom = Value

            ' Switching to AutoSize first snaps the picture back to the rendered image's own
            ' size. The scale below is then applied to the unzoomed page, so Zoom is absolute
            ' rather than cumulative. Example: a page rendered 800 px wide with Zoom = 25
            ' becomes 800 * 1.25 = 1000 px. Zoom = 0 leaves the picture at the image size.
            PictureBox1.SizeMode = PictureBoxSizeMode.AutoSize

            If f_zoom > 0 Then
                Panel1.AutoScrollPosition = New Point(0, 0)
                PictureBox1.Width = PictureBox1.Width * (1 + f_zoom / 100)
                PictureBox1.Height = PictureBox1.Height * (1 + f_zoom / 100)
                ' StretchImage makes the image fill the enlarged box. In AutoSize mode the box
                ' would snap straight back to the image size.
                PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
            End If
        End Set
    End Property

    Public Sub ZoomOrigin()
        'if is not laoded
        If Not f_loaded Then Exit Sub

        'reset zoom value
        f_zoom = 0

        PictureBox1.SizeMode = PictureBoxSizeMode.AutoSize
    End Sub

    Public Sub ZoomIn()
        ZoomIn(10)
    End Sub

    Public Sub ZoomIn(ByVal pct As Integer)
        'if is not laoded
        If Not f_loaded Then Exit Sub
        If pct < 1 Then Exit Sub
        Try
            Panel1.AutoScrollPosition = New Point(0, 0)

            ' Unlike the Zoom setter, this scales the current size, so steps compound while
            ' f_zoom only adds them. Example: a 1000 px page after two ZoomIn(10) calls is
            ' 1000 * 1.1 * 1.1 = 1210 px with f_zoom = 20, while setting Zoom = 20 gives 1200
            ' px. The Double result is rounded back to an Integer size.
            PictureBox1.Width = PictureBox1.Width * (1 + pct / 100)
            PictureBox1.Height = PictureBox1.Height * (1 + pct / 100)

            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

            f_zoom += pct
        Catch : End Try
    End Sub

    Public Sub ZoomOut()
        ZoomOut(10)
    End Sub

    Public Sub ZoomOut(ByVal pct As Integer)
        'if is not laoded
        If Not f_loaded Then Exit Sub
        If pct < 1 Then Exit Sub
        Try
            ' Divides by the same factor that ZoomIn multiplies with. ZoomIn(p) followed by
            ' ZoomOut(p) therefore returns to the earlier size up to rounding, for example
            ' 1100 / 1.1 = 1000. f_zoom can drop below zero here, even though the Zoom setter
            ' ignores negative values.
            PictureBox1.Width = PictureBox1.Width / (1 + pct / 100)
            PictureBox1.Height = PictureBox1.Height / (1 + pct / 100)

            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

            f_zoom -= pct
        Catch : End Try
    End Sub

    ' <summary>
    ' Gets the total pages.
    ' </summary>
    ' <param name="strPath">The STR path.</param>
    ' <returns></returns>
    Public Function GetTotalPages(ByVal strPath As String) As Integer
        ' With On Error Resume Next, a failure while reading or matching leaves the count at
        ' 0, and 0 is returned. A missing file returns -1. Every requested page is at least 1,
        ' so callers see both results as too few pages and fail their range check.
        On Error Resume Next
        'check if file exist
        If Not File.Exists(strPath) Then Return -1

        Dim fileStream As FileStream
        Dim streamReader As StreamReader

        Dim iTotalPages As Integer = 0
        fileStream = New FileStream(strPath, FileMode.Open, FileAccess.Read)
        streamReader = New StreamReader(fileStream)
        Dim content As String = streamReader.ReadToEnd()

        'Pattern to search for
        Dim regex As Regex
        ' Counts page objects by scanning the raw file text for "/Type /Page" followed by any
        ' character except "s". This leaves the "/Type /Pages" tree nodes out of the count.
        ' Example: "/Type/Page>>" and "/Type /Page /Parent" each count once, and "/Type
        ' /Pages" does not. The whole file is read into memory as text. Page objects stored
        ' inside compressed object streams are not visible to this scan.
        regex = New Regex("/Type\s*/Page[^s]")
        Dim matches As MatchCollection = regex.Matches(content)

        iTotalPages = matches.Count
        streamReader.Close()
        Return iTotalPages
    End Function

    '-------------------------------------------------------------
    ' open a pdf file (by path)
    '
    Public Overloads Function OpenPDF(ByVal pdf As String) As Boolean
        Return OpenPDF(pdf, 1, f_currentResolution, f_password)
    End Function
    Public Overloads Function OpenPDF(ByVal pdf As String, ByVal page As Integer) As Boolean
        Return OpenPDF(pdf, page, f_currentResolution, f_password)
    End Function
    Public Overloads Function OpenPDF(ByVal pdf As String, ByVal page As Integer, ByVal resolution As Int32) As Boolean
        Return OpenPDF(pdf, page, resolution, f_password)
    End Function
    Public Overloads Function OpenPDF(ByVal pdf As String, ByVal page As Integer, ByVal resolution As Int32, ByVal password As String) As Boolean
        'if file is not exist
        If Not File.Exists(pdf) Then Return False

        'if page < 1
        If page < 1 Then page = 1

        'if resolution < 0
        If resolution < 1 Then
            ' A resolution below 1 falls back to the last one used, or to 100 on the first
            ' open. The value is kept for later page turns. Example: OpenPDF(file) with
            ' Resolution never set renders at 100.
            If f_currentResolution > 0 Then
                resolution = f_currentResolution
            Else
                resolution = 100
            End If
        End If
        'update resolution
        f_currentResolution = resolution

        'if password is Nothing
        If password Is Nothing Then
            'use old password
            If f_password Is Nothing Then
                ' Nothing means "reuse the stored password", and "" means none. The chosen
                ' value is stored, so a later OpenPDF call that passes no password tries this
                ' one on the next file. A non-empty stored password also switches that file to
                ' the text-scan page count.
                password = ""
            Else
                password = f_password
            End If
        End If
        'update password
        f_password = password

        'if other file is loaded, clean up
        If f_loaded Then ResetVars()

        ' A previously loaded document has already been reset at this point. Any failure from
        ' here returns False with nothing loaded and the panel hidden. The earlier document's
        ' decrypted temp copy is already gone.
        Try
            Dim pageEditor As Aspose.Pdf.Kit.PdfPageEditor

            'check pdf file if it is enable with password
            If password.Length > 0 Then
                ' A non-empty password skips the page editor and takes the page count from the
                ' raw text scan. A count of 0 or -1 makes the range check below return False.
                f_pages = GetTotalPages(pdf)
            Else
                'open file
                pageEditor = New Aspose.Pdf.Kit.PdfPageEditor
                pageEditor.BindPdf(pdf)
                'get page quantity 
                f_pages = pageEditor.GetPages()
                pageEditor = Nothing
            End If

            'out of page index
            If page > f_pages Then Return False

            f_currentPage = page

            'get a temporary file name of the pdf
            f_currentPDF = f_tempPath & "_tmp_" & UniqueFileName() & ".pdf"

            ' Clears a leftover file with the same random name so the decrypted copy can be
            ' written.
            If File.Exists(f_currentPDF) Then File.Delete(f_currentPDF)

            ' Every file-based open writes a decrypted copy to the temp folder and keeps its
            ' path in f_currentPDF. Rendering, text and image export, printing, stamping,
            ' bookmarks and form work all read this copy. f_activePDF keeps the caller's own
            ' path. ResetVars and UnloadPDF delete the copy.
            Dim pdfSecurity As PdfFileSecurity = New PdfFileSecurity(pdf, f_currentPDF)

            If password Is Nothing Then
                'remove password if any from file
                pdfSecurity.DecryptFile(String.Empty)
            Else
                pdfSecurity.DecryptFile(password)
            End If

            'convert page
            Dim convertor As Aspose.Pdf.Kit.PdfConverter
            ' Only the requested page is rendered, at the given resolution, to a PNG in the
            ' temp folder. That PNG is loaded into the picture box and deleted straight after.
            convertor = New PdfConverter
            convertor.BindPdf(f_currentPDF)
            convertor.Resolution = resolution
            convertor.StartPage = page
            convertor.EndPage = page
            convertor.DoConvert()

            'save current page to file
            f_tempFile = f_tempPath & "_tmp_" & UniqueFileName() & ".png"

            'delete temp file
            If File.Exists(f_tempFile) Then File.Delete(f_tempFile)

            'get next page then save
            If convertor.HasNextImage Then
                ' If the converter yields no image, no PNG is written. The Load below then
                ' fails, and the open returns False.
                convertor.GetNextImage(f_tempFile, System.Drawing.Imaging.ImageFormat.Png)
            End If

            convertor = Nothing

            'set autscroll to (0,0)
            Panel1.AutoScrollPosition = New Point(0, 0)

            'load image to picturebox
            PictureBox1.Load(f_tempFile)

            'delete temp file
            File.Delete(f_tempFile)
            f_tempFile = ""

            'assign active pdf
            f_activePDF = pdf
            f_currentResolution = resolution

            'if get metadata
            If f_getMetaData Then
                ' Metadata is read only when GetMetaData was set before the open, and it comes
                ' from the decrypted copy. Otherwise the fields keep their earlier state,
                ' which is empty after a reset and Nothing before the first one.
                Dim info As New PdfFileInfo(f_currentPDF.ToString)
                f_author = info.Author
                f_title = info.Title
                f_subject = info.Subject
                f_keywords = info.Keywords
                f_creator = info.Creator
                f_creationDate = info.CreationDate
                f_modDate = info.ModDate
                f_producer = info.Producer
                info = Nothing
            End If

            'show the picturebox that holds image
            Panel1.Show()

            ' f_loaded is set last, after the page image is showing. Navigation and almost
            ' every public method check it, so after a failed open they return early. f_stream
            ' False marks f_currentPDF as a file path.
            f_loaded = True
            f_stream = False
            ' Lets the panel repaint with the new page before control returns to the caller.
            Application.DoEvents()

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' open at page pdf file (by path)
    '
    Private Sub OpenAtPage(ByVal pdf As String, ByVal page As Integer, ByVal resolution As Int32)
        'if file is not exist
        If Not File.Exists(pdf) Then Exit Sub

        'if page < 1
        If page < 1 Then Exit Sub

        ' Callers have already range-checked page against f_pages. Page count and metadata are
        ' left untouched. Errors are swallowed, so a failed render keeps the previous image on
        ' screen. SizeMode is not reset, so after zooming each new page is stretched to the
        ' zoomed box size.
        Try
            'save current page
            f_currentPage = page

            'convert page
            Dim convertor As Aspose.Pdf.Kit.PdfConverter
            convertor = New PdfConverter
            convertor.BindPdf(pdf)
            convertor.Resolution = resolution
            convertor.StartPage = page
            convertor.EndPage = page
            convertor.DoConvert()

            'save current page to file
            f_tempFile = f_tempPath & "_tmp_" & UniqueFileName() & ".png"

            'delete temp file
            If File.Exists(f_tempFile) Then File.Delete(f_tempFile)

            'get next page then save
            If convertor.HasNextImage Then
                convertor.GetNextImage(f_tempFile, System.Drawing.Imaging.ImageFormat.Png)
            End If

            convertor = Nothing

            'set autscroll to (0,0)
            Panel1.AutoScrollPosition = New Point(0, 0)

            'load image and show picturebox
            PictureBox1.Load(f_tempFile)
            File.Delete(f_tempFile)
            f_tempFile = ""

            'show picturebox
            Panel1.Show()

            Application.DoEvents()
        Catch : End Try
    End Sub

    '-------------------------------------------------------------
    ' open a pdf file (by stream)
    '
    Public Overloads Function OpenPDF(ByVal pdf As Stream) As Boolean
        Return OpenPDF(pdf, 1, f_currentResolution)
    End Function
    Public Overloads Function OpenPDF(ByVal pdf As Stream, ByVal page As Integer) As Boolean
        Return OpenPDF(pdf, page, f_currentResolution)
    End Function
    ''' <summary>
    ''' No password handling: the stream is bound as it is. f_currentPDF holds the caller's
    ''' stream object itself, so the caller keeps ownership. The stream must stay open for page
    ''' turns, saving, printing and form work, and CloseStream is what closes it.
    ''' </summary>
    Public Overloads Function OpenPDF(ByVal pdf As Stream, ByVal page As Integer, ByVal resolution As Int32) As Boolean
        'if file is not exist
        If pdf Is Nothing Then Return False

        'if page < 1
        If page < 1 Then page = 1

        'if resolution < 0
        If resolution < 1 Then
            If f_currentResolution > 0 Then
                resolution = f_currentResolution
            Else
                resolution = 100
            End If
        End If
        'update resolution
        f_currentResolution = resolution

        'if other file is loaded, clean up
        If f_loaded Then ResetVars()

        Try
            'open file
            Dim pageEditor As Aspose.Pdf.Kit.PdfPageEditor = New Aspose.Pdf.Kit.PdfPageEditor
            pageEditor.BindPdf(pdf)
            'get page quantity 
            f_pages = pageEditor.GetPages()

            'out of page index
            If page > f_pages Then Return False

            pageEditor = Nothing

            f_currentPage = page

            'convert page
            Dim convertor As Aspose.Pdf.Kit.PdfConverter
            convertor = New PdfConverter
            convertor.BindPdf(pdf)
            convertor.Resolution = resolution
            convertor.StartPage = page
            convertor.EndPage = page
            convertor.DoConvert()

            'save current page to file
            f_tempFile = f_tempPath & "_tmp_" & UniqueFileName() & ".png"

            'delete temp file
            If File.Exists(f_tempFile) Then File.Delete(f_tempFile)

            'get next page then save
            If convertor.HasNextImage Then
                convertor.GetNextImage(f_tempFile, System.Drawing.Imaging.ImageFormat.Png)
            End If

            convertor = Nothing

            'set autscroll to (0,0)
            Panel1.AutoScrollPosition = New Point(0, 0)

            'load image to picturebox
            PictureBox1.Load(f_tempFile)

            'delete temp file
            File.Delete(f_tempFile)
            f_tempFile = ""

            'assign active pdf
            f_currentPDF = pdf
            f_activePDF = pdf
            f_currentResolution = resolution

            'if get metadata
            If f_getMetaData Then
                Dim info As PdfFileInfo
                info = New PdfFileInfo(pdf)
                f_author = info.Author
                f_title = info.Title
                f_subject = info.Subject
                f_keywords = info.Keywords
                f_creator = info.Creator
                f_creationDate = info.CreationDate
                f_modDate = info.ModDate
                f_producer = info.Producer
            End If

            'show the picturebox that holds image
            Panel1.Show()

            f_loaded = True
            ' f_stream True sends navigation through OpenAtPageStream. It also makes UnloadPDF
            ' skip the file delete, since f_currentPDF is not a temp file here.
            f_stream = True
            Application.DoEvents()

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' open at page pdf file (by stream)
    '
    Private Sub OpenAtPageStream(ByVal pdf As Stream, ByVal page As Integer, ByVal resolution As Int32)
        'if file is not exist
        If pdf Is Nothing Then Exit Sub

        'if page < 1
        If page < 1 Then Exit Sub

        Try
            'save current page
            f_currentPage = page

            'convert page
            Dim convertor As Aspose.Pdf.Kit.PdfConverter
            convertor = New PdfConverter
            convertor.BindPdf(pdf)
            convertor.Resolution = resolution
            convertor.StartPage = page
            convertor.EndPage = page
            convertor.DoConvert()

            'save current page to file
            f_tempFile = f_tempPath & "_tmp_" & UniqueFileName() & ".png"

            'delete temp file
            If File.Exists(f_tempFile) Then File.Delete(f_tempFile)

            'get next page then save
            If convertor.HasNextImage Then
                convertor.GetNextImage(f_tempFile, System.Drawing.Imaging.ImageFormat.Png)
            End If

            convertor = Nothing

            'set autscroll to (0,0)
            Panel1.AutoScrollPosition = New Point(0, 0)

            'load image and show picturebox
            PictureBox1.Load(f_tempFile)
            File.Delete(f_tempFile)
            f_tempFile = ""

            'show picturebox
            Panel1.Show()

            Application.DoEvents()
        Catch : End Try
    End Sub

    '-------------------------------------------------------------
    ' open a pdf file (from url)
    '
    Public Overloads Function OpenPDFfromURL(ByVal URL As String, ByVal pdf As String) As Boolean
        Return OpenPDFfromURL(URL, pdf, 1, f_currentResolution, f_password)
    End Function
    Public Overloads Function OpenPDFfromURL(ByVal URL As String, ByVal pdf As String, ByVal page As Integer) As Boolean
        Return OpenPDFfromURL(URL, pdf, page, f_currentResolution, f_password)
    End Function
    Public Overloads Function OpenPDFfromURL(ByVal URL As String, ByVal pdf As String, ByVal page As Integer, ByVal resolution As Int32) As Boolean
        Return OpenPDFfromURL(URL, pdf, page, resolution, f_password)
    End Function
    ''' <summary>
    ''' Downloads to the local path pdf first, then continues like the path overload. The
    ''' downloaded file stays where it was saved after loading. Only the decrypted temp copy is
    ''' deleted on reset.
    ''' </summary>
    Public Overloads Function OpenPDFfromURL(ByVal URL As String, ByVal pdf As String, ByVal page As Integer, ByVal resolution As Int32, ByVal password As String) As Boolean
        'if cannot download file
        If Not DownloadFile(URL, pdf) Then Return False

        'if file does not exist
        If Not File.Exists(pdf) Then Return False

        'if page < 1
        If page < 1 Then page = 1

        'if resolution < 0
        If resolution < 1 Then
            If f_currentResolution > 0 Then
                resolution = f_currentResolution
            Else
                resolution = 100
            End If
        End If
        'update resolution
        f_currentResolution = resolution

        'if password is Nothing
        If password Is Nothing Then
            'use old password
            If f_password Is Nothing Then
                password = ""
            Else
                password = f_password
            End If
        End If
        'update password
        f_password = password

        'if other file is loaded, clean up
        If f_loaded Then ResetVars()

        Try
            'check pdf file if it is enable with password
            Dim pageEditor As Aspose.Pdf.Kit.PdfPageEditor
            If password.Length > 0 Then
                f_pages = GetTotalPages(pdf)
            Else
                pageEditor = New Aspose.Pdf.Kit.PdfPageEditor
                pageEditor.BindPdf(pdf)
                'get page quantity 
                f_pages = pageEditor.GetPages()
                pageEditor = Nothing

            End If

            'out of page index
            If page > f_pages Then Return False

            f_currentPage = page

            'get a temporary file name of the pdf
            f_currentPDF = f_tempPath & "_tmp_" & UniqueFileName() & ".pdf"
            If File.Exists(f_currentPDF) Then File.Delete(f_currentPDF)

            Dim pdfSecurity As Aspose.Pdf.Kit.PdfFileSecurity = New Aspose.Pdf.Kit.PdfFileSecurity(pdf, f_currentPDF)

            If password Is Nothing Then
                'remove password if any from file
                pdfSecurity.DecryptFile(String.Empty)
            Else
                pdfSecurity.DecryptFile(password)
            End If

            'convert page
            Dim convertor As Aspose.Pdf.Kit.PdfConverter
            convertor = New PdfConverter
            convertor.BindPdf(f_currentPDF)
            convertor.Resolution = resolution
            convertor.StartPage = page
            convertor.EndPage = page
            convertor.DoConvert()

            'save current page to file
            f_tempFile = f_tempPath & "_tmp_" & UniqueFileName() & ".png"

            'delete temp file
            If File.Exists(f_tempFile) Then File.Delete(f_tempFile)

            'get next page then save
            If convertor.HasNextImage Then
                convertor.GetNextImage(f_tempFile, System.Drawing.Imaging.ImageFormat.Png)
            End If

            convertor = Nothing

            'set autscroll to (0,0)
            Panel1.AutoScrollPosition = New Point(0, 0)

            'load image to picturebox
            PictureBox1.Load(f_tempFile)

            'delete temp file
            File.Delete(f_tempFile)
            f_tempFile = ""

            'assign active pdf
            f_activePDF = pdf
            f_currentResolution = resolution

            'if get metadata
            If f_getMetaData Then
                Dim info As PdfFileInfo
                info = New PdfFileInfo(f_currentPDF.ToString)
                f_author = info.Author
                f_title = info.Title
                f_subject = info.Subject
                f_keywords = info.Keywords
                f_creator = info.Creator
                f_creationDate = info.CreationDate
                f_modDate = info.ModDate
                f_producer = info.Producer
            End If

            'show the picturebox that holds image
            Panel1.Show()

            f_loaded = True
            f_stream = False
            Application.DoEvents()

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' download file from url to local filepath
    '
    Public Function DownloadFile(ByVal URL As String, ByVal localFile As String) As Boolean
        Dim wc As New System.Net.WebClient()
        Try
            ' Any failure, such as a bad URL, a network error or an unwritable local path, is
            ' reported only as False.
            wc.DownloadFile(URL, localFile)
            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' go to last page of pdf file
    '
    Public Sub LastPage()
        'if pdf file is  not loaded
        If Not f_loaded Then Exit Sub

        'if already viewed last page
        If f_currentPage = f_pages Then
            Exit Sub
        End If

        'update page
        f_currentPage = f_pages

        'check if it is stream
        If f_stream Then
            'open current page
            OpenAtPageStream(f_currentPDF, f_currentPage, f_currentResolution)
        Else
            'open current page
            OpenAtPage(f_currentPDF, f_currentPage, f_currentResolution)
        End If
    End Sub

    '-------------------------------------------------------------
    ' go to first page of pdf file
    '
    Public Sub FirstPage()
        'if pdf file is  not loaded
        If Not f_loaded Then Exit Sub

        'if already viewed first page
        If f_currentPage = 1 Then
            Exit Sub
        End If

        'update page
        f_currentPage = 1

        'check if it is stream
        If f_stream Then
            'open current page
            OpenAtPageStream(f_currentPDF, f_currentPage, f_currentResolution)
        Else
            'open current page
            OpenAtPage(f_currentPDF, f_currentPage, f_currentResolution)
        End If
    End Sub

    '-------------------------------------------------------------
    ' go to next page of pdf file
    '
    Public Sub NextPage()
        'if pdf file is  not loaded
        If Not f_loaded Then Exit Sub

        'if already viewed last page
        If f_currentPage = f_pages Then
            Exit Sub
        End If

        'update page
        f_currentPage = f_currentPage + 1

        'check if it is stream
        If f_stream Then
            'open current page
            OpenAtPageStream(f_currentPDF, f_currentPage, f_currentResolution)
        Else
            'open current page
            OpenAtPage(f_currentPDF, f_currentPage, f_currentResolution)
        End If
    End Sub

    '-------------------------------------------------------------
    ' go to previous page of pdf file
    '
    Public Sub PreviousPage()
        'if pdf file is  not loaded
        If Not f_loaded Then Exit Sub

        'if already viewed first page
        If f_currentPage = 1 Then
            Exit Sub
        End If

        'update page
        f_currentPage = f_currentPage - 1

        'check if it is stream
        If f_stream Then
            'open current page
            OpenAtPageStream(f_currentPDF, f_currentPage, f_currentResolution)
        Else
            'open current page
            OpenAtPage(f_currentPDF, f_currentPage, f_currentResolution)
        End If
    End Sub

    '-------------------------------------------------------------
    ' get/set current page number
    '
    Public Property Page() As Integer
        Get
            Return f_currentPage
        End Get
        Set(ByVal Value As Integer)
            'if pdf file is loaded
            If f_loaded Then
                'if page value is current page
                If Value = f_currentPage Then Exit Property

                ' Out-of-range values are ignored without any error, and setting the current
                ' page again does nothing. Rendering uses f_currentResolution, so a changed
                ' Resolution takes effect on the next page turn without reopening.
                If Value > 0 AndAlso Value <= f_pages Then
                    'set current page
                    f_currentPage = Value

                    'check if it is stream
                    If f_stream Then
                        'open page
                        OpenAtPageStream(f_currentPDF, f_currentPage, f_currentResolution)
                    Else
                        'open page
                        OpenAtPage(f_currentPDF, f_currentPage, f_currentResolution)
                    End If
                End If
            End If
        End Set
    End Property

    '-------------------------------------------------------------
    ' get/set page position to new position
    '
    Public Property PagePosition() As Point
        Get
            Return Panel1.AutoScrollPosition
        End Get
        Set(ByVal Value As Point)
            'if pdf file is  not loaded
            If Not f_loaded Then Exit Property

            Panel1.AutoScrollPosition = Value
        End Set
    End Property

    '-------------------------------------------------------------
    ' get number of pages
    '
    Public ReadOnly Property Pages() As Integer
        Get
            Return f_pages
        End Get
    End Property

    '-------------------------------------------------------------
    ' get/set resolution of pdf file when load
    '
    Public Property Resolution() As Int32
        Get
            Return f_currentResolution
        End Get
        Set(ByVal Value As Int32)
            ' Stored unchecked. OpenPDF replaces a value below 1 with the last good one or
            ' 100, but page turns pass the stored value straight to the converter.
            f_currentResolution = Value
        End Set
    End Property

    '-------------------------------------------------------------
    ' get/set password of pdf file when load
    '
    Public Property Password() As String
        Get
            Return f_password
        End Get
        Set(ByVal Value As String)
            ' Used as the default whenever an OpenPDF or OpenPDFfromURL overload passes no
            ' password.
            f_password = Value
        End Set
    End Property

    '-------------------------------------------------------------
    ' get current pdf file has been loaded
    '
    Public ReadOnly Property ActivePDF() As Object
        Get
            Return f_activePDF
        End Get
    End Property

    '-------------------------------------------------------------
    ' get/set metadata to about metadata of pdf file
    '
    Public Property GetMetaData() As Boolean
        Get
            Return f_getMetaData
        End Get
        Set(ByVal Value As Boolean)
            ' Must be set before OpenPDF. Changing it later neither reads nor clears the
            ' fields until the next open.
            f_getMetaData = Value
        End Set
    End Property

    '-------------------------------------------------------------
    ' get author of pdf file
    '
    Public ReadOnly Property Author() As String
        Get
            Return f_author
        End Get
    End Property

    '-------------------------------------------------------------
    ' get title of pdf file
    '
    Public ReadOnly Property Title() As String
        Get
            Return f_title
        End Get
    End Property

    '-------------------------------------------------------------
    ' get subject of pdf file
    '
    Public ReadOnly Property Subject() As String
        Get
            Return f_subject
        End Get
    End Property

    '-------------------------------------------------------------
    ' get keywords of pdf file
    '
    Public ReadOnly Property Keywords() As String
        Get
            Return f_keywords
        End Get
    End Property

    '-------------------------------------------------------------
    ' get creator of pdf file
    '
    Public ReadOnly Property Creator() As String
        Get
            Return f_creator
        End Get
    End Property

    '-------------------------------------------------------------
    ' get creation date of pdf file
    '
    Public ReadOnly Property CreationDate() As String
        Get
            Return f_creationDate
        End Get
    End Property

    '-------------------------------------------------------------
    ' get modification date of pdf file
    '
    Public ReadOnly Property ModDate() As String
        Get
            Return f_modDate
        End Get
    End Property

    '-------------------------------------------------------------
    ' get producer of pdf file
    '
    Public ReadOnly Property Producer() As String
        Get
            Return f_producer
        End Get
    End Property

    '-------------------------------------------------------------
    ' get/set temporary path of images
    '
    Public Property TempPath() As String
        Get
            Return f_tempPath
        End Get
        Set(ByVal Value As String)
            ' The path is joined to file names with no separator, so it should end in a
            ' backslash. Example: "C:\Temp" gives "C:\Temp_tmp_42.png" beside the folder
            ' instead of inside it. A new path applies only to later temp files, and the
            ' constructor's PNG cleanup ran on the old one. The instance whose Dispose brings
            ' the shared counter to zero deletes its own temp folder recursively, with
            ' everything in it.
            If Directory.Exists(Value) Then
                f_tempPath = Value
            Else
                Try
                    Directory.CreateDirectory(Value)
                    f_tempPath = Value
                Catch
                    ' A folder that cannot be made leaves the previous path in use.
                End Try
            End If
        End Set
    End Property

    '-------------------------------------------------------------
    ' check to see if pdf file requires a password (by path)
    '
    Public Function HasPassword(ByVal pdf As String) As Boolean
        'if file is not exist
        If Not File.Exists(pdf) Then Return False

        Dim pageEditor As Aspose.Pdf.Kit.PdfPageEditor = New Aspose.Pdf.Kit.PdfPageEditor
        Try
            pageEditor.BindPdf(pdf)
            'get page quantity 
            pageEditor.GetPages()
            Return False
        Catch ex As Exception
            ' Any bind or page-count failure except a file-in-use message counts as password
            ' protected. A damaged or non-PDF file therefore also returns True. A missing file
            ' returns False.
            If ex.Message.StartsWith("The process cannot access the file") Then
                Return False
            Else
                Return True
            End If
        End Try
    End Function

    '-------------------------------------------------------------
    ' check to see if pdf file requires a password (by stream)
    '
    Public Function HasPassword(ByVal pdf As Stream) As Boolean
        'if file is not exist
        If pdf Is Nothing Then Return False

        Dim pageEditor As Aspose.Pdf.Kit.PdfPageEditor = New Aspose.Pdf.Kit.PdfPageEditor
        Try
            pageEditor.BindPdf(pdf)
            'get page quantity 
            pageEditor.GetPages()
            Return False
        Catch ex As Exception
            If ex.Message.StartsWith("The process cannot access the file") Then
                Return False
            Else
                Return True
            End If
        End Try
    End Function


    '-------------------------------------------------------------
    ' get if a pdf file loaded or not
    ' 
    Public ReadOnly Property IsLoaded() As Boolean
        Get
            Return f_loaded
        End Get
    End Property

    '-------------------------------------------------------------
    ' get if current loaded pdf file is a stream or not
    ' 
    Public ReadOnly Property IsStream() As Boolean
        Get
            Return f_stream
        End Get
    End Property

    '-------------------------------------------------------------
    ' remove a stream pdf
    ' 
    Public Sub CloseStream()
        ' Closes the caller's stream and drops the reference. f_loaded and f_stream keep their
        ' values. For a file document this does nothing.
        If Not f_loaded Then Exit Sub

        If f_stream Then
            'close stream
            f_currentPDF.Close()
            f_currentPDF = Nothing
        End If
    End Sub

    '-------------------------------------------------------------
    ' get or set border style of image with Windows.Forms.BorderStyle
    '
    Public Property Border() As System.Windows.Forms.BorderStyle
        Get
            Return f_pageBorder
        End Get
        Set(ByVal Value As System.Windows.Forms.BorderStyle)
            ' set picturebox value = PictureBox1.BorderStyle
            If Value = -1 Then Exit Property

            f_pageBorder = Value
            PictureBox1.BorderStyle = Value
        End Set
    End Property

#End Region

#Region "MISC METHODS"

    '-------------------------------------------------------------
    ' save a pdf page to an image file
    '
    Public Overloads Function SavePageAsImage(ByVal fileName As String) As Boolean
        Return SavePageAsImage(fileName, f_currentPage, System.Drawing.Imaging.ImageFormat.Png, 150)
    End Function
    Public Overloads Function SavePageAsImage(ByVal fileName As String, ByVal pageNumber As Integer) As Boolean
        Return SavePageAsImage(fileName, pageNumber, System.Drawing.Imaging.ImageFormat.Png, 150)
    End Function
    Public Overloads Function SavePageAsImage(ByVal fileName As String, ByVal pageNumber As Integer, ByVal format As System.Drawing.Imaging.ImageFormat) As Boolean
        Return SavePageAsImage(fileName, pageNumber, format, 150)
    End Function
    Public Overloads Function SavePageAsImage(ByVal fileName As String, ByVal pageNumber As Integer, ByVal format As System.Drawing.Imaging.ImageFormat, ByVal resolution As Integer) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if wrong page number
        If pageNumber > f_pages Then Return False

        'if not set page number
        If pageNumber < 1 Then
            ' 0 or a negative number means the current page. The upper-bound check above runs
            ' first, so only values above Pages are rejected.
            pageNumber = f_currentPage
        End If

        'if not set resolution
        If resolution < 1 OrElse resolution > 600 Then
            ' Resolutions outside 1..600 become 150 rather than being clipped, so 700 gives
            ' 150, not 600. SaveAsTIFF, SaveAsTIFFClassF, Print and PrintPages use the same
            ' rule.
            resolution = 150
        End If

        Try
            'convert page
            Dim convertor As Aspose.Pdf.Kit.PdfConverter
            convertor = New PdfConverter
            convertor.BindPdf(f_currentPDF)
            convertor.Resolution = resolution
            convertor.StartPage = pageNumber
            convertor.EndPage = pageNumber
            convertor.DoConvert()

            'delete temp file
            If File.Exists(fileName) Then File.Delete(fileName)

            'get next page then save
            If convertor.HasNextImage Then
                convertor.GetNextImage(fileName, format)
            End If

            convertor = Nothing

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' save a pdf page to a text file
    '
    Public Overloads Function SavePageAsText(ByVal fileName As String) As Boolean
        Return SavePageAsText(fileName, 0, 0)
    End Function
    Public Overloads Function SavePageAsText(ByVal fileName As String, ByVal pageNumber As Integer) As Boolean
        Return SavePageAsText(fileName, pageNumber, 0)
    End Function
    Public Overloads Function SavePageAsText(ByVal fileName As String, ByVal pageNumber As Integer, ByVal textMode As Integer) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if wrong page number
        If pageNumber > f_pages Then Return False

        'if not set page number
        If pageNumber < 1 Then
            pageNumber = f_currentPage
        End If

        'if not set text mode
        If textMode < 0 OrElse textMode > 1 Then
            ' Only text modes 0 and 1 are accepted, and anything else becomes 0.
            textMode = 0
        End If

        Try
            Dim extractor As New Aspose.Pdf.Kit.PdfExtractor
            extractor.StartPage = pageNumber
            extractor.EndPage = pageNumber
            extractor.ExtractTextMode = textMode
            extractor.BindPdf(f_currentPDF)
            extractor.ExtractText()

            'delete temp file
            If File.Exists(fileName) Then File.Delete(fileName)

            ' StartPage and EndPage are equal, so at most one page of text is written to
            ' fileName.
            Do While extractor.HasNextPageText()
                extractor.GetNextPageText(fileName)
            Loop

            extractor = Nothing
            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' save the whole pdf file to a text file
    '
    Public Overloads Function SaveAsText(ByVal fileName As String) As Boolean
        Return SaveAsText(fileName, 0)
    End Function
    Public Overloads Function SaveAsText(ByVal fileName As String, ByVal textMode As Integer) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim extractor As New Aspose.Pdf.Kit.PdfExtractor
            ' Unlike SavePageAsText, textMode is passed to the extractor unchecked here.
            extractor.ExtractTextMode = textMode
            extractor.BindPdf(f_currentPDF)
            extractor.ExtractText()
            extractor.GetText(fileName)
            extractor = Nothing
            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' save the whole pdf file to a TIFF
    '
    Public Overloads Function SaveAsTIFF(ByVal fileName As String) As Boolean
        Return SaveAsTIFF(fileName, 150)
    End Function
    Public Overloads Function SaveAsTIFF(ByVal fileName As String, ByVal resolution As Integer) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if not set resolution
        If resolution < 1 OrElse resolution > 600 Then
            resolution = 150
        End If

        Try
            'convert
            Dim convertor As Aspose.Pdf.Kit.PdfConverter
            convertor = New PdfConverter
            convertor.BindPdf(f_currentPDF)
            convertor.Resolution = resolution
            ' No page range is set, so every page goes into the TIFF.
            convertor.DoConvert()

            'save to tiff file
            convertor.SaveAsTIFF(fileName)

            convertor = Nothing

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' save images of the whole pdf file adhere to class F standard (international facsimile standard)
    '
    Public Function SaveAsTIFFClassF(ByVal fileName As String, ByVal resolution As Integer, ByVal resolutionX As Integer, ByVal resolutionY As Integer) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if not set resolution
        If resolution < 1 OrElse resolution > 600 Then
            resolution = 150
        End If

        Try
            'convert
            Dim convertor As Aspose.Pdf.Kit.PdfConverter
            convertor = New PdfConverter
            convertor.BindPdf(f_currentPDF)
            convertor.Resolution = resolution
            convertor.DoConvert()

            'save to tiff file
            convertor.SaveAsTIFFClassF(fileName, resolutionX, resolutionY)

            convertor = Nothing

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' print pdf file with API
    '
    Public Overloads Function PrintWithAPI() As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if pdf file is a stream
        If f_stream Then Return False

        Return PrintWithAPI(f_currentPDF)
    End Function
    Public Overloads Function PrintWithAPI(ByVal file As String) As Boolean
        On Error Resume Next
        Dim lReturnValue As Int32

        ' The "print" verb hands the file to whatever application the system associates with
        ' it. Return values of 32 or below are Win32 error codes. If the call itself fails, On
        ' Error Resume Next leaves the result at 0, which reports False. For a loaded document
        ' this prints the decrypted temp copy.
        lReturnValue = ShellExecute(0, "print", file, Nothing, Nothing, 1)
        If lReturnValue <= 32 Then Return False

        Return True
    End Function

    '-------------------------------------------------------------
    ' print pdf file with overloads
    'resolution: int32        : set the resolution to print
    'showPrintPageDialog : bool : stating whether to show the print page dialog or not
    'autoResize          : bool : stating whether the output shoud be automatically resized or not
    'autoRotate          : bool : stating whether pages should be rotated to print more pages per sheet or not
    'showPrintDialog     : bool : if set to true, shows the print dialog which allows users to select printer and setup required printer settings
    Public Function Print(ByVal resolution As Int32, ByVal showPrintPageDialog As Boolean, ByVal autoResize As Boolean, ByVal autoRotate As Boolean, ByVal showPrintDialog As Boolean) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if not set resolution
        If resolution < 1 OrElse resolution > 600 Then
            resolution = 150
        End If

        Dim viewer As Aspose.Pdf.Kit.PdfViewer = Nothing
        Try
            viewer = New Aspose.Pdf.Kit.PdfViewer

            viewer.Resolution = resolution
            viewer.PrintPageDialog = showPrintPageDialog
            viewer.AutoResize = autoResize
            viewer.AutoRotate = autoRotate

            'print pdf
            If showPrintDialog Then
                ' With the printer dialog, every document is opened with OpenPdfFile, whatever
                ' its size.
                viewer.OpenPdfFile(f_currentPDF)
                viewer.PrintDocumentWithSetup()
            Else
                ' A String here is a file path. Files over 3 * 1024 * 1024 = 3,145,728 bytes
                ' go through PrintLargePdf. Smaller files and stream documents are opened and
                ' printed whole.
                If VarType(f_currentPDF) = VariantType.String Then
                    If FileLen(f_currentPDF) > 3 * 1024 * 1024 Then
                        viewer.PrintLargePdf(f_currentPDF)
                    Else
                        viewer.OpenPdfFile(f_currentPDF)
                        viewer.PrintDocument()
                    End If
                Else
                    viewer.OpenPdfFile(f_currentPDF)
                    viewer.PrintDocument()
                End If
            End If

            Return True
        Catch
            Return False
        Finally
            If viewer IsNot Nothing Then viewer.ClosePdfFile()
        End Try
    End Function

    '-------------------------------------------------------------
    ' print range of pages of pdf file
    '
    Public Function PrintPages(ByVal fromPage As Integer, ByVal toPage As Integer, ByVal resolution As Integer) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if not set resolution
        If resolution < 1 OrElse resolution > 600 Then
            resolution = 150
        End If

        Dim viewer As Aspose.Pdf.Kit.PdfViewer = Nothing
        Try
            viewer = New Aspose.Pdf.Kit.PdfViewer

            viewer.Resolution = resolution
            viewer.AutoResize = True
            viewer.AutoRotate = True

            Dim ps As PrinterSettings

            ps = New PrinterSettings


            ' A new PrinterSettings targets the system default printer. The page range is
            ' passed unchecked against Pages.
            ps.FromPage = fromPage
            ps.ToPage = toPage

            viewer.OpenPdfFile(f_currentPDF)

            'print pdf
            viewer.PrintDocumentWithSettings(ps)

            Return True
        Catch
            Return False
        Finally
            If viewer IsNot Nothing Then viewer.ClosePdfFile()
        End Try
    End Function

    '-------------------------------------------------------------
    ' extract page(s) from pdf file (save to disk with physical file)
    ' or stream
    '
    Public Overloads Function ExtractPages(ByVal startPage As Integer, ByVal endPage As Integer, ByVal outputPDF As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if page < 1
        If startPage < 1 Then startPage = 1

        'if page < 1
        If endPage < 1 Then endPage = f_pages

        'out of page index
        If startPage > f_pages OrElse endPage > f_pages Then Return False

        'check if startPage > endPage
        If startPage > endPage Then Return False

        ' A start below 1 means page 1, and an end below 1 means the last page, so (0, 0)
        ' extracts the whole document. A reversed pair or a page above Pages returns False.
        ' Example with 10 pages: (3, 0) extracts pages 3 to 10, and (8, 5) fails.
        Try
            Dim editor As New Aspose.Pdf.Kit.PdfFileEditor

            'delete exist file
            If File.Exists(outputPDF) Then File.Delete(outputPDF)

            editor.Extract(f_currentPDF, startPage, endPage, outputPDF)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Overloads Function ExtractPages(ByVal startPage As Integer, ByVal endPage As Integer, ByVal outputPDF As Stream) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if page < 1
        If startPage < 1 Then startPage = 1

        'if page < 1
        If endPage < 1 Then endPage = f_pages

        'out of page index
        If startPage > f_pages OrElse endPage > f_pages Then Return False

        'check if startPage > endPage
        If startPage > endPage Then Return False

        Try
            Dim editor As New Aspose.Pdf.Kit.PdfFileEditor

            ' Writes into the caller's stream. Unlike the path overload, nothing is deleted
            ' first.
            editor.Extract(f_currentPDF, startPage, endPage, outputPDF)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' stamp content of watermark file PDF on current PDF with specific rotate, page, origin
    '
    Public Overloads Function StampWithWatermark(ByVal watermarkFile As String, ByVal outFile As String) As Boolean
        Return StampWithWatermark(watermarkFile, 0, 1, outFile, 0, 0, Nothing)
    End Function
    Public Overloads Function StampWithWatermark(ByVal watermarkFile As String, ByVal watermarkFileRotation As Integer, ByVal watermarkFileOpacity As Single, ByVal outFile As String, ByVal originX As Integer, ByVal originY As Integer, ByVal pageArray As Array) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if watermark file is not exist
        If Not File.Exists(watermarkFile) Then Return False

        'if an invalid rotation is given
        If watermarkFileRotation < 0 OrElse watermarkFileRotation > 360 Then
            ' A rotation outside 0..360 becomes 0, and 360 itself is kept.
            watermarkFileRotation = 0
        End If

        'if an invalid opacity is given
        If watermarkFileOpacity = 0 Then
            ' Both 0 and anything outside 0..1 become 1, so a stamp cannot be made fully
            ' transparent. A value such as 0.5 is kept as given.
            watermarkFileOpacity = 1
        ElseIf watermarkFileOpacity < 0 OrElse watermarkFileOpacity > 1 Then
            watermarkFileOpacity = 1
        End If

        'if an invalid origin x value is given
        If originX < 0 Then
            originX = 0
        End If
        'if an invalid origin y value is given
        If originY < 0 Then
            originY = 0
        End If

        Try
            'open pdf
            Dim info As Aspose.Pdf.Kit.PdfFileInfo
            Dim watermarkedFile As String = f_currentPDF
            info = New Aspose.Pdf.Kit.PdfFileInfo(watermarkedFile)

            Dim stamp As Aspose.Pdf.Kit.Stamp
            If watermarkFile.Length > 0 Then
                stamp = New Aspose.Pdf.Kit.Stamp
                stamp.BindImage(watermarkFile)
                stamp.Rotation = watermarkFileRotation
                If originX = 0 AndAlso originY = 0 Then
                    ' An origin of (0, 0) selects the default: a third of page 1's width and
                    ' height, used for every stamped page. Example: a 612 x 792 page puts the
                    ' stamp at (204, 264). Negative coordinates were raised to 0 above, so
                    ' (-5, -5) also selects the default, while (0, 5) is kept as given.
                    stamp.SetOrigin(info.GetPageWidth(1) / 3, info.GetPageHeight(1) / 3)
                Else
                    stamp.SetOrigin(originX, originY)
                End If
                If pageArray IsNot Nothing Then
                    ' A Nothing pageArray leaves Stamp.Pages unset, so the library's own page
                    ' selection applies.
                    stamp.Pages = pageArray
                End If
                stamp.Opacity = watermarkFileOpacity
            End If

            ' The stamped result goes only to outFile. The displayed page and f_currentPDF are
            ' unchanged, so the stamp does not appear in the viewer.
            Dim pdfStamp As Aspose.Pdf.Kit.PdfFileStamp = New Aspose.Pdf.Kit.PdfFileStamp(watermarkedFile, outFile)
            If watermarkFile.Length > 0 Then
                pdfStamp.AddStamp(stamp)
            End If

            pdfStamp.Close()

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' stamp image on current PDF file as background with specific rotate, page, origin
    '
    Public Overloads Function StampWithBackgroundImage(ByVal backgroundFile As String, ByVal outFile As String) As Boolean
        Return StampWithBackgroundImage(backgroundFile, 0, 1, outFile, Nothing)
    End Function
    Public Overloads Function StampWithBackgroundImage(ByVal backgroundFile As String, ByVal backgroundFileRotation As Integer, ByVal backgroundFileOpacity As Single, ByVal outFile As String, ByVal pageArray As Array) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if watermark file is not exist
        If Not File.Exists(backgroundFile) Then Return False

        'if an invalid rotation is given
        If backgroundFileRotation < 0 OrElse backgroundFileRotation > 360 Then
            backgroundFileRotation = 0
        End If

        'if an invalid opacity is given
        If backgroundFileOpacity = 0 Then
            backgroundFileOpacity = 1
        ElseIf backgroundFileOpacity < 0 OrElse backgroundFileOpacity > 1 Then
            backgroundFileOpacity = 1
        End If

        Try
            Dim watermarkedFile As String = f_currentPDF
            Dim info As Aspose.Pdf.Kit.PdfFileInfo
            info = New Aspose.Pdf.Kit.PdfFileInfo(watermarkedFile)

            Dim stamp As Aspose.Pdf.Kit.Stamp
            If backgroundFile.Length > 0 Then
                stamp = New Aspose.Pdf.Kit.Stamp
                stamp.BindImage(backgroundFile)
                stamp.Rotation = backgroundFileRotation
                ' Marks the image as a background stamp. Unlike the watermark overload, this
                ' one takes no origin.
                stamp.IsBackground = True
                stamp.Opacity = backgroundFileOpacity
                If pageArray IsNot Nothing Then
                    stamp.Pages = pageArray
                End If
            End If

            Dim pdfStamp As Aspose.Pdf.Kit.PdfFileStamp = New Aspose.Pdf.Kit.PdfFileStamp(watermarkedFile, outFile)
            If backgroundFile.Length > 0 Then
                pdfStamp.AddStamp(stamp)
            End If

            pdfStamp.Close()

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' stamp text on current PDF file with specific rotate, page, origin
    '
    Public Function StampWithText(ByVal text As String, ByVal fontColor As Color, ByVal fontName As String, ByVal fontSize As Single, ByVal textRotation As Integer, ByVal textOpacity As Single, ByVal outFile As String, ByVal originX As Integer, ByVal originY As Integer, ByVal pageArray As Array) As Boolean
        'if text is empty
        If text.Length = 0 Then Return False

        'if an invalid font size is given
        If fontSize < 1 Then fontSize = 12

        'if an invalid font is given
        If fontName.Length = 0 Then fontName = "Helvetica"

        'if an invalid rotation is given
        If textRotation < 0 OrElse textRotation > 360 Then
            textRotation = 0
        End If

        'if an invalid opacity is given
        If textOpacity = 0 Then
            textOpacity = 1
        ElseIf textOpacity < 0 OrElse textOpacity > 1 Then
            textOpacity = 1
        End If

        'if an invalid origin x value is given
        If originX < 0 Then
            originX = 0
        End If
        'if an invalid origin y value is given
        If originY < 0 Then
            originY = 0
        End If

        Try
            ' Text is written with WinAnsi encoding in the named font. An empty font name
            ' became Helvetica and a size below 1 became 12 above. Empty text has already
            ' returned False.
            Dim stampText = New Aspose.Pdf.Kit.FormattedText(text, fontColor, fontName, Aspose.Pdf.Kit.EncodingType.Winansi, False, fontSize)

            Dim watermarkedFile As String = f_currentPDF

            'get pdf info for information extract
            Dim info As Aspose.Pdf.Kit.PdfFileInfo
            info = New Aspose.Pdf.Kit.PdfFileInfo(watermarkedFile)

            Dim stamp As Aspose.Pdf.Kit.Stamp
            Dim pdfStamp As Aspose.Pdf.Kit.PdfFileStamp

            'add to temp PDF
            stamp = New Aspose.Pdf.Kit.Stamp
            stamp.BindLogo(stampText)
            stamp.Rotation = textRotation
            'set the origin of the stamp
            If originX = 0 AndAlso originY = 0 Then
                stamp.SetOrigin(info.GetPageWidth(1) / 3, info.GetPageHeight(1) / 3)
            Else
                stamp.SetOrigin(originX, originY)
            End If
            stamp.Opacity = textOpacity
            If pageArray IsNot Nothing Then
                stamp.Pages = pageArray
            End If

            'add stamp to PDF file
            pdfStamp = New Aspose.Pdf.Kit.PdfFileStamp(watermarkedFile, outFile)
            pdfStamp.AddStamp(stamp)
            pdfStamp.Close()

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' import fields to pdf file from FDF file
    '
    Public Overloads Function ImportFieldsFromFDF(ByVal fdfFile As String, ByVal outFile As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            ' The source file is opened with FileMode.Open, so it must exist. The merged form
            ' is written to outFile by Save, and f_currentPDF is left as it was.
            Using fs As New FileStream(fdfFile, FileMode.Open)
                'import fields from fdf file
                form.ImportFdf(fs)
                form.Save()
            End Using

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function ImportFieldsFromFDF(ByVal fdfFile As Stream, ByVal outFile As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            'import fields from fdf file
            form.ImportFdf(fdfFile)
            form.Save()
            ' Stream overloads close the caller's input stream after saving, so that stream
            ' cannot be reused afterwards.
            fdfFile.Close()

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function ImportFieldsFromFDF(ByVal fdfFile As String, ByVal outFile As Stream) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            Using fs As New FileStream(fdfFile, FileMode.Open)
                'import fields from fdf file
                form.ImportFdf(fs)
                form.Save()
            End Using

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function ImportFieldsFromFDF(ByVal fdfFile As Stream, ByVal outFile As Stream) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            'import fields from fdf file
            form.ImportFdf(fdfFile)
            form.Save()
            fdfFile.Close()

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' import fields to pdf file from XML file
    '
    Public Overloads Function ImportFieldsFromXML(ByVal xmlFile As String, ByVal outFile As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            Using fs As New FileStream(xmlFile, FileMode.Open)
                'import fields from xml file
                form.ImportXml(fs)
                form.Save()
            End Using

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function ImportFieldsFromXML(ByVal xmlFile As Stream, ByVal outFile As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            'import fields from xml file
            form.ImportXml(xmlFile)
            form.Save()
            xmlFile.Close()

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function ImportFieldsFromXML(ByVal xmlFile As String, ByVal outFile As Stream) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            Using fs As New FileStream(xmlFile, FileMode.Open)
                'import fields from xml file
                form.ImportXml(fs)
                form.Save()
            End Using

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function ImportFieldsFromXML(ByVal xmlFile As Stream, ByVal outFile As Stream) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            'import fields from xml file
            form.ImportXml(xmlFile)
            form.Save()
            xmlFile.Close()

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' import fields to pdf file from XFDF file
    '
    Public Overloads Function ImportFieldsFromXFDF(ByVal xfdfFile As String, ByVal outFile As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            Using fs As New FileStream(xfdfFile, FileMode.Open)
                'import fields from xfdf file
                form.ImportXfdf(fs)
                form.Save()
            End Using

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function ImportFieldsFromXFDF(ByVal xfdfFile As Stream, ByVal outFile As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            'import fields from xfdf file
            form.ImportXfdf(xfdfFile)
            form.Save()
            xfdfFile.Close()

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function ImportFieldsFromXFDF(ByVal xfdfFile As String, ByVal outFile As Stream) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            Using fs As New FileStream(xfdfFile, FileMode.Open)
                'import fields from xfdf file
                form.ImportXfdf(fs)
                form.Save()
            End Using

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function ImportFieldsFromXFDF(ByVal xfdfFile As Stream, ByVal outFile As Stream) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            'import fields from xfdf file
            form.ImportXfdf(xfdfFile)
            form.Save()
            xfdfFile.Close()

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' export fields from pdf file to FDF file
    '
    Public Overloads Function ExportFieldsToFDF(ByVal outFile As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream))
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF))
            End If

            ' FileMode.Create overwrites an existing file at outFile.
            Using fs As New FileStream(outFile, FileMode.Create)
                'export fields to fdf file
                form.ExportFdf(fs)
            End Using

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function ExportFieldsToFDF(ByVal outFile As Stream) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream))
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF))
            End If

            'export fields to fdf file
            form.ExportFdf(outFile)
            ' Closes the caller's output stream once the export is written.
            outFile.Close()

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' export fields from pdf file to XML file
    '
    Public Overloads Function ExportFieldsToXML(ByVal outFile As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream))
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF))
            End If

            Using fs As New FileStream(outFile, FileMode.Create)
                'export fields to xml file
                form.ExportXml(fs)
            End Using

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function ExportFieldsToXML(ByVal outFile As Stream) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream))
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF))
            End If

            'export fields to xml file
            form.ExportXml(outFile)
            outFile.Close()

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' export fields from pdf file to XFDF file
    '
    Public Overloads Function ExportFieldsToXFDF(ByVal outFile As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream))
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF))
            End If

            Using fs As New FileStream(outFile, FileMode.Create)
                'export fields to xfdf file
                form.ExportXfdf(fs)
            End Using

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function ExportFieldsToXFDF(ByVal outFile As Stream) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim form As Aspose.Pdf.Kit.Form
            'create form
            If f_stream Then
                form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream))
            Else
                form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF))
            End If

            'export fields to xfdf file
            form.ExportXfdf(outFile)
            outFile.Close()

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' encrypt a pdf file with owner, new user password, new owner and encryption level
    '
    Public Overloads Function SetPassword(ByVal outFile As String, ByVal ownerPassword As String, ByVal newUserPassword As String, ByVal newOwnerPassword As String, ByVal use128bitEncryption As Boolean) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim pdfSecurity As Aspose.Pdf.Kit.PdfFileSecurity = New Aspose.Pdf.Kit.PdfFileSecurity(f_currentPDF, outFile)
            If use128bitEncryption Then
                ' With use128bitEncryption, the output is encrypted allowing every document
                ' privilege. Otherwise the three-argument overload applies the library's
                ' defaults. Only outFile receives the passwords, and the loaded document is
                ' not changed.
                pdfSecurity.ChangePassword(ownerPassword, newUserPassword, newOwnerPassword, Aspose.Pdf.Kit.DocumentPrivilege.AllowAll, True)
            Else
                pdfSecurity.ChangePassword(ownerPassword, newUserPassword, newOwnerPassword)
            End If

            Return True
        Catch
            Return False
        End Try
    End Function
    Public Overloads Function SetPassword(ByVal outFile As Stream, ByVal ownerPassword As String, ByVal newUserPassword As String, ByVal newOwnerPassword As String, ByVal use128bitEncryption As Boolean) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim pdfSecurity As Aspose.Pdf.Kit.PdfFileSecurity = New Aspose.Pdf.Kit.PdfFileSecurity(f_currentPDF, outFile)
            If use128bitEncryption Then
                pdfSecurity.ChangePassword(ownerPassword, newUserPassword, newOwnerPassword, Aspose.Pdf.Kit.DocumentPrivilege.AllowAll, True)
            Else
                pdfSecurity.ChangePassword(ownerPassword, newUserPassword, newOwnerPassword)
            End If

            Return True
        Catch
            Return False
        End Try
    End Function

#End Region

#Region "FORM METHODS"

    'open pdf form for filling form field
    '
    Public Function SetForm(ByVal outFile As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            If f_stream Then
                ' The form reads f_currentPDF as a stream or a path, depending on f_stream.
                ' Fills are written to outFile only when SaveForm runs. Calling SetForm again
                ' replaces f_form without saving the previous one.
                f_form = New Aspose.Pdf.Kit.Form(CType(f_currentPDF, Stream), outFile)
            Else
                f_form = New Aspose.Pdf.Kit.Form(CStr(f_currentPDF), outFile)
            End If

            Return True
        Catch
            Return False
        End Try
    End Function

    'fill form field
    '
    Public Function FillFormField(ByVal fieldName As String, ByVal fieldValue As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if form is not assigned
        If f_form Is Nothing Then Return False

        Try
            ' If FillField throws, the function falls off the end and returns False, the
            ' Boolean default.
            Return f_form.FillField(fieldName, fieldValue)
        Catch
        End Try
    End Function

    'flatten form field
    '
    Public Function FlattenFormField(ByVal fieldName As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if form is not assigned
        If f_form Is Nothing Then Return False

        Try
            f_form.FlattenField(fieldName)
            Return True
        Catch
            Return False
        End Try
    End Function

    'rotate picture
    '
    Public Sub Rotate(ByVal rotateFlipType As System.Drawing.RotateFlipType)
        'if pdf file is not loaded
        If Not f_loaded Then Exit Sub

        ' Rotates a copy of the displayed bitmap only. The document is not changed, and the
        ' next page render replaces the rotated image. Rotations accumulate, so two
        ' Rotate90FlipNone calls show the page upside down.
        Dim image As Bitmap = New Bitmap(PictureBox1.Image)
        image.RotateFlip(rotateFlipType)

        Dim shown As Image = PictureBox1.Image
        PictureBox1.Image = image
        shown.Dispose()
    End Sub

    'save form to file
    '
    Public Overloads Function SaveForm() As Boolean
        Return SaveForm(False)
    End Function
    Public Overloads Function SaveForm(ByVal flattenFields As Boolean) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        'if form is not assigned
        If f_form Is Nothing Then Return False

        Try
            ' Flattening runs before Save, so the saved file holds field values as fixed
            ' content instead of editable fields.
            If flattenFields Then f_form.FlattenAllFields()
            f_form.Save()
            Return True
        Catch
            Return False
        End Try
    End Function

    'close form
    '
    Public Sub CloseForm()
        ' Drops the form without saving, so fills since the last SaveForm are lost.
        f_form = Nothing
    End Sub

    '--------------------------------------------------------------
    ' create copy of stream to save
    '
    Public Overloads Function SaveCopy(ByVal outFile As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        ' For a file document this copies the original file named by f_activePDF, not the
        ' decrypted temp copy. A password on the original therefore stays on the copy. Copying
        ' onto itself, compared case-insensitively, returns False before anything is deleted.
        ' Otherwise an existing outFile is deleted before either branch writes. A stream
        ' document's stream is copied from its start and left open.
        Try
            'if save to itself
            If Not f_stream AndAlso StrComp(f_activePDF, outFile, vbTextCompare) = 0 Then Return False

            'delete old file if exist
            If File.Exists(outFile) Then File.Delete(outFile)

            'create new file from stream
            If f_stream Then
                Dim fsWrite As Stream = File.Create(outFile)

                f_currentPDF.Position = 0
                Dim binread As New BinaryReader(f_currentPDF)
                Dim binwrite As New BinaryWriter(fsWrite)
                binwrite.Write(binread.ReadBytes(f_currentPDF.Length))

                binwrite.Flush()
                binwrite.Close()

                Return True
            Else
                'copy file mode
                File.Copy(f_activePDF, outFile, True)

                Return True
            End If
        Catch
            Return False
        End Try
    End Function


#End Region

#Region "BOOKMARK METHODS"

    '-------------------------------------------------------------
    ' export bookmarks to xml file
    '
    Public Function ExportBookmarksToXMLFile(ByVal outXMLFile As String) As Boolean
        'if pdf file is not loaded
        If Not f_loaded Then Return False

        Try
            Dim bookmarkEditor As Aspose.Pdf.Kit.PdfBookmarkEditor = New Aspose.Pdf.Kit.PdfBookmarkEditor
            bookmarkEditor.BindPdf(f_currentPDF)
            bookmarkEditor.ExportBookmarksToXML(outXMLFile)

            Return True
        Catch
            Return False
        End Try
    End Function

    '-------------------------------------------------------------
    ' export bookmark to tree view
    '
    Public Function ExportBookmarksToTreeView(ByVal tv As System.Windows.Forms.TreeView, ByVal expandBookmarks As Boolean) As Boolean
        Try
            Dim tvList As ArrayList = New ArrayList
            tv.Nodes.Clear()
            Dim bookmarkEditor As Aspose.Pdf.Kit.PdfBookmarkEditor = New Aspose.Pdf.Kit.PdfBookmarkEditor
            ' Reads from f_currentPDF. For a file document that is the decrypted temp copy,
            ' and for a stream document it is the caller's stream.
            bookmarkEditor.BindPdf(f_currentPDF)
            Dim bookmarks As Aspose.Pdf.Kit.Bookmarks = bookmarkEditor.ExtractBookmarks()

            ' The tree was cleared above, so a document without bookmarks, or a failure to
            ' read them, leaves it empty and returns False.
            If bookmarks.Count < 1 Then Return False

            Dim i As Int32
            Dim upperParID As Int32 = 1

            Dim tvItem As TreeViewItem

            tvItem = New TreeViewItem
            tvItem.Id = 1
            tvItem.ParentId = 0
            tvItem.Text = "Bookmarks"
            tvItem.Page = "1"

            tvList.Add(tvItem)

            ' Bookmarks arrive as a flat list where each one carries a Level. This loop turns
            ' them into Id/ParentId pairs that PopulateTreeView rebuilds into a tree. The
            ' added root "Bookmarks" has Id 1 and ParentId 0. Bookmark i gets Id i + 2, so no
            ' bookmark id can equal the root's. Example: three bookmarks get ids 2, 3 and 4.
            Dim currentLevel As Int32 = bookmarks(0).Level

            For i = 0 To bookmarks.Count - 1
                ' A deeper level makes the item added just before this one the parent of this
                ' bookmark and of the bookmarks that follow at that level. Example: Level 1
                ' then Level 2 gives the second bookmark ParentId 2, the Id of the first. The
                ' first bookmark has the same level as currentLevel, so it keeps upperParID 1
                ' and hangs under the root.
                If bookmarks(i).Level > currentLevel Then
                    currentLevel = bookmarks(i).Level
                    upperParID = tvItem.Id
                ElseIf bookmarks(i).Level < currentLevel Then
                    currentLevel = bookmarks(i).Level
                    ' Back up to the nearest earlier bookmark one level up, or to the root.
                    upperParID = 1
                    For j As Int32 = i - 1 To 0 Step -1
                        If bookmarks(j).Level < currentLevel Then upperParID = j + 2 : Exit For
                    Next
                End If

                tvItem = New TreeViewItem
                ' Ids follow list order, so a parent always has a smaller Id than its
                ' children. PopulateTreeView depends only on the ParentId links, not on this
                ' order.
                tvItem.Id = i + 2
                tvItem.Text = bookmarks(i).Title
                tvItem.ParentId = upperParID
                ' The page number is kept as a string and ends up in each node's Tag. Callers
                ' that jump to a bookmark must convert it back to a number.
                tvItem.Page = bookmarks(i).PageNumber.ToString

                tvList.Add(tvItem)
            Next

            'Call the Populate 
            Call PopulateTreeView(0, Nothing, tvList, tv)

            If expandBookmarks Then
                tv.ExpandAll()
            End If
        Catch
            ExportBookmarksToTreeView = False
        Finally
            ' The function's value is assigned here from whether the tree holds any nodes
            ' after the work above. This runs on both the normal and the error path. The root
            ' node alone is enough to count as success.
            If tv.Nodes.Count > 0 Then
                ExportBookmarksToTreeView = True
            Else
                ExportBookmarksToTreeView = False
            End If
        End Try
    End Function
    '-------------------------------------------------------------
    Private Sub PopulateTreeView(ByVal parentId As Int32, ByVal parentNode As System.Windows.Forms.TreeNode, ByRef tvList As ArrayList, ByRef tv As System.Windows.Forms.TreeView)
        ' Builds the child nodes of one parent. It first collects every item whose ParentId
        ' matches, then adds them in list order, then recurses with each new node as the
        ' parent. The first call, with parentId 0, adds only the "Bookmarks" root. Each call
        ' rescans the whole list, so the work grows with items times nodes, and recursion
        ' depth follows bookmark nesting. On Error Resume Next keeps one failing node from
        ' stopping the rest of the tree.
        Dim selectedTVItems As ArrayList = New ArrayList
        Dim tvItem As TreeViewItem
        Dim node As TreeNode
        On Error Resume Next
        For Each tvItem In tvList
            'Check whether the item matches the parent id
            If tvItem.ParentId = parentId Then
                selectedTVItems.Add(tvItem)
            End If
        Next

        'Add the items as the Child Nodes of the Parent Node
        For Each tvItem In selectedTVItems
            If parentNode Is Nothing Then
                node = tv.Nodes.Add(tvItem.Text)
                node.Tag = tvItem.Page
            Else
                node = parentNode.Nodes.Add(tvItem.Text)
                node.Tag = tvItem.Page
            End If

            'Call recursively to add the child nodes
            PopulateTreeView(tvItem.Id, node, tvList, tv)
        Next

    End Sub

#End Region

#Region "PRIVATE METHODS"

    Private Sub pdfview_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus

    End Sub

    Private Sub pdfview_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

    End Sub

    '-------------------------------------------------------------
    ' create uniqe file name
    '
    Private Function UniqueFileName() As String
        On Error Resume Next

Retry:      Randomize()
        ' Randomize reseeds from the system timer on every call. The name is a random whole
        ' number from 1 up to about 10^12, with no leading zeros. Callers still delete any
        ' existing file of the same name before writing.
        Dim fn As Int64 = Int(1.0E+12F * Rnd() + 1)
        If Dir(fn) Then
            If Err.Number > 0 Then
                Return fn
            Else
                GoTo Retry
            End If
        End If

        Return fn
    End Function

    '-------------------------------------------------------------
    ' reset all variables to default
    '
    Private Sub ResetVars()
        'needs to have this to avoid the first screen still showing
        On Error Resume Next
        ' Hiding the panel first keeps the previous page off screen while the next document
        ' loads. Password, Resolution, GetMetaData, f_activePDF and any form opened by SetForm
        ' all survive a reset.
        Panel1.Hide()

        'picturebox 
        PictureBox1.SizeMode = PictureBoxSizeMode.AutoSize

        f_pages = 0
        f_loaded = False
        f_ratio = 0
        f_currentPage = 0

        ' For a file document this deletes the decrypted temp copy. For a stream nothing is
        ' closed, and only the reference is dropped.
        If Not f_currentPDF Is Nothing Then
            If File.Exists(f_currentPDF) Then File.Delete(f_currentPDF)
            f_currentPDF = Nothing
        End If

        f_author = ""
        f_title = ""
        f_subject = ""
        f_keywords = ""
        f_creator = ""
        f_creationDate = ""
        f_modDate = ""
        f_producer = ""
        f_stream = False

        f_zoom = 0
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent pageClick(sender, e)
    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent pageDoubleClick(sender, e)
    End Sub

    Private Sub PictureBox1_MouseDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        m_PanStartPoint = New Point(e.X, e.Y)
        RaiseEvent pageMouseDown(sender, e)
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent pageMouseMove(sender, e)
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent pageMouseUp(sender, e)
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent pageMouseEnter(sender, e)
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent pageMouseLeave(sender, e)
    End Sub

    Private Sub PictureBox1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent pageMouseHover(sender, e)
    End Sub

    ''' <summary>
    ''' Forwarded events carry the PictureBox as sender, not this control. Mouse coordinates are
    ''' relative to the picture, which moves as the panel scrolls.
    ''' </summary>
    Private Sub PictureBox1_Click_2(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        RaiseEvent pageClick(sender, e)
    End Sub

    Private Sub PictureBox1_MouseMove1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If (e.Button = MouseButtons.Left) Then
            Dim diffX As Integer = m_PanStartPoint.X - e.X
            Dim diffY As Integer = m_PanStartPoint.Y - e.Y

            ' AutoScrollPosition reads back as negative offsets but must be set with positive
            ' ones, so subtracting the value read turns it into a forward offset. Example: the
            ' panel reads (-100, -40) and the mouse is now 10 px left of and 5 px above
            ' m_PanStartPoint, so diff is (10, 5) and the new position is set to (10 + 100, 5
            ' + 40) = (110, 45). Only a left-button drag scrolls, but every move is still
            ' forwarded as pageMouseMove below.
            Panel1.AutoScrollPosition = New Point(diffX - Panel1.AutoScrollPosition.X, diffY - Panel1.AutoScrollPosition.Y)
        End If

        RaiseEvent pageMouseMove(sender, e)
    End Sub

    Private Sub PictureBox1_MouseUp1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        RaiseEvent pageMouseUp(sender, e)
    End Sub

    Private Sub PictureBox1_MouseEnter1(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter
        RaiseEvent pageMouseEnter(sender, e)
    End Sub


    Private Sub PictureBox1_MouseHover1(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseHover
        RaiseEvent pageMouseHover(sender, e)
    End Sub


    Private Sub PictureBox1_MouseLeave1(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave
        RaiseEvent pageMouseLeave(sender, e)
    End Sub

    Private Sub PictureBox1_DoubleClick1(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick
        RaiseEvent pageDoubleClick(sender, e)
    End Sub

    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        RaiseEvent pageMouseWheel(sender, e)
    End Sub


    Private Sub PictureBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.GotFocus
        RaiseEvent pageGotFocus(sender, e)
    End Sub

    Private Sub PictureBox1_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles PictureBox1.Invalidated
        RaiseEvent pageInvalidated(sender, e)
    End Sub

    Private Sub PictureBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.LostFocus
        RaiseEvent pageLostFocus(sender, e)
    End Sub


    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        RaiseEvent pagePaint(sender, e)
    End Sub


    Private Sub PictureBox1_Resize1(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        RaiseEvent pageResize(sender, e)
    End Sub

    Private Sub PictureBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PictureBox1.DragDrop
        RaiseEvent pageDragDrop(sender, e)
    End Sub


    Private Sub PictureBox1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PictureBox1.DragEnter
        RaiseEvent pageDragEnter(sender, e)
    End Sub


    Private Sub PictureBox1_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DragLeave
        RaiseEvent pageDragLeave(sender, e)
    End Sub


    Private Sub PictureBox1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PictureBox1.DragOver
        RaiseEvent pageDragOver(sender, e)
    End Sub


    Private Sub PictureBox1_CursorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.CursorChanged
        RaiseEvent pageCursorChanged(sender, e)
    End Sub

    Private Sub PictureBox1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.SizeChanged
        RaiseEvent pageSizeChanged(sender, e)
    End Sub


    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick
        RaiseEvent pageMouseClick(sender, e)
    End Sub

    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        RaiseEvent pageMouseDoubleClick(sender, e)
    End Sub

#End Region

End Class
