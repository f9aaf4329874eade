' Merges the PDFs listed in mPDF.dicPdfsList into one bookmarked document and then finishes output
' files. SanitizeAttachmentPasswordProtecedPdfAttachments or PerformPDFMerger first resolves each
' entry's PdfPath by stripping the password marker and then dropping or keeping protected files.
' PerformPDFMerger then calls CombinePdfs, which opens each source, clears its bookmarks, flattens
' its form fields, extracts its embedded files, clones its pages into a new document and builds a
' bookmark tree from "---" separated keys. Later steps stamp and secure a finished file, rename it
' from ".pdf.tmp" and embed queued files. State is shared through module-level dictionaries and
' settings objects.
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports GemBox.Document
Imports GemBox.Pdf
Imports GemBox.Pdf.Forms


Public Module mPdfMerger
    ''' <summary>
    ''' Page_Start and Page_End bracket the page-count suffix. CombinePdfs writes the suffix as " ("
    ''' &amp; n &amp; Page_End. GetBookmarkNameWithoutPagesTitle removes Page_Start &amp; n &amp;
    ''' Page_End and then trims, so "mail.msg (3 Pages)" becomes "mail.msg " and then "mail.msg".
    ''' </summary>
    Private Const Page_Start As String = "("
    Private Const Page_End As String = " Pages)"


    ''' <summary>
    ''' Marker text inside a PdfPath or output path. The routines here strip it with a
    ''' case-sensitive Replace and work on the resulting path, so "a.pdf.PASSWORD" stands for the
    ''' file "a.pdf".
    ''' </summary>
    Public Const CONST_PASSWORD_EXTENSION = ".PASSWORD"

    ''' <summary>
    ''' Re-points each listed entry whose path carries the marker. If the stripped file exists and
    ''' is password protected, PdfPath is cleared so the merge skips it. If the stripped file exists
    ''' and is not protected, PdfPath becomes the stripped path. An entry whose stripped file is
    ''' missing keeps its marked path. This routine ignores the encrypted-PDF policy and performs no
    ''' merge.
    ''' </summary>
    Public Sub SanitizeAttachmentPasswordProtecedPdfAttachments()
        On Error GoTo errHandler
40:
60:
        Dim strPath As String
        Dim strOutputFile As String = ""
70:
        Dim strEmailKey As String = ""
80:
        Dim oPdfInstance As mPDF.cPdf
90:
        For Each strEmailKey In mPDF.dicPdfsList.Keys
100:
            oPdfInstance = mPDF.dicPdfsList.Item(strEmailKey)
110:
            strPath = oPdfInstance.PdfPath
120:
            If InStr(strPath, CONST_PASSWORD_EXTENSION) > 0 Then
130:
                strOutputFile = Replace(strPath, CONST_PASSWORD_EXTENSION, "", , Compare:=CompareMethod.Binary)
140:
                If My.Computer.FileSystem.FileExists(strOutputFile) = True Then
150:
                    If mPDF.IsPdfPasswordProtected(strOutputFile) Then
240:
                        oPdfInstance.PdfPath = ""
260:
                    Else
270:
                        oPdfInstance.PdfPath = strOutputFile
280:
                    End If
290:
                End If
300:
            End If
320:
        Next
370:
        Exit Sub
errHandler:
380:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentMerger.SanitizeAttachmentPasswordProtecedPdfAttachments")
    End Sub

    ''' <summary>
    ''' Resolves every listed entry's path by the encrypted-PDF policy, merges the entries into the
    ''' output path through CombinePdfs, and returns that path without the marker. If the output
    ''' path turns out empty, the function ends with Nothing before any entry is touched. On an
    ''' error, the handler reports it and the function also returns Nothing.
    ''' </summary>
    Public Function PerformPDFMerger(strPDFOutputFile As String) As String
10:
        On Error GoTo errHandler
20:
        ' The requested path is shortened by GetTruncatedFullFilePath, passed through fNZ and
        ' trimmed. An empty result stops the function at the next test.
        strPDFOutputFile = Trim(fNZ(GetTruncatedFullFilePath(strPDFOutputFile), VariantType.Char))
30:
        If strPDFOutputFile = "" Then
            Exit Function
        End If
40:
50:
        Dim strPath As String
        Dim intPDFCounter As Integer = 0
60:
        Dim strOutputFile As String = ""
70:
        Dim strEmailKey As String = ""
80:
        Dim oPdfInstance As mPDF.cPdf
90:
        For Each strEmailKey In mPDF.dicPdfsList.Keys
100:
            oPdfInstance = mPDF.dicPdfsList.Item(strEmailKey)
110:
            strPath = oPdfInstance.PdfPath
120:
            If InStr(strPath, CONST_PASSWORD_EXTENSION) > 0 Then
130:
                strOutputFile = Replace(strPath, CONST_PASSWORD_EXTENSION, "", , Compare:=CompareMethod.Binary)
140:
                If My.Computer.FileSystem.FileExists(strOutputFile) = True Then
150:
                    If mPDF.IsPdfPasswordProtected(strOutputFile) Then
160:
                        ' Policy for a marked file that is still protected. A value of 2 drops the
                        ' file silently. A value of 1 drops it and records it through
                        ' AddUnsupportedFileToDictionary under its bookmark. Any other value keeps
                        ' the stripped path, so CombinePdfs tries to open the file with
                        ' TryPasswordProtectedPDF.
                        If objGlobalSettings.intEncryptedPdfPolicy <> 2 Then
170:
                            If objGlobalSettings.intEncryptedPdfPolicy <> 1 Then
180:
                                oPdfInstance.PdfPath = strOutputFile
190:
                            Else
200:
                                AddUnsupportedFileToDictionary(strOutputFile, oPdfInstance.pdfBookmark)
210:
                                oPdfInstance.PdfPath = ""
220:
                            End If
230:
                        Else
240:
                            oPdfInstance.PdfPath = ""
250:
                        End If
260:
                    Else
270:
                        ' The stripped file exists and is not protected, so it is merged under the
                        ' stripped path.
                        oPdfInstance.PdfPath = strOutputFile
280:
                    End If
290:
                End If
300:
            End If
310:
            intPDFCounter = intPDFCounter + 1
320:
        Next
330:
        ' The output path may itself carry the marker. It is removed before merging, so the merged
        ' file and the returned path both name the plain file; for example,
        ' "C:\out\box.pdf.PASSWORD" becomes "C:\out\box.pdf".
        strPDFOutputFile = Replace(strPDFOutputFile, CONST_PASSWORD_EXTENSION, "", Compare:=CompareMethod.Binary)
340:
        CombinePdfs(strPDFOutputFile)
350:
        Return strPDFOutputFile
        Exit Function
errHandler:
370:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentMerger.PerformPDFMerger")
    End Function

    ''' <summary>
    ''' Builds OnePdfFile from the entries of dicPdfsList in dictionary order and returns True once
    ''' the file is saved. Each source is opened with TryPasswordProtectedPDF, stripped of its
    ''' bookmarks, flattened, searched for embedded files and cloned into objPdfItem. A source that
    ''' cannot be opened goes to AddUnsupportedFileToDictionary. Empty paths, missing files and
    ''' zero-page documents are skipped. With an empty dictionary nothing is written and False is
    ''' returned. On an error both documents are closed, the error is reported with the current
    ''' bookmark name, and False is returned.
    ''' </summary>
    Public Function CombinePdfs(OnePdfFile As String) As Boolean
10:
        On Error GoTo errHandler
20:
        Dim blnPdfsMerged As Boolean = False
30:
        ' Despite its name, this holds the current source document. It is filled for each entry
        ' and closed at the end of that entry, so at most one source is open at a time.
        Dim docCombinedPDF As PdfDocument = Nothing
40:
50:
        Dim objChildBookmark As PdfOutline = Nothing
60:
        Dim objDestinationPage As PdfPage = Nothing
70:
        Dim objPdfItem As PdfDocument = Nothing
80:
        Dim strBookmarkKey As String = String.Empty
90:
        Dim strBookmarkKeywithPageNumber As String = String.Empty
100:
        Dim strBookmarkName As String = ""
110:
        Dim blnIsParentBookmark As Boolean = True
120:
        ' objPdfItem is the merged output. Setting the page mode to UseOutlines makes a viewer
        ' show the bookmark tree built below as soon as the file opens.
        objPdfItem = New PdfDocument()
130:
        Dim saveOptions As New GemBox.Pdf.PdfSaveOptions()
140:
        objPdfItem.ViewerPreferences.NonFullScreenPageMode = PdfPageMode.UseOutlines
