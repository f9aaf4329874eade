Imports GemBox.Pdf
Imports GemBox.Pdf.Content
Imports GemBox.Pdf.Security
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Public module members are shared program-wide without qualification, so the dictionaries and
''' settings below act as global state that any caller can read or replace.
''' </summary>
Public Module mPDF

    ''' <summary>
    ''' Pairs a PDF file path with a bookmark string; the dicPdfsList dictionary below stores these
    ''' records by string key.
    ''' </summary>
    Public Class cPdf

        Public PdfPath As String
        Public pdfBookmark As String

    End Class

    ''' <summary>
    ''' Var Declare for Bookmark, Pdf Merger
    ''' </summary>

    Public dicFolderItemsCount As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Declared as a VB Collection, whose indexes start at 1 and whose items may be added with or
    ''' without a string key.
    ''' </summary>
    Public dicTempfolders As New Collection

    ''' <summary>
    ''' Dictionary.Add throws on a duplicate key, so code filling these maps must check ContainsKey
    ''' or assign through the indexer when a key can recur.
    ''' </summary>
    Public dicFilesToBeEmbeddedToPdf As New Dictionary(Of String, String)

    ''' <summary>
    ''' Values are cPdf references, so changing a record read from the dictionary changes the stored
    ''' entry too.
    ''' </summary>
    Public dicPdfsList As New Dictionary(Of String, cPdf)

    Public dicBookmarkNames As New Dictionary(Of String, String)

    ''' <summary>
    ''' A shared, writable field rather than a constant, so any caller can switch the image format
    ''' for the whole program; it starts as PNG.
    ''' </summary>
    Public PDF_PAGE_FORMAT As ImageFormat = ImageFormat.Png

    ''' <summary>
    ''' One semicolon-separated string of *.ext wildcard patterns covering document, spreadsheet,
    ''' presentation, image, camera-raw, mail and archive extensions; testing a single extension
    ''' against it means splitting on ';'.
    ''' </summary>
    Public Const SUPPORTED_FILES_FILTER As String = "*.docx;*.docm;*.xml;*.doc;*.htm;*.html;*.mht;*.mhtml;*.dotx;*.dotm;*.dot;*.rtf;*.txt;*.odt;*.wpd;*.wps;*.pdf;*.log;*.vb;*.c;*.h;*.config;*.ini;*.css;*.xl;*.xlsx;*.xlsm;*.xlsb;*.xlam;*.xltx;*.xltm;*.xls;*.xlt;*.xla;*.xlm;*.xlw;*.odc;*.uxdc;*.ods;*.csv;*.prn;*.pptx;*.ppt;*.pptm;*.ppsx;*.pps;*.ppsm;*.potx;*.pot;*.potm;*.odp;*.bmp;*.cut;*.dds;*.ico;*.gif;*.jpg;*.jpeg;*.lbm;*.pcd;*.pcx;*.pic;*.png;*.psd;*.sgi;*.tga;*.tif;*.tiff;*.zip;*.eml;*.msg;*.j2k;*.jp2;*.jb2;*.jbig2;*.wmf;*.exr;*.hdr;*.iff;*.jng;*.ppm;*.pgm;*.pbm;*.pfm;*.ras;*.wbmp;*.xbm;*.xpm;*.mng;*.koa;*.raw;*.nef;*.nrw;*.cr2;*.crw;*.pef;*.arw;*.srw;*.sr2;*.orf;*.mrw;*.mdc;*.dcr;*.kdc;*.mos;*.erf;*.raf;*.3fr;*.dng;*.mef;*.rw2;*.x3f;*.srf;*.ari;*.bay;*.cri;*.cap;*.iiq;*.eip;*.dcs;*.drf;*.k25;*.fff;*.ptx;*.pxn;*.r3d;*.rwl;*.rwz;*.cs1;*.cxi;*.j6i"

    ''' <summary>
    ''' To check if PDF is encrypted or not
    ''' </summary>
    ''' <param name="PdfFile"></param>
    ''' <returns></returns>
    Public Function IsPdfPasswordProtected(PdfFile As String) As Boolean

        ' Captured by the LoadingEncrypted lambda below, so the handler's assignment is visible
        ' here whether Load returns or throws.
        Dim bPasswordProtected As Boolean

        Dim iERL As Integer: iERL = 10

        ' A missing file exits with the Boolean default, False, so callers cannot tell it apart
        ' from an unencrypted file.
        If Not (My.Computer.FileSystem.FileExists(PdfFile)) Then
            Exit Function
        End If

        iERL = 20

        Dim pdf As GemBox.Pdf.PdfDocument = Nothing

        iERL = 30
        bPasswordProtected = False

        iERL = 40
        Dim loadOptions As New PdfLoadOptions()

        iERL = 50
        ' Authorization at open makes LoadingEncrypted fire during Load inside the Try below, not
        ' later when encrypted content is first read.
        loadOptions.AuthorizationOnDocumentOpen = True

        iERL = 60
        ' The handler only records that the file is encrypted; it supplies no password, so for an
        ' encrypted file Load runs on without any password having been set.
        AddHandler loadOptions.LoadingEncrypted, Sub(sender, e)
                                                     bPasswordProtected = True
                                                 End Sub

        iERL = 90

        ' Both Catch blocks swallow every exception, so the result is whatever the handler set
        ' before any failure: an encrypted file gives True and a damaged unencrypted file gives
        ' False.
        Try
            iERL = 100
            pdf = GemBox.Pdf.PdfDocument.Load(PdfFile, loadOptions)

            'end of the check
            iERL = 110
            ' The document is opened only to run the check, so it is closed at once to release the
            ' file.
            pdf.Close()
            iERL = 120
            pdf = Nothing
            iERL = 130
        Catch ex As InvalidPdfPasswordException
            iERL = 140
        Catch ex As Exception
            iERL = 150
        End Try

        iERL = 160
        Return bPasswordProtected

    End Function

    ''' <summary>
    ''' If the password is incorrect then throws  error as PDFSharp.Cannotowererrorexception
    ''' </summary>
    ''' <param name="strSendMessage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckIfPasswordIncorrect(strSendMessage As String) As Boolean

10:     On Error GoTo L0

20:     Dim bIncorrectPass As Boolean = False

30:     If InStr(LCase(strSendMessage), "password") > 0 Then
40:         bIncorrectPass = True
50:     Else
60:         bIncorrectPass = (mPdfMerger.IsEnglishOS() = False)
70:     End If

80:     Return bIncorrectPass


90:     Exit Function
' Reached only on a runtime error above; after the global handler the function returns False.
' Normally the message text decides: any casing of "password" gives True, e.g. "Invalid PASSWORD",
' while any other message gives True exactly when mPdfMerger.IsEnglishOS returns False, so on such
' systems every message counts as a password failure.
L0:

100:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.CheckIfPasswordIncorrect")

    End Function

    ''' <summary>
    ''' Gets Output name without Temp
    ''' </summary>
    ''' <param name="strPdfFileName"></param>
    ''' <returns></returns>
    Public Function GetPdfNameWithoutTMP(ByVal strPdfFileName As String) As String

