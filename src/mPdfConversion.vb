' Converts word-processing documents, spreadsheets and presentations to PDF with the GemBox
' libraries, and splits multi-page TIFF images into PNG files. Each converter follows the same
' path: it adjusts the target path through truncation and the overwrite policy, picks load options
' from the file extension, and loads the file, retrying with format detection when needed. It then
' applies the shared page, header, conformance and image-DPI settings and saves. If saving fails
' and a DPI was set, it saves once more without the DPI. When the output is missing after an
' out-of-memory error, or exists but is zero bytes, it falls back to Office application
' automation. The helper functions read global settings, so results depend on objGlobalSettings,
' PDFSecurity and the selected paper values at call time.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Drawing.Drawing2D
Imports GemBox.Spreadsheet
Imports GemBox.Document
Imports GemBox.Presentation

Module mPdfConversion


    ''' <summary>
    ''' Decodes the TIFF, writes each page as a separate PNG into the temporary subfolder, and
    ''' returns the PNG paths in page order. The folder used is passed back through TempFolder.
    ''' Undecodable image data returns Nothing instead of a list.
    ''' </summary>
    Private Function GetAllPagesFromTiFF(file As String, Optional ByRef TempFolder As String = "") As List(Of String)
        ' Stepped in tens to mark how far the function has progressed.
        Dim intErrHandle As Integer = 10

        Dim fileArray As New List(Of String)
        intErrHandle = 20
        Dim tiffImage As System.Drawing.Image = Nothing
        intErrHandle = 30

        Try
            intErrHandle = 40
            ' Reading the bytes into a MemoryStream, rather than opening the path directly, keeps
            ' GDI+ from holding a lock on the source file while the frames are read.
            tiffImage = System.Drawing.Image.FromStream(New MemoryStream(System.IO.File.ReadAllBytes(file)))
            intErrHandle = 50
            ' Raster input decodes to a Bitmap; exceptions other than OutOfMemoryException,
            ' including a failed cast, propagate to the caller.
            Dim tiffBitmap As System.Drawing.Bitmap = DirectCast(tiffImage, System.Drawing.Bitmap)


            intErrHandle = 60
            ' A single-page image reports one frame, so the loop still writes one PNG.
            Dim framecount = tiffBitmap.GetFrameCount(FrameDimension.Page)
            intErrHandle = 70

            Dim fileFullPath As String = ""
            intErrHandle = 80
            Dim fileNameOnly As String = GetFileNameWithoutExtension(file)
            intErrHandle = 90

            Dim TempPath As String = GetWindowsTempPTPCSubFolder()
            intErrHandle = 100


            ' SelectActiveFrame changes which page the next Save writes, so selecting and saving
            ' must stay in this order inside each iteration.
            For i = 0 To framecount - 1
                intErrHandle = 110
                tiffBitmap.SelectActiveFrame(FrameDimension.Page, i)
                intErrHandle = 120
                ' Page index is appended to the bare name; for example scan.tif with three pages
                ' gives scan0.png, scan1.png and scan2.png.
                fileFullPath =
                    fncClearEndSlash(TempPath) & "\" &
                    fileNameOnly & i & ".png"
                intErrHandle = 130
                fileFullPath = GetTruncatedFullFilePath(fileFullPath)


                intErrHandle = 140
                ' Encodes to memory first, then writes the bytes, replacing any existing file with
                ' the same path.
                Dim objPng As New MemoryStream : tiffBitmap.Save(objPng, ImageFormat.Png) : System.IO.File.WriteAllBytes(fileFullPath, objPng.ToArray())
                intErrHandle = 150
                fileArray.Add(fileFullPath)
                intErrHandle = 160

            Next
            intErrHandle = 170
            tiffBitmap.Dispose()
            intErrHandle = 180
            tiffBitmap = Nothing

            intErrHandle = 190

            ' TempFolder is assigned only when every page was written, so callers see the original
            ' value on failure.
            TempFolder = TempPath
            intErrHandle = 200
            ' GDI+ raises OutOfMemoryException for image data it cannot decode, which the Catch
            ' below turns into a Nothing result.
            Return fileArray
        Catch ex As OutOfMemoryException
            'Bad TIFF:
            Return Nothing

        Finally
            ' tiffImage and tiffBitmap are the same object, so on success this repeats the earlier
            ' Dispose; on failure it releases the decoded image.
            If tiffImage IsNot Nothing Then tiffImage.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Maps the image-DPI setting index to a resolution, or 0 when the DPI option is disabled or
    ''' the index is outside 0 to 3. Callers assign this value to ImageDpi and treat a nonzero
    ''' result as the signal to retry saving without it. For example, intImageDPI = 2 gives 220.
    ''' </summary>
    Public Function GemBoxPdfImageDpi() As Integer