150:
        ' Document info comes from the output file name: the title is the name without its
        ' extension, and the keywords include the full file name.
        objPdfItem.Info.Title = System.IO.Path.GetFileNameWithoutExtension(OnePdfFile)
160:
        objPdfItem.Info.Author = "PST 2 PDF Converter"
170:
        objPdfItem.Info.Subject = "Merged PDF generated from PST 2 PDF Converter"
180:
        objPdfItem.Info.Keywords = "Report, Merged PDF, " & System.IO.Path.GetFileName(OnePdfFile)
190:
        objPdfItem.Info.CreationDate = DateTime.Now
200:
210:
220:
230:
240:
250:
        Dim strPDFFile As String
        Dim iPDFCount As Integer
        Dim iTotalPages As Integer
        Dim objCurrentBookMark As PdfOutline = Nothing
260:
        ' Maps a "---" separated key, stored without the page suffix, to the PdfOutline already
        ' created for it. Lookups go through GetBookmarkKeyFromCollection, which searches for the
        ' parent key of a name, so a child finds the bookmark stored for its path prefix. Visual
        ' Basic Collection keys compare case-insensitively.
        Dim objBookmarkKeyColl As New Collection
270:
        Dim strBookmarkParentName As String = ""
280:
        Dim strBookmarkChildKey As String = ""
290:
        Dim objPDFPages As PdfPages = Nothing
300:
        ' Every bookmark targets its page with Fit, so the viewer shows the whole page.
        Dim eDestinationViewType As PdfDestinationViewType = PdfDestinationViewType.Fit
310:
        Dim strPrePageBookmark As String = ""
390:
        Dim iCount As Integer = 0
400:
        iPDFCount = dicPdfsList.Count
410:
        If iPDFCount > 0 Then
420:
            For Each oPDF As cPdf In dicPdfsList.Values
430:
                strBookmarkKeywithPageNumber = ""
440:
                strBookmarkKey = ""
450:
                strPDFFile = oPDF.PdfPath
460:
                strBookmarkChildKey = ""
470:
                iCount = iCount + 1
480:
                If Trim(fNZ(strPDFFile, VariantType.Char)) <> "" Then
490:
                    ' A listed path that no longer exists is retried with ".pdf.tmp" replaced by
                    ' ".pdf". For example, "x.pdf.tmp" is looked for as "x.pdf", so a source that
                    ' was already renamed is still found.
                    If Not My.Computer.FileSystem.FileExists(strPDFFile) Then
500:
                        strPDFFile = Replace(strPDFFile, ".pdf.tmp", ".pdf")
510:
                    End If
520:
                    If My.Computer.FileSystem.FileExists(strPDFFile) Then
530:
                        strBookmarkKey = oPDF.pdfBookmark
540:
                        ' TryPasswordProtectedPDF either fills docCombinedPDF with the opened
                        ' source or leaves it Nothing. In the Nothing case the file is sent to
                        ' AddUnsupportedFileToDictionary further down. strBookmarkChildKey is
                        ' passed in the password slot that AddPageNumberAndFooterCaption reads
                        ' back, and its value is not used afterwards here.
                        Call TryPasswordProtectedPDF(docCombinedPDF, strPDFFile, strBookmarkChildKey, False)
550:
                        If docCombinedPDF IsNot Nothing Then
560:
                            ' The source's own outline is cleared and its form fields are
                            ' flattened before cloning. As a result, the merged file carries only
                            ' the bookmarks built below, and the fields' appearances are drawn
                            ' into the page content.
                            RemoveExistingBookmarks(docCombinedPDF)
570:
                            FlattenInteractiveFormFieldsInPdf(docCombinedPDF)
580:
                            iTotalPages = docCombinedPDF.Pages.Count
590:
                            If iTotalPages > 0 Then
600:
                                ' Sets the bookmark name. With page counts enabled and a nonempty
                                ' key, a document of more than one page gets the suffix; for
                                ' example, key "Inbox.folder---mail.msg" with 3 pages gives
                                ' "Inbox.folder---mail.msg (3 Pages)". A one-page document keeps
                                ' the bare key. An empty key leaves the name empty, which
                                ' suppresses the bookmark later on.
                                If objGlobalSettings.intAddPagesCountInBookmark <> 0 Then
610:
                                    If strBookmarkKey <> "" Then
620:
                                        If iTotalPages > 1 Then
630:
                                            strBookmarkKeywithPageNumber = strBookmarkKey & " (" & iTotalPages & Page_End
640:
                                        Else
650:
                                            strBookmarkKeywithPageNumber = strBookmarkKey
660:
                                        End If
670:
                                    End If
                                Else
                                    strBookmarkKeywithPageNumber = strBookmarkKey
680:
                                End If
690:
                                ' Files embedded in the source are written out and queued under
                                ' this entry's plain bookmark key, the one without the page
                                ' suffix.
                                GetExistingAttachmentsFromPdf(docCombinedPDF, oPDF.pdfBookmark)
700:
                                ' Cloning errors are suppressed. The normal handler is restored
                                ' right after the clone, and again right after the loop.
                                objPDFPages = Nothing
                                On Error Resume Next
710:
                                objPDFPages = objPdfItem.Pages.Kids.AddClone(docCombinedPDF.Pages)
                                On Error GoTo errHandler
720:
                                If objPDFPages IsNot Nothing Then
730:
                                    On Error GoTo errHandler
740:
                                    ' The first cloned page is the target for this entry's
                                    ' bookmark. It is also the target for any archive or folder
                                    ' bookmarks that this entry creates.
                                    objDestinationPage = objPDFPages(0)
750:
                                    If objGlobalSettings.intAddBookmark <> 0 Then
760:
                                        Dim objTempParent As PdfOutline = Nothing
770:
                                        ' A bookmark is built only when a name was set above. That
                                        ' needs a nonempty key.
                                        If strBookmarkKeywithPageNumber <> "" Then
780:
                                            strBookmarkName = strBookmarkKeywithPageNumber
790:
                                            If strBookmarkName <> "" Then
800:
                                                strBookmarkParentName = Trim(GetParentBookmarkKey(strBookmarkName))
810:
                                                Dim strBookmarkParentKeyTemp As String = ""
820:
                                                Dim strBookmarkNames() As String = Nothing
830:
                                                ' Walks the parent path one level at a time,
                                                ' rebuilding each cumulative prefix. For a parent
                                                ' key of "Archive.zip---Inbox.folder", the prefixes
                                                ' are "Archive.zip" and then
                                                ' "Archive.zip---Inbox.folder". Only prefixes not
                                                ' yet in the collection are considered, so each
                                                ' level gets one bookmark, pointing at the first
                                                ' entry that reaches it.
                                                strBookmarkNames = Split(strBookmarkParentName, "---")
                                                If strBookmarkNames.Count > 0 Then
                                                    Dim strBookmarkNameFromParent As String
840:
                                                    For Each strBookmarkNameFromParent In strBookmarkNames
850:
                                                        If strBookmarkParentKeyTemp = "" Then
860:
                                                            strBookmarkParentKeyTemp = strBookmarkNameFromParent
870:
                                                        Else
880:
                                                            strBookmarkParentKeyTemp = strBookmarkParentKeyTemp & "---" & strBookmarkNameFromParent
890:
                                                        End If
900:
                                                        If Not objBookmarkKeyColl.Contains(strBookmarkParentKeyTemp) Then
910:
                                                            ' Only archive and mailbox-folder levels get their
                                                            ' own bookmark here. A ".zip" level always
                                                            ' qualifies, and a ".folder" level qualifies only
                                                            ' while blnMergeMailboxToOnePdf is set, because And
                                                            ' binds tighter than Or. Other levels, such as an
                                                            ' email that owns attachments, get a bookmark only
                                                            ' from that email's own entry.
                                                            If GetExtensionNameFromFileName(strBookmarkNameFromParent) = ".zip" Or GetExtensionNameFromFileName(strBookmarkNameFromParent) = ".folder" And blnMergeMailboxToOnePdf Then
920:
                                                                ' The parent of this level is the previous prefix.
                                                                ' When that prefix has no bookmark, as for the first
                                                                ' level, the new bookmark goes on the outline root.
                                                                objTempParent = GetBookmarkKeyFromCollection(objBookmarkKeyColl, strBookmarkParentKeyTemp)
930:
                                                                Dim strFolderBookmarkName = ""
940:
                                                                strFolderBookmarkName = strBookmarkNameFromParent
950:
                                                                If GetExtensionNameFromFileName(strBookmarkNameFromParent) = ".folder" And blnMergeMailboxToOnePdf Then