10:     On Error GoTo L0

20:     Dim strPDFName As String = ""

30:     strPDFName = fncGetFileName(strPdfFileName)

40:     strPDFName = Replace(strPDFName, ".pdf.tmp", ".pdf")

50:     Return strPDFName

60:     Exit Function
' Reached only on an error above, after which the function returns Nothing. Normally it takes the
' result of fncGetFileName and replaces ".pdf.tmp" with ".pdf", so "report.pdf.tmp" becomes
' "report.pdf"; a name without that text comes back unchanged.
L0:

70:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.GetPdfNameWithoutTMP")

    End Function

    ''' <summary>
    ''' Apply pdf password
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="PDFSecurity"></param>
    Public Function ApplyPasswordToPdf(ByRef document As GemBox.Pdf.PdfDocument, ByVal PDFSecurity As cSecurity, Optional blnForce As Boolean = False) As Boolean

10:     On Error GoTo L0

20:     Dim bCreatePassword As Boolean = False
30:     Dim bAddOpenPassword As Boolean = False
40:     Dim bAddPermissionsPassword As Boolean = False

50:     Dim bSuccess As Boolean = False

60:     bSuccess = True

        'check requiremnts for password
70:     Dim strOpenPassWord As String = ""
80:     Dim strPermissionsPassword As String = ""

90:     If PDFSecurity.blnOpenPassword Then

100:        If PDFSecurity.strOpenPassword <> "" Then
110:            strOpenPassWord = PDFSecurity.strOpenPassword
120:            bCreatePassword = True
130:        End If

140:    End If
150:    If PDFSecurity.blnPermissionsPassword Then

160:        If PDFSecurity.strPermissionsPassword <> "" Then
170:            bCreatePassword = True
180:            bAddPermissionsPassword = True
190:            strPermissionsPassword = PDFSecurity.strPermissionsPassword
200:        End If

210:    End If

220:    bCreatePassword = bCreatePassword And bSuccess


230:    If bCreatePassword Then

250:        Dim pesEncryption As PdfPasswordEncryption = document.SaveOptions.SetPasswordEncryption()

270:        If (objGlobalSettings.intApplyAdvancedEncryptionSettings) Then
280:            Dim pel As GemBox.Pdf.Security.PdfEncryptionLevel
300:            Select Case (objGlobalSettings.intEncryptionAlgorithm)
                    ' intEncryptionAlgorithm picks cipher and key length only when
                    ' intApplyAdvancedEncryptionSettings is nonzero: 0 gives RC4 40-bit, 1 RC4
                    ' 128-bit, 2 AES 128-bit, 3 AES 256-bit, and any other value, such as 4 or -1,
                    ' falls back to AES 128-bit. With advanced settings off, the level and options
                    ' stay as SetPasswordEncryption created them.
                    Case 0
                        'rc4 40
320:                    pel = New GemBox.Pdf.Security.PdfEncryptionLevel(PdfEncryptionAlgorithm.Rc4, 40)
                        Exit Select
330:                Case 1
                        'rc4 128
350:                    pel = New GemBox.Pdf.Security.PdfEncryptionLevel(PdfEncryptionAlgorithm.Rc4, 128)
                        Exit Select
360:                Case 2
                        'AES 128
380:                    pel = New GemBox.Pdf.Security.PdfEncryptionLevel(PdfEncryptionAlgorithm.Aes, 128)
                        Exit Select
390:                Case 3
                        'AES 256
410:                    pel = New GemBox.Pdf.Security.PdfEncryptionLevel(PdfEncryptionAlgorithm.Aes, 256)
                        Exit Select
420:                Case Else
                        'aes 128
440:                    pel = New GemBox.Pdf.Security.PdfEncryptionLevel(PdfEncryptionAlgorithm.Aes, 128)
                        ' The Options flags come from GemBoxEncryptionOption, which reads the
                        ' per-part encryption switches from objGlobalSettings.
                        Exit Select
450:            End Select
460:            pesEncryption.EncryptionLevel = pel
470:            pesEncryption.Options = GemBoxEncryptionOption()
480:        End If
490:        pesEncryption.DocumentOpenPassword = strOpenPassWord
500:        pesEncryption.PermissionsPassword = strPermissionsPassword

510:        If strPermissionsPassword <> "" Then
520:            pesEncryption.Permissions = GemBoxPermission(PDFSecurity)
530:        End If

540:        bAddOpenPassword = True

550:        pesEncryption = Nothing

        End If

560:    Return bAddOpenPassword

570:    Exit Function
' Reached only on an error above; the function then returns False even if SetPasswordEncryption
' already ran. Normally a password counts only when its bln flag is on and its text is non-empty.
' If either kind qualifies, encryption is set on document.SaveOptions, takes effect when the
' caller saves, and the function returns True. With only a permissions password, the open password
' is empty, so the file opens freely but carries the GemBoxPermission restrictions; with neither,
' nothing changes and the function returns False.
L0:

580:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.ApplyPasswordToPdf")

    End Function


    ''' <summary>
    ''' Get bate nuimber format
    ''' </summary>
    ''' <param name="batesDigit"></param>
    ''' <param name="intBatesIndex"></param>
    ''' <returns></returns>
    Public Function GetBatesNumberFormat(ByVal batesDigit As Integer, ByVal intBatesIndex As Integer) As String

10:     On Error GoTo L0

20:     Dim strBateFormattedNumber As String = ""

30:     Dim iLen As Integer = batesDigit - Len(CStr(intBatesIndex))

40:     If iLen > 0 Then

50:         For iCount = 1 To iLen
60:             strBateFormattedNumber = strBateFormattedNumber & "0"
70:         Next

80:     End If