10:     On Error GoTo ERRORHANDLER
20:     GemBoxPdfImageDpi = Nothing

30:     If objGlobalSettings.intEnableImageDpi = 0 Then Exit Function

40:     Select Case objGlobalSettings.intImageDPI
            ' Index 0 selects 96, the lowest of the four choices.
            Case 0
50:             GemBoxPdfImageDpi = 96
60:
            Case 1
70:             GemBoxPdfImageDpi = 150
80:
            Case 2
90:             GemBoxPdfImageDpi = 220
100:
            Case 3
110:            GemBoxPdfImageDpi = 330
120:
        End Select

130:    Exit Function
' On an unexpected error the failure is reported and the function returns 0, so callers take the
' no-DPI path.
ERRORHANDLER:

150:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPdfConversion.GemBoxPdfImageDpi")
    End Function

    ''' <summary>
    ''' Combines the PDFSecurity allow flags into one PdfPermissions value, with one bit per flag
    ''' that is True. With every flag False the result is the enum's zero value.
    ''' </summary>
    Public Function GemBoxPermission() As GemBox.Document.PdfPermissions
10:     On Error GoTo ERRORHANDLER


20:     Dim permussionSelection As GemBox.Document.PdfPermissions


30:     If PDFSecurity.blnAllowAssembly = True Then
40:         permussionSelection = GemBox.Document.PdfPermissions.ReverseAssemblyEdit
50:
        End If

60:     If PDFSecurity.blnAllowCopy = True Then
70:         permussionSelection = permussionSelection Or GemBox.Document.PdfPermissions.TextExtraction
80:
        End If

90:     If PDFSecurity.blnAllowAnnotation = True Then
100:        permussionSelection = permussionSelection Or GemBox.Document.PdfPermissions.InteractiveFormFilling
110:
        End If

120:    If PDFSecurity.blnAllowChanges = True Then
130:        permussionSelection = permussionSelection Or GemBox.Document.PdfPermissions.ContentEdit
140:
        End If

150:    If PDFSecurity.blnAllowPrinting = True Then
160:        permussionSelection = permussionSelection Or GemBox.Document.PdfPermissions.Print
170:
        End If

180:    If PDFSecurity.blnAllowQualityPrint = True Then
190:        permussionSelection = permussionSelection Or GemBox.Document.PdfPermissions.PrintFaithful
200:
        End If

210:    If PDFSecurity.blnAllowAccessibility = True Then
220:        permussionSelection = permussionSelection Or GemBox.Document.PdfPermissions.TextAccessibilityExtraction
230:
        End If
        ' Normal exit; the handler below runs only when an error was raised.
        Return permussionSelection
' Reports the error; the function then returns the enum's default value.
ERRORHANDLER:

250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPdfConversion.GemBoxPermission")
    End Function
    ''' <summary>
    ''' Translates the conformance setting index 0 to 8 into a PDF/A level; any other value gives
    ''' None. For example, intPdfConformanceLevel = 4 gives PdfA2u.
    ''' </summary>
    Public Function GemBoxPdfConformanceLevel() As GemBox.Document.PdfConformanceLevel
10:     On Error GoTo ERRORHANDLER
        ' Starts at the enum default, so an error before the Select leaves this value unchanged.
        Dim theResult As GemBox.Document.PdfConformanceLevel
20:     theResult = CType(Nothing, GemBox.Document.PdfConformanceLevel)


30:     Select Case objGlobalSettings.intPdfConformanceLevel

            Case 0
40:             theResult = GemBox.Document.PdfConformanceLevel.None
50:
            ' Indices 1 to 8 run through PDF/A-1, PDF/A-2 and PDF/A-3, each in the order b, then u
            ' where it exists, then a.
            Case 1