960:
                                                                    ' The ".folder" marker is dropped and an item count
                                                                    ' is appended. For example, "Inbox.folder" with a
                                                                    ' stored count of 12 becomes "Inbox (12)". The count
                                                                    ' is looked up by the path up to this level plus "---",
                                                                    ' and nothing is appended when no count is stored.
                                                                    strFolderBookmarkName = Trim(Replace(strFolderBookmarkName, ".folder", "")) & GetFolderItemsCount(strBookmarkParentKeyTemp & "---")
970:
                                                                End If
980:
                                                                If objTempParent IsNot Nothing Then
990:
                                                                    objChildBookmark = objTempParent.Outlines.AddLast(strFolderBookmarkName)
1000:
                                                                    objChildBookmark.SetDestination(objDestinationPage, eDestinationViewType)
1010:
                                                                Else
1020:
                                                                    objChildBookmark = objPdfItem.Outlines.AddLast(strFolderBookmarkName)
1030:
                                                                    objChildBookmark.SetDestination(objDestinationPage, eDestinationViewType)
1040:
                                                                End If
1050:
                                                                ' Closed = True shows the entry collapsed in the
                                                                ' viewer, so deep trees start folded.
                                                                objChildBookmark.Closed = True

                                                                'Add NEW child bookmark to Bookmark COLLECTION
1060:
                                                                If Not objBookmarkKeyColl.Contains(strBookmarkParentKeyTemp) Then
                                                                    objBookmarkKeyColl.Add(objChildBookmark, strBookmarkParentKeyTemp)
                                                                End If
1070:
                                                            End If
1080:
                                                        End If
1090:
                                                    Next
                                                End If

                                                'Get PARENT BOOKMARK key from Bookmark COLLECTION
1100:
                                                ' The leaf goes under the bookmark stored for its
                                                ' parent path, found through the parent key of the
                                                ' suffixed name; for "Inbox.folder---mail.msg (3
                                                ' Pages)" that key is "Inbox.folder". With no stored
                                                ' parent, the leaf becomes a root entry. Its title
                                                ' is the text after the separator, here "mail.msg (3
                                                ' Pages)".
                                                objTempParent = GetBookmarkKeyFromCollection(objBookmarkKeyColl, strBookmarkName)

                                                'No PARENT BOOKMARK i.e. EMAIL has no ATTACHEMENTs i.e. New Bookmark name
1140:
                                                If objTempParent IsNot Nothing Then
1150:
                                                    objChildBookmark = objTempParent.Outlines.AddLast(GetChildFileNameFromBookmarkKey(strBookmarkName))
1160:
                                                    objChildBookmark.SetDestination(objDestinationPage, eDestinationViewType)
1170:
                                                Else
1180:
                                                    objChildBookmark = objPdfItem.Outlines.AddLast(GetChildFileNameFromBookmarkKey(strBookmarkName))
1190:
                                                    objChildBookmark.SetDestination(objDestinationPage, eDestinationViewType)
1200:
                                                End If
1210:
                                                objChildBookmark.Closed = True

                                                'Add NEW child bookmark to Bookmark COLLECTION
1220:
                                                ' The leaf is stored under its key without the page
                                                ' suffix, such as "Inbox.folder---mail.msg". A later
                                                ' entry whose parent key is
                                                ' "Inbox.folder---mail.msg" therefore finds it and
                                                ' nests under it. If the key is a duplicate, the
                                                ' first bookmark stays in the collection.
                                                If Not objBookmarkKeyColl.Contains(GetBookmarkNameWithoutPagesTitle(strBookmarkName)) Then
                                                    objBookmarkKeyColl.Add(objChildBookmark, GetBookmarkNameWithoutPagesTitle(strBookmarkName))
                                                End If
1230:
                                            End If
1240:
                                        End If
1250:
                                    End If
1260:
                                End If
1270:
                            End If
1280:
                            docCombinedPDF.Close()
1290:
                            docCombinedPDF = Nothing
1300:
                        Else
1310:
                            Call AddUnsupportedFileToDictionary(strPDFFile, oPDF.pdfBookmark)
1320:
                        End If
1330:
                    End If
1340:
                End If
1350:
            Next
1360:
            On Error GoTo errHandler
1370:
            ' Saving happens only after all entries are processed, to OnePdfFile with default
            ' options. A failure here goes to the handler, and the function returns False.
            objPdfItem.Save(OnePdfFile, saveOptions)
1380:
            objBookmarkKeyColl.Clear()
1390:
            objBookmarkKeyColl = Nothing
1400:
            objPdfItem.Close()
1410:
            objPdfItem = Nothing
1420:
            blnPdfsMerged = True
1430:
        End If
1440:
        Return blnPdfsMerged
1450:
        Exit Function
errHandler:
        ' Open documents are closed before the error is reported. The report includes the bookmark
        ' name being built.
        If docCombinedPDF IsNot Nothing Then
            docCombinedPDF.Close()
        End If
        If objPdfItem IsNot Nothing Then
            objPdfItem.Close()
        End If
1460:
        subGlobalErrorHandler(Err.Description & vbNewLine & strBookmarkName & vbNewLine & "outputPath=" & OnePdfFile & vbNewLine & "strTempMergedPDFPath=" & OnePdfFile, Err.Number, Erl, "mPDFMerger.CombinePdfs")
    End Function

    ''' <summary>
    ''' Builds OnePdfFile from dicPdfsList like CombinePdfs, but with a grouping scheme driven by
    ''' dictionary order. An entry whose key has no parent becomes a root bookmark, clears the
    ''' collection, and becomes the fallback parent for the entries after it. A sub entry creates at
    ''' most one archive or folder bookmark, for its immediate parent, and attaches its leaf to the
    ''' stored parent or else to the latest root. Embedded files are extracted unless the source
    ''' path equals the output path without the marker.
    ''' </summary>
    Public Function CombinePdfs2(OnePdfFile As String) As Boolean
10:
        On Error GoTo errHandler
20:
        Dim blnPdfsMerged As Boolean = False
30:
        Dim docPdf As PdfDocument = Nothing
40:
        Dim objParentBookmark As PdfOutline = Nothing
50:
        Dim objChildBookmark As PdfOutline = Nothing
60:
        Dim objPDFPage As PdfPage = Nothing
70:
        Dim objPdfItem As PdfDocument = Nothing
80:
        Dim strBookmarkKey As String = String.Empty
90:
        Dim strBookmarkKeywithPageNumber As String = ""
100:
        Dim blnIsParentBookmark As Boolean = True
110:
        objPdfItem = New PdfDocument()
120:
        Dim saveOptions As New GemBox.Pdf.PdfSaveOptions()
130:
        objPdfItem.ViewerPreferences.NonFullScreenPageMode = PdfPageMode.UseOutlines
140:
        objPdfItem.Info.Title = System.IO.Path.GetFileNameWithoutExtension(OnePdfFile)
150:
        objPdfItem.Info.Author = "PST 2 PDF Converter"
160:
        objPdfItem.Info.Subject = "Merged PDF generated from PST 2 PDF Converter"
170:
        objPdfItem.Info.Keywords = "Report, Merged PDF, " & System.IO.Path.GetFileName(OnePdfFile)
180:
        objPdfItem.Info.CreationDate = DateTime.Now
190:
200:
210:
220:
230:
240:
        Dim strPDFFile As String
        Dim iPDFCount As Integer
        Dim iTotalPages As Integer
        Dim objTempParent As PdfOutline = Nothing
250:
        Dim objBookmarkKeyColl As New Collection
260:
        Dim strBookmarkParentName As String = ""
270:
        Dim strBookmarkChildKey As String = ""
280:
        Dim objPDFPages As PdfPages = Nothing
290:
        Dim eDestinationViewType As PdfDestinationViewType = PdfDestinationViewType.Fit
300:
        Dim strPrePageBookmark As String = ""
310:
        iPDFCount = dicPdfsList.Count
320:
        If iPDFCount > 0 Then
330:
            For Each oPDF As cPdf In dicPdfsList.Values
340:
                strPDFFile = oPDF.PdfPath
350:
                strBookmarkChildKey = ""
360:
                If Trim(fNZ(strPDFFile, VariantType.Char)) <> "" Then
370:
                    If Not My.Computer.FileSystem.FileExists(strPDFFile) Then
380:
                        strPDFFile = Replace(strPDFFile, ".pdf.tmp", ".pdf")
390:
                    End If
400:
                    If My.Computer.FileSystem.FileExists(strPDFFile) Then
410:
                        strBookmarkKey = oPDF.pdfBookmark
