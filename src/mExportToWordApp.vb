' Saves a late-bound mail item as a temporary .msg or .html file and converts attachment files to
' PDF by choosing a converter from the file type. For HTML output, the attachments that carry a
' content value are saved into the same temp folder, and the matching cid: references in the body
' are repointed at those saved files. AttachmentsToPDF picks an output folder for the current
' export mode and hands it to ConvertAttachmentsToPDF. ConvertAttachmentsToPDF runs toPDF on each
' file, reports progress to a BackgroundWorker, and then lists or merges the results. toPDF,
' FiletoPDF and ConvertFileToPdf share one dispatch order and record their outputs with
' AddPDFFileToDictionary or AddUnsupportedFileToDictionary. Behaviour also depends on shared
' state, namely intAttachmentType, the three merge flags, objGlobalSettings and dicPdfsList, and
' every error is reported through subGlobalErrorHandler.
Imports PeldeNorFIWrapper64
Imports GemBox.Document
Imports GemBox.Email
Imports System.IO
Imports System.Drawing.Image
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Security.Permissions
Module mExportToWordApp
    ''' <summary>
    ''' Format codes handed to the mail item's SaveAs: olMSG is paired with a .msg target path and
    ''' olHTML with a .html path.
    ''' </summary>
    Public Const olMSG As Integer = 3
    Public Const olHTML As Integer = 5

    'Converts email to .msg file and returns the saved file path
    Public Function SaveEmailToMsgFile(objItem As Object) As String
        ' Saves the item as a .msg file under a random 7-character temp name and returns that
        ' path. If the .msg save fails and leaves no file behind, the item is written as HTML
        ' instead and that path is returned. The L1 handler covers only the steps before the
        ' switch to Resume Next.
        On Error GoTo L1

        Dim strFilePath As String = ""

        Dim intNoOfChar As Integer


        intNoOfChar = 7

        ' GetTempFile receives only a file name, for example seven random characters plus .msg,
        ' and supplies the folder itself.
        strFilePath = GetTempFile(GenerateRandomString(intNoOfChar) & ".msg")

        'Convert emal to .msg format
        On Error Resume Next
        ' Resume Next is in force here, so a failed SaveAs does not jump to L1; the outcome is
        ' read from Err.Number just after.
        objItem.SaveAs(strFilePath,
                       olMSG)

        ' If an error occurred but a file is already on disk, the .msg path is kept. Only a
        ' missing file triggers the HTML fallback, whose path becomes the return value.
        If Err.Number <> 0 Then
            'As some emails are not able to save using msg format, saving email to html file
            'by default.

            If Not My.Computer.FileSystem.FileExists(strFilePath) Then
                strFilePath = SaveEmailToHtmlFile2(objItem)
            End If
        End If

        ' Clears the error left by SaveAs so that it does not reach the caller's Err object.
        Err.Clear()
        Return strFilePath

        Exit Function