60:             theResult = GemBox.Document.PdfConformanceLevel.PdfA1b
70:
            Case 2
80:             theResult = GemBox.Document.PdfConformanceLevel.PdfA1a
90:
            Case 3
100:            theResult = GemBox.Document.PdfConformanceLevel.PdfA2b
110:
            Case 4
120:            theResult = GemBox.Document.PdfConformanceLevel.PdfA2u
130:
            Case 5
140:            theResult = GemBox.Document.PdfConformanceLevel.PdfA2a
150:
            Case 6
160:            theResult = GemBox.Document.PdfConformanceLevel.PdfA3b
170:
            Case 7
180:            theResult = GemBox.Document.PdfConformanceLevel.PdfA3u
190:
            Case 8
200:            theResult = GemBox.Document.PdfConformanceLevel.PdfA3a
210:
            ' Unknown indices produce a normal PDF rather than an error.
            Case Else
220:            theResult = GemBox.Document.PdfConformanceLevel.None
230:
        End Select
240:    Return theResult

' Reports the error; the function then returns the enum default.
ERRORHANDLER:

260:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPdfConversion.GemBoxPdfConformanceLevel")
    End Function
    ''' <summary>
    ''' Converts a word-processing or text file to PDF and returns the resulting path, or Nothing
    ''' when no file was produced. If GemBox cannot load the file, or produces no usable output
    ''' because of an out-of-memory error or a zero-byte file, WordAppToPdf is called instead.
    ''' HeaderTitle is written only into the first section's header or footer.
    ''' </summary>
    Public Function GemBoxDocumentToPdf(ByVal docFile As String, ByVal PdfFile As String, Optional ByVal HeaderTitle As String = "")
10:     On Error GoTo ERRORHANDLER

        ' Output may be renamed twice before saving, by truncation and then by the overwrite
        ' policy, so the returned path can differ from PdfFile.
        Dim Output As String
20:     Output = PdfFile
30:     Const m As Double = 60
40:
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

50:     Dim docPaperType As Integer = selectedPaperSize

60:     Dim docOrientation As Integer = selectedPaperOrientation
70:     Output = GetTruncatedFullFilePath(Output)
80:     Output = GetFileNamePathAfterOverwritePolicy(Output)

90:     Dim IsHandleDocType As Boolean = False
100:    Dim IsHTMLMHT As Boolean = False

110:    Dim LoadOption As GemBox.Document.LoadOptions = GemBox.Document.LoadOptions.DocxDefault

        ' Stays Nothing when both load attempts fail, which sends control to the Word automation
        ' branch.
        Dim doc As GemBox.Document.DocumentModel
120:    Select Case LCase(GetExtensionNameWithoutDotFromFileName(docFile))
            ' Word formats are flagged so their own margins are kept; every other format gets the
            ' uniform margin m.
            Case "doc", "dot"
130:            LoadOption = GemBox.Document.LoadOptions.DocDefault
140:            IsHandleDocType = True
150:
            Case "docx", "dotx", "dotm", "docm"
160:            LoadOption = GemBox.Document.LoadOptions.DocxDefault
170:            IsHandleDocType = True
180:
            ' Plain text and log files get the fixed margin, so their text is not set at the page
            ' edge.
            Case "txt", "log"
190:            LoadOption = GemBox.Document.LoadOptions.TxtDefault
200:
            Case "rtf"
210:            LoadOption = GemBox.Document.LoadOptions.RtfDefault
220:
            Case "htm", "html"
230:            LoadOption = GemBox.Document.LoadOptions.HtmlDefault
240:
            ' MHTML is loaded without explicit options, leaving format detection to the library;
            ' LoadOption stays at the docx default but is not used on this path.
            Case "mhtm", "mht", "mhtml"
250:            IsHTMLMHT = True
260:
            Case "odt"
270:            LoadOption = GemBox.Document.LoadOptions.OdtDefault
280:
            Case "xml"
290:            LoadOption = GemBox.Document.LoadOptions.XmlDefault
300:
            ' Unknown extensions are first tried as docx; if that returns nothing, the option-less
            ' retry lets the library detect the format.
            Case Else
310:            LoadOption = GemBox.Document.LoadOptions.DocxDefault
320:
        End Select