420:
                        Call TryPasswordProtectedPDF(docPdf, strPDFFile, strBookmarkChildKey, False)
430:
                        If docPdf IsNot Nothing Then
440:
                            RemoveExistingBookmarks(docPdf)
450:
                            FlattenInteractiveFormFieldsInPdf(docPdf)
460:
                            iTotalPages = docPdf.Pages.Count
470:
                            If iTotalPages > 0 Then
480:
                                If objGlobalSettings.intAddPagesCountInBookmark <> 0 Then
490:
                                    If strBookmarkKey <> "" Then
500:
                                        If iTotalPages > 1 Then
510:
                                            ' Unlike CombinePdfs, the suffix is written into
                                            ' strBookmarkKey itself. Every later step therefore
                                            ' starts from the suffixed name, and
                                            ' GetBookmarkNameWithoutPagesTitle removes the suffix
                                            ' only for the collection key.
                                            strBookmarkKey = strBookmarkKey & " (" & iTotalPages & Page_End
520:
                                        End If
530:
                                    End If
540:
                                End If
550:
                                If Replace(OnePdfFile, CONST_PASSWORD_EXTENSION, "") <> strPDFFile Then
560:
                                    GetExistingAttachmentsFromPdf(docPdf, oPDF.pdfBookmark)
570:
                                End If
580:
                                objPDFPages = Nothing
                                On Error Resume Next
590:
                                objPDFPages = objPdfItem.Pages.Kids.AddClone(docPdf.Pages)
600:
                                If objPDFPages IsNot Nothing Then
610:
                                    On Error GoTo errHandler
620:
                                    objPDFPage = objPDFPages(0)
630:
                                    If objGlobalSettings.intAddBookmark <> 0 Then
640:
                                        Dim objPrepageBM As PdfOutline = Nothing
650:
                                        If strBookmarkKey <> "" Then
660:
                                            strBookmarkKeywithPageNumber = strBookmarkKey
670:
                                            If strBookmarkKeywithPageNumber <> "" Then
680:
                                                strBookmarkParentName = Trim(GetParentBookmarkKey(strBookmarkKeywithPageNumber))
690:
                                                ' An empty parent key marks a top-level entry, which
                                                ' starts a new group.
                                                If strBookmarkParentName = "" Then
700:
                                                    blnIsParentBookmark = True
710:
                                                Else
720:
                                                    blnIsParentBookmark = False
730:
                                                End If
740:
                                                If blnIsParentBookmark Then
750:
                                                    If objPrepageBM IsNot Nothing Then
760:
                                                        ' A root entry goes on the outline root. The
                                                        ' collection is cleared, so later sub entries cannot
                                                        ' attach to bookmarks from an earlier group.
                                                        ' strPrePageBookmark keeps the root's name, as
                                                        ' returned by RemoveBracketsFromName, for the
                                                        ' containment test below.
                                                        objParentBookmark = objPdfItem.Outlines.AddBefore(objPrepageBM, strBookmarkKeywithPageNumber)
770:
                                                    Else
780:
                                                        objParentBookmark = objPdfItem.Outlines.AddLast(strBookmarkKeywithPageNumber)
790:
                                                    End If
800:
                                                    objParentBookmark.SetDestination(objPDFPage, eDestinationViewType)
810:
                                                    objParentBookmark.Closed = True
820:
                                                    objChildBookmark = Nothing
830:
                                                    objBookmarkKeyColl.Clear()
840:
                                                    strPrePageBookmark = Trim(RemoveBracketsFromName(strBookmarkKeywithPageNumber))
850:
                                                Else
                                                    'SUB BOOKMARK
860:
                                                    strBookmarkParentName = GetParentBookmarkKey(strBookmarkKeywithPageNumber)
870:
                                                    ' For an archive parent, or a folder parent while
                                                    ' mailbox merging is on, a bookmark for that parent
                                                    ' is made unless the entry's parent is already
                                                    ' stored. Its own parent is searched for in the
                                                    ' collection; failing that, the root bookmark is
                                                    ' used when the parent path contains the root's
                                                    ' name. For example, root "mail.msg" followed by
                                                    ' "mail.msg---a.zip---b.pdf" creates "a.zip" under
                                                    ' "mail.msg" and then places the leaf under "a.zip".
                                                    If GetExtensionNameFromFileName(strBookmarkParentName) = ".zip" Or GetExtensionNameFromFileName(strBookmarkParentName) = ".folder" And blnMergeMailboxToOnePdf Then
880:
                                                        objTempParent = GetBookmarkKeyFromCollection(objBookmarkKeyColl, strBookmarkKeywithPageNumber)
890:
                                                        If objTempParent Is Nothing Then
900:
                                                            objTempParent = GetBookmarkKeyFromCollection(objBookmarkKeyColl, strBookmarkParentName)
910:
                                                            If objTempParent Is Nothing Then
920:
                                                                If InStr(strBookmarkParentName, strPrePageBookmark) > 0 Then
930:
                                                                    objTempParent = objParentBookmark
940:
                                                                End If
950:
                                                            End If
960:
                                                            Dim strBookmarkName = ""
970:
                                                            strBookmarkName = GetChildFileNameFromBookmarkKey(strBookmarkParentName)
980:
                                                            If GetExtensionNameFromFileName(strBookmarkParentName) = ".folder" And blnMergeMailboxToOnePdf Then
990:
                                                                ' Folder counts are looked up by the whole parent
                                                                ' path plus a trailing "---", the same key form that
                                                                ' CombinePdfs uses.
                                                                strBookmarkName = Trim(Replace(strBookmarkName, ".folder", "")) & GetFolderItemsCount(strBookmarkParentName & "---")
1000:
                                                            End If
1010:
                                                            If objTempParent IsNot Nothing Then
1020:
                                                                objChildBookmark = objTempParent.Outlines.AddLast(strBookmarkName)
1030:
                                                                objChildBookmark.SetDestination(objPDFPage, eDestinationViewType)
1040:
                                                            Else
1050:
                                                                objChildBookmark = objPdfItem.Outlines.AddLast(strBookmarkName)
1060:
                                                                objChildBookmark.SetDestination(objPDFPage, eDestinationViewType)
1070:
                                                            End If
1080:
                                                            objChildBookmark.Closed = True
1090:
                                                            If Not objBookmarkKeyColl.Contains(strBookmarkParentName) Then
                                                                objBookmarkKeyColl.Add(objChildBookmark, strBookmarkParentName)
                                                            End If
1100:
                                                        End If
1110:
                                                    End If

                                                    'Get PARENT BOOKMARK key from Bookmark COLLECTION
1120:
                                                    ' The leaf attaches to the bookmark stored for its
                                                    ' parent path. Failing that, it attaches to the
                                                    ' latest root bookmark, and it goes on the outline
                                                    ' root only if no root has been made yet.
                                                    objTempParent = GetBookmarkKeyFromCollection(objBookmarkKeyColl, strBookmarkKeywithPageNumber)

                                                    'No PARENT BOOKMARK i.e. ATTACHEMENT is ATTACHMENT i.e. New Bookmark name
1130:
                                                    If objTempParent Is Nothing Then
1140:
                                                        objTempParent = objParentBookmark
1150:
                                                    End If
1160:
                                                    If objTempParent IsNot Nothing Then
1170:
                                                        objChildBookmark = objTempParent.Outlines.AddLast(GetChildFileNameFromBookmarkKey(strBookmarkKeywithPageNumber))
1180:
                                                        objChildBookmark.SetDestination(objPDFPage, eDestinationViewType)
1190:
                                                    Else
1200:
                                                        objChildBookmark = objPdfItem.Outlines.AddLast(GetChildFileNameFromBookmarkKey(strBookmarkKeywithPageNumber))
1210:
                                                        objChildBookmark.SetDestination(objPDFPage, eDestinationViewType)
1220:
                                                    End If
1230:
                                                    objChildBookmark.Closed = True

                                                    'Add NEW child bookmark to Bookmark COLLECTION
1240:
                                                    If Not objBookmarkKeyColl.Contains(GetBookmarkNameWithoutPagesTitle(strBookmarkKeywithPageNumber)) Then
                                                        objBookmarkKeyColl.Add(objChildBookmark, GetBookmarkNameWithoutPagesTitle(strBookmarkKeywithPageNumber))
                                                    End If
1250:
                                                End If
1260:
                                            End If
1270:
                                        End If
1280:
                                    End If
1290:
                                End If
1300:
                            End If
1310:
                            docPdf.Close()
1320:
                            docPdf = Nothing
1330:
                        Else
1340:
                            Call AddUnsupportedFileToDictionary(strPDFFile, oPDF.pdfBookmark)
