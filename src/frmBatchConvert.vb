''' <summary>
''' Lets the user open one or more PST files and shows each one as a root node in a checkbox tree of
''' its folders, with item counts that change to "matched/total" while a filter is active. It then
''' collects the checked folders, or the single folder last clicked, and starts a PDF export by
''' filling shared globals and showing the fProgress dialog modally. All methods share the global
''' objRdoSessionCollection, keyed by PST file path, which must hold an entry for every root node.
''' Each node's Tag holds "pstpath|name|folderpath|storeid|entryid|", which later steps parse again.
''' The Sql string, set by the filter dialog, controls both the tree counts and the folder export.
''' </summary>
Public Class frmBatchConvert

    ''' <summary>
    ''' Set only when switching to advanced mode, so that the FormClosing handler skips subEnd while
    ''' the other form takes over.
    ''' </summary>
    Dim blnCancel As Boolean = False

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ' Opens the help context menu attached to the help button.
        ShowPopUpMenuButton(Me.cmsHelp, Me.cmdHelp)
    End Sub

    ''' <summary>
    ''' Also called directly, with Nothing arguments, from the add-account link label. It loads
    ''' every file returned by the dialog that still exists on disk. It then shows the tree and
    ''' enables close and start whenever at least one session is open, including sessions loaded
    ''' earlier. A cancelled dialog returns Nothing, so only the visibility refresh runs.
    ''' </summary>
    Private Sub cmdAddAccounts_Click(sender As Object, e As EventArgs) Handles cmdOpenPst.Click
10:     On Error GoTo L0
20:     Dim strPSTFilePaths() As String = Nothing
30:     Dim strPSTFilePath As String = ""
40:     strPSTFilePaths = Me.OpenFileFromDisk("PST File (*.pst)|*.pst")
50:     If Not strPSTFilePaths Is Nothing Then
60:         If (strPSTFilePaths.Count = 0) Then
                ' An empty selection leaves the form exactly as it was, without refreshing the
                ' visibility state.
                Exit Sub
            End If
70:         For Each strPSTFilePath In strPSTFilePaths
80:             If My.Computer.FileSystem.FileExists(strPSTFilePath) Then
90:                 Call Me.LoadPST(strPSTFilePath)
100:            End If
110:        Next
120:    End If
130:    If objRdoSessionCollection.Count > 0 Then
140:        Me.cmdClosePst.Enabled = True
150:        Me.tvAccounts.ExpandAll()
160:        Me.cmdStartBatchConversionToPdf.Enabled = True
170:        Me.pAccountsInfo.Visible = False
180:        Me.tvAccounts.Visible = True
190:    End If

200:    Exit Sub
' Erl() returns the numeric label of the last labelled line that ran, so keep the line labels in
' these methods intact for the global handler to report a useful location.
L0:
210:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.cmdOpen_Click")
    End Sub

    ''' <summary>
    ''' Returns the dialog's FileNames on OK and Nothing on cancel. The folder of the first path is
    ''' saved to objUISettings.strPSTFolder and persisted at once, so the next dialog opens there.
    ''' The saved folder is applied only if it still exists. FileName is cleared first so the dialog
    ''' does not preselect a previous file.
    ''' </summary>
    Public Function OpenFileFromDisk(strFilter As String) As String()
10:     On Error GoTo L0
20:     Dim arrFilePaths As String() = Nothing
30:     If My.Computer.FileSystem.DirectoryExists(objUISettings.strPSTFolder) Then
40:         Me.OpenFileDialog1.InitialDirectory = objUISettings.strPSTFolder
50:     End If
60:     Me.OpenFileDialog1.Filter = strFilter
70:     Me.OpenFileDialog1.FileName = ""
80:     If Me.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
90:         arrFilePaths = Me.OpenFileDialog1.FileNames
100:        Dim strFilePath As String = ""
110:        If arrFilePaths.Count > 0 Then
120:            strFilePath = arrFilePaths(0)
130:            If My.Computer.FileSystem.FileExists(strFilePath) Then
140:                objUISettings.strPSTFolder = fncGetFolderPath(strFilePath)
150:                objUISettings.SaveUICommon()
160:            End If
170:        End If
180:    End If
190:    Return arrFilePaths

200:    Exit Function
' After the handler runs, the function ends without a Return and gives Nothing, which callers
' treat as a cancelled dialog.
L0:
210:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.OpenFileFromDisk")
    End Function

    ''' <summary>
    ''' Opens one PST through the current Redemption session and registers that session under the
    ''' file path before any node is built. It then adds a root node with key equal to the path,
    ''' text "file (folder)" and the "pst" image, whose Tag describes the IPM root folder. For
    ''' example "C:\Mail\a.pst" becomes "a.pst (C:\Mail)". Top-level folders are added here and
    ''' deeper levels by ScanFolders. New nodes copy the current state of the select-all checkbox.
    ''' Finally the label is recounted from the number of root nodes.
    ''' </summary>
    Private Sub LoadPST(strPSTFilePath As String)
10:     On Error GoTo L0

        ' Declared without initial values; each is reset explicitly before use. In the folder
        ' loop, FolderPath is read up to three times under Resume Next, and a folder whose path
        ' still comes back empty gets no node, so none of its subfolders appear either. Counts
        ' follow Sql: with a filter matching 12 of 40 items the text is "Inbox (12/40)", and
        ' without a filter it is "Inbox (40)". The Restrict result is released with ReleaseCOM
        ' after every folder.
        Dim objPSTStore As Object
        Dim objRootFolder As Object
        Dim objNode As TreeNode
        Dim objNewNode As TreeNode
        Dim lCount As Integer
        Dim strNode As String
        Dim lTotal As Integer
        Dim objItems As Object
        Dim strFolderPath As String
        Dim strImageForObject As String
        Dim intCounter As Integer
        Dim intFoldersCount As Integer

20:     If objRdoSessionCollection.Contains(strPSTFilePath) Then
            ' The path is already the collection key, and adding it again would raise a
            ' duplicate-key error, so a PST opened twice is ignored.
            Exit Sub
        End If
30:     objRdoSession = Nothing

40:     If Not My.Computer.FileSystem.FileExists(strPSTFilePath) Then
            ' Leaves before any session is started, so a missing file adds nothing.
            Exit Sub
        End If

50:     objPSTStore = Nothing
60:     StartRdoSession()
70:     On Error Resume Next
80:     objPSTStore = objRdoSession.LogonPstStore(strPSTFilePath)
90:     If objPSTStore Is Nothing Then Exit Sub
100:    Err.Clear()

110:    On Error GoTo L0
120:    objRdoSessionCollection.Add(objRdoSession, strPSTFilePath)

        'Add the parent
130:    objRootFolder = Nothing
140:    objRootFolder = objPSTStore.IPMRootFolder
150:    objNode = Nothing
160:    objNewNode = Nothing
170:    lCount = 0
180:    strNode = ""
190:    lTotal = 0
200:    objItems = Nothing

210:    objNode = Me.tvAccounts.Nodes.Add(strPSTFilePath, fncGetFileName(strPSTFilePath) & " (" & fncGetFolderPath(strPSTFilePath) & ")", "pst")
220:    objNode.Tag = strPSTFilePath & "|" & GetFolderNameFromPath(objRootFolder.FolderPath) & "|" & objRootFolder.FolderPath & "|" & objRootFolder.StoreID & "|" & objRootFolder.EntryID & "|"
230:    objNode.Checked = lblAccountsList.Checked

240:    strFolderPath = ""
250:    strImageForObject = ""
260:    intCounter = 0
270:    intFoldersCount = 0
280:    intFoldersCount = objRootFolder.Folders.Count
290:    For Each objSubFolder In objRootFolder.Folders
300:        intCounter += 1
310:        strImageForObject = getIconForMapiItemType(objSubFolder.DefaultItemType)

320:        strFolderPath = ""
330:        On Error Resume Next
340:        strFolderPath = CType(objSubFolder.FolderPath, String)

350:        If Err.Number <> 0 Then
360:            Err.Clear()
370:            On Error Resume Next
380:            strFolderPath = objSubFolder.FolderPath
390:            If Err.Number <> 0 Then
400:                Err.Clear()
410:                On Error Resume Next
420:                strFolderPath = CType(objSubFolder.FolderPath, String)
430:                Err.Clear()
440:            End If
450:        End If
460:        On Error GoTo L0

470:        If strFolderPath <> "" Then
480:            lTotal = objSubFolder.Items.Count
490:            If Sql <> "" Then
500:                objItems = objSubFolder.Items.Restrict(Sql)
510:                lCount = CType(objItems.Count, Integer)
520:                strNode = objSubFolder.Name & " (" & lCount & "/" & lTotal & ")"
530:            Else
540:                strNode = objSubFolder.Name & " (" & lTotal & ")"
550:            End If
560:            objNewNode = objNode.Nodes.Add(objSubFolder.EntryID, strNode, strImageForObject)
570:            objNewNode.Tag = strPSTFilePath & "|" & objSubFolder.Name & "|" & strFolderPath & "|" & objSubFolder.StoreID & "|" & objSubFolder.EntryID & "|"
580:            objNewNode.Checked = lblAccountsList.Checked
590:            If objSubFolder.Folders.Count > 0 Then
600:                Call ScanFolders(objNewNode, objSubFolder, strPSTFilePath)
610:            End If
620:        End If
630:        ReleaseCOM(objItems, True)
640:        objItems = Nothing
650:    Next

660:    objNode.ExpandAll()
670:    objNode = Nothing
680:    Dim lFiles As Integer = 0
690:    For Each objNode In tvAccounts.Nodes
700:        lFiles += 1
710:    Next
720:    lblAccountsList.Text = "PST Files (" & lFiles & ")"

730:    Exit Sub
' A failure after the session was added leaves that session registered even if the tree for this
' PST is only partly built.
L0:
740:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.LoadPST")
    End Sub


    ''' <summary>
    ''' Recursively adds every subfolder of oufFolder under objFolderNode, using the same text,
    ''' count and Tag format as LoadPST, with the node key set to EntryID. Unlike LoadPST, it reads
    ''' FolderPath once with no retry and never skips a folder. An error sends control to the
    ''' handler and ends this call, so the remaining siblings at this level are not added while the
    ''' caller's loop carries on.
    ''' </summary>
    Private Sub ScanFolders(ByRef objFolderNode As TreeNode, oufFolder As Object, strPSTFilePath As String)