90:     strBateFormattedNumber = strBateFormattedNumber & intBatesIndex

100:    Return strBateFormattedNumber


110:    Exit Function
' Reached only on an error above, after which the function returns Nothing. Normally the index is
' left-padded with zeros to batesDigits characters: 6 digits and index 42 give "000042", while an
' index already as long or longer, such as 3 digits and index 12345, comes back as "12345" with no
' truncation.
L0:

120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.GetBatesNumberFormat")

    End Function


    ''' <summary>
    ''' Get page from tiff
    ''' </summary>
    ''' <param name="file"></param>
    ''' <returns></returns>
    Private Function GetAllPagesFromTiFF(ByVal [file] As String) As List(Of Image)

        ' Each page frame is selected in turn, saved as a TIFF of the active frame into its own
        ' MemoryStream and reloaded, so each returned Image is independent of the source bitmap
        ' disposed after the loop. The streams stay open because Image.FromStream needs its stream
        ' for the lifetime of the image; callers own the returned images.
        On Error GoTo L0

10:     Dim lstImages As New List(Of Image)()
20:     Dim tiff = DirectCast(Image.FromFile([file]), Bitmap)
30:     Dim numberOfPages As Integer = tiff.GetFrameCount(FrameDimension.Page)

40:     For i As Integer = 0 To numberOfPages - 1
50:         tiff.SelectActiveFrame(FrameDimension.Page, i)
60:         Dim bmp As New MemoryStream()
70:         tiff.Save(bmp, ImageFormat.Tiff)
80:         lstImages.Add(Image.FromStream(bmp))
90:     Next

        tiff.Dispose()

100:    Return lstImages

110:    Exit Function
' On error the list built so far is discarded: the function returns Nothing after the handler, and
' the source bitmap is disposed if it was opened.
L0:

260:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.GetAllPagesFromTiFF")
        If tiff IsNot Nothing Then tiff.Dispose()

    End Function

    ''' <summary>
    ''' Get Attachment form pdF
    ''' </summary>
    ''' <param name="PdfFile"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAttachments(ByVal PdfFile As String, ByRef correctPassword As String, ByVal strFolder As String) As Integer

10:     On Error GoTo L0

20:     Dim icount As Integer = 0

30:     If Not (My.Computer.FileSystem.FileExists(PdfFile)) Then
            ' A missing file returns 0 without touching correctPassword.
            Exit Function
        End If

40:     Dim pdfObject As GemBox.Pdf.PdfDocument = Nothing

50:     If Not (TryPasswordProtectedPDF(pdfObject, PdfFile, correctPassword, False)) Then
            ' Loading goes through TryPasswordProtectedPDF, which may prompt for a password and
            ' writes the accepted one back through correctPassword; a cancelled prompt or failed
            ' load returns 0 here.
            Exit Function
        End If

60:     If (pdfObject Is Nothing) Then
            Exit Function
        End If

70:     Dim strOutputFile As String = ""

80:     If (pdfObject.EmbeddedFiles.Count > 0) Then

90:         For Each itmEmbedd In pdfObject.EmbeddedFiles

100:            icount = icount + 1

110:            Dim strFileItem = itmEmbedd.Value
120:            Dim strStream = strFileItem.EmbeddedFile
130:            strOutputFile = fncClearEndSlash(strFolder) & "\" & GetValidWindowsFileName(strFileItem.Name)

140:            Using stmEmbedded = strStream.OpenRead()
150:                Using files As New IO.FileStream(strOutputFile, FileMode.Create)
160:                    stmEmbedded.CopyTo(files)
170:                End Using
180:            End Using

190:        Next

200:    End If

        'end of the check
210:    pdfObject.Close()
220:    pdfObject = Nothing

230:    Return icount

240:    Exit Function
' Each embedded file is written into strFolder under its stored name passed through
' GetValidWindowsFileName. FileMode.Create overwrites an existing file, so two attachments with
' the same cleaned name leave only the last on disk while the count still includes both. On error
' the function returns 0 after the handler and the document is closed, but files already written
' stay in the folder.
L0:

250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.GetAttachments")
        If pdfObject IsNot Nothing Then pdfObject.Close()

    End Function


    ''' <summary>
    ''' Enter the description of AddPageNumberToPdf.
    ''' </summary>
    ''' <param name="document"></param>
    ''' <remarks>Enter the comments for AddPageNumberToPdf.</remarks>
    Public Sub AddPageNumberToPdf(ByRef document As GemBox.Pdf.PdfDocument)

10:     On Error GoTo L0

20:     Dim dblLeftMargin As Double = 20
        ' Margins are in PDF points. PDF measures Y upward from the bottom edge, so bottom
        ' placements use the margin as Y directly while top placements subtract from CropBox.Top.
        Dim dblBottomMargin As Double = 10
        Dim dblRightMargin As Double = 20
        Dim dblTopMargin As Double = 10

30:     Dim dblX As Double
        ' X and Y are not reset per page: a location matching no Case keeps the previous page's
        ' values, which start at 0, 0, the lower-left corner.
        Dim dblY As Double

40:     Dim formattedText As New PdfFormattedText()
        ' Page Number
50:     formattedText.FontFamily = New PdfFontFamily("Helvetica")
60:     formattedText.FontSize = 10

70:     Dim L As Integer = document.Pages.Count()
        ' L is counted once before the loop, so each stamp reads "Page n of L", e.g. "Page 3 of
        ' 12" on the third of twelve pages.
        Dim iCount As Integer = 0

80:     For Each page As PdfPage In document.Pages

90:         iCount = iCount + 1

100:        formattedText.Clear()
110:        formattedText.Append(String.Format("Page {0} of {1}", iCount, L))

120:        Select Case objGlobalSettings.intPageNumberLocation
                ' Positions come from the measured text, with the point treated as the text's
                ' lower-left corner. On a crop box 595 wide with text 60 wide, TopCenter gives X =
                ' (595 - 60) / 2 = 267.5 and TopRight gives X = 595 - 20 - 60 = 515. Top
                ' placements use Top - 10 - Height, so the top edge of the text sits 10 points
                ' below the top of the box.
                Case mGlobal.enPageNumberLocation.TopLeft
