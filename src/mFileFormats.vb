' Sorts file names into format families by extension, plus one date check. Each file predicate
' passes the name to mFileHandling.GetExtensionNameWithoutDotFromFileName, lowercases the result
' and compares it with fixed Select Case lists, returning True on a match. The functions keep no
' state of their own. IsExemptedFileFormat is the exception to the fixed lists: it reads
' objGlobalSettings.Extensions.dicList, so that object must be set up before it is called. The
' lists reuse the same groups (word-processing, spreadsheet, presentation, raster image, camera
' RAW, mail and archive), so one extension is often accepted by several predicates.
Option Explicit On
Imports GemBox.Document
Imports GemBox.Email
Imports GemBox.Presentation
Imports GemBox.Spreadsheet
''' <summary>
''' Every member is a standalone Shared predicate, so callers can combine them in any order without
''' setup, apart from IsExemptedFileFormat.
''' </summary>
Public Module mFileFormats

    ''' <summary>
    ''' Matches word-processing, web, text and log extensions against one list. The extension is
    ''' passed through LCase first, so if the helper yields "DOCX" it becomes "docx" and matches;
    ''' anything not listed, including an empty extension, goes to Case Else and returns False.
    ''' </summary>
    Public Function IsGemBoxDocumentDocs(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:
40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "docx", "docm", "dotm", "dotx", "doc", "dot", "odt", "xml", "htm", "html", "mht", "mhtm", "mhtml", "rtf", "txt", "log"
60:             blnFound = True
70:
            Case Else
80:             blnFound = False
90:
        End Select

        ' The Return sits above the handler label, so a call with no error leaves here and never
        ' runs the logging code.
        Return blnFound
' Reached only on a runtime error. Erl reports the last numeric label passed, such as 40 or 50,
' which tells the log which step failed. The function then ends without a Return, so the caller
' gets False, the Boolean default.
Err_Handler:
100:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsWordDocs")
    End Function

    ''' <summary>
    ''' Uses the same list as IsGemBoxDocumentDocs plus "wpd", so a .wpd file is True here but False
    ''' there.
    ''' </summary>
    Public Function IsWordDocs(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:
40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "docx", "docm", "xml", "doc", "htm", "html", "mht", "mhtm", "mhtml", "dotx", "dotm", "dot", "rtf", "txt", "odt", "wpd", "log"
60:             blnFound = True
70:
            Case Else
80:             blnFound = False
90:
        End Select

        Return blnFound
Err_Handler:
100:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsWordDocs")
    End Function

    ''' <summary>
    ''' Spreadsheet extensions, including the delimited text forms csv and tsv. IsExcelDocs repeats
    ''' this list in its first Case and adds more, so every True here is also True there.
    ''' </summary>
    Public Function IsGemBoxSpreadSheetDocs(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:
40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "xlsx", "xlsm", "xltx", "xltm", "xls", "xlt", "xlsb", "ods", "ots", "csv", "tsv"
60:             blnFound = True
70:
            Case Else
80:             blnFound = False
90:
        End Select

100:    Return blnFound
Err_Handler:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsGemSpreadSheetDocs")
    End Function

    ''' <summary>
    ''' Two Case groups both set True. The first matches IsGemBoxSpreadSheetDocs exactly. The second
    ''' adds extensions that only this predicate accepts, for example "xlam" or "prn". Splitting
    ''' them into two Cases does not change the result, only how the lists read.
    ''' </summary>
    Public Function IsExcelDocs(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:
40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "xlsx", "xlsm", "xltx", "xltm", "xls", "xlt", "xlsb", "ods", "ots", "csv", "tsv"
60:             blnFound = True
70:
            Case "xl", "xlam", "xla", "xlm", "xlw", "prn", "odc", "uxdc"
80:             blnFound = True
90:
            Case Else
100:            blnFound = False
110:
        End Select

120:    Return blnFound
Err_Handler:
140:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsExcelDocs")
    End Function

    ''' <summary>
    ''' Presentation extensions. "pps" and "odp" are absent here but present in IsPowerPointDocs, so
    ''' a .pps file is True there and False here.
    ''' </summary>
    Public Function IsGemBoxPresentationDocs(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:
40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "pptx", "pptm", "ppsx", "ppsm", "potx", "potm", "ppt", "pot"
60:             blnFound = True
70:
            Case Else
80:             blnFound = False
90:
        End Select

100:    Return blnFound
Err_Handler:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsGemBoxPresentationDocs")
    End Function

    ''' <summary>
    ''' Image extensions matched by a single Case. blnFound starts False, and Case Else also sets
    ''' it, so an unmatched extension returns False either way.
    ''' </summary>
    Public Function IsiTextSupportedImageFormat(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:
        Dim blnFound As Boolean
        Dim strTargetExt As String
30:     blnFound = False

40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "jpg", "jpeg", "gif", "png", "wmf", "bmp", "jp2", "j2k", "jb2", "jbig2", "tif", "tiff"
60:             blnFound = True
70:
            Case Else
80:             blnFound = False
90:
        End Select

100:    Return blnFound
Err_Handler:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsiTextSupportedImageFormat")
    End Function

    ''' <summary>
    ''' Returns False when the date's year is in the listed set and True otherwise. Example:
    ''' #3/15/2020# has year 2020, matches no Case and stays True. An unassigned Date holds year 1,
    ''' so it returns False.
    ''' </summary>
    Public Function IsValidDate(ByVal dtDate As Date) As Boolean
10:     On Error GoTo ErrHandler
        Dim blnFound As Boolean
20:     blnFound = True

30:     Select Case Year(dtDate)
            ' There is no Case Else; any year not listed keeps the initial True.
            Case 0, 1, 1899, 4501
40:             blnFound = False
50:
        End Select
60:     IsValidDate = blnFound
70:     Exit Function
' Unlike the other predicates, this one assigns the function name and uses Exit Function before
' the handler. The error result is still the default False.
ErrHandler:
80:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileHandling.IsValidDate")
    End Function

    ''' <summary>
    ''' Camera RAW extensions. The same list reappears word for word in IsImageDocs,
    ''' IsSupportedSourceFileFormat, IsSupportedSourceFileFormatNonHybrid and
    ''' IsFileExtensionSupported, so an extension added here must be added there too to keep them
    ''' consistent.
    ''' </summary>
    Public Function IsFreeImageRAW(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:
        Dim blnFound As Boolean
        Dim strTargetExt As String
30:     blnFound = False

40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "raw", "nef", "nrw", "cr2", "crw", "pef", "arw", "srw", "sr2", "orf", "mrw", "mdc", "dcr", "kdc", "mos", "erf", "raf", "3fr", "dng", "mef", "rw2", "x3f", "srf", "ari", "bay", "cri", "cap", "iiq", "eip", "dcs", "drf", "k25", "fff", "ptx", "pxn", "r3d", "rwl", "rwz", "cs1", "cxi", "j6i"
60:             blnFound = True
70:
            Case Else
80:             blnFound = False
90:
        End Select

100:    Return blnFound
Err_Handler:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsFreeImageRAW")
    End Function

    ''' <summary>
    ''' Uses a short list of common raster and metafile types. "emf" is accepted here but appears in
    ''' none of the other image lists in this module.
    ''' </summary>
    Public Function IsGDIPlusSupportedImageFormat(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
        blnFound = False

30:
40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "bmp", "gif", "png", "jpeg", "jpg", "wmf", "emf"
60:             blnFound = True
70:
            Case Else
80:             blnFound = False
90:
        End Select
100:    Return blnFound
Err_Handler:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsGDIPlusSupportedImageFormat")
    End Function

    ''' <summary>
    ''' Uses the five-extension subset bmp, gif, png, jpeg and jpg, which is the GDI+ list without
    ''' wmf and emf.
    ''' </summary>
    Public Function IsWebImages(ByVal strFile As String)
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
        blnFound = False

30:
40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "bmp", "gif", "png", "jpeg", "jpg"
60:             blnFound = True
70:
            Case Else
80:             blnFound = False
90:
        End Select

100:    Return blnFound
Err_Handler:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsWebImages")
    End Function

    ''' <summary>
    ''' Combines three groups: general raster formats, the camera RAW list from IsFreeImageRAW, and
    ''' JPEG 2000/JBIG2/wmf. Each Case sets True, so the match order does not matter. For example,
    ''' "nef" is caught by the second Case.
    ''' </summary>
    Public Function IsImageDocs(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:     blnFound = False

40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "bmp", "cut", "dds", "ico", "gif", "jpg", "jpeg", "lbm", "pcd", "pcx", "pic", "png", "psd", "sgi", "tga", "tif", "tiff", "exr", "hdr", "iff", "jng", "ppm", "pgm", "pbm", "pfm", "ras", "wbmp", "xbm", "xpm", "mng", "koa"
60:             blnFound = True
70:
            Case "raw", "nef", "nrw", "cr2", "crw", "pef", "arw", "srw", "sr2", "orf", "mrw", "mdc", "dcr", "kdc", "mos", "erf", "raf", "3fr", "dng", "mef", "rw2", "x3f", "srf", "ari", "bay", "cri", "cap", "iiq", "eip", "dcs", "drf", "k25", "fff", "ptx", "pxn", "r3d", "rwl", "rwz", "cs1", "cxi", "j6i"
80:             blnFound = True
90:
            Case "j2k", "jp2", "jb2", "jbig2", "wmf"
100:            blnFound = True
110:
            Case Else
120:            blnFound = False
130:
        End Select

140:    Return blnFound
Err_Handler:
160:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsImageDocs")
    End Function

    ''' <summary>
    ''' Unlike the rest of the module, this decision is not hard-coded: it depends on configured
    ''' data. The lowercased extension is looked up as a key in
    ''' objGlobalSettings.Extensions.dicList. If that settings object or its dictionary is Nothing,
    ''' the NullReferenceException goes to the handler and the result is False.
    ''' </summary>
    Public Function IsExemptedFileFormat(ByVal strfile As String) As Boolean
        On Error GoTo Err_Handler
20:
        Dim strTargetExt As String
        Dim blnExempted As Boolean
30:     blnExempted = False

40:     strTargetExt = LCase(mFileHandling.GetExtensionNameWithoutDotFromFileName(strfile))
730:    blnExempted = objGlobalSettings.Extensions.dicList.ContainsKey(strTargetExt)
220:    Return blnExempted
Err_Handler:
240:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsExemptedFileFormat")
    End Function

    ''' <summary>
    ''' Unions the module's groups: word-processing and plain-text/source, spreadsheet,
    ''' presentation, raster, RAW, JPEG 2000/wmf, and the mail/archive trio zip, eml and msg. Any
    ''' one Case match returns True.
    ''' </summary>
    Public Function IsSupportedSourceFileFormat(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:     blnFound = False

40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            ' Along with documents, this group includes "pdf" and several plain-text source and
            ' config extensions.
            Case "docx", "docm", "xml", "doc", "htm", "html", "mht", "mhtml", "dotx", "dotm", "dot", "rtf", "txt", "odt", "wpd", "wps", "pdf", "log", "vb", "c", "h", "config", "ini", "css"
60:             blnFound = True
70:
            Case "xl", "xlsx", "xlsm", "xlsb", "xlam", "xltx", "xltm", "xls", "xlt", "xla", "xlm", "xlw", "odc", "uxdc", "ods", "csv", "prn"
80:             blnFound = True
90:
            Case "pptx", "ppt", "pptm", "ppsx", "pps", "ppsm", "potx", "pot", "potm", "odp"
100:            blnFound = True
110:
            Case "bmp", "cut", "dds", "ico", "gif", "jpg", "jpeg", "lbm", "pcd", "pcx", "pic", "png", "psd", "sgi", "tga", "tif", "tiff", "exr", "hdr", "iff", "jng", "ppm", "pgm", "pbm", "pfm", "ras", "wbmp", "xbm", "xpm", "mng", "koa"
120:            blnFound = True
130:
            Case "raw", "nef", "nrw", "cr2", "crw", "pef", "arw", "srw", "sr2", "orf", "mrw", "mdc", "dcr", "kdc", "mos", "erf", "raf", "3fr", "dng", "mef", "rw2", "x3f", "srf", "ari", "bay", "cri", "cap", "iiq", "eip", "dcs", "drf", "k25", "fff", "ptx", "pxn", "r3d", "rwl", "rwz", "cs1", "cxi", "j6i"
140:            blnFound = True
150:
            Case "j2k", "jp2", "jb2", "jbig2", "wmf"
160:            blnFound = True
170:
            ' The mail and archive types are the only ones shared with
            ' IsSupportedSourceFileFormatHybrid.
            Case "zip", "eml", "msg"
180:            blnFound = True
190:
            Case Else
200:            blnFound = False
210:
        End Select

220:    Return blnFound
Err_Handler:
240:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsSupportedSourceFileFormat")
    End Function

    ''' <summary>
    ''' Presentation extensions, the same ten listed in the presentation Case of the
    ''' supported-source functions.
    ''' </summary>
    Public Function IsPowerPointDocs(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:
40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "pptx", "ppt", "pptm", "ppsx", "pps", "ppsm", "potx", "pot", "potm", "odp"
60:             blnFound = True
70:
            Case Else
80:             blnFound = False
90:
        End Select

100:    Return blnFound
Err_Handler:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsPowerPointDocs")
    End Function

    ''' <summary>
    ''' The only predicate without On Error. A failure in the extension helper is therefore raised
    ''' to the caller instead of being logged and turned into False.
    ''' </summary>
    Public Function IsTiffFile(ByVal strfile As String) As Boolean
        Dim strTargetExt As String
        Dim blnFound As Boolean
        blnFound = False

        strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strfile)
        Select Case LCase(strTargetExt)
            Case "tif", "tiff"
                blnFound = True
            Case Else
                blnFound = False
        End Select
        Return blnFound
    End Function

    ''' <summary>
    ''' Has no Case Else. Non-pdf extensions return False because blnFound was set to False
    ''' beforehand.
    ''' </summary>
    Public Function IsPdfFile(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:     blnFound = False

40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "pdf"
60:             blnFound = True
70:
        End Select

80:     Return blnFound
Err_Handler:
100:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsPdfFile")
    End Function

    ''' <summary>
    ''' Uses the list from IsUnsupportedForConversionToPdf plus "pdf". A .pdf file is therefore True
    ''' here but False there.
    ''' </summary>
    Public Function IsWordUnfriendlyFileFormat(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:     blnFound = False

40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "msg", "zip", "eml", "pdf"
60:             blnFound = True
70:
            Case Else
80:             blnFound = False
90:
        End Select

100:    Return blnFound
Err_Handler:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsWordUnfriendlyFileFormat")
    End Function

    ''' <summary>
    ''' Matches only the container types msg, zip and eml, which IsSupportedSourceFileFormatHybrid
    ''' also accepts.
    ''' </summary>
    Public Function IsUnsupportedForConversionToPdf(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:     blnFound = False

40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "msg", "zip", "eml"
60:             blnFound = True
70:
            Case Else
80:             blnFound = False
90:
        End Select

100:    Return blnFound
Err_Handler:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsUnsupportedForConversionToPdf")
    End Function

    ''' <summary>
    ''' Lists executable, script, shell-extension and registry types across three Cases that all
    ''' return True. "vb" is in this list and also in the supported-source lists, so a .vb file
    ''' returns True from both kinds of check.
    ''' </summary>
    Public Function IsBannedFileFormat(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String = ""
30:     Dim blnFound As Boolean = False

40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "exe", "dll", "vbs", "application", "pif", "gadget", "msi", "msp", "com", "scr", "hta", "cpl", "msc", "jar", "bat", "cmd", "vb", "vbe", "js", "jse", "ws", "wsf", "wsc", "wsh"
60:             blnFound = True
70:
            Case "ps1", "ps1xml", "ps2", "ps2xml", "psc1", "psc2", "msh", "msh1", "msh2"
80:             blnFound = True
90:
            Case "scf", "lnk", "inf", "reg"
100:            blnFound = True
110:
            Case Else
120:            blnFound = False
130:
        End Select

140:    Return blnFound
Err_Handler:
160:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsBannedFileFormat")
    End Function

    ''' <summary>
    ''' Accepts only eml, msg and zip. Splitting eml/msg and zip into separate Cases does not change
    ''' the result.
    ''' </summary>
    Public Function IsSupportedSourceFileFormatHybrid(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:     blnFound = False

40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "eml", "msg"
180:            blnFound = True
            Case "zip"
                blnFound = True
190:
            Case Else
200:            blnFound = False
210:
        End Select

220:    Return blnFound
Err_Handler:
240:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsSupportedSourceFileFormatHybrid")
    End Function

    ''' <summary>
    ''' Accepts the document, spreadsheet, presentation, raster, RAW and JPEG 2000/wmf groups, but
    ''' not zip, eml or msg. Any extension True here is therefore False in
    ''' IsSupportedSourceFileFormatHybrid.
    ''' </summary>
    Public Function IsSupportedSourceFileFormatNonHybrid(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:     blnFound = False

40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            ' This document list contains "cs", which the first Case of
            ' IsSupportedSourceFileFormat does not. A .cs file is True here and False there.
            Case "docx", "docm", "xml", "doc", "htm", "html", "mht", "mhtml", "dotx", "dotm", "dot", "rtf", "txt", "odt", "wpd", "wps", "pdf", "log", "vb", "cs", "c", "h", "config", "ini", "css"
60:             blnFound = True
70:
            Case "xl", "xlsx", "xlsm", "xlsb", "xlam", "xltx", "xltm", "xls", "xlt", "xla", "xlm", "xlw", "odc", "uxdc", "ods", "csv", "prn"
80:             blnFound = True
90:
            Case "pptx", "ppt", "pptm", "ppsx", "pps", "ppsm", "potx", "pot", "potm", "odp"
100:            blnFound = True
110:
            Case "bmp", "cut", "dds", "ico", "gif", "jpg", "jpeg", "lbm", "pcd", "pcx", "pic", "png", "psd", "sgi", "tga", "tif", "tiff", "exr", "hdr", "iff", "jng", "ppm", "pgm", "pbm", "pfm", "ras", "wbmp", "xbm", "xpm", "mng", "koa"
120:            blnFound = True
130:
            Case "raw", "nef", "nrw", "cr2", "crw", "pef", "arw", "srw", "sr2", "orf", "mrw", "mdc", "dcr", "kdc", "mos", "erf", "raf", "3fr", "dng", "mef", "rw2", "x3f", "srf", "ari", "bay", "cri", "cap", "iiq", "eip", "dcs", "drf", "k25", "fff", "ptx", "pxn", "r3d", "rwl", "rwz", "cs1", "cxi", "j6i"
140:            blnFound = True
150:
            Case "j2k", "jp2", "jb2", "jbig2", "wmf"
160:            blnFound = True
190:
            Case Else
200:            blnFound = False
210:
        End Select

220:    Return blnFound
Err_Handler:
240:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsSupportedSourceFileFormatNon")
    End Function

    ''' <summary>
    ''' The broadest list: the supported-source groups with "cs", the mail/archive trio, and one
    ''' extra Case for the literal extension "folder".
    ''' </summary>
    Public Function IsFileExtensionSupported(ByVal strFile As String) As Boolean
10:     On Error GoTo Err_Handler
20:     Dim strTargetExt As String
        Dim blnFound As Boolean
30:     blnFound = False

40:     strTargetExt = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
50:     Select Case LCase(strTargetExt)
            Case "docx", "docm", "xml", "doc", "htm", "html", "mht", "mhtml", "dotx", "dotm", "dot", "rtf", "txt", "odt", "wpd", "wps", "pdf", "log", "vb", "cs", "c", "h", "config", "ini", "css"
60:             blnFound = True
70:
            Case "xl", "xlsx", "xlsm", "xlsb", "xlam", "xltx", "xltm", "xls", "xlt", "xla", "xlm", "xlw", "odc", "uxdc", "ods", "csv", "prn"
80:             blnFound = True
90:
            Case "pptx", "ppt", "pptm", "ppsx", "pps", "ppsm", "potx", "pot", "potm", "odp"
100:            blnFound = True
110:
            Case "bmp", "cut", "dds", "ico", "gif", "jpg", "jpeg", "lbm", "pcd", "pcx", "pic", "png", "psd", "sgi", "tga", "tif", "tiff", "exr", "hdr", "iff", "jng", "ppm", "pgm", "pbm", "pfm", "ras", "wbmp", "xbm", "xpm", "mng", "koa"
120:            blnFound = True
130:
            Case "raw", "nef", "nrw", "cr2", "crw", "pef", "arw", "srw", "sr2", "orf", "mrw", "mdc", "dcr", "kdc", "mos", "erf", "raf", "3fr", "dng", "mef", "rw2", "x3f", "srf", "ari", "bay", "cri", "cap", "iiq", "eip", "dcs", "drf", "k25", "fff", "ptx", "pxn", "r3d", "rwl", "rwz", "cs1", "cxi", "j6i"
140:            blnFound = True
150:
            Case "zip", "eml", "msg"
160:            blnFound = True
170:
            Case "j2k", "jp2", "jb2", "jbig2", "wmf"
180:            blnFound = True
190:
            ' A name whose extracted extension is exactly "folder" counts as supported, even
            ' though it names no file format in the other lists.
            Case "folder"
200:            blnFound = True
210:
            Case Else
220:            blnFound = False
230:
        End Select

240:    Return blnFound
' On a runtime error the call is logged under this function's tag and the caller gets False, so an
' unreadable name counts as unsupported.
Err_Handler:
260:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsFileExtensionSupported")
    End Function

End Module