10:     On Error GoTo L0
20:     Dim strImageForObject As String = ""
30:     Dim objNewNode As TreeNode
40:     Dim lCount As Integer = 0
50:     Dim lTotal As Integer = 0
60:     Dim strNode As String = ""
70:     Dim objItems As Object = Nothing

80:     For Each objSubFolder In oufFolder.Folders
90:         lTotal = objSubFolder.Items.Count
100:        If Sql <> "" Then
110:            objItems = objSubFolder.Items.Restrict(Sql)
120:            lCount = objItems.Count
130:            strNode = objSubFolder.Name & " (" & lCount & "/" & lTotal & ")"
140:        Else
150:            strNode = objSubFolder.Name & " (" & lTotal & ")"
160:        End If

170:        strImageForObject = getIconForMapiItemType(objSubFolder.DefaultItemType)
180:        objNewNode = objFolderNode.Nodes.Add(objSubFolder.EntryID, strNode, strImageForObject)
190:        objNewNode.Tag = strPSTFilePath & "|" & objSubFolder.Name & "|" & objSubFolder.FolderPath & "|" & objSubFolder.StoreID & "|" & objSubFolder.EntryID & "|"
200:        objNewNode.Checked = lblAccountsList.Checked

210:        If objSubFolder.Folders.Count > 0 Then
220:            Call ScanFolders(objNewNode, objSubFolder, strPSTFilePath)
230:        End If
240:        objItems = Nothing

