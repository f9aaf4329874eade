' Converts a document file to PDF by driving Microsoft Word through late-bound COM, and also holds
' small file-name helpers. WordAppToPdf reuses the shared objWordApplication, or creates it
' through GetWordObject. It opens the input, shrinks oversized inline pictures with
' ReformatInlineShapes, resizes or re-papers the sections, and exports to the output path,
' retrying with a shorter name for one error code. ShutdownWord quits and releases that same
' shared instance, so the next conversion has to start Word again. Errors are mostly swallowed or
' passed to subGlobalErrorHandler, so callers see an empty or Nothing result rather than an
' exception.
Option Strict Off
Option Explicit On

Imports System.Reflection

Public Module mWordAutomation

    ''' <summary>
    ''' Shared, late-bound Word instance kept across conversions. WordAppToPdf tests it by setting
    ''' Visible; if that call errors, the reference is dropped and a new instance is created.
    ''' </summary>
    Public objWordApplication = Nothing
    Public Const CONST_PDF_TMP_EXTENSION As String = ".pdf.tmp"
    ''' <summary>
    ''' Compared against the lowercased extension in GetFilePathWithoutExtension, so the stored
    ''' value must stay lowercase.
    ''' </summary>
    Public Const CONST_PDF_EXTENSION As String = ".pdf"

    ''' <summary>
    ''' Word paper-size values that GetWordDocumentPaperSize hands back for PageSetup.PaperSize.
    ''' </summary>
    Public Const wdPaperLetter As Integer = 2
    Private Const wdPaperTabloid As Integer = 23
    Private Const wdPaperLedger As Integer = 19
    Private Const wdPaperLegal As Integer = 4
    Private Const wdPaperExecutive As Integer = 5
    Private Const wdPaperA3 As Integer = 6
    Private Const wdPaperA4 As Integer = 7
    Private Const wdPaper11x17 As Integer = 1
    Private Const wdOrientPortrait As Integer = 0
    Private Const wdOrientLandscape As Integer = 1

    ''' <summary>
    ''' Opened with ExecuteShell when the user answers Yes to the add-in prompt in WordAppToPdf.
    ''' </summary>
    Public Const PDF_XPS_ADDON_SETUP_URL As String = "http://www.microsoft.com/downloads/details.aspx?familyid=4D951911-3E7E-4AE6-B059-A2E79ED87041&displaylang=en"

    ''' <summary>
    ''' Upper limits, in points, for a custom page built from a requested size; larger sizes are
    ''' clamped to these values and given half margins.
    ''' </summary>
    Public Const CONST_POINTS_MAX_WIDTH As Single = 1580
    Public Const CONST_POINTS_MAX_HEIGHT As Single = 1008
    ''' <summary>
    ''' Full and half page margins in points; the full value is also the literal 72 added twice in
    ''' WordAppToPdf's size sums.
    ''' </summary>
    Private Const CONST_POINTS_MARGIN As Single = 72
    Private Const CONST_POINTS_MARGIN_HALF As Single = 36
    ''' <summary>
    ''' Lower limits in points; WordAppToPdf applies them through the literal 300 rather than these
    ''' names.
    ''' </summary>
    Private Const CONST_POINTS_MIN_WIDTH As Single = 300
    Private Const CONST_POINTS_MIN_HEIGHT As Single = 300
    ''' <summary>
    ''' Set as PaperSize before the custom width and height are written to each section.
    ''' </summary>
    Private Const CONST_PAPER_CUSTOM As Integer = 41
    Private Const CONST_PAPER_LEGAL As Integer = 4

#Region " PDFEverywhere MS Word to PDF "

    ''' <summary>
    ''' Word file-format codes; within this module only wdFormatPDF is passed, to
    ''' ExportAsFixedFormat and SaveAs.
    ''' </summary>
    Public Enum typExportToFile
        wdFormatDocument = 0
        wdFormatFilteredHTML = 10
        wdFormatPDF = 17
        wdFormatMHT = 9
        wdFormatXPS = 18
        wdFormatRTF = 6
        wdFormatDocumentDefault = 16
        wdFormatOpenDocumentText = 23
    End Enum

    Public Enum typHTMLBodyCopy
        copyBOF = 0
        copyEOF = 1
        copyPlaceHolder = 2
    End Enum

    ''' <summary>
    ''' Quits Word without saving (argument 0), releases the COM reference and clears the shared
    ''' field, ignoring every error, so it can be called when Word was never started.
    ''' </summary>
    Public Sub ShutdownWord()

10:     On Error Resume Next

20:     If Not objWordApplication Is Nothing Then
30:         objWordApplication.Quit(0)
40:         ReleaseCOM(objWordApplication, True)
50:         objWordApplication = Nothing
        End If
70:     Err.Clear()
    End Sub


    ''' <summary>
    ''' Tries the versioned Word ProgIDs from .17 down to .12, then the unversioned one, and stops
    ''' at the first that CreateObject accepts. Each failure is swallowed so the next is tried, and
    ''' Nothing comes back when none works.
    ''' </summary>
    Public Function GetWordObject() As Object
