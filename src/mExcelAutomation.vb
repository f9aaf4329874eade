' Converts Excel workbooks to PDF through late-bound COM automation, keeping one Excel instance in
' objExcelApp for reuse across calls until ShutdownExcel quits and releases it. ExcelAppToPdf
' reuses that instance if it still responds, otherwise gets one from GetExcelObject or the interop
' class. It then sets the ISO 19005 setting to match objGlobalSettings, applies page setup to
' every worksheet, exports, and restores the previous ISO setting. GetExcelWorksheetPaperSize and
' GetExcelWorksheetOrientation translate the application's paper-size and orientation indexes into
' Excel values.
Imports Excel = Microsoft.Office.Interop.Excel

Public Module mExcelAutomation

    ''' <summary>
    ''' Nothing until ExcelAppToPdf first needs an instance; reset to Nothing by ShutdownExcel, or
    ''' when setting Visible on it raises, which is how an instance that no longer responds is
    ''' detected.
    ''' </summary>
    Public objExcelApp = Nothing

#Region "Excel Application"

    ''' <summary>
    ''' Errors are ignored so that a failing Quit still lets the COM reference be released and the
    ''' field reset; with no instance it does nothing.
    ''' </summary>
    Public Sub ShutdownExcel()
10:     On Error Resume Next

20:     If Not objExcelApp Is Nothing Then
30:         objExcelApp.Quit()
40:         ReleaseCOM(objExcelApp, True)
50:         objExcelApp = Nothing
60:     End If

70:     Err.Clear()
    End Sub

    ''' <summary>
    ''' Tries version-specific ProgIDs from 17 down to 12, then the version-independent one, and
    ''' stops at the first CreateObject that succeeds. A failed attempt leaves objExcelDocs Nothing
    ''' and its error cleared, so the next attempt runs; Nothing is returned when all of them fail.
    ''' </summary>
    Public Function GetExcelObject()
20:     On Error Resume Next

30:     Dim objExcelDocs = CreateObject("Excel.Application.17")
40:     Err.Clear()