250:    Next

260:    Exit Sub
' Only this level of recursion stops here; nodes added before the error stay in the tree.
L0:
270:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.ScanFolders")
    End Sub

    ''' <summary>
    ''' Converts a folder's default item type into an image key of il16, which the Load handler
    ''' assigns to the tree. Types 1 to 4 get their own icon, and 0 or any other value, for example
    ''' 5, falls back to "folder".
    ''' </summary>
    Private Function getIconForMapiItemType(intType As Integer) As String
10:     On Error GoTo L0
20:     Dim strImage As String = ""
30:     Select Case intType
            ' Type 0 shares the generic folder icon with unknown types.
            Case 0
40:             strImage = "folder"
50:         Case 1
60:             strImage = "appointment"
70:         Case 2
80:             strImage = "contact"
90:         Case 3
100:            strImage = "task"
110:        Case 4
120:            strImage = "journal"
130:        Case Else
140:            strImage = "folder"
150:    End Select
160:    Return strImage
170:    Exit Function
' The function then returns an empty string, which the tree treats as an unknown image key.
L0:
180:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.getIconForMapiItemType")
    End Function

    ''' <summary>
    ''' Shows the settings dialog modally; nothing in the tree is refreshed when it closes.
    ''' </summary>
    Private Sub cmdSettings_Click(sender As Object, e As EventArgs) Handles cmdSettings.Click
        On Error GoTo L0
        Dim frmSettings As fSettings
190:    frmSettings = New fSettings()
200:    frmSettings.ShowDialog()
        frmSettings = Nothing
240:    Exit Sub
L0:
250:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.cmdSettings_Click")
    End Sub

    ''' <summary>
    ''' lblAccountsList is a checkbox used as the tree header. Changing it pushes its Checked state
    ''' onto every node in every PST, roots included, and LoadPST and ScanFolders copy the same
    ''' state onto newly added nodes.
    ''' </summary>
    Private Sub chkAll_CheckedChanged(sender As Object, e As EventArgs) Handles lblAccountsList.CheckedChanged
10:     On Error GoTo L0
20:     For Each objNode As TreeNode In tvAccounts.Nodes
30:         objNode.Checked = lblAccountsList.Checked
            ' Root nodes are set above, so checkNodes handles only their descendants.
            Call checkNodes(objNode)
40:     Next
50:     Exit Sub
L0:
60:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.lblFoldersList_CheckedChanged")
    End Sub

    ''' <summary>
    ''' Depth-first walk that gives every descendant of objParentNode the header checkbox state. The
    ''' recursion ends at nodes with no children.
    ''' </summary>
    Private Sub checkNodes(objParentNode As TreeNode)
10:     On Error GoTo L0
20:     For Each objNode As TreeNode In objParentNode.Nodes
30:         objNode.Checked = lblAccountsList.Checked
            checkNodes(objNode)
40:     Next
50:     Exit Sub
L0:
60:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.checkNodes")
    End Sub

    ''' <summary>
    ''' Reuses the open-PST handler, which ignores its sender and event arguments.
    ''' </summary>
    Private Sub lblAddImapAccount_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblAddImapAccount.LinkClicked
        Call Me.cmdAddAccounts_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Stretches the info panel over the tree and the strip above it, so the two heights are added,
    ''' and swaps panel and tree according to whether sessions already exist, as when returning from
    ''' advanced mode. It also sets the tree's image list and builds the title from registration
    ''' state, version and bitness.
    ''' </summary>
    Private Sub frmBatchConvert_Load(sender As Object, e As EventArgs) Handles Me.Load
10:     On Error GoTo L0

20:     pAccountsInfo.Left = Me.tvAccounts.Left
30:     pAccountsInfo.Top = Me.tlpFolderTop.Top
40:     pAccountsInfo.Width = Me.tvAccounts.Width
50:     pAccountsInfo.Height = Me.tvAccounts.Height + Me.tlpFolderTop.Height
        ' The 100-email figure appears only in this label text.
        Me.lblTrialMode.Text = "Trial Mode: Only " & 100 & " emails per folder are supported for PDF export. Once registered, this limit is removed."