20:     On Error Resume Next

        'This function checks for the existence of the Word.Application class by returning a reference to the latest version of MS Word application 
        '(Word.Application.12 in MSO2007)

30:     GetWordObject = CreateObject("Word.Application.17")
40:     Err.Clear()

        'Try MS Office 2016
50:     If GetWordObject Is Nothing Then
60:         On Error Resume Next
70:         GetWordObject = CreateObject("Word.Application.16")
80:         Err.Clear()

            'Try MS Office 2013
90:         If GetWordObject Is Nothing Then
100:            On Error Resume Next
110:            GetWordObject = CreateObject("Word.Application.15")
120:            Err.Clear()

                'Try MS Office 2010
130:            If GetWordObject Is Nothing Then
140:                On Error Resume Next
150:                GetWordObject = CreateObject("Word.Application.14")
160:                Err.Clear()

                    'Try MS Office 2007
170:                If GetWordObject Is Nothing Then
180:                    On Error Resume Next
190:                    GetWordObject = CreateObject("Word.Application.12")
200:                    Err.Clear()

210:                    If GetWordObject Is Nothing Then
220:                        On Error Resume Next
230:                        GetWordObject = CreateObject("Word.Application")
240:                        Err.Clear()
                        End If
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Opens strHTMLTempPath in Word and exports it as PDF, returning the path actually written. It
    ''' returns "" when the document cannot be opened, and Nothing when Word cannot be started or
    ''' the input file is missing. Inline pictures are resized against the original page setup
    ''' before the sections are changed. Only files that are not .doc or .docx get the custom page
    ''' size from IntPageWidth and intPageHeight (both must be nonzero), or else the paper size and
    ''' orientation chosen in settings when selectedOverwritePageSetup is set.
    ''' </summary>
    Public Function WordAppToPdf(ByVal strHTMLTempPath As String, ByVal strOutputFile As String, Optional ByVal IntPageWidth As Single = 0, Optional ByVal intPageHeight As Single = 0) As String

10:     On Error GoTo L11

20:     Dim objDocument = Nothing
30:     Dim objDocuments = Nothing
40:     Dim objSections = Nothing
50:     Dim objPageSetup = Nothing

        ' Major version of the running Word, taken from Application.Version as the text before the
        ' first dot: "12.0" gives 12. A version string without a dot raises an error that goes to
        ' L11. Only 12 selects the add-in download prompt.
        Dim intExportPDFErl As Integer
        Dim strWordVersion As String

90:     Dim strSavedFilePath As String = ""

180:    Dim intSaveAsFormat As Integer = 7
        ' Settings index, not a Word constant; GetWordDocumentPaperSize translates it before it is
        ' written to PaperSize.
        Dim intPaperSize As Integer 'PAGE SIZE
        ' Written to PageSetup.Orientation unchanged, so it must already hold Word's orientation
        ' value.
        Dim intPaperOrientation As Integer

210:    intPaperSize = selectedPaperSize
220:    intPaperOrientation = selectedPaperOrientation