130:                dblX = dblLeftMargin
140:                dblY = page.CropBox.Top - dblTopMargin - formattedText.Height
150:            Case mGlobal.enPageNumberLocation.TopCenter
160:                dblX = (page.CropBox.Width - formattedText.Width) / 2
170:                dblY = page.CropBox.Top - dblTopMargin - formattedText.Height
180:            Case mGlobal.enPageNumberLocation.TopRight
190:                dblX = page.CropBox.Width - dblRightMargin - formattedText.Width
200:                dblY = page.CropBox.Top - dblTopMargin - formattedText.Height

210:            Case mGlobal.enPageNumberLocation.BottomLeft
220:                dblX = dblLeftMargin
230:                dblY = dblBottomMargin

240:            Case mGlobal.enPageNumberLocation.BottomCenter
250:                dblX = (page.CropBox.Width - formattedText.Width) / 2
260:                dblY = dblBottomMargin
270:            Case mGlobal.enPageNumberLocation.BottomRight
280:                dblX = page.CropBox.Width - dblRightMargin - formattedText.Width
290:                dblY = dblBottomMargin
300:            Case Else

            End Select

            ' A pending error number stops stamping of the remaining pages and is cleared so it
            ' does not carry into later code; pages already stamped keep their numbers.
            If Err.Number Then
                Err.Clear()
                Exit For
            End If

310:        page.Content.DrawText(formattedText, New PdfPoint(dblX, dblY))

320:    Next

330:    Exit Sub

' Reached only on an error above; the handler reports it and the routine ends with the pages
' stamped so far left in place. The location comes from objGlobalSettings.intPageNumberLocation,
' while the Function overload below takes it as a parameter.
L0:
340:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.AddPageNumberToPdf")

    End Sub

    ''' <summary>
    ''' Same placement as the Sub above, but the location is passed in and the result is True once
    ''' at least one page has been stamped; a document with no pages returns False.
    ''' </summary>
    Public Function AddPageNumberToPdf(ByRef document As GemBox.Pdf.PdfDocument, ByVal intPageNumberLocation As Integer) As Boolean

10:     On Error GoTo L0

20:     Dim bSuccess As Boolean = False

30:     Dim dblLeftMargin As Double = 20
        Dim dblTopMargin As Double = 10
        Dim dblRightMargin As Double = 20
        Dim dblBottomMargin As Double = 10

40:     Dim dblX As Double
        Dim dblY As Double

50:     Dim formattedText As New PdfFormattedText()
        ' Page Number
60:     formattedText.FontFamily = New PdfFontFamily("Helvetica")
70:     formattedText.FontSize = 10

80:     Dim L As Integer = document.Pages.Count()
        Dim iCount As Integer = 0

90:     For Each page As PdfPage In document.Pages

100:        iCount = iCount + 1

110:        formattedText.Clear()
120:        formattedText.Append(String.Format("Page {0} of {1}", iCount, L))

130:        Select Case intPageNumberLocation
                ' Geometry matches the Sub: for BottomRight on a 612-point-wide box with text 70
                ' wide, X = 612 - 20 - 70 = 522 and Y = 10.
                Case mGlobal.enPageNumberLocation.TopLeft
140:                dblX = dblLeftMargin
150:                dblY = page.CropBox.Top - dblTopMargin - formattedText.Height
160:            Case mGlobal.enPageNumberLocation.TopCenter
170:                dblX = (page.CropBox.Width - formattedText.Width) / 2
180:                dblY = page.CropBox.Top - dblTopMargin - formattedText.Height
190:            Case mGlobal.enPageNumberLocation.TopRight
200:                dblX = page.CropBox.Width - dblRightMargin - formattedText.Width
210:                dblY = page.CropBox.Top - dblTopMargin - formattedText.Height

220:            Case mGlobal.enPageNumberLocation.BottomLeft
230:                dblX = dblLeftMargin
240:                dblY = dblBottomMargin

250:            Case mGlobal.enPageNumberLocation.BottomCenter
260:                dblX = (page.CropBox.Width - formattedText.Width) / 2
270:                dblY = dblBottomMargin
280:            Case mGlobal.enPageNumberLocation.BottomRight
290:                dblX = page.CropBox.Width - dblRightMargin - formattedText.Width
300:                dblY = dblBottomMargin
310:            Case Else
            End Select

            ' Leaving the loop here still returns True if an earlier page was stamped.
            If Err.Number Then
                Err.Clear()
                Exit For
            End If

320:        page.Content.DrawText(formattedText, New PdfPoint(dblX, dblY))

330:        bSuccess = True

340:    Next

350:    Return bSuccess