50:     If objExcelDocs Is Nothing Then
60:         On Error Resume Next
70:         objExcelDocs = CreateObject("Excel.Application.16")
80:         Err.Clear()
90:         If objExcelDocs Is Nothing Then
100:            On Error Resume Next
110:            objExcelDocs = CreateObject("Excel.Application.15")
120:            Err.Clear()
130:            If objExcelDocs Is Nothing Then
140:                On Error Resume Next
150:                objExcelDocs = CreateObject("Excel.Application.14")
160:                Err.Clear()
170:                If objExcelDocs Is Nothing Then
180:                    On Error Resume Next
190:                    objExcelDocs = CreateObject("Excel.Application.12")
200:                    Err.Clear()
210:                    If objExcelDocs Is Nothing Then
220:                        On Error Resume Next
230:                        objExcelDocs = CreateObject("Excel.Application")
240:                        Err.Clear()
250:                    End If
260:                End If
270:            End If
280:        End If
290:    End If
300:    Return objExcelDocs
    End Function

    ''' <summary>
    ''' Opens the workbook, applies page setup to every worksheet and exports it to PDF. Returns the
    ''' written path, an empty string in some error cases, or Nothing when Excel cannot be started or
    ''' the input file does not exist.
    ''' </summary>
    Public Function ExcelAppToPdf(strExcelDocPath As String, strOutputFile As String) As String
        'Converts Document to PDF
10:     On Error GoTo L0

        ' Set to ".pdf" below and never changed; it drives the extension append and the 4198
        ' branch.
        Dim strExtension As String
30:     Dim objDocSheet = Nothing
40:     Dim objExcelDocument = Nothing
50:     Dim objExcelSheets = Nothing
60:     Dim pageSetupObj = Nothing

        ' Return value: the final PDF path after truncation and the overwrite policy, or an empty
        ' string when the workbook cannot be opened or error 5 leaves no file.
        Dim pdfDocumentFinalPath As String
        ' Major Excel version parsed from the version string, e.g. "12.0": InStr finds the dot at
        ' 3, Mid takes 2 characters and "12" converts to 12. Only the 4198 branch uses it.
        Dim intOperatingSystemprimaryVersion As Integer
        Dim strExcelVersion As String

120:    Dim intLastIsoSetting As Integer = 0
130:    Dim lngPageSizeExcel As Integer = 9
140:    Dim lngPaperOrientationExcel As Integer = 1

150:    lngPageSizeExcel = GetExcelWorksheetPaperSize(selectedPaperSize)
160:    Select Case selectedPaperOrientation
            ' Orientation values other than 0 and 1 keep the default of 1.
            Case 0  'Portrait
170:            lngPaperOrientationExcel = 1
180:        Case 1  'Landscape
190:            lngPaperOrientationExcel = 2
200:    End Select

220:    Dim blnIncludeDocProperties As Boolean = False
230:    Dim blnOpenAfterPublish As Boolean = True
240:    Dim blnOptimizeForMinimumFileSize As Boolean = False

250:    If objExcelApp IsNot Nothing Then
260:        On Error Resume Next
270:        objExcelApp.Visible = False

280:        If Err.Number <> 0 Then
290:            objExcelApp = Nothing
300:            Err.Clear()
310:        End If
320:    End If
330:    On Error Resume Next

340:    If objExcelApp Is Nothing Then
350:        objExcelApp = GetExcelObject()
360:    End If

370:    If objExcelApp Is Nothing Then
380:        On Error Resume Next
390:        objExcelApp = New Excel.Application
400:        If objExcelApp Is Nothing Then
410:            If blnDebugMode Then
                    ' Shown only in debug mode; afterwards the input file is deleted and Nothing
                    ' is returned before any ISO setting has changed.
                    MsgBox("In fncConvertExcelDocumentsToPDF: objExcelApp is nothing" & vbCrLf & Erl(), vbOKOnly)
                End If

420:            DeleteFileIOWithoutConfirmation(strExcelDocPath)

430:            Err.Clear()
440:            Return Nothing
450:        End If
460:    End If

470:    strExtension = ".pdf"

480:    On Error Resume Next

490:    strExcelVersion = objExcelApp.version
500:    intOperatingSystemprimaryVersion = Mid(strExcelVersion, 1, InStr(strExcelVersion, ".") - 1)

510:    If My.Computer.FileSystem.FileExists(strExcelDocPath) Then
520:        intLastIsoSetting = GetLastISO19005Setting()

530:        Select Case objGlobalSettings.intPdfConformanceLevel
                ' The current ISO 19005 setting was saved above so that L9 can restore it; level 0
                ' writes 0 only when needed, and any other level always writes 1.
                Case 0
540:                If Not intLastIsoSetting = 0 Then
550:                    SetLastISO19005Setting(0)
560:                End If
570:            Case Else
580:                SetLastISO19005Setting(1)
590:        End Select

600:        On Error Resume Next
610:        objExcelDocument = objExcelApp.Workbooks
620:        If objExcelDocument IsNot Nothing Then
630:            objDocSheet = objExcelDocument.Open(strExcelDocPath)
640:        End If

650:        Dim lngLenExtension As Integer = 0
660:        lngLenExtension = Len(strExtension)
670:        If Not Right(LCase(strOutputFile), lngLenExtension) = strExtension Then
680:            pdfDocumentFinalPath = strOutputFile & strExtension
690:        Else
700:            pdfDocumentFinalPath = strOutputFile
710:        End If

720:        Err.Clear()

730:        On Error Resume Next

740:        If objDocSheet IsNot Nothing Then
750:            pdfDocumentFinalPath = GetTruncatedFullFilePath(pdfDocumentFinalPath)
760:            pdfDocumentFinalPath = GetFileNamePathAfterOverwritePolicy(pdfDocumentFinalPath)

770:            Dim objExcelSheet = Nothing
780:            objExcelSheets = objDocSheet.Worksheets
790:            For Each objExcelSheet In objExcelSheets
800:                pageSetupObj = objExcelSheet.PageSetup
810:                With pageSetupObj
820:                    .LeftMargin = objExcelApp.InchesToPoints(0)
830:                    .RightMargin = objExcelApp.InchesToPoints(0)
840:                    .TopMargin = objExcelApp.InchesToPoints(0)
850:                    .BottomMargin = objExcelApp.InchesToPoints(0)
860:                    .HeaderMargin = objExcelApp.InchesToPoints(0)
870:                    .FooterMargin = objExcelApp.InchesToPoints(0)
880:                    If Not selectedOverwritePageSetup = 0 Then
890:                        .Orientation = lngPaperOrientationExcel
900:                        .PaperSize = lngPageSizeExcel
910:                    End If
920:                    .CenterHorizontally = objGlobalSettings.intExcelCenterHorizontally
930:                    .CenterVertically = objGlobalSettings.intExcelCenterVertically
940:                    .PrintHeadings = objGlobalSettings.intExcelPrintHeadings
950:                    .PrintGridlines = objGlobalSettings.intExcelPrintGridlines
960:                    .Zoom = False
970:                    .FitToPagesWide = 1
980:                    .FitToPagesTall = False
990:                End With

                    ' Every sheet gets zero margins and fits one page wide with no height limit
                    ' (Zoom False, FitToPagesTall False). Orientation and paper size are applied
                    ' only when selectedOverwritePageSetup is nonzero. Resume Next lets a sheet
                    ' that rejects one property keep the rest, the error is cleared, and the
                    ' PageSetup and sheet references are released before the next sheet.
                    Err.Clear()

1000:               ReleaseCOM(pageSetupObj, True)
1010:               pageSetupObj = Nothing

1020:               ReleaseCOM(objExcelSheet, True)
1030:               objExcelSheet = Nothing
1040:           Next
1050:           ReleaseCOM(objExcelSheets, True)
1060:           objExcelSheets = Nothing
1070:           Err.Clear()

                ' Runs once unless the 9105 branch shortens the name and retries with Continue Do;
                ' every other path reaches L8, which closes the workbook and exits.
                ' ExportAsFixedFormat is tried first, SaveAs only if it raises, and if the output
                ' file then exists any error is ignored.
                Do
1080:               On Error Resume Next
1090:               objDocSheet.ExportAsFixedFormat(0, pdfDocumentFinalPath, 0, blnOpenAfterPublish, blnIncludeDocProperties, Type.Missing, Type.Missing, blnOptimizeForMinimumFileSize)

1100:               If Not Err.Number = 0 Then
1110:                   Err.Clear()
1120:                   On Error Resume Next
1130:                   objDocSheet.SaveAs(pdfDocumentFinalPath, typExportToFile.wdFormatPDF)
1140:               End If

1150:               If My.Computer.FileSystem.FileExists(pdfDocumentFinalPath) Then Err.Clear()

1160:               If Not My.Computer.FileSystem.FileExists(pdfDocumentFinalPath) Then
1170:                   Select Case Err.Number
                            ' Error 4198 only shows a message chosen by the Excel major version,
                            ' where version 12 offers to open a download page through
                            ' ExecuteShell, and then closes the workbook via L8.
                            Case 4198
                                If (strExtension = ".pdf") Or (strExtension = ".xps") Then
1180:                               If intOperatingSystemprimaryVersion = 12 Then
                                        Dim ynstRunAdd As MsgBoxResult
1190:                                   ynstRunAdd = MsgBox("To save to PDF/XPS format, you need to download and install the " & vbCrLf & "'Microsoft Save as PDF or XPS for 2007 Microsoft Office add-in' to your system!" & vbCrLf & vbCrLf & _
                                    "Do you want to download it now from Microsoft website?", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "PST 2 PDF Converter")
1200:                                   If ynstRunAdd = MsgBoxResult.Yes Then
1210:                                       ExecuteShell("http://www.microsoft.com/downloads/details.aspx?familyid=4D951911-3E7E-4AE6-B059-A2E79ED87041&displaylang=en")
1220:                                   End If
1230:                               Else
1240:                                   MsgBox("You need to have Microsoft Excel installed to support PDF/XPS format!", MsgBoxStyle.Information Or MsgBoxStyle.OkCancel, "PST 2 PDF Converter")
1250:                               End If
1260:                               GoTo L8
                                End If
                            ' Keeps at most 8 characters of the output file name in the same
                            ' folder and retries, e.g. "Quarterly Report" becomes "Quarterl". An
                            ' empty name, or one that is not cut, gives up.
                            Case 9105
1270:                           Err.Clear()

1280:                           Dim strFolderPath As String
1290:                           Dim strFileName As String
1300:                           strFolderPath = fncGetFolderPath(strOutputFile)
1310:                           strFileName = fncGetFileName(strOutputFile)
1320:                           If Len(strFileName) > 8 Then
1330:                               strFileName = Left(strFileName, 8)
1340:                           End If
1350:                           If Not strFileName = "" And strFileName <> fncGetFileName(strOutputFile) Then
1360:                               strOutputFile = fncClearEndSlash(strFolderPath) & "\" & strFileName
                                    ' The retry path is built straight from the shortened name,
                                    ' without the truncation and overwrite-policy steps applied to
                                    ' the first path.
                                    pdfDocumentFinalPath = strOutputFile & strExtension
                                    ' Retries on the still-open workbook. Because strOutputFile
                                    ' now holds the short name, a second 9105 has nothing left to
                                    ' cut: "Quarterl" stays "Quarterl", equals the current name
                                    ' and goes to L8.
                                    Continue Do
1370:                           Else
1390:                               GoTo L8
                                End If
                            ' Error 5 with no output file makes the function return an empty
                            ' string.
                            Case 5
1400:                           Err.Clear()
1410:                           If Not My.Computer.FileSystem.FileExists(pdfDocumentFinalPath) Then
1420:                               pdfDocumentFinalPath = ""
1430:                           End If
                            ' Any other error with no output file goes to L0 to be reported
                            ' through subGlobalErrorHandler.
                            Case Is <> 0
1450:                           If Not My.Computer.FileSystem.FileExists(pdfDocumentFinalPath) Then
1460:                               GoTo L0
1470:                           Else
1480:                               Err.Clear()
1490:                           End If
                            ' No error but no file written: the workbook is closed and the
                            ' computed path is still returned.
                            Case Else
                                GoTo L8
                        End Select
                    End If

' Marks the workbook saved and closes it without saving so Excel shows no prompt, then releases
' the workbook and the Workbooks collection. Excel itself stays running in objExcelApp for the
' next call.
L8:
1520:               Err.Clear()

1530:               On Error Resume Next

1540:               objDocSheet.Saved = True
1550:               objDocSheet.Close(0)
1560:               ReleaseCOM(objDocSheet, True)
1570:               objDocSheet = Nothing
1580:               ReleaseCOM(objExcelDocument, True)
1590:               objExcelDocument = Nothing
1600:               Exit Do
                Loop
            Else
                ' The workbook did not open, so only the Workbooks collection is released and an
                ' empty string is returned.
                ReleaseCOM(objExcelDocument, True)
                objExcelDocument = Nothing
                pdfDocumentFinalPath = ""
            End If
        Else
            ' A missing input file returns Nothing; the ISO setting was not changed on this path,
            ' so L9 is skipped.
            GoTo L11
        End If

L9:
1610:   SetLastISO19005Setting(intLastIsoSetting)

1630:   Return pdfDocumentFinalPath
L11:
1650:   Return Nothing
' Reached by an error raised before the first On Error Resume Next, or by the GoTo in the Case Is
' <> 0 branch; Erl() gives the last numbered line executed.
L0:

1660:   subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOffice.ExcelAppToPdf")
1670:   Err.Clear()
1680:   Resume L9
    End Function
#End Region

#Region "Excel Constants"

    ''' <summary>
    ''' Same mapping as inside ExcelAppToPdf: 0 gives 1, 1 gives 2, and any other value keeps 1.
    ''' </summary>
    Public Function GetExcelWorksheetOrientation() As Integer
        On Error GoTo L0

        Dim lngPageOrientationExcel As Integer = 1

        Select Case selectedPaperOrientation
            Case 0  'Portrait
                lngPageOrientationExcel = 1
            Case 1  'Landscape
                lngPageOrientationExcel = 2
        End Select

        Return lngPageOrientationExcel