330:    doc = Nothing
340:    If IsHTMLMHT = True Then
350:        doc = GemBox.Document.DocumentModel.Load(docFile)
360:
        Else
370:        LoadOption.PreserveUnsupportedFeatures = False
380:        On Error Resume Next
390:        doc = GemBox.Document.DocumentModel.Load(docFile, LoadOption)
400:        If doc Is Nothing Then
410:            On Error Resume Next
420:            doc = GemBox.Document.DocumentModel.Load(docFile)
430:
            End If
440:        Err.Clear()
450:
        End If
460:    On Error GoTo ERRORHANDLER

470:    If doc IsNot Nothing Then
480:        Dim Sections As GemBox.Document.SectionCollection = Nothing
490:        Sections = doc.Sections
500:        Dim Section As GemBox.Document.Section = Nothing
510:        Dim PageSetup As GemBox.Document.PageSetup = Nothing
520:        Dim count As Integer = 0
530:        For Each Section In Sections
540:            PageSetup = Section.PageSetup
550:            If selectedOverwritePageSetup <> 0 Then
560:                PageSetup.PaperType = GetPdfPageSize_GemBoxLib(docPaperType)
570:                PageSetup.Orientation = CType(docOrientation, GemBox.Document.Orientation)
580:
                End If
590:            If IsHandleDocType = False Then
600:                PageSetup.PageMargins.Top = m
610:                PageSetup.PageMargins.Bottom = m
620:                PageSetup.PageMargins.Left = m
630:                PageSetup.PageMargins.Right = m
640:
                End If

650:            ScaleLargerPictureElementToFitMargin(Section)
660:            If count = 0 Then
                    ' HERE IS HEADER PDF
670:                InsertEmailAttachmentNameToHeaderInDoc(doc, Section, HeaderTitle)
680:
                End If

690:            count = count + 1
700:            ReleaseCOM(Section, True)
710:            Section = Nothing
720:
            Next
730:        Dim PdfOption As New GemBox.Document.PdfSaveOptions
740:        With PdfOption
#Disable Warning BC42016
750:            .ConformanceLevel = GemBoxPdfConformanceLevel
#Enable Warning BC42016
760:            .ImageDpi = GemBoxPdfImageDpi()
770:            .BookmarksCreateOptions = GemBox.Document.PdfBookmarksCreateOptions.None
780:
            End With
790:        On Error Resume Next
800:        doc.Save(Output, PdfOption)
810:        Dim ErrorDes = ""
820:        If Err.Number <> 0 Then
830:            If GemBoxPdfImageDpi() <> 0 Then
840:
850:                Err.Clear()
860:                DeleteFileIOWithoutConfirmation(Output)
870:                PdfOption = New GemBox.Document.PdfSaveOptions
880:                With PdfOption
#Disable Warning BC42016
890:                    .ConformanceLevel = GemBoxPdfConformanceLevel
#Enable Warning BC42016
900:                    .BookmarksCreateOptions = GemBox.Document.PdfBookmarksCreateOptions.None
910:
                    End With
920:                On Error Resume Next
930:                doc.Save(Output, PdfOption)
940:
                End If
950:
            End If

960:        If Err.Number <> 0 Then
970:            ErrorDes = Err.Description
980:
            End If

990:        ReleaseCOM(Sections, True)
1000:       Sections = Nothing
1010:       ReleaseCOM(doc, True)
1020:       doc = Nothing

1030:       If My.Computer.FileSystem.FileExists(Output) = False Then
1040:           If ErrorDes <> "" Then
1050:               If InStr(ErrorDes, "System.OutOfMemoryException") > 0 Then
1060:                   Err.Clear()
1070:                   GoTo TryWordAutomation
1080:
                    End If
1090:
                End If
1100:
            Else
1110:           If GetFileSize(Output) = 0 Then
1120:
1130:               DeleteFileIOWithoutConfirmation(Output)
1140:               GoTo TryWordAutomation
1150:
                End If
1160:
            End If
1170:
        Else
' Reached when loading failed, or by GoTo after an out-of-memory save failure or a zero-byte
' output. The old Output was already deleted in the zero-byte case.
TryWordAutomation:
1180:       Output = WordAppToPdf(docFile, Output, 0, 0)
1190:
        End If