60:     If objRdoSessionCollection.Count > 0 Then
70:         Me.pAccountsInfo.Visible = False
80:         Me.tvAccounts.Visible = True
90:         Me.cmdClosePst.Enabled = True

100:    Else
110:        Me.pAccountsInfo.Visible = True
120:        Me.tvAccounts.Visible = False
130:        Me.cmdClosePst.Enabled = False
140:    End If

150:    Me.tvAccounts.ImageList = Me.il16
160:    Dim strRegistrationStatus As String = ""
170:    If blnRegistered = True Then
180:        strRegistrationStatus = "REGISTERED EDITION"
190:    Else
200:        strRegistrationStatus = "TRIAL EDITION"
210:    End If
220:    Dim strRemainingDays As String = ""
230:    If blnEval = True And blnRegistered = False Then
240:        strRemainingDays = strRegistrationStatus & " (" & intRemainingdays & " days remaining)"
250:    Else
260:        strRemainingDays = strRegistrationStatus
270:    End If
280:    lblAccountsList.Text = "PST files (" & objRdoSessionCollection.Count & ")"
290:    Me.Text = "PST 2 PDF Converter - Simple Mode (" & fncAppVersion() & ") " & strRegistrationStatus & " " & GetBitness()
300:    Exit Sub
L0:
310:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.frmBatchConvert_Load")
    End Sub

    Private Sub HelpManualToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpManualToolStripMenuItem.Click
        ' Delegates to a shared routine.
        Call OpenHelpPDFFile()
    End Sub

    Private Sub ProductWebsiteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProductWebsiteToolStripMenuItem.Click
        Call ProductUrl()
    End Sub

    Private Sub LicenseInformationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LicenseInformationToolStripMenuItem.Click
        Call LicenseInformation()
    End Sub

    ''' <summary>
    ''' Shows the license dialog, closes it with errors ignored, and re-reads global settings before
    ''' checking blnRegistered. The title it builds leaves out the "Simple Mode" text and bitness
    ''' that the Load handler adds.
    ''' </summary>
    Sub LicenseInformation()
10:     On Error GoTo L0
20:     Dim frmLicense As New fLicense
30:     frmLicense.ShowDialog()
40:     On Error Resume Next
50:     frmLicense.Close()
60:     frmLicense = Nothing
70:     Err.Clear()
80:     Dim strRegistrationStatus As String = ""
90:     objGlobalSettings.ReadSettings()
100:    If blnRegistered = True Then
110:        strRegistrationStatus = "REGISTERED EDITION"
120:    Else
130:        strRegistrationStatus = "TRIAL EDITION"
140:    End If
150:    Me.Text = "PST 2 PDF Converter (" & fncAppVersion() & ") " & strRegistrationStatus
160:    Exit Sub
L0:
170:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.LicenseInformation")
    End Sub

    ''' <summary>
    ''' Shows the About box modally.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
10:     On Error GoTo L0
20:     Dim objAbout As New frmAbout
30:     objAbout.ShowDialog()
40:     objAbout = Nothing
50:     Exit Sub
L0:
60:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.AboutToolStripMenuItem_Click")
    End Sub

    Private Sub cmdStartBatchConversionToPdf_Click(sender As Object, e As EventArgs) Handles cmdStartBatchConversionToPdf.Click
        ' Starts the export of all checked folders from all loaded PSTs.
        Call BatchConvertImapToPdf()
    End Sub

    ''' <summary>
    ''' Runs only when IsValidCall passes. It first clears every shared export collection and merge
    ''' flag so nothing carries over from an earlier run. The option dialog then sets
    ''' intAttachmentType, the merge flag and strPdfDestinationFolder. Each root node adds its path
    ''' and Tag to colPSTs, but a PST appears in colFoldersCollection only when ScanPSTNodes finds
    ''' at least one checked folder under it. With none checked anywhere, a message is shown and the
    ''' form is never hidden. Otherwise the form hides while fProgress runs modally and reappears
    ''' afterwards.
    ''' </summary>
    Private Sub BatchConvertImapToPdf()
10:     On Error GoTo L0
20:     If IsValidCall() = False Then Exit Sub
30:     Dim strPSTSQL As String = ""
40:     colPSTs.Clear()

50:     If Not colFoldersCollection Is Nothing Then
60:         colFoldersCollection.Clear()
70:         colFoldersCollection = Nothing
80:     End If
90:     blnMergeEmailsToOnePdf = False
100:    blnMergeFolderToOnePdf = False
110:    blnMergeMailboxToOnePdf = False

120:    dicFilesToBeEmbeddedToPdf.Clear()
130:    dicBookmarkNames.Clear()
140:    dicPdfsList.Clear()
150:    dicFolderItemsCount.Clear()

160:    If tvAccounts.Nodes.Count > 0 Then
170:        Dim objfSaveAsPdfPst As New fSaveAsPdfPst
180:        If objfSaveAsPdfPst.ShowDialog = Windows.Forms.DialogResult.OK Then
190:            Dim intIndex As Integer = 0
200:            intIndex = objfSaveAsPdfPst.cmbPDF.SelectedIndex
210:            With objfSaveAsPdfPst
220:                Select Case intIndex
                        ' Index 0 writes one PDF per email, and if no attachment option is checked
                        ' the mode falls back to None. Index 1 merges each folder and index 2
                        ' merges each PST, each with its own group of attachment options.
                        Case 0