310:    If Not objWordApplication Is Nothing Then
320:        On Error Resume Next
330:        objWordApplication.Visible = False
340:        If Err.Number <> 0 Then
350:            objWordApplication = Nothing
360:            Err.Clear()

            End If
        End If

390:    On Error Resume Next
400:    If objWordApplication Is Nothing Then
410:        objWordApplication = GetWordObject()
        End If

430:    If objWordApplication Is Nothing Then
440:        On Error Resume Next
450:        objWordApplication = New Microsoft.Office.Interop.Word.Application
460:        If objWordApplication Is Nothing Then
470:            If (InStr(Err.Description, "CLSID") > 0) And (InStr(Err.Description, "Win32") > 0) Then
480:                If My.Computer.FileSystem.FileExists("C:\Program") Then
490:                    MsgBox("The C:\PROGRAM file is conflicting with the working of this PDF plug-in." & vbCrLf & vbCrLf & "Please rename or delete the C:\PROGRAM file and try again.", MsgBoxStyle.Information)
                    End If
                End If
540:            Err.Clear()
550:            Exit Function
            End If
        End If

580:    On Error GoTo L11

640:    strWordVersion = objWordApplication.Version
650:    intExportPDFErl = CInt(Mid(strWordVersion, 1, (InStr(strWordVersion, ".") - 1)))

660:    Dim blnIsTypeDoc As Boolean = False

        ' Requested size scaled by 0.75 plus two 72-point margins, raised to at least 300.
        ' Example: width 800 gives 600 + 144 = 744, which is within 1580, so margins are 72 and
        ' PageWidth is 744.
        Dim dblRequiredWidth As Single
        Dim dblRequiredHeight As Single
        ' Scaled size plus only one 72-point margin, used when the full sum is too big but half
        ' margins fit. Example: width 2000 gives 1644 > 1580 but 1572 <= 1580, so margins become
        ' 36 and PageWidth 1572; width 2200 gives 1722, so PageWidth is clamped to 1580.
        Dim dblActualRequiredWidth As Single
        Dim dblActualRequiredHeight As Single

670:    Dim strFileExt As String = ""

680:    strFileExt = LCase(GetExtensionNameWithoutDotFromFileName(strHTMLTempPath))


690:    If strFileExt = "doc" OrElse strFileExt = "docx" Then
700:        blnIsTypeDoc = True
        End If


720:    If My.Computer.FileSystem.FileExists(strHTMLTempPath) Then

730:        On Error Resume Next
740:        objDocuments = objWordApplication.Documents
750:        If Not objDocuments Is Nothing Then
760:            objDocument = objDocuments.Open(strHTMLTempPath, False)
            End If

780:        Err.Clear()
790:        If Not objDocument Is Nothing Then

800:            ReformatInlineShapes(objDocument)

810:            If blnIsTypeDoc = False Then

820:                objSections = objDocument.Sections

830:                If (IntPageWidth <> 0) And (intPageHeight <> 0) Then
840:                    For Each objSection As Object In objSections

850:                        dblRequiredWidth = CSng(((IntPageWidth * 0.75) + 72 + 72))
860:                        dblRequiredHeight = CSng(((intPageHeight * 0.75) + 72 + 72))

870:                        If dblRequiredHeight < 300 Then
880:                            dblRequiredHeight = 300
                            End If

900:                        If dblRequiredWidth < 300 Then
910:                            dblRequiredWidth = 300
                            End If

930:                        objPageSetup = objSection.PageSetup

940:                        objPageSetup.PaperSize = CONST_PAPER_CUSTOM

950:                        dblActualRequiredWidth = CSng(((IntPageWidth * 0.75) + 72))
                            ' Same steps for height against 1008: height 1200 gives 1044 with full
                            ' margins, too tall, but 972 fits with 36-point top and bottom
                            ' margins.
                            dblActualRequiredHeight = CSng(((intPageHeight * 0.75) + 72))

960:                        If dblRequiredWidth <= CONST_POINTS_MAX_WIDTH Then

970:                            objPageSetup.LeftMargin = CONST_POINTS_MARGIN
980:                            objPageSetup.RightMargin = CONST_POINTS_MARGIN
990:                            objPageSetup.PageWidth = dblRequiredWidth

                            ElseIf dblActualRequiredWidth <= CONST_POINTS_MAX_WIDTH Then