360:    Exit Function
' After the handler the function returns False, the Boolean default, even if some pages were
' already stamped.
L0:
370:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.AddPageNumberToPdf")

    End Function


    ''' <summary>
    ''' Enter the description of AddTitleCaption.
    ''' </summary>
    ''' <param name="document"></param>
    ''' <remarks>Enter the comments for AddTitleCaption.</remarks>
    Public Sub AddTitleCaption(ByRef document As GemBox.Pdf.PdfDocument, ByVal blnInsertPageNumber As Boolean)

10:     On Error GoTo L1

20:     Dim dblLeftMarging As Double = 20
        ' Only intTitleCaptionLocation = TopCenter puts the caption at the top; every other value
        ' centers it at the bottom, 10 points above the lower edge.
        Dim dblTopMargin As Double = 10
        Dim dblRightMargin As Double = 20
        Dim dblBottomMargin As Double = 10

30:     Dim dblX As Double
        ' When page numbers are also being inserted at the same center spot, the caption moves to
        ' the left margin so the two do not share the center position. This happens for a
        ' TopCenter caption with TopCenter page numbers, or a bottom caption with BottomCenter
        ' page numbers; page numbers elsewhere leave the caption centered.
        Dim dblY As Double

40:     If Trim(objGlobalSettings.strTitleCaption) <> "" Then

50:         Dim formattedText As New PdfFormattedText()

60:         formattedText.FontFamily = New PdfFontFamily("Helvetica")
70:         formattedText.FontSize = 10
80:         formattedText.Append(Trim(objGlobalSettings.strTitleCaption))

90:         For Each page As PdfPage In document.Pages
100:            If (objGlobalSettings.intTitleCaptionLocation = enTitleCaptionLocation.TopCenter) Then
110:                dblX = (page.CropBox.Width - formattedText.Width) / 2
120:                dblY = page.CropBox.Top - dblTopMargin - formattedText.Height

130:                If blnInsertPageNumber Then
140:                    If objGlobalSettings.intPageNumberLocation = enPageNumberLocation.TopCenter Then
150:                        dblX = dblLeftMarging
160:                    End If
170:                End If

180:            Else
190:                dblX = (page.CropBox.Width - formattedText.Width) / 2
200:                dblY = dblBottomMargin

210:                If blnInsertPageNumber Then
220:                    If objGlobalSettings.intPageNumberLocation = enPageNumberLocation.BottomCenter Then
230:                        dblX = dblLeftMarging
240:                    End If
250:                End If

260:            End If

                ' Replaces the L1 handler for the rest of the routine: from here on a failing
                ' DrawText only sets Err instead of jumping to L1, and the check below ends the
                ' loop.
                On Error Resume Next

270:            page.Content.DrawText(formattedText, New PdfPoint(dblX, dblY))

                If Err.Number Then
                    Err.Clear()
                    Exit For
                End If

280:        Next
290:    End If
300:    Exit Sub
' A blank or whitespace-only caption skips all drawing. Errors raised before the On Error Resume
' Next above first runs come here and go to the global handler.
L1:
310:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.AddTitleCaption")

    End Sub


    ''' <summary>
    ''' Setting Varaible for Wateramrk
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="PDFWatermark"></param>
    ''' <returns></returns>
    ''' <remarks>Enter the comments for AddWatermarkToPdf_.</remarks>
    Public Function AddWatermarkToPdf(ByRef document As GemBox.Pdf.PdfDocument, ByVal PDFWatermark As cWatermark) As Boolean

10:     On Error GoTo L0

        ' Any WatermarkType other than Image is treated as text.
        Dim bSuccess As Boolean = False

20:     If (PDFWatermark.WatermarkType = enWatermarkType.Image) Then
30:         bSuccess = AddWatermarkImageToPdf(document, PDFWatermark)
40:     Else
50:         bSuccess = AddWatermarkTextToPdf(document, PDFWatermark)
60:     End If

        Return bSuccess

70:     Exit Function
' On error the function returns False after the handler; errors inside the two helpers are handled
' there, and their False results pass straight through.
L0:

80:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.AddWatermarkToPdf")

    End Function

    ''' <summary>
    ''' Add Wateramrk to pdf
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="PDFWatermark"></param>
    ''' <returns></returns>
    Public Function AddWatermarkImageToPdf(ByRef document As GemBox.Pdf.PdfDocument, ByVal PDFWatermark As cWatermark) As Boolean

10:     On Error GoTo L0

20:     Dim bSuccess As Boolean = False

30:     Dim image As PdfImage = PdfImage.Load(PDFWatermark.WatermarkImagePath)

50:     Dim pcgBackground As PdfContentGroup
        ' Each page gets its own content group appended to its content elements, and the image is
        ' centered on the crop box. On a 612 by 792 crop box, a 400 by 300 image gives X = 106 and
        ' Y = 246.
        Dim dblX As Double = 50
        ' watermarkFontOpacity is a percentage and "/" yields a Double in VB, so 30 becomes 0.3 on
        ' the group's fill format.
        Dim dblY As Double = 50

60:     For Each page As PdfPage In document.Pages

70:         pcgBackground = page.Content.Elements.AddGroup()

80:         dblX = (page.CropBox.Width - image.Size.Width) / 2
90:         dblY = (page.CropBox.Height - image.Size.Height) / 2

100:        If (dblX < 0) Then
                ' A negative X is moved to 50; for example, a 700-wide image on a 612-wide page
                ' gives (612 - 700) / 2 = -44.
                dblX = 50
            End If

110:        If (dblY < 50) Then
                ' Y uses a different limit: anything below 50, not just a negative value, is
                ' raised to 50.
                dblY = 50
            End If

120:        pcgBackground.DrawImage(image, New PdfPoint(dblX, dblY))

130:        pcgBackground.Format.Fill.Opacity = PDFWatermark.watermarkFontOpacity / 100

140:    Next

150:    image = Nothing
160:    pcgBackground = Nothing
170:    bSuccess = True

180:    Return bSuccess

190:    Exit Function
' The same PdfImage object is drawn on every page. On error the function returns False after the
' handler, and pages already processed keep their images.
L0:

200:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.AddWatermarkImageToPdf")

    End Function

    ''' <summary>
    ''' Add Wateramrk text to PDF
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="PDFWatermark"></param>
    ''' <returns></returns>
    Public Function AddWatermarkTextToPdf(ByRef document As GemBox.Pdf.PdfDocument, ByVal PDFWatermark As cWatermark) As Boolean

10:     On Error GoTo L0

20:     Dim bSuccess As Boolean = False

30:     Using formattedText As New PdfFormattedText()

40:         formattedText.FontFamily = New PdfFontFamily(PDFWatermark.FontName)
50:         formattedText.FontSize = PDFWatermark.watermarkFontSize
60:         If PDFWatermark.blnBold Then
70:             formattedText.FontWeight = PdfFontWeight.Bold
80:         End If
90:         If PDFWatermark.blnItalics Then
100:            formattedText.FontStyle = PdfFontStyle.Italic
110:        End If

120:        formattedText.Color = GetFontColorObjectFromIndexGembox(PDFWatermark.intFontColor)
130:        formattedText.Opacity = PDFWatermark.watermarkFontOpacity / 100

140:        formattedText.Append(String.Join(vbNewLine, PDFWatermark.watermarkText))

150:        For Each page As PdfPage In document.Pages

160:            Dim transform As PdfMatrix = page.Transform
170:            transform.Invert()

180:            Dim pageSize As PdfSize = page.Size
190:            transform.Translate(CDbl((pageSize.Width - formattedText.Width) / 2), CDbl(((pageSize.Height - formattedText.Height) / 2)))

200:            If (PDFWatermark.watermarkRotation <> 0) Then
210:                Dim Diagonal As Double = PDFWatermark.watermarkRotation
220:                transform.Rotate(Diagonal, CDbl(formattedText.Width / 2), CDbl((formattedText.Height / 2)))
230:            End If

240:            Dim quad As New PdfQuad(New PdfPoint(0, 0), New PdfPoint(formattedText.Width, 0), New PdfPoint(formattedText.Width, formattedText.Height), New PdfPoint(0, formattedText.Height))
250:            transform.Transform(quad)

260:            Dim cropBox As PdfRectangle = page.CropBox
270:            Dim scale As Double = Math.Min(cropBox.Width / (quad.Right - quad.Left), cropBox.Height / (quad.Top - quad.Bottom))

280:            transform.Scale(scale, scale, CDbl((formattedText.Width / 2)), CDbl((formattedText.Height / 2)))

290:            If (Err.Number <> 0) Then
                    ' A pending error ends the loop before this page is drawn; earlier pages keep
                    ' their watermark and the function still returns True.
                    Err.Clear()
                    Exit For
                End If

300:            page.Content.DrawText(formattedText, transform)

310:        Next

320:        bSuccess = True

330:    End Using

340:    Return bSuccess

350:    Exit Function
' The lines of watermarkText are joined with vbNewLine into one block. Per page, the matrix starts
' as the inverse of page.Transform, centers the text on the page size, optionally rotates it by
' watermarkRotation about its own center, then scales it about that center so the rotated bounds
' fit the crop box. Scale = min(cropWidth / quadWidth, cropHeight / quadHeight): a 612 by 792 box
' with 300 by 100 bounds gives min(2.04, 7.92) = 2.04. An error here returns False.
L0:

360:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.AddWatermarkTextToPdf")

    End Function

    ''' <summary>
    ''' Add Bates to PDF
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="PDFBates"></param>
    ''' <returns></returns>
    Public Function AddBatesToPdf(ByRef document As GemBox.Pdf.PdfDocument, ByVal PDFBates As cBate) As Boolean