1350:
                        End If
1360:
                    End If
1370:
                End If
1380:
            Next
1390:
            On Error GoTo errHandler
1400:
            objPdfItem.Save(OnePdfFile, saveOptions)
1410:
            objBookmarkKeyColl.Clear()
1420:
            objBookmarkKeyColl = Nothing
1430:
            objPdfItem.Close()
1440:
            objPdfItem = Nothing
1450:
            blnPdfsMerged = True
1460:
        End If
1470:
        Return blnPdfsMerged
1480:
        Exit Function
errHandler:
1490:
        subGlobalErrorHandler(Err.Description & vbNewLine & strBookmarkKeywithPageNumber & vbNewLine & "outputPath=" & OnePdfFile & vbNewLine & "strTempMergedPDFPath=" & OnePdfFile, Err.Number, Erl, "mPDFMerger.CombinePdfs")
    End Function

    ''' <summary>
    ''' Returns " (n)" for a prefix found in dicFolderItemsCount; for example, a stored count of 12
    ''' gives " (12)". For a prefix that is not found, or on an error, the function returns Nothing,
    ''' which concatenates as empty text, so the folder name is left bare.
    ''' </summary>
    Public Function GetFolderItemsCount(strFolderPrefix As String) As String
10:
        On Error GoTo errHandler
20:
        If mPDF.dicFolderItemsCount.ContainsKey(strFolderPrefix) Then
30:
            Return " (" & mPDF.dicFolderItemsCount.Item(strFolderPrefix) & ")"
        End If
50:
        Exit Function
errHandler:
60:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDFMerger.GetFolderItemsCount")
    End Function

    ''' <summary>
    ''' Draws each form field's appearance into its page and then removes the drawn fields, but only
    ''' when FlattenFormFields is nonzero. Signature fields and fields without an appearance form
    ''' stay as fields. If the form sets NeedAppearances, each appearance is refreshed before
    ''' drawing. Every error is ignored under Resume Next.
    ''' </summary>
    Private Sub FlattenInteractiveFormFieldsInPdf(ByRef document As PdfDocument)
        On Error Resume Next
20:
        If objGlobalSettings.FlattenFormFields = 0 Then Exit Sub
30:
        If document.Form.Fields.Count = 0 Then Exit Sub
40:
        Dim forceRefresh = document.Form.NeedAppearances ' determine if we should try to generate missing appearances
        Dim flattenedFields As New System.Collections.Generic.List(Of PdfField)
50:
        For Each field In document.Form.Fields
60:
            If field.FieldType = PdfFieldType.Signature Then Continue For
70:
            If forceRefresh Then field.Appearance.Refresh() 'attempt to refresh the appearance
80:
            Dim form = field.Appearance.Get()
90:
            If form Is Nothing Then Continue For
            'draw the widget annotation
            On Error Resume Next
100:
            Err.Clear()
            field.Page.Content.DrawAnnotation(field)
            ' A field is queued for removal only when drawing raised no error, so a field that
            ' failed to draw keeps working as a field.
            If Err.Number = 0 Then flattenedFields.Add(field)
110:
        Next
        ' Fields are removed after the loop, because removing items from Form.Fields while
        ' enumerating it would break the enumeration.
        For Each flattenedField In flattenedFields
            document.Form.Fields.Remove(flattenedField)
        Next
120:
        ' Err is cleared so that no error ignored above is still visible to the caller.
        Err.Clear()
130:
        Exit Sub
errHandler:
140:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDFMerger.FlattenInteractiveFormFieldsInPdf")
    End Sub


    Private Function GetBookmarkNameWithoutPagesTitle(strBookmarkName As String) As String
10:
        On Error GoTo errHandler
20:
        Dim strBookmarkNameWithQuotes As String = ""
30:
        Dim CleanBookmarkName As String = ""
40:
        ' The text between the bracket phrases is fetched first, so the exact suffix "(3 Pages)"
        ' can be rebuilt and replaced with nothing. The space left before it is removed by Trim.
        strBookmarkNameWithQuotes = GetContentBetweenTwoPhrasesRev(strBookmarkName, Page_Start, Page_End)
50:
        CleanBookmarkName = Trim(Replace(strBookmarkName, Page_Start & strBookmarkNameWithQuotes & Page_End, ""))
60:
        Return CleanBookmarkName

        Exit Function
errHandler:
80:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentProcess.GetBookmarkNameWithoutPagesTitle")
    End Function

    Private Function GetChildFileNameFromBookmarkKey(strBookmarkName As String) As String
10:
        On Error GoTo errHandler
20:
        Dim strChildFileName As String = ""
40:
70:
        ' With no "---" the whole trimmed key is the title. Otherwise the title is the text after
        ' the separator as returned by GetContentAfterPhrase; for example,
        ' "Inbox.folder---mail.msg (3 Pages)" gives "mail.msg (3 Pages)".
        Dim iPosition As Integer = InStrRev(strBookmarkName, "---")
100:
        If iPosition > 0 Then
110:
            strChildFileName = GetContentAfterPhrase(strBookmarkName, "---")
        Else
            strChildFileName = strBookmarkName
160:
        End If
170:
        Return Trim(strChildFileName)

        Exit Function
errHandler:
190:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDFMerger.GetChildFileNameFromBookmarkKey")
    End Function


    ''' <summary>
    ''' Returns the bookmark stored under the parent key of strBookmarkName, not under the name
    ''' itself. It returns Nothing when the name has no separator or when its parent has no bookmark
    ''' yet.
    ''' </summary>
    Private Function GetBookmarkKeyFromCollection(colBookmarks As Collection, strBookmarkName As String) As PdfOutline
10:
        On Error GoTo errHandler
20:
        Dim strBookmarkParentKey As String = ""
30:
        Dim objPdfOutline As PdfOutline = Nothing
40:
        strBookmarkParentKey = GetParentBookmarkKey(strBookmarkName)
50:
        If colBookmarks.Contains(strBookmarkParentKey) Then
60:
            objPdfOutline = colBookmarks.Item(strBookmarkParentKey)
70:
        End If
80:
        Return objPdfOutline

        Exit Function
errHandler:
100:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDFMerger.GetBookmarkKeyFromCollection")
    End Function

    Private Function GetParentBookmarkKey(strBookmarkName As String) As String
10:
        On Error GoTo errHandler
20:
        Dim strParentKey As String = ""
40:
70:
        ' With no "---" the result is "", which callers treat as a top-level entry. Otherwise the
        ' result is the trimmed text before the separator as cut by GetContentBeforePhraseRev; for
        ' example, "Inbox.folder---mail.msg" gives "Inbox.folder".
        Dim iPosition As Integer = InStrRev(strBookmarkName, "---")
100:
        If iPosition > 0 Then
110:
            strParentKey = GetContentBeforePhraseRev(strBookmarkName, "---")
160:
        End If
170:
        Return Trim(strParentKey)

        Exit Function
errHandler:
190:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDFMerger.GetParentBookmarkKey")
    End Function

    ''' <summary>
    ''' Every file embedded in docPdf is written to the temp subfolder and queued under the filename
    ''' bookmark. A file with the same name in that folder is kept, and the new file gets a free name.
    ''' </summary>
    Private Sub GetExistingAttachmentsFromPdf(docPdf As PdfDocument, filename As String)
10:
        On Error GoTo errHandler
20:
        If docPdf Is Nothing Then Exit Sub
30:
        Dim strOutputFileName As String = ""
40:
        Dim strExt As String = ""
        Dim strTempPTPP As String = ""
        ' Every extracted file goes to the same temp subfolder, and its trailing slash is cleared
        ' before joining.
        strTempPTPP = GetWindowsTempPTPCSubFolder()
50:
        If docPdf.EmbeddedFiles.Count > 0 Then
60:
            ' Each item is a key/value pair whose Value is the file specification; its
            ' EmbeddedFile holds the data. Enumerating as Object resolves these members through
            ' late binding at run time.
            For Each embeddedFileKVP As Object In docPdf.EmbeddedFiles
70:
                Dim embeddedFile = embeddedFileKVP.Value
80:
                Dim embeddedFileDescription = embeddedFile.Description
90:
                'GemBox2021 -> GemBox2022 - changes on embeddedfile
                If embeddedFileDescription Is Nothing OrElse Not embeddedFileDescription.EndsWith(embeddedFile.Name, StringComparison.Ordinal) Then
                    embeddedFileDescription = embeddedFile.Name
                End If
                'End GemBox2021 -> GemBox2022 - changes on embeddedfile
