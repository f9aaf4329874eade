Imports GemBox.Document
Imports GemBox.Email
Imports GemBox.Email.Mime
Imports System.IO

Partial Module mExportToWordApp

    ''' <summary>
    ''' Converts the saved MSG of an Outlook item to the email PDF (header table unless headers are
    ''' discarded, then the body with its inline images) and saves the item's attachments into a
    ''' new temp folder, returned through strAttachmentsTempFolder. Returns the PDF path, or "".
    ''' </summary>
    Public Function ConvertParentMsgFileToPdf(strMsgFile As String, strPdfFile As String, ByRef strAttachmentsTempFolder As String, objRdoItem As Object, strHeaderTitle As String) As String
        On Error GoTo L0
        Dim objMessage As MailMessage = LoadMailMessage(strMsgFile)

        strAttachmentsTempFolder = SaveItemAttachmentsToTempFolder(objRdoItem)
        If objMessage Is Nothing Then Return ""

        Return MailMessageToPdf(objMessage, strPdfFile, strHeaderTitle)
L0:
        Call subGlobalErrorHandler(Err.Description,
                     Err.Number,
                     Erl(),
                     "mExportToWordApp.ConvertParentMsgFileToPdf")
        Return ""
    End Function

    ''' <summary>
    ''' Converts the saved HTML of an Outlook item, which already carries its own header block, to
    ''' the email PDF, and saves the item's attachments as ConvertParentMsgFileToPdf does. The HTML
    ''' file may be missing when the item could not be saved.
    ''' </summary>
    Public Function ConvertParentHtmlFileToPdf(strHtmlFile As String, strPdfFile As String, ByRef strAttachmentsTempFolder As String, objRdoItem As Object, strHeaderTitle As String) As String
        On Error GoTo L0

        strAttachmentsTempFolder = SaveItemAttachmentsToTempFolder(objRdoItem)

        Return HtmlFileToPdf(strHtmlFile, strPdfFile, strHeaderTitle)
L0:
        Call subGlobalErrorHandler(Err.Description,
                     Err.Number,
                     Erl(),
                     "mExportToWordApp.ConvertParentHtmlFileToPdf")
        Return ""
    End Function

    ''' <summary>
    ''' Converts an attached or dropped .msg to PDF and adds it to the merge list before its own
    ''' attachments, which go through FiletoPDF. Returns the PDF path, or "" on failure.
    ''' </summary>
    Public Function ConvertMsgFileToPdf(strMsgFile As String, strPdfFile As String, strFileName As String, ByRef strAttachmentFilesPDFs As String) As String
        Return ConvertEmailFileToPdf(strMsgFile, strPdfFile, strFileName, strAttachmentFilesPDFs)
    End Function

    ''' <summary>
    ''' Same as ConvertMsgFileToPdf: the mail loader reads both formats.
    ''' </summary>
    Public Function ConvertEmlFileToPdf(strEmlFile As String, strPdfFile As String, strFileName As String, ByRef strAttachmentFilesPDFs As String) As String
        Return ConvertEmailFileToPdf(strEmlFile, strPdfFile, strFileName, strAttachmentFilesPDFs)
    End Function

    ''' <summary>
    ''' Extracts the archive into a new temp folder and converts each entry through FiletoPDF,
    ''' which adds the "zip---entry" PDFs to the merge list. Nothing is returned.
    ''' </summary>
    Public Sub ConvertZipFileToPdf(strZipFile As String, strOutputFolder As String, strFileName As String, ByRef strAttachmentFilesPDFs As String)
        On Error GoTo L0
        If Not My.Computer.FileSystem.FileExists(strZipFile) Then Exit Sub

        Dim strTempFolder As String = fncClearEndSlash(GetWindowsTempPTPCSubFolder())
        System.IO.Compression.ZipFile.ExtractToDirectory(strZipFile, strTempFolder)

        For Each strEntry As String In Directory.GetFiles(strTempFolder, "*", SearchOption.AllDirectories)
            ConvertNestedFileToPdf(strEntry, strOutputFolder, strFileName, strAttachmentFilesPDFs)
        Next

        Exit Sub
L0:
        Call subGlobalErrorHandler(Err.Description,
                     Err.Number,
                     Erl(),
                     "mExportToWordApp.ConvertZipFileToPdf")
    End Sub

    ''' <summary>
    ''' The src values of the img tags of the HTML, in document order.
    ''' </summary>
    Public Function GetAllImagesUrlsFromHTML(strHtml As String) As List(Of String)
        Dim lstUrls As New List(Of String)
        For Each objMatch As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(strHtml & "", "<img\b[^>]*?\bsrc\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+))", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            lstUrls.Add(objMatch.Groups(1).Value & objMatch.Groups(2).Value & objMatch.Groups(3).Value)
        Next
        Return lstUrls
    End Function

    ''' <summary>
    ''' Loads an .msg or .eml file, or returns Nothing when it is missing or unreadable. No error
    ''' report is shown, as in IsEmlFileUsingGemboxLib.
    ''' </summary>
    Private Function LoadMailMessage(strEmailFile As String) As MailMessage
        If Not My.Computer.FileSystem.FileExists(strEmailFile) Then Return Nothing
        Try
            Return MailMessage.Load(strEmailFile)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds the email document (LoadHeaders, then LoadBody) and saves it as PDF. Returns the
    ''' PDF path, or "".
    ''' </summary>
    Private Function MailMessageToPdf(objMessage As MailMessage, strPdfFile As String, strHeaderTitle As String) As String
        Dim objDocument As New DocumentModel

        LoadHeaders(objMessage, objDocument)
        LoadBody(objMessage, objDocument, strHeaderTitle)

        Return SaveDocumentModelToPdf(objDocument, strPdfFile)
    End Function

    ''' <summary>
    ''' Shared body of ConvertMsgFileToPdf and ConvertEmlFileToPdf. The output path goes through
    ''' the overwrite policy as in GemBoxDocumentToPdf; each attachment is saved into a temp folder
    ''' and converted through FiletoPDF, its PDF path appended to strAttachmentFilesPDFs.
    ''' </summary>
    Private Function ConvertEmailFileToPdf(strEmailFile As String, strPdfFile As String, strFileName As String, ByRef strAttachmentFilesPDFs As String) As String
        On Error GoTo L0
        Dim objMessage As MailMessage = LoadMailMessage(strEmailFile)
        If objMessage Is Nothing Then Return ""

        strPdfFile = GetFileNamePathAfterOverwritePolicy(GetTruncatedFullFilePath(strPdfFile))
        strPdfFile = MailMessageToPdf(objMessage, strPdfFile, strFileName)
        If strPdfFile = "" Then Return ""

        AddPDFFileToDictionary(strPdfFile, strFileName)

        Dim strTempFolder As String = fncClearEndSlash(GetWindowsTempPTPCSubFolder())
        Dim strAttachmentPath As String = ""
        For Each objAttachment As Attachment In objMessage.Attachments.Where(Function(a) a.DispositionType.Equals(ContentDispositionType.Attachment))
            strAttachmentPath = strTempFolder & "\" & GetValidFileName(objAttachment.FileName)
            Using objStream As FileStream = File.Create(strAttachmentPath)
                objAttachment.Data.CopyTo(objStream)
            End Using
            ConvertNestedFileToPdf(strAttachmentPath, fncGetFolderPath(strPdfFile), strFileName, strAttachmentFilesPDFs)
        Next

        Return strPdfFile
L0:
        Call subGlobalErrorHandler(Err.Description,
                     Err.Number,
                     Erl(),
                     "mExportToWordApp.ConvertEmailFileToPdf")
        Return ""
    End Function

    ''' <summary>
    ''' Converts a file found inside an email or archive through FiletoPDF. The destination is
    ''' chosen as in toPDF: the output folder with the "parent---file" name in a standalone
    ''' AttachmentToPdf export, else a temp file. A written PDF is appended to
    ''' strAttachmentFilesPDFs (vbCrLf-joined).
    ''' </summary>
    Private Sub ConvertNestedFileToPdf(strFile As String, strOutputFolder As String, strParentFileName As String, ByRef strAttachmentFilesPDFs As String)
        Dim strFileName As String = fncGetFileName(strFile)
        Dim strDestinationFile As String
        Dim strChildPdf As String

        If intAttachmentType = enPDFExportMode.AttachmentToPdf And strOutputFolder <> "" And blnMergeMailboxToOnePdf = False And blnMergeFolderToOnePdf = False And blnMergeEmailsToOnePdf = False Then
            strDestinationFile = GetFileNamePathAfterOverwritePolicy(fncClearEndSlash(strOutputFolder) & "\" & GetAttachmentNameFormat(strParentFileName, strFileName) & ".pdf")
        Else
            strDestinationFile = GetTempFile(GetFileNameWithoutExtension(strFileName) & "_" & GenerateRandomString(10) & ".pdf")
        End If

        strChildPdf = FiletoPDF(strFile, strDestinationFile, strParentFileName, strOutputFolder, strAttachmentFilesPDFs)
        If strChildPdf <> "" Then
            strAttachmentFilesPDFs = If(strAttachmentFilesPDFs = "", strChildPdf, strAttachmentFilesPDFs & vbCrLf & strChildPdf)
        End If
    End Sub

    ''' <summary>
    ''' Saves the attachments of an Outlook item under their own names into a new temp folder and
    ''' returns it, or "" when attachments are not wanted or there are none. Inline images that the
    ''' HTML body refers to by content ID belong to the body and are left out.
    ''' </summary>
    Private Function SaveItemAttachmentsToTempFolder(objRdoItem As Object) As String
        On Error GoTo L0
        Dim strTempFolder As String = ""
        Dim strContentId As String = ""
        Dim strHtmlBody As String = ""

        If intAttachmentType = enPDFExportMode.None Then Return ""
        If objRdoItem.Attachments.Count = 0 Then Return ""

        strHtmlBody = objRdoItem.HtmlBody & ""
        strTempFolder = fncClearEndSlash(GetWindowsTempPTPCSubFolder())
        For Each objAttachment In objRdoItem.Attachments
            strContentId = Trim(objAttachment.Fields(&H3712001E) & "")
            If strContentId = "" OrElse InStr(strHtmlBody, "cid:" & strContentId) = 0 Then
                objAttachment.SaveAsFile(strTempFolder & "\" & GetValidFileName(objAttachment.FileName))
            End If
            ReleaseCOM(objAttachment, True)
        Next

        Return strTempFolder
L0:
        Call subGlobalErrorHandler(Err.Description,
                     Err.Number,
                     Erl(),
                     "mExportToWordApp.SaveItemAttachmentsToTempFolder")
        Return ""
    End Function

End Module