1200:   If My.Computer.FileSystem.FileExists(Output) Then
1210:       GemBoxDocumentToPdf = Output
1220:       Exit Function
        End If
1230:   Exit Function
' Reports the error; the function result stays Nothing.
ERRORHANDLER:

1240:   subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPdfConversion.GemBoxDocumentToPdf")
    End Function


    ''' <summary>
    ''' Shrinks every picture in the section, nested ones included, that exceeds the area inside the
    ''' margins, keeping its aspect ratio. Smaller pictures are never enlarged. It uses the
    ''' section's current margins, so in GemBoxDocumentToPdf it runs after the margin override.
    ''' Example: a usable area of 468 by 648 and a 936 by 324 picture give scaleX 0.5 and scaleY 2.
    ''' The scale is therefore 0.5, and the picture becomes 468 by 162.
    ''' </summary>
    Public Sub ScaleLargerPictureElementToFitMargin(ByVal Section As GemBox.Document.Section)
10:     On Error GoTo ERRORHANDLER
20:

30:     For Each Pic As GemBox.Document.Picture In Section.GetChildElements(True, GemBox.Document.ElementType.Picture)
40:         Dim picSize = Pic.Layout.Size
50:         Dim setupmargin = Section.PageSetup
60:         Dim pageminMargin = setupmargin.PageMargins

            ' The smaller of the two ratios is the one that makes both dimensions fit.
            Dim scale As Double
70:         Dim scaleX As Double = (setupmargin.PageWidth - pageminMargin.Left -
                              pageminMargin.Right) / picSize.Width
80:         Dim scaleY As Double = (setupmargin.PageHeight - pageminMargin.Top -
                              pageminMargin.Bottom) / picSize.Height
90:         scale = Math.Min(scaleX, scaleY)
100:        If scale < 1 Then
110:            Pic.Layout.Size = New GemBox.Document.Size(picSize.Width * scale,
                                   picSize.Height * scale)
120:
            End If
130:
        Next

140:    Exit Sub
' An error stops scaling for the remaining pictures in this section; earlier resizes stay applied.
ERRORHANDLER:

150:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPdfConversion.ScaleLargerPictureElementToFitMargin")
    End Sub


    ''' <summary>
    ''' Adds the header title as a left-aligned paragraph to the section's default header, or to its
    ''' footer when intPrintFileNameLocation is nonzero. Existing text is kept, and a new header or
    ''' footer is created when none exists. Nothing is added when printing the name is disabled or
    ''' the cleaned title is blank.
    ''' </summary>
    Public Sub InsertEmailAttachmentNameToHeaderInDoc(ByRef document As GemBox.Document.DocumentModel, ByRef objSection As GemBox.Document.Section, ByVal HeaderTitle As String)
10:     On Error GoTo ERRORHANDLER

        ' The cleaned title, not the raw one, decides whether anything is inserted.
        Dim TheHeaderTitle = getFileNameWithoutInnerAttachmentSpace(HeaderTitle)

30:     If objGlobalSettings.intPrintFileNameInHeader <> 0 And Trim(TheHeaderTitle) <> "" Then

40:         Dim HeaderSelection As GemBox.Document.HeaderFooterType
50:         If objGlobalSettings.intPrintFileNameLocation = 0 Then
60:             HeaderSelection = GemBox.Document.HeaderFooterType.HeaderDefault
70:
            Else
80:             HeaderSelection = GemBox.Document.HeaderFooterType.FooterDefault
90:
            End If

100:        Dim alignment As GemBox.Document.HorizontalAlignment
110:
120:        alignment = GemBox.Document.HorizontalAlignment.Left

130:        Dim hdf As GemBox.Document.HeaderFooter = Nothing
140:        hdf = objSection.HeadersFooters.Item(HeaderSelection)
150:        If hdf IsNot Nothing Then
160:            hdf.Blocks.Add(New GemBox.Document.Paragraph(document, TheHeaderTitle) With {
                                   .ParagraphFormat = New GemBox.Document.ParagraphFormat With {.Alignment = alignment}})
170:
            Else
180:            objSection.HeadersFooters.Add(New GemBox.Document.HeaderFooter(
                                              document,
                                              HeaderSelection,
                                              New GemBox.Document.Block() {
                                                  New GemBox.Document.Paragraph(document, TheHeaderTitle) With {
                                                      .ParagraphFormat = New GemBox.Document.ParagraphFormat With {.Alignment = alignment}}}))
190:
            End If
200:
        End If
210:    Exit Sub
' Reports the error; the document is saved without the title.
ERRORHANDLER:

220:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPdfConversion.InsertEmailAttachmentNameToHeaderInDoc")
    End Sub

    ''' <summary>
    ''' Spreadsheet counterpart of GemBoxDocumentToPdf with the same load, save, retry and fallback
    ''' sequence, ending in ExcelAppToPdf. Each worksheet gets the centering, headings and gridline
    ''' settings; nonzero integers become True. It also gets paper overrides, with orientation 0 for
    ''' portrait and anything else for landscape, and the title in its header or footer. Sheets are
    ''' scaled to one page wide, and a height of 0 lets rows continue onto as many pages as needed.
    ''' </summary>
    Public Function GemBoxSpreadSheetToPdf(ByVal xlsFile As String, ByVal PdfFile As String, Optional ByVal HeaderTitle As String = "")