L1:
        Call subGlobalErrorHandler(Err.Description,
                     Err.Number,
                     Erl(),
                     "MSOffice.SaveEmailToMsgFile")

        ' This routine never assigns the function result, so after an error the caller receives
        ' Nothing rather than a path.
        Return SaveEmailToMsgFile
    End Function


    ''' <summary>
    ''' Writes the item to a random .html file in the temp subfolder, preferring the item's own HTML
    ''' SaveAs and falling back to its raw HtmlBody when that save fails. Either way, cid: image
    ''' references end up pointing at attachment files saved in the same folder.
    ''' </summary>
    Public Function SaveEmailToHtmlFile2(objRdoMail As Object) As String
        On Error GoTo L1
        Dim strReturnFilePath As String = ""
        Dim strFileName As String = ""
        Dim strRandomFolderName As String = ""

        'rdoMessage - PRAGMA DISABLE CHECK 60 'Item is late bound, no advantage in checking this

        strRandomFolderName = fncClearEndSlash(GetWindowsTempPTPCSubFolder())

        Dim intNoOfChar As Integer
        intNoOfChar = 7
        strFileName = GenerateRandomString(intNoOfChar)

        ' fncClearEndSlash strips any trailing slash so the explicit backslash added here is never
        ' doubled; the same folder also receives the saved attachments.
        strReturnFilePath = strRandomFolderName & "\" & strFileName & ".html"

        'Convert emal to .html format
        On Error Resume Next

        ' Errors are ignored from here on, and Err.Number after SaveAs decides which branch builds
        ' the final HTML.
        objRdoMail.SaveAs(strReturnFilePath,
                       olHTML)

        If Err.Number = 0 Then
            Dim strHtmlBody As String = ""
            ' ReplaceinlineImage reads back the file that SaveAs just wrote, so the save must come
            ' first. Its result then overwrites that same file, because append is False.
            strHtmlBody = ReplaceinlineImage(strReturnFilePath, objRdoMail, strRandomFolderName)
            My.Computer.FileSystem.WriteAllText(strReturnFilePath,
                            strHtmlBody,
                            False)
        Else

            strReturnFilePath = strRandomFolderName & "\" & strFileName & ".html"
            Dim strFilteredHtmlBody As String = ""
            ' When SaveAs failed, the HTML comes from the item's HtmlBody instead, and the
            ' attachments are saved under index-prefixed names.
            strFilteredHtmlBody = GetFilteredHtmlBody(objRdoMail, strRandomFolderName)
            My.Computer.FileSystem.WriteAllText(strReturnFilePath,
                            strFilteredHtmlBody,
                            False)
            ' Clears the SaveAs error so the caller does not see it.
            Err.Clear()

        End If

        Return strReturnFilePath

        Exit Function
L1:
        Call subGlobalErrorHandler(Err.Description,
                     Err.Number,
                     Erl(),
                     "MSOffice.SaveEmailToMhtmlFile")

        ' The function result is never assigned, so an error raised before the Resume Next point
        ' returns Nothing.
        Return SaveEmailToHtmlFile2
    End Function
    'Converts email to .html file and returns the saved file path
    Public Function SaveEmailToHtmlFile(objRdoMail As Object) As String
        ' Produces the same kind of output as SaveEmailToHtmlFile2, but the branch is chosen by
        ' the discard-headers setting rather than by whether SaveAs succeeds. There is no Resume
        ' Next here, so a failing SaveAs goes straight to L0 and the caller gets Nothing.
        On Error GoTo L0
        Dim strReturnFilePath As String = ""
        Dim strFileName As String = ""
        Dim strRandomFolderName As String = ""

        'rdoMessage - PRAGMA DISABLE CHECK 60 'Item is late bound, no advantage in checking this

        strRandomFolderName = fncClearEndSlash(GetWindowsTempPTPCSubFolder())

        Dim intNoOfChar As Integer
        intNoOfChar = 7
        strFileName = GenerateRandomString(intNoOfChar)

        ' Any setting value other than eNo takes the HtmlBody route, which never calls SaveAs.
        If objGlobalSettings.intDiscardMessageHeaders <> enumYesNo.eNo Then
            strReturnFilePath = strRandomFolderName & "\" & strFileName & ".html"

            Dim strHtmlBody As String = ""
            strHtmlBody = GetFilteredHtmlBody(objRdoMail, strRandomFolderName)

            My.Computer.FileSystem.WriteAllText(strReturnFilePath,
                                                strHtmlBody,
                                                False)
        Else
            strReturnFilePath = strRandomFolderName & "\" & strFileName & ".html"

            'Convert emal to .html format
            objRdoMail.SaveAs(strReturnFilePath, olHTML)

            Dim strHtmlBody As String = ""
            ' SaveAs must finish before this call, because ReplaceinlineImage reads the saved file
            ' from disk.
            strHtmlBody = ReplaceinlineImage(strReturnFilePath, objRdoMail, strRandomFolderName)

            My.Computer.FileSystem.WriteAllText(strReturnFilePath,
                                                strHtmlBody,
                                                False)
        End If

        ' Returning here keeps the handler below from running on success.
        Return strReturnFilePath
L0:
        Call subGlobalErrorHandler(Err.Description,
                                   Err.Number,
                                   Erl(),
                                   "MSOffice.SaveEmailToMhtmlFile")

        Return SaveEmailToHtmlFile
    End Function

    ''' <summary>
    ''' Returns the item's HtmlBody with each cid: reference replaced by the local path of the
    ''' matching attachment, saving those attachments into strImageTempFolder. Attachments with an
    ''' empty content value are neither saved nor referenced.
    ''' </summary>
    Public Function GetFilteredHtmlBody(objRdoMail As Object, strImageTempFolder As String) As String
        On Error GoTo L0
        Dim strAttachmentFileName As String = ""
        Dim strAttachmentPath As String = ""
        Dim strHtmlBody As String = ""
        Dim objAttachments As Object = Nothing
        Dim intFileIndex As Integer = 0

        strHtmlBody = objRdoMail.HtmlBody


        'Handle inline pictures which are shown in the mail body
        objAttachments = objRdoMail.Attachments
        If objAttachments.Count > 0 Then

            For Each ouiAttachment In objAttachments

                'loop through each attachment in the email,check if it is linked as inline image
                'in the email html body

                strAttachmentFileName = Trim(ouiAttachment.Fields(&H3712001E))

                ' The trimmed field value is the token matched after cid: in the HTML; an empty
                ' value means the body does not reference the attachment inline.
                If strAttachmentFileName <> vbNullString Then
                    ' Each saved name is prefixed with its index, so attachments that share a file
                    ' name are saved to different paths.
                    strAttachmentPath = fncClearEndSlash(strImageTempFolder) & "\" & intFileIndex & "_" & GetValidFileName(ouiAttachment.filename)

                    ouiAttachment.SaveAsFile(strAttachmentPath)

                    ' The index advances only for saved attachments, so the first inline file gets
                    ' prefix 0_ and the second 1_, whatever other attachments lie between them.
                    intFileIndex = intFileIndex + 1
                    ' Replace changes every occurrence, so an image referenced twice in the body
                    ' points both times at the one saved file.
                    strHtmlBody = Replace(strHtmlBody, "cid:" & strAttachmentFileName, strAttachmentPath)
                End If
                ' Each attachment is released as soon as it has been handled, whether or not it
                ' was saved.
                ReleaseCOM(ouiAttachment, True)
                ouiAttachment = Nothing
            Next ouiAttachment

        End If

        'Release outlook attachment objects
        ReleaseCOM(objAttachments, True)
        objAttachments = Nothing

        ' Returning before L0 means the handler and its second release run only after an error.
        Return strHtmlBody