230:                        If .optAttachmentToPdf.Checked = True Then
240:                            intAttachmentType = enPDFExportMode.AttachmentToPdf
250:                        ElseIf .optExtractAttachment.Checked = True Then
260:                            intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately
270:                        ElseIf .optEmbedAttachment.Checked = True Then
280:                            intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf
290:                        ElseIf .optCombineAttachmentsToOnePdf.Checked = True Then
300:                            intAttachmentType = enPDFExportMode.CombineAttachmentsToOnePdf
310:                        ElseIf .optCombineEmailAndAttachmentsToOnePdf.Checked = True Then
320:                            intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf
330:                        Else
340:                            intAttachmentType = enPDFExportMode.None
350:                        End If
360:                    Case 1
370:                        blnMergeFolderToOnePdf = True
380:                        If .optCombineFolderNone.Checked = True Then
390:                            intAttachmentType = enPDFExportMode.None
400:                        ElseIf .optCombineFolderExtractAttachment.Checked = True Then
410:                            intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately
420:                        ElseIf .optCombineFolderEmbedAttachment.Checked = True Then
430:                            intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf
440:                        ElseIf .optCombineFolderAttachmentToPdf.Checked = True Then
450:                            intAttachmentType = enPDFExportMode.AttachmentToPdf
460:                        End If
470:                    Case 2
480:                        blnMergeMailboxToOnePdf = True
490:                        If .optCombinePstNone.Checked = True Then
500:                            intAttachmentType = enPDFExportMode.None
510:                        ElseIf .optCombinePstExtractAttachment.Checked = True Then
520:                            intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately
530:                        ElseIf .optCombinePstEmbedAttachment.Checked = True Then
540:                            intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf
550:                        ElseIf .optCombinePstAttachmentToPdf.Checked = True Then
560:                            intAttachmentType = enPDFExportMode.AttachmentToPdf
570:                        End If
580:                End Select
590:                strPdfDestinationFolder = .tbDestinationFolder.Text
600:            End With
610:            WorkMode = eBatchMode.eBatchPstToPDF

620:            Dim strPstFilePath As String = ""
630:            Dim colItemsToDelete As Dictionary(Of String, String) = Nothing
640:            colFoldersCollection = New Dictionary(Of String, Dictionary(Of String, String))
650:            For Each objNode As TreeNode In tvAccounts.Nodes
660:                strPstFilePath = objNode.Name
670:                colPSTs.Add(strPstFilePath, objNode.Tag)
680:                If objNode.Nodes.Count > 0 Then
690:                    colItemsToDelete = New Dictionary(Of String, String)
700:                    ScanPSTNodes(objNode, colItemsToDelete)
710:                    If colItemsToDelete.Count > 0 Then
720:                        colFoldersCollection.Add(strPstFilePath, colItemsToDelete)
730:                    End If
740:                End If
750:            Next
760:            If colFoldersCollection.Count = 0 Then
770:                MsgBox("You have not checked any folders in the PST stores", vbInformation, "PST 2 PDF Converter")
780:                Exit Sub
790:            End If
800:            Me.Hide()
810:            frmOutlookAlert = New fProgress
820:            frmOutlookAlert.SQL = strPSTSQL
830:            Dim res As System.Windows.Forms.DialogResult

840:            res = frmOutlookAlert.ShowDialog(Me)
850:            If res = Windows.Forms.DialogResult.OK Then
860:                lblWarning.Text = "Export of Emails to PDF files successfully completed on " & Now
870:            End If
880:            Me.Show()

890:        End If

900:    End If

910:    Exit Sub
L0:
920:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.subSavePstToPdfs")
    ' The error path can be reached after Me.Hide, so the form is shown again here so it is not
    ' left invisible.
    Me.Show()
    End Sub

    ''' <summary>
    ''' Walks the subtree depth-first and adds each checked folder as folder path → Tag; the first
    ''' node seen for a path wins. The starting node's own check state is ignored, so a checked PST
    ''' root with no checked folders adds nothing. Unchecked folders are still descended, so a
    ''' checked subfolder under an unchecked parent is included.
    ''' </summary>
    Private Sub ScanPSTNodes(objCurrentNode As TreeNode, ByRef colFolders As Dictionary(Of String, String))