10:     On Error GoTo ERRORHANDLER

        ' Cleaned once here and passed to every worksheet.
        Dim TheHeaderTitle = getFileNameWithoutInnerAttachmentSpace(HeaderTitle)

        Dim Output As String
20:     Output = PdfFile
30:
40:

50:     Dim docPaperType As Integer = selectedPaperSize
60:     Dim docOrientation As Integer = selectedPaperOrientation
70:
80:     Output = GetTruncatedFullFilePath(Output)
90:     Output = GetFileNamePathAfterOverwritePolicy(Output)
100:

        Dim LoadOption As GemBox.Spreadsheet.LoadOptions
        ' Stays Nothing when both load attempts fail, which leads to the Excel automation branch.
        Dim xlsWorkBook As ExcelFile
110:    Select Case GetExtensionNameWithoutDotFromFileName(xlsFile)
            ' The extension is compared without lowercasing, so upper-case extensions reach Case
            ' Else and are loaded as xlsx or by the detecting retry.
            Case "xls", "xlt", "xla", "xlr", "xlw", "xl", "xlm"
120:            LoadOption = GemBox.Spreadsheet.LoadOptions.XlsDefault
130:
            Case "xlsx", "xlsm", "xltm", "xlam", "xltx"
140:            LoadOption = GemBox.Spreadsheet.LoadOptions.XlsxDefault
150:
            Case "xlsb"
160:            LoadOption = GemBox.Spreadsheet.LoadOptions.XlsbDefault
170:
            Case "ods"
180:            LoadOption = GemBox.Spreadsheet.LoadOptions.OdsDefault
190:
            Case "csv"
200:            LoadOption = GemBox.Spreadsheet.LoadOptions.CsvDefault
210:
            Case "xml"
220:            LoadOption = GemBox.Spreadsheet.LoadOptions.XmlDefault
230:
            ' prn files are read as plain text.
            Case "prn"
240:            LoadOption = GemBox.Spreadsheet.LoadOptions.TxtDefault
250:
            Case Else
260:            LoadOption = GemBox.Spreadsheet.LoadOptions.XlsxDefault
270:
        End Select

280:    xlsWorkBook = Nothing
290:    On Error Resume Next
300:    xlsWorkBook = GemBox.Spreadsheet.ExcelFile.Load(xlsFile, LoadOption)
310:    If xlsWorkBook Is Nothing Then
320:        On Error Resume Next
330:        xlsWorkBook = GemBox.Spreadsheet.ExcelFile.Load(xlsFile)
340:
        End If
350:    Err.Clear()

360:    On Error GoTo ERRORHANDLER
370:    If xlsWorkBook IsNot Nothing Then
380:        Dim ws As ExcelWorksheet = Nothing
390:        For Each ws In xlsWorkBook.Worksheets
400:            Dim PrintoptionWS = ws.PrintOptions