L0:
        Call subGlobalErrorHandler(Err.Description,
                   Err.Number,
                   Erl(),
                   "MSOffice.GetFilteredHtmlBody")

        ' The collection is released in the handler only when the error struck while the reference
        ' was still held.
        If Not objAttachments Is Nothing Then
            ReleaseCOM(objAttachments, True)
            objAttachments = Nothing
        End If

        ' The result is never assigned, so after an error the caller gets Nothing instead of a
        ' partly rewritten body.
        Return GetFilteredHtmlBody

    End Function

    ''' <summary>
    ''' Reads an HTML file written by SaveAs and saves each attachment that has a content value into
    ''' strAttachmentsFolderPath. It returns the HTML with cid: and bare src references repointed at
    ''' those saved files; writing the file back is left to the caller.
    ''' </summary>
    Public Function ReplaceinlineImage(strHtmlFile As String, ouiItem As Object, strAttachmentsFolderPath As String) As String
        Dim ouiAttachment As Object = Nothing
        Dim strHTMLBody As String = ""
        Dim strFilePath As String = ""
        Dim strSavedFilePath As String = ""
        Dim strAttachmentFileName As String = ""
        Dim blnImageFile As Boolean = False
        Dim strMessageClass As String = ""
        Dim blnSkypeFile As Boolean = False
        Dim strImageExtension As String = ".png"
        Dim blnIsImageFileExtensionMissing As Boolean = False

        Dim intFileIndex As Integer = 0
        On Error GoTo L1

        Dim objAttachmentCollection As Object = Nothing

        ' The body is read from disk rather than from the item, so the SaveAs output determines
        ' which references exist to rewrite.
        strHTMLBody = My.Computer.FileSystem.ReadAllText(strHtmlFile)

        objAttachmentCollection = ouiItem.Attachments

        Dim strFixedImgSelected As String = ""


        ' The URL list is built from the unmodified body before any replacement, and it is only
        ' indexed in the Skype branch below.
        Dim arrImageUrlList As List(Of String) = GetAllImagesUrlsFromHTML(strHTMLBody)

        strMessageClass = ouiItem.MessageClass
        ' Only this exact message class switches on the handling for Skype attachments saved
        ' without an extension.
        If strMessageClass = "IPM.SkypeTeams.Message" Then
            blnSkypeFile = True
        End If

        'Handle inline pictures which are shown in the mail body

        If objAttachmentCollection.Count > 0 Then
            Dim strSelectedImage As String = ""
            ' From here to the end, every error is ignored and the loop moves on to the next step;
            ' L1 only catches failures in the steps above.
            On Error Resume Next
            For Each ouiAttachment In objAttachmentCollection

                ' Per-attachment state is reset at the top of each pass, because the jump to
                ' ContinueForEach skips the end of the branch.
                strSelectedImage = ""
                strFilePath = ""
                blnImageFile = False

                ' The cleaned name is used both as the saved file name and as the value searched
                ' for in src attributes.
                strSavedFilePath = GetValidFileName(ouiAttachment.filename)


                strAttachmentFileName = Trim(ouiAttachment.Fields(&H3712001E))


                ' blnImageFile is True exactly when the content value is non-empty, so once past
                ' the skip below, every later test on it passes.
                If strAttachmentFileName <> vbNullString Then
                    blnImageFile = True
                End If


                If strAttachmentFileName = vbNullString Then
                    'go to next attachment
                    GoTo ContinueForEach
                End If

                If strAttachmentFileName <> vbNullString Then
                    On Error Resume Next

                    ' For Skype messages, an attachment whose cleaned name has no extension is
                    ' saved with .png appended; for example, image1 is saved as image1.png in the
                    ' folder.
                    If GetExtensionNameFromFileName(strSavedFilePath) = vbNullString And blnSkypeFile = True And blnImageFile = True Then
                        strFilePath = fncClearEndSlash(strAttachmentsFolderPath) & "\" &
                                      strSavedFilePath & strImageExtension

                    Else
                        strFilePath = fncClearEndSlash(strAttachmentsFolderPath) & "\" & strSavedFilePath
                    End If

                    ' Under Resume Next the rewrite below still runs even if this save fails, and
                    ' Err.Clear discards that error.
                    ouiAttachment.SaveAsFile(strFilePath)
                    Err.Clear()


                    If blnImageFile = True Then
                        strSelectedImage = strFilePath

                        ' Both the cid: form and a bare src="name" form are rewritten, since the
                        ' saved HTML may reference the attachment either way.
                        strHTMLBody = Replace(strHTMLBody, "cid:" & strAttachmentFileName, strSelectedImage)
                        strHTMLBody = Replace(strHTMLBody, "src=""" & strSavedFilePath & """", "src=""" & strSelectedImage & """")


                        'update skype embedded images with extensions to the html embedded img name which has no extension
                        If GetExtensionNameFromFileName(strSavedFilePath) = vbNullString And blnSkypeFile = True Then
                            ' intFileIndex counts only attachments with a content ID. This lookup
                            ' therefore assumes the n-th image URL in the HTML belongs to the n-th
                            ' such attachment.
                            strFixedImgSelected = arrImageUrlList.Item(intFileIndex)
                            ' For example, the third attachment with a content value reads item 2
                            ' of the list, and a non-empty URL there is replaced with the .png
                            ' path that was actually saved.
                            If strFixedImgSelected <> vbNullString Then
                                strHTMLBody = Replace(strHTMLBody, strFixedImgSelected, strFilePath)
                            End If
                        End If
                    End If
                    ' The index is raised after the lookup, so the first such attachment uses item
                    ' 0.
                    intFileIndex = intFileIndex + 1
                End If
ContinueForEach:
                ' Execution reaches this label for skipped attachments too, so they are released
                ' as well.
                ReleaseCOM(ouiAttachment, True)
                ouiAttachment = Nothing
            Next ouiAttachment

        End If

        'Release outlook attachment objects
        ReleaseCOMObject(objAttachmentCollection)
        objAttachmentCollection = Nothing

        Return strHTMLBody

        Exit Function
L1:
        Call subGlobalErrorHandler(Err.Description,
                Err.Number,
                Erl(),
                "DocumentProcess.ReplaceinlineImage")

        ' After an error before the loop, the unassigned result, Nothing, is returned.
        Return ReplaceinlineImage

    End Function

    ' ***********************************
    ' Name              : AttachmentsToPDF
    ' Type              : Function
    ' Description       : converting email attachments to pdf file
    Public Function AttachmentsToPDF(DestinationFile As String, strAttachmentsTempFolderPath As String, ByRef BackgroundWorker1 As System.ComponentModel.BackgroundWorker, ByRef e As System.ComponentModel.DoWorkEventArgs) As String
        ' Works out where attachment PDFs go for the current export mode, creates that folder if
        ' needed, and converts every file in strAttachmentsTempFolderPath through
        ' ConvertAttachmentsToPDF. An empty or absent temp folder returns an empty string. Missing
        ' settings, or a folder that cannot be created, return Nothing.
        On Error GoTo L2

        ' Exit Function at this point returns Nothing, not an empty string.
        If objGlobalSettings Is Nothing Then
            Exit Function
        End If
        Dim strPDFFilePath As String = ""

        If strAttachmentsTempFolderPath <> "" Then

            If My.Computer.FileSystem.DirectoryExists(strAttachmentsTempFolderPath) Then
                Dim strOutputFolder As String = ""

                ' The base folder and the mail's own name are both derived from DestinationFile,
                ' the mail PDF path.
                strOutputFolder = fncClearEndSlash(GetParentFolderFromChildFolderPath(DestinationFile))

                Dim strEmailFolderName As String = GetFileNameWithoutExtension(GetFolderNameFromPath(DestinationFile))

                ' intAttachmentType is shared module state; a mode not listed here leaves
                ' strOutputFolder as the base folder.
                Select Case intAttachmentType
                    Case enPDFExportMode.AttachmentToPdf, enPDFExportMode.CombineAttachmentsToOnePdf
                        If objGlobalSettings.intOutputToSubFolder <> enumYesNo.eNo Then
                            Dim strTruncateFolderPath As String = ""

                            'Truncate folder path.

                            strTruncateFolderPath = fncClearEndSlash(strOutputFolder) & "\" & strEmailFolderName
                            ' The path is shortened with 17 characters reserved, the length of
                            ' _Attachments_PDFs, so the suffix appended next fits into the room
                            ' the truncation leaves.
                            strTruncateFolderPath = GetTruncatedFullFolderPath(strTruncateFolderPath, Len("_Attachments_PDFs"))

                            ' For example, an untruncated mail name Invoice yields the folder
                            ' <base folder>\Invoice_Attachments_PDFs.
                            strOutputFolder = fncClearEndSlash(strTruncateFolderPath) & "_Attachments_PDFs"

                        Else
                            strOutputFolder = fncClearEndSlash(strOutputFolder)
                        End If
                    Case enPDFExportMode.CombineEmailAndAttachmentsToOnePdf
                        ' In the combined mode no attachment folder is created, and the empty
                        ' folder value is passed on to ConvertAttachmentsToPDF as it is.
                        strOutputFolder = ""
                End Select

                If strOutputFolder <> "" Then

                    If Not My.Computer.FileSystem.DirectoryExists(strOutputFolder) Then

                        ' Creation errors are read from Err instead of going to L2. On failure the
                        ' function ends and returns Nothing, and no conversion runs.
                        On Error Resume Next
                        My.Computer.FileSystem.CreateDirectory(strOutputFolder)

                        If Err.Number <> 0 Then
                            Err.Clear()
                            Exit Function
                        End If

                    End If
                End If

                ' ConvertAttachmentsToPDF returns an Object, which this assignment converts to
                ' String.
                strPDFFilePath = ConvertAttachmentsToPDF(strAttachmentsTempFolderPath, strOutputFolder, DestinationFile, BackgroundWorker1, e)
            End If
        End If

        Return strPDFFilePath

        Exit Function
L2:
        Call subGlobalErrorHandler(Err.Description,
                            Err.Number,
                            Erl(),
                            "DocumentProcess.AttachmentsToPDF")

        ' The handler ends without setting a value, so the caller gets Nothing after an error.
        Exit Function
    End Function

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Converts each file in the attachment folder with toPDF, reporting progress and honouring
    ''' cancellation. Then, when no cross-mail merge flag is set, it builds the mode-specific
    ''' result: the newline-joined list of PDFs, a merged attachments PDF, or the merged mail PDF.
    ''' The declared return type is Object.
    ''' </summary>
    Public Function ConvertAttachmentsToPDF(strAttachmentFolderPath As String, strDestinationFolderPath As String, strEmailPDFFilePath As String, ByRef BackgroundWorker1 As System.ComponentModel.BackgroundWorker, ByRef e As System.ComponentModel.DoWorkEventArgs)
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

        On Error GoTo L0

        Dim strConvertedPDFPath As String = ""
        Dim strAttachmentPDFs As String = ""
        Dim strAttachmentMergePDFPath As String = ""

        Dim objDir As DirectoryInfo

        Dim objFiles As FileInfo

        Dim strStatusBarMessage As String = ""

        Dim intFileCount As Integer = 0
        Dim intTotalFilesForConversion As Integer = 0
        Dim intConvertedFileCount As Integer = 0
        Dim blnIsCombineAttachmentEmailMerge As Boolean = False
        Dim strEmailPDFFilePathLocal As String = ""

        Dim strConvertedChildPDFandParentPDF As String = ""

        If My.Computer.FileSystem.DirectoryExists(strAttachmentFolderPath) Then

            objDir = My.Computer.FileSystem.GetDirectoryInfo(strAttachmentFolderPath)

            If Not objDir Is Nothing Then
                Dim intCurrentAttachmentIndex As Integer

                intConvertedFileCount = 0

                ' The total is read once and used as the denominator in every progress message.
                intTotalFilesForConversion = objDir.GetFiles.Count

                For Each objFiles In objDir.GetFiles

                    intCurrentAttachmentIndex = intCurrentAttachmentIndex + 1

                    ' Cancellation is checked before each file. Setting e.Cancel marks the run as
                    ' stopped early, and the code after the loop still runs on the results
                    ' gathered so far.
                    If BackgroundWorker1.CancellationPending Then
                        e.Cancel = True
                        Exit For
                    End If

                    ' The index is raised before the message is built, so the first of three files
                    ' shows as 1/3 while it is still converting.
                    strStatusBarMessage = intCurrentAttachmentIndex & "/" & intTotalFilesForConversion & " attachments converted to PDF. Working on '" & GetFileName30characters(objFiles.Name) & "'"

                    BackgroundWorker1.ReportProgress(intCurrentAttachmentIndex, New ControlWithText(strStatusBarMessage, intTotalFilesForConversion, ControlWithText.eStatusBar.eAttachment, "", ""))

                    ' toPDF returns an empty string for skipped, exempted, unsupported, mail and
                    ' zip files, so only real output paths are listed and counted.
                    strConvertedPDFPath = toPDF(objFiles.FullName, strDestinationFolderPath)
                    If strConvertedPDFPath <> "" Then

                        If strAttachmentPDFs = "" Then
                            strAttachmentPDFs = strConvertedPDFPath
                        Else
                            ' Paths are joined with CRLF; for example, a.pdf followed by b.pdf
                            ' gives a.pdf, CRLF, b.pdf. A pass-through PDF appears here with its
                            ' .PASSWORD marker.
                            strAttachmentPDFs = strAttachmentPDFs & vbCrLf & strConvertedPDFPath
                        End If

                        intConvertedFileCount = intConvertedFileCount + 1
                    End If

                Next
            End If
            objDir = Nothing
        End If

        ' If the mailbox, folder or emails merge flag is set, none of this runs and the function
        ' returns an empty string.
        If blnMergeEmailsToOnePdf = False And blnMergeFolderToOnePdf = False And blnMergeMailboxToOnePdf = False Then
            If intAttachmentType = enPDFExportMode.CombineAttachmentsToOnePdf Then
                ' The merged file takes the mail PDF's name plus _AttachmentsMerged.pdf in the
                ' destination folder, and any earlier file of that name is deleted first.
                strAttachmentMergePDFPath = fncClearEndSlash(strDestinationFolderPath) & "\" & GetFileNameWithoutExtension(strEmailPDFFilePath) & "_AttachmentsMerged.pdf"

                SafeFileDelete(strAttachmentMergePDFPath)

                blnIsCombineAttachmentEmailMerge = False

                strEmailPDFFilePathLocal = strEmailPDFFilePath

            ElseIf intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf Then
                ' In the combined mode, the attachments are merged into the mail PDF path itself.
                strAttachmentMergePDFPath = strEmailPDFFilePath
                blnIsCombineAttachmentEmailMerge = True
                strEmailPDFFilePathLocal = ""
            End If
            If intAttachmentType <> enPDFExportMode.AttachmentToPdf Then
                ' With zero or one converted file there is nothing to merge, so in
                ' CombineAttachmentsToOnePdf mode the single PDF, if any, is copied to the merged
                ' name.
                If intConvertedFileCount <= 1 Then

                    If intAttachmentType = enPDFExportMode.CombineAttachmentsToOnePdf Then
                        ' toPDF marks pass-through PDFs by appending .PASSWORD to the path, and
                        ' stripping that marker gives the real file to copy.
                        strAttachmentPDFs = Replace(strAttachmentPDFs, ".PASSWORD", "")

                        strAttachmentMergePDFPath = GetTruncatedFullFilePath(strAttachmentMergePDFPath)

                        SafeFileCopy(strAttachmentPDFs,
                            strAttachmentMergePDFPath)
                        strAttachmentPDFs = ""
                        strConvertedChildPDFandParentPDF = strAttachmentMergePDFPath

                    End If
                End If

                ' Whenever the shared dicPdfsList holds entries, the merger's result replaces the
                ' copied path set above.
                If dicPdfsList.Count > 0 Then

                    strConvertedChildPDFandParentPDF = PerformPDFMerger(strAttachmentMergePDFPath)

                End If

            Else
                ' In AttachmentToPdf mode, the result is the CRLF-joined list of individual PDFs.
                strConvertedChildPDFandParentPDF = strAttachmentPDFs
            End If
        End If

        ' Returning before L0 skips the handler; after an error the handler runs and the function
        ' returns Nothing.
        Return strConvertedChildPDFandParentPDF
L0:
        Call subGlobalErrorHandler(Err.Description,
                     Err.Number,
                     Erl(),
                     "DocumentProcess.ConvertAttachmentsToPDF")

    End Function

    ''' <summary>
    ''' Decides whether the current attachment name belongs under the last one. The text before ---
    ''' in the current name must occur inside the part of the last name that follows .pdf #, cut at
    ''' --- when present. An empty prefix or an empty extracted part gives False.
    ''' </summary>
    Private Function IsChildAttachment(strCurrentAttachmentName As String, strLastAttachmentName As String) As Boolean
        On Error GoTo L0

        IsChildAttachment = False

        Dim strCurrentAttachmentNamePrefix As String = ""
        Dim strLastAttachmentNameFileExtension As String = ""

        strCurrentAttachmentNamePrefix = Trim(GetContentBeforePhrase(strCurrentAttachmentName, "---"))

        If strCurrentAttachmentNamePrefix <> "" Then

            strLastAttachmentNameFileExtension = Trim(GetContentBetweenTwoPhrases(strLastAttachmentName, ".pdf #", "---"))
            ' When the between-phrases helper hands back the whole name unchanged, the text after
            ' .pdf # is used instead.
            If strLastAttachmentNameFileExtension = strLastAttachmentName Then

                strLastAttachmentNameFileExtension = Trim(GetContentAfterPhrase(strLastAttachmentName, ".pdf #"))
            End If

            If strLastAttachmentNameFileExtension <> "" Then
                ' For instance, a prefix Report found inside an extracted part Report.docx gives
                ' True.
                If InStr(strLastAttachmentNameFileExtension, strCurrentAttachmentNamePrefix) > 0 Then
                    IsChildAttachment = True
                End If
            End If

        End If

        Exit Function
