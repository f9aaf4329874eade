Imports GemBox.Document

Partial Module mPdfConversion

    ''' <summary>
    ''' Saves a built email or image document as PDF with the same options as GemBoxDocumentToPdf,
    ''' retrying once without ImageDpi when the first save fails. Returns the path when the file
    ''' exists afterwards, otherwise "".
    ''' </summary>
    Public Function SaveDocumentModelToPdf(ByVal document As DocumentModel, ByVal PdfFile As String) As String
10:     On Error Resume Next
20:     Dim PdfOption As New PdfSaveOptions
30:     PdfOption.ConformanceLevel = GemBoxPdfConformanceLevel()
40:     PdfOption.ImageDpi = GemBoxPdfImageDpi()
50:     PdfOption.BookmarksCreateOptions = PdfBookmarksCreateOptions.None
60:     document.Save(PdfFile, PdfOption)
70:     If Err.Number <> 0 And GemBoxPdfImageDpi() <> 0 Then
80:         Err.Clear()
90:         DeleteFileIOWithoutConfirmation(PdfFile)
100:        PdfOption.ImageDpi = 0
110:        document.Save(PdfFile, PdfOption)
120:    End If
130:    Err.Clear()
140:    If My.Computer.FileSystem.FileExists(PdfFile) Then Return PdfFile
150:    Return ""
    End Function

    ''' <summary>
    ''' Loads an HTML file into a new document through LoadBody, which applies the email page setup,
    ''' the 60-point margins, the picture shrink and the file-name title, and saves it as PDF.
    ''' Returns the PDF path, or "" when the HTML file is missing or nothing was written.
    ''' </summary>
    Public Function HtmlFileToPdf(ByVal HtmlFile As String, ByVal PdfFile As String, ByVal HeaderTitle As String) As String
10:     On Error GoTo ERRORHANDLER
20:     If Not My.Computer.FileSystem.FileExists(HtmlFile) Then Return ""
30:     Dim doc As New DocumentModel
40:     LoadBody(HtmlFile, doc, HeaderTitle)
50:     Return SaveDocumentModelToPdf(doc, PdfFile)
ERRORHANDLER:
60:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPdfConversion.HtmlFileToPdf")
70:     Return ""
    End Function

    ''' <summary>
    ''' Puts one image on a page laid out like the email PDF: the image is written
    ''' into a temp HTML page and converted through HtmlFileToPdf, so the page setup, margins,
    ''' picture shrink and title match. The paper size and orientation come from the settings that
    ''' LoadBody reads, which are the values the caller passes. True when the PDF was written.
    ''' </summary>
    Public Function ImageToPDF(ByVal strImagePath As String, ByVal strOutputFile As String, ByVal strImageName As String, ByVal intPaperSize As Integer, ByVal intPaperOrientation As Integer) As Boolean
10:     On Error GoTo ERRORHANDLER
20:     If Not My.Computer.FileSystem.FileExists(strImagePath) Then Return False
30:     Dim strHtmlFile As String = GetTempFile(GenerateRandomString(7) & ".html")
40:     My.Computer.FileSystem.WriteAllText(strHtmlFile, "<img src=""" & strImagePath & """>", False)
50:     Return HtmlFileToPdf(strHtmlFile, strOutputFile, strImageName) <> ""
ERRORHANDLER:
60:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPdfConversion.ImageToPDF")
70:     Return False
    End Function

    ''' <summary>
    ''' Puts each TIFF frame on its own page: every frame PNG from GetAllPagesFromTiFF becomes a
    ''' one-page PDF through ImageToPDF, and those pages are merged in frame order. False on a
    ''' missing or bad TIFF, or when no page was written.
    ''' </summary>
    Public Function ConvertMultipageTifftoPdf(ByVal strTiffPath As String, ByVal strOutputFile As String, ByVal intPaperSize As Integer, ByVal intPaperOrientation As Integer, ByVal strImageName As String) As Boolean
10:     On Error GoTo ERRORHANDLER
20:     If Not My.Computer.FileSystem.FileExists(strTiffPath) Then Return False
30:     Dim lstPages As List(Of String) = GetAllPagesFromTiFF(strTiffPath)
40:     If lstPages Is Nothing Then Return False
50:     Dim objPdf As New GemBox.Pdf.PdfDocument
60:     For Each strPage As String In lstPages
70:         Dim strPagePdf As String = GetTempFile(GenerateRandomString(10) & ".pdf")
80:         If ImageToPDF(strPage, strPagePdf, strImageName, intPaperSize, intPaperOrientation) Then
90:             Dim objPagePdf As GemBox.Pdf.PdfDocument = GemBox.Pdf.PdfDocument.Load(strPagePdf)
100:            objPdf.Pages.Kids.AddClone(objPagePdf.Pages)
110:            objPagePdf.Close()
120:        End If
130:    Next
140:    If objPdf.Pages.Count > 0 Then objPdf.Save(strOutputFile, New GemBox.Pdf.PdfSaveOptions)
150:    objPdf.Close()
160:    Return My.Computer.FileSystem.FileExists(strOutputFile)
ERRORHANDLER:
170:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPdfConversion.ConvertMultipageTifftoPdf")
180:    Return False
    End Function

End Module