1010:                           objPageSetup.LeftMargin = CONST_POINTS_MARGIN_HALF
1020:                           objPageSetup.RightMargin = CONST_POINTS_MARGIN_HALF
1030:                           objPageSetup.PageWidth = dblActualRequiredWidth

                            Else

1050:                           objPageSetup.LeftMargin = CONST_POINTS_MARGIN_HALF
1060:                           objPageSetup.RightMargin = CONST_POINTS_MARGIN_HALF
1070:                           objPageSetup.PageWidth = CONST_POINTS_MAX_WIDTH

                            End If

1090:                       If dblRequiredHeight <= CONST_POINTS_MAX_HEIGHT Then
1100:                           objPageSetup.TopMargin = CONST_POINTS_MARGIN
1110:                           objPageSetup.BottomMargin = CONST_POINTS_MARGIN
1120:                           objPageSetup.PageHeight = dblRequiredHeight

                            ElseIf dblActualRequiredHeight <= CONST_POINTS_MAX_HEIGHT Then
1140:                           objPageSetup.TopMargin = CONST_POINTS_MARGIN_HALF
1150:                           objPageSetup.BottomMargin = CONST_POINTS_MARGIN_HALF
1160:                           objPageSetup.PageHeight = dblActualRequiredHeight

                            Else

1180:                           objPageSetup.TopMargin = CONST_POINTS_MARGIN_HALF
1190:                           objPageSetup.BottomMargin = CONST_POINTS_MARGIN_HALF
1200:                           objPageSetup.PageHeight = CONST_POINTS_MAX_HEIGHT

                            End If

1220:                       ReleaseCOM(objPageSetup, True)
1230:                       objPageSetup = Nothing
1240:                       ReleaseCOM(objSection, True)
1250:                       objSection = Nothing
                        Next

                    Else

1270:                   If selectedOverwritePageSetup Then

1280:                       Dim objSectionTemp = Nothing

1290:                       For Each objSectionTemp In objSections
1300:                           objPageSetup = objSectionTemp.PageSetup
1310:                           objPageSetup.PaperSize = GetWordDocumentPaperSize(intPaperSize)
1320:                           objPageSetup.Orientation = intPaperOrientation
1330:                           ReleaseCOM(objPageSetup, True)
1340:                           objPageSetup = Nothing
1350:                           ReleaseCOM(objSectionTemp, True)
1360:                           objSectionTemp = Nothing
                            Next
                        End If

                    End If

1390:               ReleaseCOM(objSections, True)
1400:               objSections = Nothing
                End If

                ' Error mode is still Resume Next from opening the document, so page-setup
                ' failures above pass silently. Each pass is one save attempt, and the loop
                ' repeats only through the shortened-name branch for error 9105.
                Do While True
1490:               strSavedFilePath = GetTruncatedFullFilePath(strOutputFile) 'This will add \\?\ in front (on the file path) if exceeding 255 characters
1500:               strSavedFilePath = GetFileNamePathAfterOverwritePolicy(strSavedFilePath)

1510:               objWordApplication.DisplayAlerts = 0

1520:               objDocument.Saved = True
1530:               On Error Resume Next
1540:               objDocument.ExportAsFixedFormat(strSavedFilePath, typExportToFile.wdFormatPDF, False, 0, 0, Missing.Value, Missing.Value, intSaveAsFormat, True, True, 2, True, False, (objGlobalSettings.intPdfConformanceLevel <> 0))

1550:               If Err.Number <> 0 Then
1560:                   If blnDebugMode Then MsgBox("In fncConvertRTF2WordDocuments: ExportAsFixedFormat failed" & vbCrLf & Erl() & vbCrLf & Err.Description & vbCrLf & vbCrLf & strSavedFilePath)
1570:                   Err.Clear()