L0:
        Call subGlobalErrorHandler(Err.Description,
             Err.Number,
             Erl(),
             "DocumentProcess.IsChildAttachment")

        ' After an error the result stays False, unless it had already been set to True.
        Exit Function
    End Function

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Converts one attachment file for the batch loop. It writes a named PDF in the output folder
    ''' only in AttachmentToPdf mode with no merge flag, and a random temp PDF otherwise. It then
    ''' dispatches by file type, records successful non-mail outputs with AddPDFFileToDictionary,
    ''' and returns the PDF path or an empty string; an error returns Nothing.
    ''' </summary>
    Public Function toPDF(strSourceFile As String,
                                       strDestinationFolderPath As String)
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
        Dim DestinationFile As String = ""
        On Error GoTo L0

        Dim strFileName As String = fncGetFileName(strSourceFile)
        Dim intFileAttachmentCount As Integer = 0
        Dim blnIsEmailConverted As Boolean = False
        Dim blnIsAttachmentSupported As Boolean = False
        Dim strFilteredAttachmentName As String = ""

        ' The formatted attachment name serves as the output file name and as the record name for
        ' both converted and unsupported files.
        strFilteredAttachmentName = GetAttachmentNameFormat(strAttachmentPrefix, strFileName)

        If intAttachmentType = enPDFExportMode.AttachmentToPdf Then
            If blnMergeMailboxToOnePdf = False And blnMergeFolderToOnePdf = False And blnMergeEmailsToOnePdf = False Then
                DestinationFile = fncClearEndSlash(strDestinationFolderPath) & "\" & strFilteredAttachmentName
                DestinationFile = DestinationFile & ".pdf"
                ' The .pdf extension is appended to the formatted name, and the overwrite policy
                ' may then adjust the path.
                DestinationFile = GetFileNamePathAfterOverwritePolicy(DestinationFile)
            Else
                ' Temp names carry 10 random characters, for example Report_ plus ten characters
                ' plus .pdf, so attachments that share a name do not collide.
                DestinationFile = GetTempFile(GetFileNameWithoutExtension(strFileName) & "_" & GenerateRandomString(10) & ".pdf")

            End If
        Else
            DestinationFile = GetTempFile(GetFileNameWithoutExtension(strFileName) & "_" & GenerateRandomString(10) & ".pdf")
        End If

        ' An exempted extension is not converted; it is embedded as it is when the setting asks for it.
        If IsExemptedFileFormat(strFileName) Then
            ' CBool turns any nonzero setting into True; with a zero setting the file is dropped
            ' without being recorded.
            If CBool(objGlobalSettings.intEmbedExemptedAttachmentsToPdf) Then AddUnsupportedFileToDictionary(strSourceFile, strFilteredAttachmentName)
            DestinationFile = ""
        ElseIf IsSupportedSourceFileFormat(strFileName) Then
            If IsPdfFile(strFileName) = False Then
                ' Order matters: each GemBox check runs before the matching Office application
                ' check, so an extension matched by both goes to GemBox.
                If IsGemBoxDocumentDocs(strFileName) Then
                    DestinationFile = GemBoxDocumentToPdf(strSourceFile, DestinationFile, strFileName)

                ElseIf IsWordDocs(strFileName) Then

                    DestinationFile = WordAppToPdf(strSourceFile, DestinationFile, 0, 0)

                ElseIf IsGemBoxSpreadSheetDocs(strFileName) Then

                    DestinationFile = GemBoxSpreadSheetToPdf(strSourceFile, DestinationFile, strFileName)

                ElseIf IsExcelDocs(strFileName) Then

                    DestinationFile = ExcelAppToPdf(strSourceFile, DestinationFile)

                ElseIf IsGemBoxPresentationDocs(strFileName) Then

                    DestinationFile = GemBoxPresentationToPdf(strSourceFile, DestinationFile, strFileName)

                ElseIf IsPowerPointDocs(strFileName) Then

                    DestinationFile = PowerPointAppToPdf(strSourceFile, DestinationFile)

                ElseIf IsImageDocs(strFileName) Then

                    DestinationFile = ConvertImageToPDF(strFileName, strSourceFile, DestinationFile)
                ElseIf IsMsgFile(strFileName) Then

                    ' Mail and zip conversions set blnIsEmailConverted, so their results are not
                    ' added to the PDF records at the end of this function.
                    DestinationFile = ConvertMsgFileToPdf(strSourceFile, DestinationFile, strFilteredAttachmentName, "")
                    blnIsEmailConverted = True
                ElseIf IsEmlFile(strFileName) Then

                    DestinationFile = ConvertEmlFileToPdf(strSourceFile, DestinationFile, strFilteredAttachmentName, "")
                    blnIsEmailConverted = True
                ElseIf IsZipFile(strFileName) Then

                    ' The zip converter writes into the destination folder itself, and nothing it
                    ' returns is used here, so DestinationFile is cleared.
                    Call ConvertZipFileToPdf(strSourceFile, strDestinationFolderPath, strFilteredAttachmentName, "")
                    blnIsEmailConverted = True
                    DestinationFile = ""

                Else
                    ' A supported type that no check above claims falls back to the Word
                    ' converter.
                    DestinationFile = WordAppToPdf(strSourceFile, DestinationFile, 0, 0)

                End If

            Else
                ' PDF sources are not converted. The .PASSWORD suffix marks the returned path as a
                ' pass-through file, and ConvertAttachmentsToPDF strips it before copying.
                If intAttachmentType = enPDFExportMode.AttachmentToPdf Then
                    If blnMergeMailboxToOnePdf = False And blnMergeFolderToOnePdf = False And blnMergeEmailsToOnePdf = False Then
                        Dim strNewFileName As String = strFileName

                        strNewFileName = GetAttachmentNameFormat(strAttachmentPrefix, strNewFileName)

                        DestinationFile = fncClearEndSlash(strDestinationFolderPath) & "\" & strNewFileName

                        DestinationFile = GetTruncatedFullFilePath(DestinationFile)

                        DestinationFile = GetFileNamePathAfterOverwritePolicy(DestinationFile)

                        ' A failed copy yields an empty string, so the file is neither returned
                        ' nor recorded.
                        If SafeFileCopy(strSourceFile, DestinationFile) = False Then
                            DestinationFile = ""
                        Else
                            DestinationFile = DestinationFile & ".PASSWORD"
                        End If
                    Else
                        ' In merge or combine modes, the original file in the attachment folder is
                        ' used directly, with the marker appended.
                        DestinationFile = strSourceFile & ".PASSWORD"
                    End If
                Else
                    DestinationFile = strSourceFile & ".PASSWORD"
                End If
            End If
            blnIsAttachmentSupported = True

        ElseIf GetExtensionNameWithoutDotFromFileName(strFileName) = "" And IsEmlFileUsingGemboxLib(strSourceFile) = True Then

            ' A file with no extension is accepted only when it is recognised as EML, and it then
            ' goes through the EML converter.
            DestinationFile = ConvertEmlFileToPdf(strSourceFile, DestinationFile, strFilteredAttachmentName, "")
            blnIsEmailConverted = True
            blnIsAttachmentSupported = True
        Else
            ' Banned formats are dropped silently; any other unsupported file is recorded under
            ' the formatted name.
            If IsBannedFileFormat(strFileName) = False Then

                AddUnsupportedFileToDictionary(strSourceFile, strFilteredAttachmentName)

            End If
            DestinationFile = ""
        End If

        ' Only non-mail outputs that have a path are recorded, and pass-through PDFs are recorded
        ' with their .PASSWORD marker.
        If blnIsAttachmentSupported Then
            If blnIsEmailConverted = False Then
                If DestinationFile <> "" Then
                    AddPDFFileToDictionary(DestinationFile, strFilteredAttachmentName)
                End If

            End If
        End If

        toPDF = DestinationFile

        Exit Function