410:            PrintoptionWS.HorizontalCentered = objGlobalSettings.intExcelCenterHorizontally
420:            PrintoptionWS.VerticalCentered = objGlobalSettings.intExcelCenterVertically
430:            PrintoptionWS.PrintHeadings = objGlobalSettings.intExcelPrintHeadings
440:            PrintoptionWS.PrintGridlines = objGlobalSettings.intExcelPrintGridlines
450:            If selectedOverwritePageSetup <> 0 Then
460:                PrintoptionWS.PaperType = GetPdfPageSize_GemBoxLib(docPaperType)
470:                If docOrientation = 0 Then
480:                    PrintoptionWS.Portrait = True
490:
                    Else
500:                    PrintoptionWS.Portrait = False
510:
                    End If
520:
                End If
530:            PrintoptionWS.FitToPage = True
540:            PrintoptionWS.FitWorksheetWidthToPages = 1
550:            PrintoptionWS.FitWorksheetHeightToPages = 0

560:            InsertEmailAttachmentNameToHeaderInXls(ws, TheHeaderTitle)
570:            ReleaseCOM(ws, True)
580:
            Next

590:        Dim PdfOption As New GemBox.Spreadsheet.PdfSaveOptions

600:        PdfOption.SelectionType = GemBox.Spreadsheet.SelectionType.EntireFile
610:        PdfOption.ConformanceLevel = GemBoxPdfConformanceLevel()
620:        PdfOption.ImageDpi = GemBoxPdfImageDpi()
630:        On Error Resume Next
640:        xlsWorkBook.Save(Output, PdfOption)
650:        Dim ErrorDes = ""
660:        If Err.Number <> 0 Then
670:            If GemBoxPdfImageDpi() <> 0 Then
680:                Err.Clear()
690:                DeleteFileIOWithoutConfirmation(Output)
700:                PdfOption = New GemBox.Spreadsheet.PdfSaveOptions
710:                With PdfOption
720:                    .SelectionType = GemBox.Spreadsheet.SelectionType.EntireFile
730:                    .ConformanceLevel = GemBoxPdfConformanceLevel()
740:
                    End With
750:                On Error Resume Next
760:                xlsWorkBook.Save(Output, PdfOption)
770:
                End If
780:
            End If

790:        If Err.Number <> 0 Then
800:            ErrorDes = Err.Description
810:
            End If

820:        ReleaseCOM(xlsWorkBook, True)
830:        xlsWorkBook = Nothing

840:        If My.Computer.FileSystem.FileExists(Output) = False Then
850:            If ErrorDes <> "" Then
860:                If InStr(ErrorDes, "System.OutOfMemoryException") > 0 Then
870:                    Err.Clear()
880:                    GoTo TryExcelAutomation
890:
                    End If
900:
                End If
910:
            Else
920:            If GetFileSize(Output) = 0 Then
930:                DeleteFileIOWithoutConfirmation(Output)
940:                GoTo TryExcelAutomation
950:
                End If
960:
            End If
970:
        Else
' Reached when loading failed, or after an out-of-memory or zero-byte save result; the zero-byte
' file was already deleted.
TryExcelAutomation:
980:        Output = ExcelAppToPdf(xlsFile, Output)
990:
        End If

1000:   If My.Computer.FileSystem.FileExists(Output) Then
1010:       GemBoxSpreadSheetToPdf = Output
1020:       Exit Function
        End If

1030:   Exit Function
' The file name is added to the report so a failing input can be identified.
ERRORHANDLER:

1040:   subGlobalErrorHandler(Err.Description & vbNewLine & "FileName = " & xlsFile, Err.Number, Erl, "mPdfConversion.GemBoxSpreadSheetToPdf")
    End Function

    ''' <summary>
    ''' Sets the left section of the worksheet's default-page header, or its footer when
    ''' intPrintFileNameLocation is nonzero, to the cleaned title. Any content already in that
    ''' section is replaced. The same enable flag and blank check as the document version apply.
    ''' </summary>
    Public Sub InsertEmailAttachmentNameToHeaderInXls(ByRef worksheet As ExcelWorksheet, ByVal HeaderTitle As String)

10:     On Error GoTo ERRORHANDLER

        Dim TheHeaderTitle = getFileNameWithoutInnerAttachmentSpace(HeaderTitle)

20:     If objGlobalSettings.intPrintFileNameInHeader <> 0 And Trim(TheHeaderTitle) <> "" Then

30:         If objGlobalSettings.intPrintFileNameLocation = 0 Then
40:             worksheet.HeadersFooters.DefaultPage.Header.LeftSection.Content = TheHeaderTitle
50:
            Else
60:             worksheet.HeadersFooters.DefaultPage.Footer.LeftSection.Content = TheHeaderTitle
70:
            End If
80:
        End If
90:     Exit Sub
' Reports the error; the worksheet keeps its previous header and footer.
ERRORHANDLER:

100:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPdfConversion.InsertEmailAttachmentNameToHeaderInXls")
    End Sub


    ''' <summary>
    ''' Presentation counterpart of the other converters, with no page-setup changes: it loads,
    ''' saves with conformance and DPI, retries without DPI, and falls back to PowerPointAppToPdf.
    ''' It returns the output path, or Nothing when no file exists.
    ''' </summary>
    Public Function GemBoxPresentationToPdf(ByVal pptFile As String, ByVal PdfFile As String, Optional ByVal HeaderTitle As String = "")