10:     On Error GoTo L0
20:     Dim strFolderPath As String = ""
30:     For Each objNode As TreeNode In objCurrentNode.Nodes
40:         If objNode.Checked = True Then
50:             strFolderPath = GetPstFolderPathFromTag(objNode.Tag)
60:             If Not colFolders.ContainsKey(strFolderPath) Then
70:                 colFolders.Add(strFolderPath, objNode.Tag)
80:             End If
90:         End If
100:        If objNode.Nodes.Count > 0 Then
110:            ScanPSTNodes(objNode, colFolders)
120:        End If
130:    Next
140:    Exit Sub
L0:
150:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.ScanPSTNodes")
    End Sub

    ''' <summary>
    ''' Flags blnCancel before hiding, so the FormClosing handler will not call subEnd. It then
    ''' hands the current tree to a new advanced-mode form and shows it modally, so this handler
    ''' does not return until that form closes.
    ''' </summary>
    Private Sub cmdAdvancedMode_Click(sender As Object, e As EventArgs) Handles cmdAdvancedMode.Click
10:     On Error GoTo L0
20:     blnCancel = True
30:     Me.DialogResult = vbCancel
40:     Me.Hide()
50:     frmMain = New fMain
60:     frmMain.CopyAccountsFromSimpleMode(tvAccounts)
70:     frmMain.ShowDialog()
80:     Exit Sub
L0:
90:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.cmdAdvancedMode_Click")
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the advanced form's tree. It clears the tree first and disables
    ''' start, and copies only when sessions exist. An active filter is reapplied so the copied
    ''' counts match the current Sql. With no sessions, the tree stays empty and the panel
    ''' visibility is left unchanged.
    ''' </summary>
    Sub CopyAccountsFromAdvancedMode(tvAccountsAdvanced As TreeView)
10:     On Error GoTo L0
20:     tvAccounts.Nodes.Clear()
30:     tvAccounts.ImageList = il16
40:     cmdStartBatchConversionToPdf.Enabled = False
50:     If objRdoSessionCollection.Count > 0 Then
60:         CopyTreeNodes(tvAccountsAdvanced, tvAccounts)
70:         lblAccountsList.Text = "PST files (" & objRdoSessionCollection.Count & ")"
80:         cmdStartBatchConversionToPdf.Enabled = True
90:         tvAccounts.ExpandAll()
100:        If Sql <> "" Then
110:            cbFilterPst.Image = il16.Images("filter_applied")
120:            Call ApplyFilterToTreeView()
130:        End If
140:        Me.cmdClosePst.Enabled = True
150:        Me.pAccountsInfo.Visible = False
160:        Me.tvAccounts.Visible = True
170:    End If
180:    Exit Sub
L0:
190:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.CopyAccountsFromAdvancedMode")
    End Sub

    ''' <summary>
    ''' Closing the form normally ends the application through subEnd. When switching to advanced
    ''' mode, blnCancel suppresses that call.
    ''' </summary>
    Private Sub frmBatchConvert_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
10:     On Error GoTo L0
20:     If blnCancel = False Then
30:         subEnd()
40:     End If
50:     Exit Sub
L0:
60:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.frmBatchConvert_FormClosing")
    End Sub

    ''' <summary>
    ''' Fills the filter dialog from enFilterData, setting the dates only when they are valid. OK
    ''' rebuilds enFilterData from the dialog, regenerates Sql with GetSQL, marks the filter as
    ''' applied and recounts the tree. Abort removes the filter. Any other result leaves both the
    ''' filter and the tree unchanged.
    ''' </summary>
    Private Sub cbFilterPst_Click(sender As Object, e As EventArgs) Handles cbFilterPst.Click
10:     On Error GoTo L0
20:     Dim fFilter As New frmFilters
40:     fFilter.setCaptions()
50:     With fFilter
60:         .tbKeywords.Text = enFilterData.fKeyword
70:         .cmbIn.SelectedIndex = enFilterData.fIn
80:         .tbFrom.Text = enFilterData.fFrom
90:         .tbTo.Text = enFilterData.fTo
100:        .cmbTime.Text = enFilterData.fTime
110:        .cmbTimeValue.Text = enFilterData.fTimeValue
120:        If IsValidDate(enFilterData.dteStartDate) Then
130:            .dtStart.Value = fNZ(enFilterData.dteStartDate, vbDate)
140:        End If
150:        If IsValidDate(enFilterData.dteEndDate) Then
160:            .dtEnd.Value = fNZ(enFilterData.dteEndDate, vbDate)
170:        End If
180:    End With
        ' The dialog's result selects the action: OK applies the filter, Abort clears it, and
        ' anything else does nothing.
        Dim res As System.Windows.Forms.DialogResult
190:    res = fFilter.ShowDialog
200:    If res = Windows.Forms.DialogResult.OK Then
210:        enFilterData = Nothing
220:        With fFilter
230:            enFilterData.fKeyword = .tbKeywords.Text
240:            enFilterData.fIn = .cmbIn.SelectedIndex
250:            enFilterData.fFrom = .tbFrom.Text
260:            enFilterData.fTo = .tbTo.Text
270:            enFilterData.fTime = .cmbTime.Text
280:            enFilterData.fTimeValue = .cmbTimeValue.Text
290:            enFilterData.dteStartDate = .dtStart.Value
300:            enFilterData.dteEndDate = .dtEnd.Value
310:        End With
320:        Sql = GetSQL()
330:        cbFilterPst.Image = il16.Images("filter_applied")
            ' The warning label keeps this text until an export overwrites it; RemoveFilter does
            ' not reset it.
            Me.lblWarning.Text = CONST_FILTER_APPLIED
350:        Call ApplyFilterToTreeView()
360:    ElseIf res = Windows.Forms.DialogResult.Abort Then
370:        Call RemoveFilter()
380:    End If
390:    fFilter = Nothing
400:    Exit Sub
L0:
410:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.cbFilterPst_Click")
    End Sub

    ''' <summary>
    ''' Clearing Sql before recounting makes every folder show only its total, for example "Inbox
    ''' (40)", and turns the tree background white again. The filter icon is restored to the plain
    ''' one.
    ''' </summary>
    Private Sub RemoveFilter()
10:     On Error GoTo L0
20:     Sql = ""
30:     enFilterData = Nothing
50:     cbFilterPst.Image = il16.Images("filter")
60:     Call ApplyFilterToTreeView()
70:     Exit Sub
L0:
80:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.cbRemoveFilter_Click")
    End Sub

    ''' <summary>
    ''' For each root node it switches the global objRdoSession to that PST's session, looked up by
    ''' the node name, before recounting its folders. ApplyFilterToTreeViewChild resolves folders
    ''' through that global, so this order is required. Root node text is never changed. The
    ''' background colour shows whether a filter is active.
    ''' </summary>
    Private Sub ApplyFilterToTreeView()