1580:                   On Error Resume Next
1590:                   objDocument.SaveAs(strSavedFilePath, typExportToFile.wdFormatPDF)
                        ' Clearing here makes an existing output file count as success even when
                        ' SaveAs raised an error.
                        If My.Computer.FileSystem.FileExists(strSavedFilePath) Then Err.Clear() 'added inn drive - leave it in this one as it could have saved partially as if something has gone wrong it will jump to next part
                    End If

1640:               If Not My.Computer.FileSystem.FileExists(strSavedFilePath) Then
1650:                   If blnDebugMode Then MsgBox("In fncConvertRTF2WordDocuments: strSavedFilePath not saved" & vbCrLf & Erl() & vbCrLf)
1660:                   If Err.Number = 4198 Then
1670:                       If intExportPDFErl = 12 Then
                                ' The user's answer; Yes opens the add-in setup address. Either
                                ' way the loop then ends with strSavedFilePath still holding the
                                ' failed path.
                                Dim objResult As MsgBoxResult
1680:                           objResult = MsgBox("To save to PDF/XPS format, you need to download and install the " & vbCrLf _
                                    & "'Microsoft Save as PDF or XPS for 2007 Microsoft Office add-in' to your system!" & vbCrLf _
                                    & vbCrLf _
                                    & "Do you want to download it now from Microsoft website?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "PST 2 PDF Converter")

1690:                           If objResult = vbYes Then
1700:                               ExecuteShell(PDF_XPS_ADDON_SETUP_URL)
                                End If

                            Else
1730:                           MsgBox("You need to have Microsoft Word 2007/2010 installed to support PDF/XPS format!", _
                                MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "PST 2 PDF Converter")

                            End If
1750:                       Exit Do
                        ElseIf Err.Number = 9105 Then
1760:                       Err.Clear()

                            ' For error 9105 the file name is cut to its first 8 characters and
                            ' strOutputFile is rebuilt as folder + "\" + name, with no extension
                            ' added. If fncGetFileName returns "MonthlyReport", the next pass
                            ' saves to "...\MonthlyR". A name already 8 characters or shorter is
                            ' unchanged, so the loop stops.
                            Dim strDirectorySave As String
                            Dim strFileNameSave As String


1790:                       strDirectorySave = fncGetFolderPath(strOutputFile)
1800:                       strFileNameSave = fncGetFileName(strOutputFile)


1810:                       If Len(strFileNameSave) > 8 Then
1820:                           strFileNameSave = Left(strFileNameSave, 8)
                            End If

1840:                       If strFileNameSave <> "" And strFileNameSave <> fncGetFileName(strOutputFile) Then
1850:                           strOutputFile = fncClearEndSlash(strDirectorySave) & "\" & strFileNameSave
                            Else
                                ' An empty file name, or one that is not cut, ends the loop without
                                ' another save attempt.
                                ' strSavedFilePath keeps the path that failed.
                                Exit Do
                            End If

                        Else
                            If Err.Number = 4198 Then
1890:                           Err.Clear()

1900:                           If Not My.Computer.FileSystem.FileExists(strSavedFilePath) Then
1910:                               strSavedFilePath = ""
                                End If
                            ElseIf Err.Number <> 0 Then
1940:                           If Not My.Computer.FileSystem.FileExists(strSavedFilePath) Then
1950:                               GoTo L11

                                Else
1970:                               Err.Clear()
                                End If
                            End If
                            ' Reached when the output is missing but no error code is left; the
                            ' loop ends and the attempted path is still returned.
                            Exit Do
                        End If
                    Else
                        ' Output file exists: success, leave the loop and close the document.
                        Exit Do
                    End If
1990:               Err.Clear()
                Loop

2010:           Err.Clear()
2020:           On Error Resume Next
2030:           objDocument.Saved = True
2040:           objDocument.Close(-1)
2050:           ReleaseCOM(objDocument, True)
2060:           ReleaseCOM(objDocuments, True)

            End If

        Else
            ' Missing input file: the function leaves before L7, so its result is Nothing rather
            ' than "".
            Exit Function
        End If


' Common exit for normal completion and for the error handler. It clears the COM locals and
' returns strSavedFilePath, which is "" if the document never opened, else the last path
' attempted.
L7:
2100:   On Error Resume Next

2110:   objSections = Nothing

2120:   objDocument = Nothing

2130:   objDocuments = Nothing

2140:   Return strSavedFilePath

' Logs the failure with its line label, then resumes at L7, so the caller gets a path value
' instead of an exception.
L11:
2190:   subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOffice.WordAppToPdf")
2200:   Err.Clear()
2210:   Resume L7

    End Function


    ''' <summary>
    ''' Maps a settings paper index to a Word paper-size code: 0 Letter, 1 Legal, 3 A3, 4 A4, 5 A5,
    ''' 7 B4, 8 B5, 9 Tabloid. For example, 9 returns 23. Any other index, including 2, 6 and
    ''' negatives, falls back to A4.
    ''' </summary>
    Public Function GetWordDocumentPaperSize(ByVal intPageSize As Integer) As Integer

        Const wdPaperA5 As Integer = 9
        Const wdPaperB4 As Integer = 10
        Const wdPaperB5 As Integer = 11

        On Error GoTo L0

        ' Preset so the A4 default holds even if the handler at L0 runs.
        GetWordDocumentPaperSize = wdPaperA4

        Select Case intPageSize

            Case 0
                GetWordDocumentPaperSize = wdPaperLetter
            Case 1
                GetWordDocumentPaperSize = wdPaperLegal
            Case 3
                GetWordDocumentPaperSize = wdPaperA3
            Case 4
                GetWordDocumentPaperSize = wdPaperA4
            Case 5
                GetWordDocumentPaperSize = wdPaperA5
            Case 7
                GetWordDocumentPaperSize = wdPaperB4
            Case 8
                GetWordDocumentPaperSize = wdPaperB5
            Case 9
                GetWordDocumentPaperSize = wdPaperTabloid


            Case Else
                GetWordDocumentPaperSize = wdPaperA4

        End Select

        Exit Function
' Logs only; the result keeps whatever was assigned before the error.
L0:
1210:   subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOfficeWord.GetWordDocumentPaperSize")
    End Function


    ''' <summary>
    ''' For each section, works out the usable area and shrinks every inline shape that exceeds it,
    ''' with aspect ratio locked. It then centres the shape's paragraph and removes its indents.
    ''' Once Resume Next is set, errors on single shapes or sections are skipped, so the loop
    ''' continues and ScreenUpdating is switched back on at the end.
    ''' </summary>
    Private Sub ReformatInlineShapes(ByRef ActiveDocument As Object)

10:     On Error GoTo L0

        'Suspend screen updating
40:     objWordApplication.ScreenUpdating = False

        Dim dblPageLeftMargin As Single
        Dim dblPageRightMargin As Single
        Dim dblGutter As Single
        Dim dblPageTopMargin As Single
        Dim dblPageBottomMargin As Single
        Dim dblPageWidth As Single
        Dim dblPageHeight As Single
        ' Usable width = page width minus left and right margins minus gutter; usable height =
        ' page height minus top and bottom margins. A 612 x 792 page with 72-point margins and no
        ' gutter gives 468 x 648.
        Dim dblInlineShapeMaxWidth As Single
        Dim dblInlineShapeMaxHeight As Single

        ' Each section and shape is released and set to Nothing inside its loop, so no COM
        ' reference outlives its iteration.
        Dim objActiveDocumentSection
        ' The width is set first whenever either side is too large, even if only the height was
        ' over. Because the aspect ratio is locked, the height follows; a 936 x 600 picture on the
        ' page above becomes 468 x 300. A second check then clamps a height that is still too
        ' tall, which shrinks the width as well.
        Dim objShape
80:     Dim objActiveDocumentSections = Nothing
90:     Dim objActiveDocumentSectionPageSetup = Nothing
100:    Dim objActiveDocumentSectionRange = Nothing
110:    Dim objActiveDocumentSectioninlineShapes = Nothing

120:    On Error Resume Next
130:    With ActiveDocument

140:        objActiveDocumentSections = .Sections

150:        For Each objActiveDocumentSection In objActiveDocumentSections

160:            objActiveDocumentSectionPageSetup = objActiveDocumentSection.PageSetup
170:            With objActiveDocumentSectionPageSetup
180:                dblPageLeftMargin = CSng(.LeftMargin)
190:                dblPageRightMargin = CSng(.RightMargin)
200:                dblGutter = CSng(.Gutter)
210:                dblPageTopMargin = CSng(.TopMargin)
220:                dblPageBottomMargin = CSng(.BottomMargin)
230:                dblPageWidth = CSng(.PageWidth)
240:                dblPageHeight = CSng(.PageHeight)
                End With

260:            dblInlineShapeMaxWidth = dblPageWidth - dblPageLeftMargin - dblPageRightMargin - dblGutter
270:            dblInlineShapeMaxHeight = dblPageHeight - dblPageTopMargin - dblPageBottomMargin

280:            objActiveDocumentSectionRange = objActiveDocumentSection.Range
290:            objActiveDocumentSectioninlineShapes = objActiveDocumentSectionRange.InlineShapes

300:            For Each objShape In objActiveDocumentSectioninlineShapes

310:                With objShape

320:                    .LockAspectRatio = True

330:                    If (.width > dblInlineShapeMaxWidth) _
                            Or (.Height > dblInlineShapeMaxHeight) Then

340:                        .Width = dblInlineShapeMaxWidth

350:                        If .Height > dblInlineShapeMaxHeight Then .Height = dblInlineShapeMaxHeight

360:                        With .Range.ParagraphFormat


                                'Add text centering
                                'This is a per paragraph setting so all images will go to same level
370:                            .Alignment = 1
380:                            .RightIndent = 0
390:                            .LeftIndent = 0

                            End With

                        End If
                    End With
430:                ReleaseCOM(objShape, True)
440:                objShape = Nothing
                Next

460:            ReleaseCOM(objActiveDocumentSectioninlineShapes, True)
470:            objActiveDocumentSectioninlineShapes = Nothing
480:            ReleaseCOM(objActiveDocumentSectionRange, True)
490:            objActiveDocumentSectionRange = Nothing
500:            ReleaseCOM(objActiveDocumentSectionPageSetup, True)
510:            objActiveDocumentSectionPageSetup = Nothing
520:            ReleaseCOM(objActiveDocumentSection, True)
530:            objActiveDocumentSection = Nothing
            Next

550:        ReleaseCOM(objActiveDocumentSections, True)
560:        objActiveDocumentSections = Nothing
        End With

580:    Err.Clear()

590:    objWordApplication.ScreenUpdating = True

600:    Err.Clear()
610:    Exit Sub
' Only errors raised before the switch to Resume Next arrive here, such as the first
' ScreenUpdating call; ScreenUpdating is not restored on this path.
L0:
620:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOffice.ReformatInlineShapes")
630:    Err.Clear()

    End Sub


#End Region

    'we will sue it as the attachment file name if the attachment name is not returned by the module
    Public Function GetAttachmentForwardName(ByVal ouiItem As Object) As String
10:     On Error GoTo L0
        ' Built from the item's Subject, made valid as a Windows file name. If the subject is
        ' empty, or becomes empty after cleaning, the name is "Attachment" followed by the value
        ' of GetRandom(100, 999).
        Dim strResult As String
20:     strResult = ouiItem.Subject

30:     If strResult <> "" Then
40:         strResult = GetValidWindowsFileName(strResult)
        End If

60:     If strResult = "" Then strResult = "Attachment" & GetRandom(100, 999)

70:     Return strResult

' After logging, the function ends without a Return, so the caller receives Nothing.
L0:
90:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOffice.GetAttachmentForwardName")

    End Function

    ''' <summary>
    ''' Strips the extension only when it matches CONST_PDF_EXTENSION case-insensitively; any other
    ''' path comes back unchanged. For "C:\out\Report.pdf", InStrRev finds the dot at 14 and Left
    ''' keeps 13 characters, giving "C:\out\Report".
    ''' </summary>
    Public Function GetFilePathWithoutExtension(ByVal strFilePath As String) As String
        On Error GoTo L0

10:     Dim strResult As String = strFilePath
        Dim intDotIndex As Integer

20:     Dim strExtension As String = GetExtensionNameFromFileName(strFilePath)

30:     If strExtension <> "" Then

40:         Dim blnHasSupportedExtension As Boolean = False

60:         If LCase(strExtension) = CONST_PDF_EXTENSION Then

70:             blnHasSupportedExtension = True

            End If

100:        If blnHasSupportedExtension Then
110:            intDotIndex = InStrRev(strFilePath, ".")
120:            If intDotIndex Then
130:                intDotIndex = intDotIndex - 1
140:                strResult = Left(strFilePath, intDotIndex)
                End If
            End If

        End If
180:    Return strResult

' On error the function returns Nothing, not the input path.
L0:
45:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetFilePathWithoutExtension")

    End Function

    ''' <summary>
    ''' Finds the last backslash in the path after fncClearEndSlash and keeps that many characters
    ''' of the original, so the parent keeps its trailing backslash. "C:\a\b" has its last backslash
    ''' at position 5, giving "C:\a\". A path with no backslash gives "".
    ''' </summary>
    Public Function GetParentFolderFromChildFolderPath(ByVal strFolderPath As String) As String
        Dim strResult As String = fncClearEndSlash(strFolderPath)
        Dim intIndexLastBackslash As Integer = InStrRev(strResult, "\")

        GetParentFolderFromChildFolderPath = Left(strFolderPath, intIndexLastBackslash)

    End Function

    ''' <summary>
    ''' Turns linked pictures into embedded ones. This covers fields of the type noted below and any
    ''' shape exposing LinkFormat: the picture is saved with the document, the link is broken, and
    ''' the undo list is cleared after each. Errors are ignored, so shapes without link data are
    ''' skipped.
    ''' </summary>
    Private Sub EmbedImages(ByRef ActiveDocument As Object)

10:     On Error Resume Next

        Dim objField As Object 'MSWord.Field

        Dim objField2 As Object 'MSWord.Field

20:     For Each objField In ActiveDocument.fields
30:         If objField.Type = 67 Then 'wdFieldLink
40:             objField.LinkFormat.SavePictureWithDocument = True
50:             objField.LinkFormat.BreakLink()
60:             ActiveDocument.UndoClear()
            End If
        Next
90:     For Each objField2 In ActiveDocument.Shapes
100:        If Not objField2.LinkFormat Is Nothing Then
110:            objField2.LinkFormat.SavePictureWithDocument = True
120:            objField2.LinkFormat.BreakLink()
130:            ActiveDocument.UndoClear()
            End If
        Next
160:    Err.Clear()
170:    objField = Nothing
180:    objField2 = Nothing
190:    Exit Sub

    End Sub

    ''' <summary>
    ''' True only when the extension, lowercased and without its dot, is exactly "msg"; an empty
    ''' extension gives False.
    ''' </summary>
    Public Function IsMsgFile(ByVal strFile As String) As Boolean

        Dim strExtension As String
        Dim strExt As String

        strExtension = GetExtensionNameWithoutDotFromFileName(strFile)

        strExt = LCase(strExtension)

        If strExt = "msg" Then
            IsMsgFile = True
            Exit Function
        End If

        IsMsgFile = False

    End Function

    ''' <summary>
    ''' Same test as IsMsgFile, against "zip".
    ''' </summary>
    Public Function IsZipFile(ByVal strFile As String) As Boolean

        Dim strExtension As String
        Dim strExt As String

        strExtension = GetExtensionNameWithoutDotFromFileName(strFile)

        strExt = LCase(strExtension)

        If strExt = "zip" Then
            IsZipFile = True
            Exit Function
        End If

        IsZipFile = False

    End Function

    ''' <summary>
    ''' Same test as IsMsgFile, against "eml".
    ''' </summary>
    Public Function IsEmlFile(ByVal strFile As String) As Boolean

        Dim strExtension As String
        Dim strExt As String

        strExtension = GetExtensionNameWithoutDotFromFileName(strFile)
        strExt = LCase(strExtension)

        If strExt = "eml" Then
            IsEmlFile = True
            Exit Function
        End If

        IsEmlFile = False

    End Function


End Module