10:     On Error GoTo ERRORHANDLER
        Dim Output As String
20:     Output = PdfFile
30:     Dim ErrorDes = ""

40:     Output = GetTruncatedFullFilePath(Output)
50:     Output = GetFileNamePathAfterOverwritePolicy(Output)
60:

        ' Only the exact text pptx selects the Pptx reader; every other extension, including
        ' upper-case ones, starts with Ppt and relies on the option-less retry.
        Dim LoadOption As GemBox.Presentation.LoadOptions
70:     Select Case GetExtensionNameWithoutDotFromFileName(pptFile)
            Case "pptx"
80:             LoadOption = GemBox.Presentation.LoadOptions.Pptx
90:
            Case Else
100:            LoadOption = GemBox.Presentation.LoadOptions.Ppt
110:
        End Select

120:    Dim ppt As PresentationDocument = Nothing
130:    On Error Resume Next
140:    ppt = PresentationDocument.Load(pptFile, LoadOption)
150:    If ppt Is Nothing Then
160:        On Error Resume Next
170:        ppt = PresentationDocument.Load(pptFile)
180:
        End If
190:    Err.Clear()

200:    On Error GoTo ERRORHANDLER
210:    If ppt IsNot Nothing Then
220:        Dim PdfOption As New GemBox.Presentation.PdfSaveOptions

230:        PdfOption.ConformanceLevel = GemBoxPdfConformanceLevel()
240:        PdfOption.ImageDpi = GemBoxPdfImageDpi()
250:        On Error Resume Next
260:        ppt.Save(Output, PdfOption)
270:        If Err.Number <> 0 Then
280:            If GemBoxPdfImageDpi() <> 0 Then
290:                Err.Clear()
300:                DeleteFileIOWithoutConfirmation(Output)
310:                PdfOption = New GemBox.Presentation.PdfSaveOptions
320:                With PdfOption
330:                    .ConformanceLevel = GemBoxPdfConformanceLevel()
340:
                    End With
350:                On Error Resume Next
360:                ppt.Save(Output, PdfOption)
370:
                End If
380:
            End If

390:        If Err.Number <> 0 Then
400:            ErrorDes = Err.Description
410:
            End If

420:        ReleaseCOM(ppt, True)
430:        ppt = Nothing

440:        If My.Computer.FileSystem.FileExists(Output) = False Then
450:            If ErrorDes <> "" Then
460:                If InStr(ErrorDes, "System.OutOfMemoryException") > 0 Then
470:                    Err.Clear()
480:                    GoTo TryPowerPointAutomation
490:
                    End If
500:
                End If
510:
            Else
520:            If GetFileSize(Output) = 0 Then
530:                DeleteFileIOWithoutConfirmation(Output)
540:                GoTo TryPowerPointAutomation
550:
                End If
560:
            End If
570:
        Else
' Reached when loading failed, or after an out-of-memory or zero-byte save result.
TryPowerPointAutomation:
580:        Output = PowerPointAppToPdf(pptFile, Output)
590:
        End If

600:    If My.Computer.FileSystem.FileExists(Output) Then
610:        GemBoxPresentationToPdf = Output
620:        Exit Function
        End If

630:    Exit Function
' Reports under the label given below; the function result stays Nothing.
ERRORHANDLER:

640:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPdfConversion.SavePowerPointToPdf")

    End Function

End Module