10:     On Error GoTo L0

20:     Dim strBates As String = ""

30:     Dim iBatesStartNumber As Integer = fNZ(ReadSettingFromRegistry("", "BATES_" & PDFBates.BatesTemplateName, PDFBates.batesStartAt - 1), vbInteger)

        ' The counter holds the last number used: each page adds 1 before stamping, and the final
        ' value is written back under the same "BATES_" name. Starting from batesStartAt - 1,
        ' which is 0 for a start of 1, a 5-page document is stamped 1 to 5 and 5 is stored, so the
        ' next document with that template continues at 6.
        Dim dblX As Double
        Dim dblY As Double

40:     Dim dblLeftMargin As Double = 20
        ' These are the same 20- and 10-point margins and bottom-up Y as the page-number stamp, so
        ' Bates numbers and page numbers set to the same spot land on the same point.
        Dim dblTopMargin As Double = 10
        Dim dblRightMargin As Double = 20
        Dim dblBottomMargin As Double = 10

60:     Dim formattedText As New PdfFormattedText()

        ' Bates Number
70:     formattedText.FontFamily = New PdfFontFamily(PDFBates.FontName)
80:     formattedText.FontSize = 10

90:     formattedText.FontSize = PDFBates.batesFontSize
100:    formattedText.Color = GetFontColorObjectFromIndexGembox(PDFBates.intFontColor)

110:    Dim iMaxPages As Integer = document.Pages.Count

120:    For Each page As PdfPage In document.Pages

130:        iBatesStartNumber = iBatesStartNumber + 1

140:        formattedText.Clear()

150:        formattedText.Append(PDFBates.batesPrefix & GetBatesNumberFormat(PDFBates.batesDigits, iBatesStartNumber) & PDFBates.batesSuffix)

160:        Select Case (PDFBates.batesPlacement)
                ' Each stamp is prefix, zero-padded counter and suffix: prefix "ABC-", 6 digits
                ' and counter 123 give "ABC-000123". A placement matching no Case keeps the
                ' previous page's position.
                Case enBatesPlacement.TopLeft
170:                dblX = dblLeftMargin
180:                dblY = page.CropBox.Top - dblTopMargin - formattedText.Height
190:            Case enBatesPlacement.TopCenter
200:                dblX = (page.CropBox.Width - formattedText.Width) / 2
210:                dblY = page.CropBox.Top - dblTopMargin - formattedText.Height
220:            Case enBatesPlacement.TopRight
230:                dblX = page.CropBox.Width - dblRightMargin - formattedText.Width
240:                dblY = page.CropBox.Top - dblTopMargin - formattedText.Height
250:            Case enBatesPlacement.BottomLeft

260:                dblX = dblLeftMargin
270:                dblY = dblBottomMargin

280:            Case enBatesPlacement.BottomCenter
290:                dblX = (page.CropBox.Width - formattedText.Width) / 2
300:                dblY = dblBottomMargin
310:            Case enBatesPlacement.BottomRight
320:                dblX = page.CropBox.Width - dblRightMargin - formattedText.Width
330:                dblY = dblBottomMargin

340:        End Select

            ' Exiting here skips the remaining pages but still writes back the counter reached so
            ' far, so the next run continues after the last number stamped.
            If Err.Number Then
                Err.Clear()
                Exit For
            End If

350:        page.Content.DrawText(formattedText, New PdfPoint(dblX, dblY))

360:    Next

370:    WriteSettingToRegistry("", "BATES_" & PDFBates.BatesTemplateName, iBatesStartNumber)

380:    Return True

390:    Exit Function
' An error here skips the registry write, so the next run starts from the old stored value even
' though some pages were stamped; the function then returns False.
L0:

400:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.AddBatesToPdf")

    End Function


    ''' <summary>
    ''' Get Advance Encryotion Settings
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GemBoxEncryptionOption() As GemBox.Pdf.Security.PdfEncryptionOptions

10:     On Error GoTo L0

20:     Dim pempermissions As GemBox.Pdf.Security.PdfEncryptionOptions = 0

30:     If (objGlobalSettings.intEncryptContent = -1) Then
40:         pempermissions = PdfEncryptionOptions.AllExcludeEmbeddedFiles
50:     End If
60:     If (objGlobalSettings.intEncryptEmbeddedFiles = -1) Then
70:         pempermissions = pempermissions Or PdfEncryptionOptions.EmbeddedFiles
80:     End If
90:     If (objGlobalSettings.intEncryptMetadata = -1) Then
100:        pempermissions = pempermissions Or PdfEncryptionOptions.Metadata
110:    End If
120:    If (objGlobalSettings.intEncryptAll = -1) Then
130:        pempermissions = pempermissions Or PdfEncryptionOptions.All
140:    End If

150:    Return pempermissions

160:    Exit Function
' Each setting equal to -1, the VB value of True, adds flags: content sets
' AllExcludeEmbeddedFiles, and embedded files, metadata and All are then ORed on. With none set
' the result is 0, meaning no options, and an error also yields 0 after the handler.
L0:

170:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.GemBoxEncryptionOption")

    End Function

    ''' <summary>
    ''' Read Gembox Permissions
    ''' </summary>
    ''' <param name="PDFSecurity"></param>
    ''' <returns></returns>
    Public Function GemBoxPermission(ByVal PDFSecurity As cSecurity) As PdfUserAccessPermissions


10:     On Error GoTo L0

20:     Dim pap As PdfUserAccessPermissions

30:     If (PDFSecurity.blnAllowAssembly) Then
40:         pap = PdfUserAccessPermissions.Assembly
50:     End If
60:     If (PDFSecurity.blnAllowCopy) Then
70:         pap = pap Or PdfUserAccessPermissions.ContentCopyingOrExtraction
80:     End If
90:     If (PDFSecurity.blnAllowAnnotation) Then
100:        pap = pap Or PdfUserAccessPermissions.InteractiveFormFillingAndSigning
110:    End If
120:    If (PDFSecurity.blnAllowChanges) Then
130:        pap = pap Or PdfUserAccessPermissions.DocumentModification
140:    End If
150:    If (PDFSecurity.blnAllowPrinting) Then
160:        pap = pap Or PdfUserAccessPermissions.SufficientPrinting
170:    End If
180:    If PDFSecurity.blnAllowQualityPrint Then
190:        pap = pap Or PdfUserAccessPermissions.FullPrinting
200:    End If
210:    If (PDFSecurity.blnAllowAccessibility) Then
220:        pap = pap Or PdfUserAccessPermissions.ContentExtractionForAccessibility
230:    End If
240:    If (PDFSecurity.blnAllowFormFilling) Then
250:        pap = pap Or PdfUserAccessPermissions.FormFillingOrSigning
260:    End If

270:    Return pap

280:    Exit Function
' Flags start at 0 and each allowed action ORs in one permission, so copy plus printing gives
' ContentCopyingOrExtraction Or SufficientPrinting, and nothing allowed gives 0. blnAllowPrinting
' and blnAllowQualityPrint map to separate flags. An error returns 0 after the handler.
L0:

290:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.GemBoxPermission")

    End Function

    ''' <summary>
    ''' Create blank PDF with any text .... to be used in deleted attachments
    ''' </summary>
    ''' <param name="outPdf">Save Output file, here must be .pdf.tmp filename</param>
    ''' <param name="strContent">Content to be written into pdF</param>
    Public Sub CreateBlankPdf(ByVal outPdf As String, ByVal strContent As String)

        ' iERL marks the last step reached so the Catch can pass it to the global handler as the
        ' failing location, in place of Erl, which only numbered lines set.
        Dim iERL As Integer = 10

        Try

            iERL = 20
            ' A two-argument call binds to this overload, since VB prefers a candidate that needs
            ' no omitted optional parameters; the longer form below uses 12-point text.
            Dim doc As New GemBox.Pdf.PdfDocument

            iERL = 30
            Dim page As PdfPage = doc.Pages.Add()

            iERL = 40
            Using formattedText As New PdfFormattedText()
                iERL = 50

                formattedText.FontFamily = New PdfFontFamily("Helvetica")
                iERL = 60

                formattedText.FontSize = 10
                iERL = 70

                formattedText.AppendLine(strContent)
                iERL = 80
                Dim dblX As Double = 100
                ' Y is taken after the text is appended, so Height covers every line and the top
                ' edge of the block ends 100 points below the top of the crop box; X is a fixed
                ' 100 points from the left.
                Dim dblY As Double = page.CropBox.Top - 100 - formattedText.Height

                iERL = 90
                page.Content.DrawText(formattedText, New PdfPoint(dblX, dblY))
                iERL = 100
            End Using
            ' Fresh default options are used, so no encryption settings from ApplyPasswordToPdf
            ' apply to this new document.
            Dim saveOptions As New PdfSaveOptions()

            iERL = 110
            doc.Save(outPdf, saveOptions)
            iERL = 120
            doc.Close()
            iERL = 130
            doc = Nothing

            iERL = 140
        Catch ex As Exception
            iERL = 150
            ' Failures are written to debug output and reported through the global handler, and
            ' outPdf may not exist afterwards.
            Debug.Write(ex.Message)
            subGlobalErrorHandler(ex.Message, Err.Number, iERL, "mPDF.CreateBlankPdf")
            iERL = 160
        End Try
    End Sub

    ''' <summary>
    ''' Used to create blank PDF
    ''' </summary>
    ''' <param name="outPdf"></param>
    ''' <param name="strContent"></param>
    ''' <param name="strSourceFileName"></param>
    ''' <param name="strAttachments"></param>
    Public Sub CreateBlankPdf(ByVal outPdf As String, ByVal strContent As String, _
                          Optional ByVal strSourceFileName As String = "", _
                          Optional ByVal strAttachments As String = "")

10:     On Error GoTo L0

20:     Dim doc As New PdfDocument
30:     Dim page As PdfPage = doc.Pages.Add()

40:     Using formattedText As New PdfFormattedText()
50:         formattedText.FontFamily = New PdfFontFamily("Helvetica")
60:         formattedText.FontSize = 12

70:         formattedText.AppendLine(strContent)

80:         If (strSourceFileName <> "") Then

90:             formattedText.FontFamily = New PdfFontFamily("Helvetica")
100:            formattedText.FontSize = 12
110:            formattedText.FontWeight = PdfFontWeight.ExtraBold
120:            formattedText.AppendLine(strSourceFileName)
130:        Else
140:            formattedText.FontFamily = New PdfFontFamily("Helvetica")
150:            formattedText.FontSize = 11
160:            formattedText.FontWeight = PdfFontWeight.Normal
170:            formattedText.AppendLine(strAttachments)
180:        End If

190:        Dim dblX As Double = 100
            ' Font changes made after the first AppendLine apply only to text appended later, so
            ' strContent stays 12 point. The second line is strSourceFileName in extra-bold 12
            ' point, or, when that is empty, strAttachments in 11 point, which is appended even
            ' when it is empty too. Y is computed after both lines, so the top of the block sits
            ' 100 points below the crop box top.
            Dim dblY As Double = page.CropBox.Top - 100 - formattedText.Height

200:        page.Content.DrawText(formattedText, New PdfPoint(dblX, dblY))

210:    End Using

220:    Dim saveOptions As New PdfSaveOptions()

230:    doc.Save(outPdf, saveOptions)
240:    doc.Close()
250:    doc = Nothing

260:    Exit Sub

' On error the routine ends after the handler; whether outPdf exists depends on how far it got,
' since saving comes just before closing.
L0:

270:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.CreateBlankPdf 2")

    End Sub

    ''' <summary>
    ''' Load a PDF, asking for the password when it is protected
    ''' </summary>
    ''' <param name="pdfObject"></param>
    ''' <param name="restrictedPdf"></param>
    ''' <param name="CorrectPassword"></param>
    ''' <returns></returns>
    Public Function TryPasswordProtectedPDF(ByRef pdfObject As GemBox.Pdf.PdfDocument,
                                ByVal restrictedPdf As String, Optional ByRef CorrectPassword As String = "",
                                    Optional ByVal blnReadOnly As Boolean = False) As Boolean

        Dim Success As Boolean
        ' Set only when the user cancels the password dialog; it turns a load that still returns
        ' into a False result.
        Dim binvalidPassword As Boolean

        ' Starts as the caller's CorrectPassword, so a known password is tried first without
        ' prompting; the lambda below clears and refills it between attempts.
        Dim strPassword As String

        Dim iERL As Integer = 10
        Success = False
        binvalidPassword = False

        iERL = 20
        strPassword = CorrectPassword

        iERL = 30
        If Not (My.Computer.FileSystem.FileExists(restrictedPdf)) Then
            ' A missing file returns False without touching pdfObject or CorrectPassword.
            Return Success
        End If

        iERL = 40
        Dim iPdfLoadOptionsPdf As New PdfLoadOptions()

        iERL = 50
        ' Authorization at open makes LoadingEncrypted fire inside Load, so the prompt and any
        ' retries happen before Load returns.
        iPdfLoadOptionsPdf.AuthorizationOnDocumentOpen = True

        iERL = 60
        iPdfLoadOptionsPdf.ReadOnly = blnReadOnly

        iERL = 70

        AddHandler iPdfLoadOptionsPdf.LoadingEncrypted, Sub(sender, e)
                                                            Dim blnWrongPassword As Boolean
                                                            Do
                                                                ' An empty password, whether none was passed in or
                                                                ' the last one was rejected, opens the modal
                                                                ' frmPassword dialog, which shows the file name
                                                                ' without its .tmp suffix.
                                                                If strPassword = "" Then
                                                                    Dim frm As New frmPassword()
                                                                    frm.lblEnterPassword.Text = "'" & GetPdfNameWithoutTMP(restrictedPdf) & "' file is password-protected. Please enter a Password."
                                                                    frm.BringToFront()
                                                                    frm.TopMost = True
                                                                    If frm.ShowDialog() = DialogResult.OK Then
                                                                        strPassword = frm.tbPassword.Text
                                                                    Else
                                                                        ' Cancel records the refusal and leaves the password
                                                                        ' empty, which ends the handler below without
                                                                        ' calling SetPassword.
                                                                        binvalidPassword = True
                                                                        strPassword = ""
                                                                    End If
                                                                    frm.Close()
                                                                    frm = Nothing
                                                                End If
                                                                ' Leaving without SetPassword means no password is
                                                                ' supplied for this file; OK with an empty box also
                                                                ' ends here but does not set binvalidPassword.
                                                                If String.IsNullOrEmpty(strPassword) Then
                                                                    Exit Sub
                                                                End If

                                                                ' SetPassword reports whether the password fits the
                                                                ' file. A wrong one, including a wrong password
                                                                ' passed in by the caller, clears the text, shows a
                                                                ' message and loops back to the dialog, until a
                                                                ' correct password is entered or the user cancels.
                                                                blnWrongPassword = Not e.SetPassword(strPassword)
                                                                If blnWrongPassword Then
                                                                    strPassword = ""
                                                                    MsgBox("The password is incorrect, please try again", MsgBoxStyle.Critical)
                                                                End If
                                                            Loop While blnWrongPassword
                                                        End Sub

        iERL = 310
        Try
            iERL = 320
            pdfObject = GemBox.Pdf.PdfDocument.Load(restrictedPdf, iPdfLoadOptionsPdf)
            iERL = 330
            ' CorrectPassword receives the password that opened the file, or keeps its passed-in
            ' value for a file that never asked for one. If the dialog was cancelled but Load
            ' still returned, pdfObject holds the loaded document while the function returns
            ' False, so the caller still owns that document.
            CorrectPassword = strPassword
            If binvalidPassword = False Then
                iERL = 340
                Success = True
            End If
            iERL = 380
        Catch ex As InvalidPdfPasswordException

            iERL = 390

            ' Load threw before assigning, so any document here is whatever the caller passed in
            ' by reference; it is closed and cleared.
            If Not (pdfObject Is Nothing) Then
                iERL = 400
                pdfObject.Close()
                iERL = 410
                pdfObject = Nothing
                iERL = 420
            End If

            iERL = 430
            Success = False
            iERL = 440
        Catch ex As Exception
            iERL = 450

            If Not (pdfObject Is Nothing) Then
                iERL = 460
                pdfObject.Close()
                iERL = 470
                pdfObject = Nothing
                iERL = 480
            End If

            iERL = 490
            Success = False

            ' Any other load failure is shown to the user, using the inner exception's message
            ' when there is one.
            MsgBox(If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message))

            iERL = 500
            iERL = 510
        End Try

        iERL = 520
        Return Success

    End Function


    ''' <summary>
    ''' Load PDF
    ''' </summary>
    ''' <param name="pdfParentFile"></param>
    ''' <returns></returns>
    Public Function LoadPdfFile(ByVal pdfParentFile As String, ByRef OpenPassword As String, ByVal blnReadOnly As Boolean) As GemBox.Pdf.PdfDocument

10:     On Error GoTo L0

20:     Dim bSuccess As Boolean = False

30:     Dim pdfTempObject As GemBox.Pdf.PdfDocument = Nothing

40:     bSuccess = TryPasswordProtectedPDF(pdfTempObject, pdfParentFile, OpenPassword, blnReadOnly)

90:     Return pdfTempObject

100:    Exit Function
' Reached only on an error above, after which the function returns Nothing. Normally it returns
' whatever TryPasswordProtectedPDF left in the document reference, so Nothing means the file was
' missing or loading failed, and OpenPassword is updated with the accepted password. A cancelled
' prompt does not by itself make the result Nothing.
L0:

110:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDF.LoadPdfFile")

    End Function


End Module