L0:
        Call subGlobalErrorHandler(Err.Description,
                     Err.Number,
                     Erl(),
                     "mExportToWordApp.toPDF")

    End Function

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Converts one file into the caller-supplied DestinationFile, using the same type dispatch as
    ''' toPDF. It builds the record name from strParentFileName and forwards strAttachmentFilesPDFs
    ''' by reference to the mail and zip converters; an error returns Nothing.
    ''' </summary>
    Public Function FiletoPDF(strSourceFile As String, DestinationFile As String,
                              strParentFileName As String, Optional OutputFolder As String = "",
                              Optional ByRef strAttachmentFilesPDFs As String = "")
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
        On Error GoTo L0

        Dim strFileName As String = fncGetFileName(strSourceFile)
        Dim intFileAttachmentCount As Integer = 0
        Dim strChildFileName As String = ""
        Dim blnIsAttachmentSupported As Boolean = False
        Dim blnIsEmailConverted As Boolean = False


        ' With no parent name, the plain file name is the record name; otherwise the file name is
        ' formatted with the parent name as its prefix.
        If strParentFileName = "" Then
            strChildFileName = strFileName
        Else
            strChildFileName = GetAttachmentNameFormat(strParentFileName, strFileName)
        End If

        If IsExemptedFileFormat(strFileName) Then
            If CBool(objGlobalSettings.intEmbedExemptedAttachmentsToPdf) Then AddUnsupportedFileToDictionary(strSourceFile, strChildFileName)
            DestinationFile = ""
        ElseIf IsSupportedSourceFileFormat(strFileName) Then
            If IsPdfFile(strFileName) = False Then
                If IsGemBoxDocumentDocs(strFileName) Then
                    'GemBox supports the document format .epub
                    DestinationFile = GemBoxDocumentToPdf(strSourceFile, DestinationFile, strFileName)

                ElseIf IsWordDocs(strFileName) Then

                    DestinationFile = WordAppToPdf(strSourceFile, DestinationFile, 0, 0)

                ElseIf IsGemBoxSpreadSheetDocs(strFileName) Then
                    DestinationFile = GemBoxSpreadSheetToPdf(strSourceFile, DestinationFile, strFileName)
                ElseIf IsExcelDocs(strFileName) Then
                    DestinationFile = ExcelAppToPdf(strSourceFile, DestinationFile)
                ElseIf IsGemBoxPresentationDocs(strFileName) Then
                    DestinationFile = GemBoxPresentationToPdf(strSourceFile, DestinationFile, strFileName)
                ElseIf IsPowerPointDocs(strFileName) Then
                    DestinationFile = PowerPointAppToPdf(strSourceFile, DestinationFile)

                ElseIf IsImageDocs(strFileName) Then

                    DestinationFile = ConvertImageToPDF(strFileName, strSourceFile, DestinationFile)

                ElseIf IsMsgFile(strFileName) Then
                    DestinationFile = ConvertMsgFileToPdf(strSourceFile, DestinationFile, strChildFileName, strAttachmentFilesPDFs)
                    blnIsEmailConverted = True
                ElseIf IsEmlFile(strFileName) Then
                    DestinationFile = ConvertEmlFileToPdf(strSourceFile, DestinationFile, strChildFileName, strAttachmentFilesPDFs)
                    blnIsEmailConverted = True
                ElseIf IsZipFile(strFileName) Then
                    ' OutputFolder is used only here, as the folder the zip converter writes into.
                    Call ConvertZipFileToPdf(strSourceFile, OutputFolder, strChildFileName, strAttachmentFilesPDFs)
                    blnIsEmailConverted = True
                    DestinationFile = ""

                Else
                    DestinationFile = WordAppToPdf(strSourceFile, DestinationFile, 0, 0)
                End If
            Else

                ' In this function PDFs are always passed through as the source path plus the
                ' .PASSWORD marker, and no copy is made.
                DestinationFile = strSourceFile & ".PASSWORD"

            End If
            blnIsAttachmentSupported = True
        ElseIf GetExtensionNameWithoutDotFromFileName(strFileName) = "" And IsEmlFileUsingGemboxLib(strSourceFile) = True Then

            DestinationFile = ConvertEmlFileToPdf(strSourceFile, DestinationFile, strChildFileName, strAttachmentFilesPDFs)
            blnIsEmailConverted = True
            blnIsAttachmentSupported = True

        Else

            ' Unlike toPDF, this function does not record unsupported files; the result is simply
            ' an empty string.
            DestinationFile = ""

        End If

        If blnIsAttachmentSupported Then
            If blnIsEmailConverted = False Then
                If DestinationFile <> "" Then
                    AddPDFFileToDictionary(DestinationFile, strChildFileName)


                End If
            End If
        End If

        FiletoPDF = DestinationFile

        Exit Function
L0:
        Call subGlobalErrorHandler(Err.Description,
                                   Err.Number,
                                   Erl(),
                             "mExportToWordApp.FiletoPDF")

        Exit Function
    End Function

    ''' <summary>
    ''' Turns one image into a PDF at strOutputFile after applying the overwrite policy. It returns
    ''' that path only if the file exists afterwards, and Nothing otherwise.
    ''' </summary>
    Public Function ConvertImageToPDF(imageName As String, strImagePath As String, strOutputFile As String) As String
        On Error GoTo L2

        If objGlobalSettings Is Nothing Then
            Exit Function
        End If
        Dim intPaperSize As Integer
        Dim intPaperOrientation As Integer
        Dim strImagePdfTempFilePath As String = ""

        ' A Nothing or empty image path returns Nothing before any conversion is attempted.
        If IsNothing(strImagePath) Then
            Exit Function
        ElseIf strImagePath = "" Then
            Exit Function
        Else

            ' Paper size and orientation come from shared selections, so every image PDF made here
            ' uses the same page set-up.
            intPaperSize = selectedPaperSize
            intPaperOrientation = selectedPaperOrientation

            strOutputFile = GetFileNamePathAfterOverwritePolicy(strOutputFile)
            'if the image is tiff image and it is multi page
            If IsTiffFile(strImagePath) Then
                ' TIFF files take their own converter, whose Boolean result is ignored; the file
                ' check below decides the outcome.
                If ConvertMultipageTifftoPdf(strImagePath, strOutputFile, intPaperSize, intPaperOrientation, imageName) Then

                End If
            Else
                'Single image pdf files match the email pdf file conversion
                If IsGDIPlusSupportedImageFormat(strImagePath) Then

                    ' A direct ImageToPDF that succeeds skips the PNG route. A failed attempt, or
                    ' an image format GDI+ does not support, falls through to conversion via a PNG
                    ' copy.
                    If ImageToPDF(strImagePath, strOutputFile, imageName, intPaperSize, intPaperOrientation) = False Then
                    Else
                        GoTo CheckFileExistsOutput
                    End If

                End If
                ' An empty path means no PNG could be made, and the final file check then decides
                ' the result.
                strImagePdfTempFilePath = ProcessImageToPNG(strImagePath)
                If strImagePdfTempFilePath <> "" Then
                    If ImageToPDF(strImagePdfTempFilePath, strOutputFile, imageName, intPaperSize, intPaperOrientation) Then

                    End If


                End If
            End If


CheckFileExistsOutput:
            ' Whether the output file exists is the only success test for every route above.
            If My.Computer.FileSystem.FileExists(strOutputFile) Then
                Return strOutputFile
            Else
                Return Nothing
            End If

            Exit Function
        End If
L2:
        Call subGlobalErrorHandler(Err.Description,
                                         Err.Number,
                                         Erl(),
                                         "FileToPDFMain.ConvertImageToPDF")

        ' The error is cleared after it is reported, so it does not reach the caller.
        Err.Clear()

        ConvertImageToPDF = Nothing
    End Function


    ''' <summary>
    ''' Converts one file on its own, with the same dispatch as toPDF. It takes the output folder
    ''' from DestinationFile and uses the plain file name as the record name, and it has no
    ''' exempted-format check; an error returns Nothing.
    ''' </summary>
    Public Function ConvertFileToPdf(strSourceFile As String, DestinationFile As String) As String
        On Error GoTo L0

        Dim blnIsAttachmentSupported As Boolean = False
        Dim blnIsConverted As Boolean = False

        ' The folder part of DestinationFile is the output folder for pass-through PDF copies and
        ' zip contents.
        Dim strParentFolderPath As String = fncGetFolderPath(DestinationFile)
        Dim strFileName As String = fncGetFileName(strSourceFile)
        Dim strParentFileName As String = ""

        strParentFileName = strFileName

        If IsSupportedSourceFileFormat(strFileName) Then
            If IsPdfFile(strFileName) = False Then
                If IsGemBoxDocumentDocs(strFileName) Then
                    DestinationFile = GemBoxDocumentToPdf(strSourceFile, DestinationFile, strFileName)
                ElseIf IsWordDocs(strFileName) Then

                    DestinationFile = WordAppToPdf(strSourceFile, DestinationFile, 0, 0)
                ElseIf IsGemBoxSpreadSheetDocs(strFileName) Then

                    DestinationFile = GemBoxSpreadSheetToPdf(strSourceFile, DestinationFile, strFileName)

                ElseIf IsExcelDocs(strFileName) Then

                    DestinationFile = ExcelAppToPdf(strSourceFile, DestinationFile)
                ElseIf IsGemBoxPresentationDocs(strFileName) Then
                    DestinationFile = GemBoxPresentationToPdf(strSourceFile, DestinationFile, strFileName)
                ElseIf IsPowerPointDocs(strFileName) Then

                    DestinationFile = PowerPointAppToPdf(strSourceFile, DestinationFile)
                ElseIf IsImageDocs(strFileName) Then
                    DestinationFile = ConvertImageToPDF(strFileName, strSourceFile, DestinationFile)

                ElseIf IsMsgFile(strFileName) Then

                    ' The file's own name is passed as the parent name to the mail converters.
                    DestinationFile = ConvertMsgFileToPdf(strSourceFile, DestinationFile, strParentFileName, "")

                    blnIsConverted = True
                ElseIf IsEmlFile(strFileName) Then

                    DestinationFile = ConvertEmlFileToPdf(strSourceFile, DestinationFile, strParentFileName, "")
                    blnIsConverted = True
                ElseIf IsZipFile(strFileName) Then

                    Call ConvertZipFileToPdf(strSourceFile, strParentFolderPath,
                                             strFileName, "")
                    blnIsConverted = True
                    DestinationFile = ""
                Else
                    DestinationFile = WordAppToPdf(strSourceFile, DestinationFile, 0, 0)

                End If
            Else


                ' The same AttachmentToPdf and merge-flag rules as in toPDF decide whether the PDF
                ' is copied or passed through with the marker.
                If intAttachmentType = enPDFExportMode.AttachmentToPdf Then

                    If blnMergeMailboxToOnePdf = False And blnMergeFolderToOnePdf = False And blnMergeEmailsToOnePdf = False Then

                        Dim strNewFileName As String = strFileName

                        strNewFileName = GetAttachmentNameFormat(strAttachmentPrefix, strNewFileName)

                        DestinationFile = fncClearEndSlash(strParentFolderPath) & "\" & strNewFileName
                        DestinationFile = GetTruncatedFullFilePath(DestinationFile)
                        DestinationFile = GetFileNamePathAfterOverwritePolicy(DestinationFile)
                        If SafeFileCopy(strSourceFile, DestinationFile) = False Then
                            DestinationFile = ""
                        Else

                            DestinationFile = DestinationFile & ".PASSWORD"
                        End If
                    Else
                        DestinationFile = strSourceFile & ".PASSWORD"
                    End If
                Else
                    DestinationFile = strSourceFile & ".PASSWORD"

                End If

            End If
            blnIsAttachmentSupported = True
        Else


            ' Banned formats are dropped; any other unsupported file is recorded under its plain
            ' file name.
            If IsBannedFileFormat(strFileName) = False Then

                AddUnsupportedFileToDictionary(strSourceFile, strFileName)

            End If
            DestinationFile = ""

        End If

        If blnIsAttachmentSupported Then
            If blnIsConverted = False Then
                If DestinationFile <> "" Then
                    AddPDFFileToDictionary(DestinationFile, strParentFileName)

                End If
            End If
        End If

        ConvertFileToPdf = DestinationFile

        Exit Function
L0:
        Call subGlobalErrorHandler(Err.Description,
                                   Err.Number,
                                   Erl(),
                                   "mExportToWordApp.ConvertFileToPdf")

        Exit Function
    End Function

End Module