10:     On Error GoTo L0
20:     Dim strPstFilePath As String = ""
30:     Dim lFiles As Integer = 0
60:     If tvAccounts.Nodes.Count > 0 Then
70:         For Each objNode As TreeNode In tvAccounts.Nodes
80:             lFiles += 1
100:            strPstFilePath = objNode.Name
110:            objRdoSession = objRdoSessionCollection.Item(strPstFilePath)
120:            If objNode.Nodes.Count > 0 Then
130:                ApplyFilterToTreeViewChild(objNode)
140:            End If
150:        Next
160:    End If

200:    If Sql = "" Then
210:        tvAccounts.BackColor = Color.White
220:    Else
230:        tvAccounts.BackColor = Color.Honeydew
240:    End If

260:    Exit Sub
L0:
270:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.ApplyFilterToTreeView")
    End Sub

    ''' <summary>
    ''' Recursively looks up each folder from the path stored in its Tag and rewrites its text as
    ''' "Name (matched/total)" under a filter or "Name (total)" without one. A folder that cannot be
    ''' resolved keeps its old text, but its children are still visited.
    ''' </summary>
    Private Sub ApplyFilterToTreeViewChild(objNodeParent As TreeNode)
10:     On Error GoTo L0
20:     Dim strPstFolderPath As String = ""
30:     Dim objFolder As Object = Nothing
40:     Dim objItems As Object = Nothing
50:     Dim lCount As Integer = 0
60:     Dim lTotal As Integer = 0
70:     For Each objNodeChild As TreeNode In objNodeParent.Nodes
80:         strPstFolderPath = GetPstFolderPathFromTag(objNodeChild.Tag)
90:         objFolder = objRdoSession.GetFolderFromPath(strPstFolderPath)
100:        If Not objFolder Is Nothing Then
110:            lTotal = CType(objFolder.Items.Count, Integer)
120:            If Sql <> "" Then
130:                objItems = objFolder.Items.Restrict(Sql)
140:                lCount = CType(objItems.Count, Integer)
150:                objNodeChild.Text = objFolder.Name & " (" & lCount & "/" & lTotal & ")"
160:            Else
170:                objNodeChild.Text = objFolder.Name & " (" & lTotal & ")"
180:            End If
190:        End If
            ' Cleared on every pass so a folder that fails to resolve cannot reuse the previous
            ' folder's object.
            objFolder = Nothing
200:        If objNodeChild.Nodes.Count > 0 Then
210:            ApplyFilterToTreeViewChild(objNodeChild)
220:        End If
230:    Next
240:    objFolder = Nothing

250:    Exit Sub
L0:
260:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.ApplyFilterToTreeViewChild")
    End Sub

    Private Sub cbRemoveFilter_Click(sender As Object, e As EventArgs) Handles cbRemoveFilter.Click
        Call RemoveFilter()
    End Sub

    ''' <summary>
    ''' Closes the PST that contains the selected node. For a folder node the path comes from its
    ''' Tag and the node is climbed to its root; for a root node the path is its Name. The session
    ''' is dropped from the collection and the whole root subtree is removed. With nothing selected
    ''' nothing is removed, but the empty-state check still runs and hides the tree when no sessions
    ''' remain.
    ''' </summary>
    Private Sub cmdClosePst_Click(sender As Object, e As EventArgs) Handles cmdClosePst.Click
10:     On Error GoTo L0
20:     Dim objNode As TreeNode = Nothing
30:     Dim strPstFilePath As String = ""
40:     objNode = Me.tvAccounts.SelectedNode
50:     If Not objNode Is Nothing Then
60:         If Not objNode.Parent Is Nothing Then
70:             strPstFilePath = GetPstFilePathFromTag(objNode.Tag)
80:             objNode = FindRootNode(objNode)
90:         Else
100:            strPstFilePath = objNode.Name
110:        End If
120:        If strPstFilePath <> "" Then
130:            objRdoSession = objRdoSessionCollection.Item(strPstFilePath)
140:            objRdoSession = Nothing
150:            objRdoSessionCollection.Remove(strPstFilePath)
160:        End If
170:        objNode.Remove()
180:        lblAccountsList.Text = "PST files (" & objRdoSessionCollection.Count & ")"
190:    End If
200:    If objRdoSessionCollection.Count = 0 Then
210:        Me.cmdClosePst.Enabled = False
220:        Me.pAccountsInfo.Visible = True
230:        Me.tvAccounts.Visible = False
240:    End If
250:    objNode = Nothing
260:    Exit Sub
L0:
270:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.cmdClosePst_Click")
    End Sub

    ''' <summary>
    ''' Follows Parent links until none is left; for example Subfolder → Inbox → PST root returns
    ''' the PST root node.
    ''' </summary>
    Private Function FindRootNode(objTreeNode As TreeNode) As TreeNode