100:
                Dim seFile = embeddedFile.EmbeddedFile
110:
                strOutputFileName = String.Concat(fncClearEndSlash(strTempPTPP), "\", GetValidWindowsFileName(embeddedFile.Name))
120:
                ' A full path of 260 characters or more is rebuilt from a shortened base name plus
                ' the original extension. The extension is given a dot, so "pdf" becomes ".pdf",
                ' and a name without an extension gets none. 260 is the classic Windows path
                ' limit.
                If Len(strOutputFileName) >= 260 Then
130:
                    strExt = GetExtensionNameWithoutDotFromFileName(embeddedFile.Name)
140:
                    If strExt <> "" Then
                        strExt = "." & strExt
                    End If
150:
                    strOutputFileName = String.Concat(fncClearEndSlash(strTempPTPP), "\", GetFileName50characters(GetValidWindowsFileName(GetFileNameWithoutExtension(embeddedFile.Name))), strExt)
160:
                End If
                strOutputFileName = GetFileNamePathWithoutOverwriting(strOutputFileName)
170:
                ' The data is streamed into a file opened with FileMode.Create. Using disposes
                ' both streams even when copying fails, and the file is queued only after the copy
                ' has finished.
                Using objFileContent = seFile.OpenRead()
180:
                    Using fileStream As New IO.FileStream(strOutputFileName, IO.FileMode.Create)
190:
                        objFileContent.CopyTo(fileStream)
                        AddUnsupportedFileToDictionary(strOutputFileName, filename)
200:
                    End Using
210:
                End Using
220:
            Next
230:
        End If
410:
        Exit Sub
errHandler:
420:
        subGlobalErrorHandler(Err.Description & vbNewLine & vbNewLine & "strFile=" & strOutputFileName, Err.Number, Erl, "mPDFMerger.GetExistingAttachmentsFromPdf")
    End Sub

    Private Sub RemoveExistingBookmarks(ByRef objPdfDoc As PdfDocument)
        Dim iTotalBookmarks As Integer
10:
        On Error GoTo errHandler
60:
        ' Clears every top-level outline entry of the source, walking backward so each RemoveAt
        ' index stays valid as the count shrinks. A forward walk would skip entries or run past
        ' the end.
        iTotalBookmarks = objPdfDoc.Outlines.Count
70:
        If iTotalBookmarks > 0 Then
80:
            Dim i As Integer = iTotalBookmarks - 1
            For i = iTotalBookmarks - 1 To 0 Step -1
90:
                objPdfDoc.Outlines.RemoveAt(i)
100:
            Next
110:
        End If
120:
        Exit Sub
errHandler:
130:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDFMerger.RemoveExistingBookmarks")
    End Sub

    ''' <summary>
    ''' Stamps page numbers, a title caption, a watermark and Bates numbers onto a finished PDF and
    ''' applies password security, each only when its setting is active. The file is then saved in
    ''' place. If no feature is active, the file is never opened. The password that opened the file
    ''' is handed back through SuccessPassword. On an error, the document is closed and the error is
    ''' reported.
    ''' </summary>
    Public Sub AddPageNumberAndFooterCaption(strPdfFile As String, Optional strToPrintHeaderName As String = "", Optional ByRef SuccessPassword As String = "")
10:
        On Error GoTo errHandler
20:
        Dim blnPageNumber As Boolean = False
920:
        Dim blnIsPasswordApplied As Boolean = False
30:
        Dim blnWatermark As Boolean = False
        Dim blnBatesStamping As Boolean = False
60:
        Dim blnTitleCaption As Boolean = False
70:
        Dim blnDataExists As Boolean = False
90:
        Dim blnIsCaptionAdded As Boolean = False
110:
        Dim objPdfDoc As PdfDocument = Nothing
120:
        Dim strPassword As String = ""
130:
        Dim strTempFile As String = ""
140:
        ' Marked names are mapped to the file on disk: "a.pdf.PASSWORD" becomes "a.pdf", and
        ' "a.pdf.tmp.PASSWORD" becomes "a.pdf.tmp". The first Replace cannot match the second
        ' form, because ".tmp" separates ".pdf" from the marker. Both Replace calls are
        ' case-sensitive.
        strTempFile = Replace(strPdfFile, ".pdf.PASSWORD", ".pdf")
150:
        strTempFile = Replace(strTempFile, ".pdf.tmp.PASSWORD", ".pdf.tmp") '2021.04.13 - pdf conversion issue
160:
        If Not My.Computer.FileSystem.FileExists(strTempFile) Then Exit Sub
170:
        blnPageNumber = (objGlobalSettings.intAddPageNumber <> 0)
180:
        ' The title caption is on only when the caption text is nonblank and its switch is
        ' nonzero.
        If Trim(objGlobalSettings.strTitleCaption) <> "" Then
190:
            blnTitleCaption = (objGlobalSettings.intAddTitleCaption <> 0)
200:
        End If
210:
        If Trim(PDFBates.BatesTemplateName) <> "" Then
220:
            blnBatesStamping = True
230:
        End If
530:
        ' A watermark counts as configured when an image type has a path, or when a text type has
        ' lines whose joined and trimmed text is nonempty. Any other type leaves the watermark
        ' off.
        If PDFWatermark.WatermarkType = enWatermarkType.Image Then
540:
            If PDFWatermark.WatermarkImagePath <> "" Then
550:
                blnWatermark = True
560:
            End If
570:
        ElseIf PDFWatermark.WatermarkType = enWatermarkType.Text Then
580:
            If PDFWatermark.watermarkText IsNot Nothing Then
590:
                Dim strWatermarkText As String
600:
                strWatermarkText = Trim(String.Join(vbNewLine, PDFWatermark.watermarkText))
610:
                If strWatermarkText <> "" Then
620:
                    blnWatermark = True
630:
                End If
640:
            End If
650:
        End If
940:
        ' Password settings alone are enough to cause the file to be opened and saved again.
        blnIsPasswordApplied = IsPasswordApplied
680:
        blnDataExists = (blnPageNumber Or blnTitleCaption Or blnWatermark Or blnBatesStamping Or blnIsPasswordApplied)
690:
        If blnDataExists = False Then
            Exit Sub
        End If
700:
        Dim strPageWidth As String
        strPageWidth = ""
710:
        ' A file that cannot be opened ends the routine without changes, and SuccessPassword keeps
        ' its previous value.
        If TryPasswordProtectedPDF(objPdfDoc, strTempFile, strPassword, False) = False Then
730:
            Exit Sub
        End If
750:
        SuccessPassword = strPassword
760:
        ' The steps run in a fixed order: page numbers, title caption, watermark, Bates stamps,
        ' then password security. The caption step is told whether page numbers were added. The
        ' watermark, Bates and password steps replace their flags with their success results.
        If blnPageNumber Then
770:
            AddPageNumberToPdf(objPdfDoc)
780:
            blnPageNumber = True
790:
        End If
800:
        If blnTitleCaption Then
810:
            AddTitleCaption(objPdfDoc, blnPageNumber)
820:
        End If
830:
        If blnWatermark Then
840:
            blnWatermark = AddWatermarkToPdf(objPdfDoc, PDFWatermark)
850:
        End If
860:
        If blnBatesStamping Then
870:
            blnBatesStamping = AddBatesToPdf(objPdfDoc, PDFBates)
880:
        End If
950:
        If blnIsPasswordApplied Then
960:
            blnIsPasswordApplied = ApplyPasswordToPdf(objPdfDoc, PDFSecurity, False)
970:
        End If
1020:
        ' The file is saved only if at least one flag is still True. The page-number and caption
        ' flags stay True once set, so a save is skipped only when nothing else was requested and
        ' every requested watermark, Bates and password step failed.
        blnIsCaptionAdded = (blnPageNumber Or blnTitleCaption Or blnWatermark Or blnBatesStamping Or blnIsPasswordApplied)
1030:
        If blnIsCaptionAdded Then
1040:
            Call objPdfDoc.Save()
1050:
        End If
1060:
        objPdfDoc.Close()
1070:
        objPdfDoc = Nothing
1080:
        Exit Sub
errHandler:
1090:
        If objPdfDoc IsNot Nothing Then
1100:
            objPdfDoc.Close()
1110:
        End If
1120:
        objPdfDoc = Nothing
1130:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mPDFMerger.AddPageNumber")
    End Sub

    Public Function CopyAttachmentsToDestinationFolder(strDestinationFolder As String, strAttachments() As String, Optional strPrefix As String = "") As String
10:
        On Error GoTo errHandler
20:
        Dim strAttachment As String = ""
30:
        Dim strTargetPath As String = ""
40:
        Dim strFileName As String = ""
50:
        For Each strAttachment In strAttachments
60:
            If My.Computer.FileSystem.FileExists(strAttachment) Then
70:
                strFileName = fncGetFileName(strAttachment)
80:
                'SANITIZE ATTACHMENT FILE NAME
                strFileName = GetAttachmentNameFormat(strPrefix, strFileName)
90:
                ' Each copy gets a formatted name built from strPrefix, and a name already present
                ' in the folder is never reused. Source paths that do not exist are skipped
                ' without notice.
                strTargetPath = fncClearEndSlash(strDestinationFolder) & "\" & strFileName
100:
                strTargetPath = GetFileNamePathWithoutOverwriting(strTargetPath)
110:
                ' Truncation runs after the uniqueness check, so uniqueness is checked again.
                strTargetPath = GetTruncatedFullFilePath(strTargetPath)
                strTargetPath = GetFileNamePathWithoutOverwriting(strTargetPath)
120:
                ' Overwrite is allowed because the target name was checked to be free just before
                ' the copy.
                My.Computer.FileSystem.CopyFile(strAttachment, strTargetPath, True)
130:
            End If
140:
        Next
150:
        Exit Function
errHandler:
160:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "EmailToPDFManipulation.CopyAttachmentsToDestinationFolder")
    End Function

    ''' <summary>
    ''' Applies the image's stored orientation to its pixels and rewrites the file as JPEG,
    ''' returning True when it did so. The property with Id &amp;H112 is read as a 16-bit value. A
    ''' value of 3 maps to a half turn, 6 and 8 map to quarter turns, and 1 or any other value means
    ''' no change and no rewrite. On any error, the bitmap is disposed, the error is cleared without
    ''' a report, and False is returned.
    ''' </summary>
    Public Function RotateJPEGFromExifTag(sImageFilePath As String) As Boolean
10:
        On Error GoTo errHandler
20:
        Dim orientation As RotateFlipType = RotateFlipType.RotateNoneFlipNone
30:
        Dim img As Bitmap = Bitmap.FromFile(sImageFilePath)
40:
        Dim properties() As System.Drawing.Imaging.PropertyItem = img.PropertyItems
50:
        Dim blDirty As Boolean = False
60:
        For Each prop As System.Drawing.Imaging.PropertyItem In properties
70:
            If prop.Id = &H112 Then
80:
                Dim nOrientation As Short = System.BitConverter.ToInt16(prop.Value, 0)
90:
                Select Case nOrientation
                    Case 1
100:
                        orientation = RotateFlipType.RotateNoneFlipNone
110:
                    Case 3
120:
                        orientation = RotateFlipType.Rotate180FlipNone
130:
                    Case 6
140:
                        orientation = RotateFlipType.Rotate90FlipNone
150:
                    Case 8
160:
                        orientation = RotateFlipType.Rotate270FlipNone
170:
                End Select
            End If
180:
        Next
190:
        ' For example, a value of 6 rotates the image by 90 degrees clockwise. The property is
        ' then removed, so the stored orientation cannot be applied a second time.
        If CInt(orientation) <> 0 Then
200:
            img.RotateFlip(orientation)
            img.RemovePropertyItem(&H112)
            ' The image is encoded to memory and disposed before the file is deleted, because a
            ' Bitmap loaded with FromFile keeps its file locked until it is disposed.
            Dim objRotatedImage As New MemoryStream()
            img.Save(objRotatedImage, System.Drawing.Imaging.ImageFormat.Jpeg)
            img.Dispose()
210:
            File.Delete(sImageFilePath)
220:
            File.WriteAllBytes(sImageFilePath, objRotatedImage.ToArray())
230:
            blDirty = True
240:
        End If
        img.Dispose()
250:
        Return blDirty
errHandler:
        If img IsNot Nothing Then img.Dispose()
        Err.Clear()
    End Function

    ''' <summary>
    ''' Finishes an output PDF and returns its final path. It strips the marker, applies stamping
    ''' and security through AddPageNumberAndFooterCaption, and renames a ".pdf.tmp" result to
    ''' ".pdf". A missing file returns Nothing at once. If the renamed path does not exist
    ''' afterwards, the unrenamed path is returned instead. SuccessPassword receives the password
    ''' that opened the file.
    ''' </summary>
    Public Function ProcessPasswordAction(strOutputPDFFile As String, Optional ByVal blnDeleteTempFile As Boolean = True, Optional ByRef SuccessPassword As String = "") As String
10:
        On Error GoTo errHandler
20:
        Dim strPdfFileName As String = ""
30:
        strOutputPDFFile = Replace(strOutputPDFFile, CONST_PASSWORD_EXTENSION, "", Compare:=CompareMethod.Binary)
40:
        If My.Computer.FileSystem.FileExists(strOutputPDFFile) = False Then
            Exit Function
        End If
50:
        AddPageNumberAndFooterCaption(strOutputPDFFile, , SuccessPassword)
60:
        'Rename ".PDF.TMP" File To ".PDF" File
        strPdfFileName = RenameOutputTmpToPdf(strOutputPDFFile)
70:
        If My.Computer.FileSystem.FileExists(strPdfFileName) = False Then
80:
            'Set Output With Password
            strPdfFileName = strOutputPDFFile
90:
        End If
100:
        Return strPdfFileName

        Exit Function
errHandler:
120:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.ProcessPasswordAction")

    End Function

    ''' <summary>
    ''' Returns True when the open password is enabled and nonempty, or otherwise when the
    ''' permissions password is enabled and nonempty. Despite its name, blnNoPasswordApplied holds
    ''' that True result. An enabled switch with an empty password counts as no password. Errors are
    ''' reported and return False.
    ''' </summary>
    Public Function IsPasswordApplied() As Boolean
10:
        On Error GoTo errHandler
        Dim blnNoPasswordApplied As Boolean = False
20:
        'Open Password
190:
        If PDFSecurity.blnOpenPassword Then
200:
            If PDFSecurity.strOpenPassword <> "" Then
210:
                blnNoPasswordApplied = True
220:
                GoTo Exit_Function
            End If
240:
        End If

        'Permissions Password
250:
        If PDFSecurity.blnPermissionsPassword Then
260:
            If PDFSecurity.strPermissionsPassword <> "" Then
270:
                blnNoPasswordApplied = True
280:
            Else
300:
            End If
        End If
Exit_Function:
310:
        Return blnNoPasswordApplied
        Exit Function

errHandler:
330:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileToPDFMain.IsPasswordApplied")
        Return False
    End Function

    ''' <summary>
    ''' Renames a temporary output file to its PDF name and returns the new path. strTempPath is
    ''' returned unchanged when the file is missing or already ends in ".pdf". An existing file at
    ''' the target is deleted first, with its errors ignored, so the rename does not collide with
    ''' it. The returned path is built from the folder and the new name.
    ''' </summary>
    Public Function RenameOutputTmpToPdf(strTempPath As String) As String
10:
        On Error GoTo errHandler
20:
        Dim strOutputFile As String = strTempPath
30:
        Dim strFolderPath As String = ""
40:
        Dim strFinalPDFName As String = ""
50:
        Dim strFinalPDFTempName As String = ""
60:
        If My.Computer.FileSystem.FileExists(strTempPath) = True Then
70:
            ' Names ending in ".pdf.tmp", in any letter case, lose their last extension, so
            ' "C:\out\a.pdf.tmp" becomes "C:\out\a.pdf". SafeFileRename receives only the new file
            ' name.
            If Right(LCase(strTempPath), 8) = ".pdf.tmp" Then
80:
                strFinalPDFTempName = GetFilePathWithoutExtensionGeneric(strTempPath)
90:
                strFinalPDFName = fncGetFileName(strFinalPDFTempName)
100:
                If My.Computer.FileSystem.FileExists(strFinalPDFTempName) Then
110:
                    On Error Resume Next
120:
                    SafeFileDelete(strFinalPDFTempName)
                    Err.Clear()
130:
                End If
140:
                If My.Computer.FileSystem.FileExists(strTempPath) Then
150:
                    SafeFileRename(strTempPath, strFinalPDFName)
160:
                    strFolderPath = fncGetFolderPath(strTempPath)
170:
                    strOutputFile = fncClearEndSlash(strFolderPath) & "\" & strFinalPDFName
180:
                End If
190:
            ElseIf Right(LCase(strTempPath), 4) <> ".pdf" Then
200:
                ' Any other name gets ".pdf" appended; for example, "C:\out\a.xps" becomes
                ' "C:\out\a.xps.pdf".
                strFinalPDFName = fncGetFileName(strTempPath) & ".pdf"
210:
                strFinalPDFTempName = strTempPath & ".pdf"
220:
                If My.Computer.FileSystem.FileExists(strFinalPDFTempName) Then
230:
                    On Error Resume Next
240:
                    SafeFileDelete(strFinalPDFTempName)
                    Err.Clear()
250:
                End If
260:
                If My.Computer.FileSystem.FileExists(strTempPath) Then
270:
                    SafeFileRename(strTempPath, strFinalPDFName)
280:
                    strFolderPath = fncGetFolderPath(strTempPath)
290:
                    strOutputFile = fncClearEndSlash(strFolderPath) & "\" & strFinalPDFName
300:
                End If
310:
            End If
320:
        End If
330:
        Return strOutputFile
340:
        Exit Function
errHandler:
350:
        subGlobalErrorHandler(Err.Description & vbNewLine _
            & "Outputfile=" & strTempPath & vbNewLine _
            & "strFinalPDFName=" & strFinalPDFName _
            , Err.Number, Erl, "FileToPDFMain.RenameOutputTmpToPdf")
    End Function

    Public Function GetPdfNameWithoutTMP(strPdfFileName As String) As String
10:
        On Error GoTo errHandler
20:
        Dim strTempFileName As String = ""
30:
        ' Returns only the file-name part, with ".pdf.tmp" turned into ".pdf" case-sensitively;
        ' for example, "C:\out\a.pdf.tmp" gives "a.pdf". Other names pass through unchanged.
        strTempFileName = fncGetFileName(strPdfFileName)
40:
        strTempFileName = Replace(strTempFileName, ".pdf.tmp", ".pdf")
50:
        Return strTempFileName

        Exit Function
errHandler:
70:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "GetPdfNameWithoutTMP")
    End Function

    Public Function IsEnglishOS() As Boolean
10:
        On Error GoTo errHandler
20:
        Dim blnEnglishOS As Boolean
        blnEnglishOS = True
30:
40:
        ' InstalledUICulture reflects the operating system's installed UI language, not the
        ' current user's or thread's culture. Any LCID listed below gives False and every other
        ' LCID gives True. On an error the result is False.
        Dim objLCID As Object = CultureInfo.InstalledUICulture.LCID
50:
        Select Case objLCID
            Case 3076, 5124, 2052, 4100, 1028
60:
                blnEnglishOS = False
70:
            Case 1030
80:
                blnEnglishOS = False
90:
            Case 1043, 2067
100:
                blnEnglishOS = False
110:
            Case 1035
120:
                blnEnglishOS = False
130:
            Case 1036, 2060, 3084, 5132, 4108
140:
                blnEnglishOS = False
150:
            Case 1031, 2055, 3079, 5127, 4103
160:
                blnEnglishOS = False
170:
            Case 1032
180:
                blnEnglishOS = False
190:
            Case 1040, 2064
200:
                blnEnglishOS = False
210:
            Case 1041
220:
                blnEnglishOS = False
230:
            Case 1042
240:
                blnEnglishOS = False
250:
            Case 1086, 2110
260:
                blnEnglishOS = False
270:
            Case 1046, 2070
280:
                blnEnglishOS = False
290:
            Case 3082, 1034, 11274, 16394, 13322, 9226, 5130, 7178, 12298, 4106, 18442, 2058, 19466, 6154, 10250, 20490, 15370, 17418, 14346, 8202
300:
                blnEnglishOS = False
310:
            Case 1053, 2077
320:
                blnEnglishOS = False
330:
            Case 1055
340:
                blnEnglishOS = False
350:
            Case 1025, 5121, 15361, 3073, 2049, 11265, 13313, 12289, 4097, 6145, 8193, 16385, 10241, 7169, 14337, 9217
360:
                blnEnglishOS = False
370:
            Case 1045
380:
                blnEnglishOS = False
390:
            Case Else
400:
                blnEnglishOS = True
410:
        End Select
420:
        Return blnEnglishOS
        Exit Function
errHandler:
440:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "IsEnglishOS")
    End Function

    ''' <summary>
    ''' Attaches every queued file in dicFilesToBeEmbeddedToPdf to strPdfFile and saves it,
    ''' returning True when saved. It returns False with the queue untouched when the PDF is
    ''' missing, the queue is empty, or the PDF fails to load. Otherwise the queue is cleared after
    ''' the loop, whatever the outcome for each file. Queued paths that are missing or have no
    ''' extension are skipped.
    ''' </summary>
    Public Function EmbedUnsupportedFilesToPdf(strPdfFile As String) As Boolean
10:
        On Error GoTo errHandler
        If My.Computer.FileSystem.FileExists(strPdfFile) = False Then
            Exit Function
        End If
20:
        If dicFilesToBeEmbeddedToPdf.Count = 0 Then
            Exit Function
        End If
30:
        Dim blnIsEmbeddingDone As Boolean = False
40:
        Dim document As PdfDocument = Nothing
        ' A load failure is swallowed and leaves document Nothing, which ends the function.
        On Error Resume Next
50:
        document = PdfDocument.Load(strPdfFile)
        If document Is Nothing Then
            Exit Function
        End If
        On Error GoTo errHandler
60:
        Dim embedFileSpecification As PdfFileSpecification = Nothing
70:
        Dim strFileExt As String = ""
80:
        Dim shtFinalEmbeddedCount As Integer = 0
90:
        Dim shtFileCount As Integer = 0
100:
        Dim strEmbeddedFileName As String = ""
110:
        Dim iPosition As Integer = 0
120:
        Dim strFileDescription As String = ""
130:
        For Each strKey As String In dicFilesToBeEmbeddedToPdf.Keys
140:
            strFileDescription = dicFilesToBeEmbeddedToPdf.Item(strKey)
150:
            If My.Computer.FileSystem.FileExists(strKey) Then
160:
                strFileExt = GetExtensionNameFromFileName(strKey)
170:
                If strFileExt <> "" Then
180:
                    shtFileCount = shtFileCount + 1
190:
                    strEmbeddedFileName = fncGetFileName(strKey)
200:
                    ' Diacritics are removed from every name. A name holding "---" is cut to the
                    ' text after the separator, and that text is then limited by
                    ' TruncateFileNamesWithInnerAttachmentSpace with 50.
                    strEmbeddedFileName = RemoveDiacritics(strEmbeddedFileName)
210:
                    If InStr(strEmbeddedFileName, "---") > 0 Then
220:
230:
                        strEmbeddedFileName = GetChildFileNameFromBookmarkKey(strEmbeddedFileName)
240:
                        strEmbeddedFileName = TruncateFileNamesWithInnerAttachmentSpace(strEmbeddedFileName, 50)
250:
260:
270:
280:
                    End If
290:
                    embedFileSpecification = Nothing
                    ' A failed Add leaves the specification Nothing. The file is still counted in
                    ' shtFileCount but gets no name or description.
                    On Error Resume Next
300:
                    embedFileSpecification = document.EmbeddedFiles.Add(strKey).Value
310:
                    Err.Clear()
320:
                    On Error GoTo errHandler
330:
                    If embedFileSpecification IsNot Nothing Then
340:
                        If strFileDescription = "" Then
350:
                            ' An empty description becomes a numbered default based on successful
                            ' embeds. With two undescribed files that both embed, they become
                            ' "Attachment 1" and "Attachment 2".
                            strFileDescription = "Attachment " & shtFinalEmbeddedCount + 1
360:
                        End If
                        'Define the description and name for the embedded file
370:
                        embedFileSpecification.Description = strFileDescription
380:
                        embedFileSpecification.Name = strEmbeddedFileName
390:
                        shtFinalEmbeddedCount = shtFinalEmbeddedCount + 1
400:
                    End If
410:
                End If
420:
            End If
430:
        Next
        ' The queue is cleared here, so queued files are attached to this PDF only.
        dicFilesToBeEmbeddedToPdf.Clear()
440:
        ' Saving depends on shtFileCount, which counts qualifying files rather than successful
        ' embeds. A run in which every Add failed therefore still saves and returns True.
        If shtFileCount > 0 Then
450:
            'Show the attachments panel when the PDF is opened
            document.PageMode = PdfPageMode.UseAttachments
460:
            document.Save()
470:
            blnIsEmbeddingDone = True
480:
        End If
490:
        document.Close()
500:
        document = Nothing
510:
        Return blnIsEmbeddingDone
520:
        Exit Function
errHandler:
        If document IsNot Nothing Then
            document.Close()
        End If
530:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mMain.EmbedUnsupportedFilesToPdf")
    End Function
End Module