' After reporting, execution runs on to End Function, so the function returns 0 instead of an
' orientation value.
L0:
1210:   subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOfficeExcel.GetExcelWorksheetOrientation")
    End Function

    ''' <summary>
    ''' Maps the application's paper-size index to an Excel value; indexes not listed, such as 2 or
    ''' 5, fall to Case Else, so an index of 2 returns 9.
    ''' </summary>
    Public Function GetExcelWorksheetPaperSize(intPageSize As Integer) As Integer
        On Error GoTo L0

        Dim lngPageSizeExcel As Integer = 9

        Select Case intPageSize
            Case 0  'Letter
                lngPageSizeExcel = 1
            Case 1  'Legal
                lngPageSizeExcel = 5
            Case 3
                lngPageSizeExcel = 8
            Case 4
                lngPageSizeExcel = 11
            Case 6
                lngPageSizeExcel = 12
            Case 7
                lngPageSizeExcel = 13
            Case 8
                lngPageSizeExcel = 17
            Case Else   'A4
                lngPageSizeExcel = 9
        End Select

        Return lngPageSizeExcel
' As in GetExcelWorksheetOrientation, the error path falls through to End Function and returns 0.
L0:

1210:   subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOfficeExcel.GetExcelWorksheetPaperSize")
    End Function
#End Region

End Module