10:     On Error GoTo L0
20:     While objTreeNode.Parent IsNot Nothing
30:         objTreeNode = objTreeNode.Parent
40:     End While
50:     Return objTreeNode
60:     Exit Function
L0:
70:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileOI.FindRootNode")
    End Function

    ''' <summary>
    ''' Copies the node's image to its selected image so the icon does not change on selection. It
    ''' then stores the four Tag fields in the Chosen* globals used by the single-folder export.
    ''' Clicking a root node selects its IPM root folder, because that is what the root's Tag
    ''' describes.
    ''' </summary>
    Private Sub tvAccounts_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvAccounts.NodeMouseClick
10:     On Error GoTo L0
20:     e.Node.SelectedImageKey = e.Node.ImageKey
30:     Me.tvAccounts.SelectedNode = e.Node
        ' Applies the selected-node image after SelectedNode is set.
        setSelectedNodeImage(e.Node)
40:     Dim strTag As String = ""
50:     strTag = e.Node.Tag
60:     ChosenPstFilePath = GetPstFilePathFromTag(strTag)
70:     ChosenPstFolderPath = GetPstFolderPathFromTag(strTag)
80:     ChosenPstFolderStoreID = GetPstFolderStoreIDFromTag(strTag)
90:     ChosenPstFolderEntryID = GetPstFolderEntryIDFromTag(strTag)
100:    Exit Sub
L0:
110:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileOI.FindRootNode")
    End Sub

    ''' <summary>
    ''' Starts the single-folder export only when a node is selected; the folder used comes from the
    ''' Chosen* globals set by the last node click.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
10:     On Error GoTo L0
40:     If Not tvAccounts.SelectedNode Is Nothing Then
90:         Call subSaveFolderToPdfFiles()
100:    End If
120:    Exit Sub
L0:
130:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.ToolStripMenuItem1_Click")
    End Sub

    ''' <summary>
    ''' Exports only the last-clicked folder, found through ChosenPstFolderPath, and passes the
    ''' current Sql to fProgress so the active filter limits the items exported. It clears the merge
    ''' flags and export dictionaries but, unlike the batch export, not colPSTs or
    ''' colFoldersCollection. The suggested single-PDF name defaults to the folder name.
    ''' </summary>
    Private Sub subSaveFolderToPdfFiles()
10:     On Error GoTo L0
20:     If IsValidCall() = False Then Exit Sub
30:     blnMergeEmailsToOnePdf = False
40:     blnMergeFolderToOnePdf = False
50:     blnMergeMailboxToOnePdf = False

60:     dicFilesToBeEmbeddedToPdf.Clear()
70:     dicBookmarkNames.Clear()
80:     dicPdfsList.Clear()
90:     dicFolderItemsCount.Clear()

100:    Dim frmSaveAs As New fSaveAsPdfEmails
110:    frmSaveAs.tbOnePdfName.Text = GetFolderNameFromPath(ChosenPstFolderPath)
120:    If frmSaveAs.ShowDialog = Windows.Forms.DialogResult.OK Then
130:        Dim intIndex As Integer = 0
140:        intIndex = frmSaveAs.cmbPDF.SelectedIndex
150:        With frmSaveAs
160:            Select Case intIndex
                    ' Index 0 writes one PDF per email, with None as the fallback mode. Index 1
                    ' merges the folder into one PDF named from tbOnePdfName.
                    Case 0
170:                    blnMergeFolderToOnePdf = False
180:                    If .optAttachmentToPdf.Checked = True Then
190:                        intAttachmentType = enPDFExportMode.AttachmentToPdf
200:                    ElseIf .optExtractAttachment.Checked = True Then
210:                        intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately
220:                    ElseIf .optEmbedAttachment.Checked = True Then
230:                        intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf
240:                    ElseIf .optCombineAttachmentsToOnePdf.Checked = True Then
250:                        intAttachmentType = enPDFExportMode.CombineAttachmentsToOnePdf
260:                    ElseIf .optCombineEmailAndAttachmentsToOnePdf.Checked = True Then
270:                        intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf
280:                    Else
290:                        intAttachmentType = enPDFExportMode.None
300:                    End If
310:                Case 1
320:                    blnMergeFolderToOnePdf = True
330:                    If .optCombineNone.Checked = True Then
340:                        intAttachmentType = enPDFExportMode.None
350:                    ElseIf .optCombineExtractAttachment.Checked = True Then
360:                        intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately
370:                    ElseIf .optCombineEmbedAttachment.Checked = True Then
380:                        intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf
390:                    ElseIf .optCombineAttachmentToPdf.Checked = True Then
400:                        intAttachmentType = enPDFExportMode.AttachmentToPdf
410:                    End If
420:                    strOnePdfName = .tbOnePdfName.Text
430:            End Select
440:            strPdfDestinationFolder = .tbDestinationFolder.Text
450:        End With
460:        WorkMode = eBatchMode.eBatchFolderToPDF
470:        Me.Hide()
480:        frmOutlookAlert = New fProgress
490:        frmOutlookAlert.SQL = Sql

500:        Dim res As System.Windows.Forms.DialogResult
510:        res = frmOutlookAlert.ShowDialog(Me)
520:        If res = Windows.Forms.DialogResult.OK Then
530:            lblWarning.Text = "Export of Emails to PDF files successfully completed on " & Now
540:        End If
550:        Me.Show()
560:    End If
570:    Exit Sub
L0:
580:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBatchConvert.subSaveFolderToPdfFiles")
    ' Shows the form again in case the error happened after Me.Hide.
    Me.Show()
    End Sub

    Private Sub tvAccounts_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvAccounts.AfterSelect

    End Sub
End Class
