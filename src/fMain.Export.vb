' Handles the main form's basket list, its PDF exports (basket, current folder or whole PST
' stores), closing a PST store and switching to simple mode. Each export first passes
' mLicense.IsValidCall and resets the shared merge flags and dictionaries. It then shows an
' options dialog and copies the user's choices into shared variables: intAttachmentType, the merge
' flags, strOnePdfName, strPdfDestinationFolder and WorkMode. Only after that does it hide this
' form, show fProgress modally and show this form again. Every numbered routine sends runtime
' errors through On Error GoTo to subGlobalErrorHandler, passing the failing line label from
' Erl().
Partial Class fMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selected item names are first copied into a dictionary, which drops duplicates and keeps the
    ''' loop from changing SelectedItems while it is being walked; the rows are then removed by key.
    ''' The controls are then set by the remaining count: zero swaps the list for the info panel,
    ''' one disables only Up and Down, and more enables all basket controls. For example, removing 2
    ''' of 3 rows leaves 1, so cbUp and cbDown are disabled and both labels show 1.
    ''' </summary>
    Private Sub cbRemove_Click(sender As Object, e As EventArgs) Handles cbRemove.Click
10:     On Error GoTo Err_Handler
20:     Dim oBasketItem As ListViewItem = Nothing
30:     Dim colObjects As New Dictionary(Of String, String)
40:     For Each oBasketItem In lvBasket.SelectedItems
50:         If colObjects.ContainsKey(oBasketItem.Name) = False Then
60:             colObjects.Add(oBasketItem.Name, oBasketItem.Name)
70:         End If
80:     Next

90:     For Each strKey As String In colObjects.Keys
100:        lvBasket.Items.RemoveByKey(strKey)
110:    Next
120:    If lvBasket.Items.Count = 0 Then
130:        DisableBasketControls()
            ' The Contains check makes the swap run only while lvBasket is still in the layout, so
            ' repeated empty removals don't add pBasketInfo twice; the panel goes into column 0,
            ' row 1.
            If tlpBasket.Controls.Contains(lvBasket) = True Then
140:            tlpBasket.Controls.Remove(lvBasket)
150:            tlpBasket.Controls.Add(pBasketInfo, 0, 1)
160:            pBasketInfo.Dock = DockStyle.Fill
170:            pBasketInfo.Visible = True
180:            lvBasket.Visible = False
            End If
190:    Else
            ' With a single row nothing can be reordered; the other basket controls keep whatever
            ' state they already had, since EnableBasketControls is not called here.
            If lvBasket.Items.Count = 1 Then
                'Basket with one item only
200:            cbUp.Enabled = False
210:            cbDown.Enabled = False
220:        Else
230:            EnableBasketControls()
240:        End If
        End If
250:    lblBasketStatus.Text = "Basket: " & lvBasket.Items.Count & " items"
260:    lblBasket.Text = "Basket (" & lvBasket.Items.Count & ")"
270:    Exit Sub
' If a removal fails partway, rows already removed stay removed and the status labels are not
' refreshed.
Err_Handler:
280:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cbRemove_Click")
    End Sub

    ''' <summary>
    ''' A thin wrapper; errors raised inside subBasketToPdf are caught by that routine's own
    ''' handler, so this handler only sees failures of the call itself.
    ''' </summary>
    Private Sub cmdSaveAsPdfBasket_Click(sender As Object, e As EventArgs) Handles cmdSaveAsPdfBasket.Click
10:     On Error GoTo Err_Handler
20:     subBasketToPdf()
30:     Exit Sub

' Erl() reports the numbered label of the failing statement.
Err_Handler:
40:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cmdSaveAsPdfBasket_Click")
    End Sub

    ''' <summary>
    ''' A basket export is always merged into one PDF (blnMergeEmailsToOnePdf = True), using the
    ''' dialog's combine options, file name and destination. colBasketItems is cleared first, then
    ''' rebuilt keyed by each row's Name. A Name that is an existing file path becomes a file entry;
    ''' any other Name is taken as an email entry ID, with its account from column 6 (SubItems(5))
    ''' and its folder store ID from the row's Tag. If no combine option is checked,
    ''' intAttachmentType keeps its previous value. An empty basket or a cancelled dialog does
    ''' nothing.
    ''' </summary>
    Private Sub subBasketToPdf()

10:     On Error GoTo Err_Handler

20:     If mLicense.IsValidCall = False Then Exit Sub
30:
40:     'Reset basket items
50:
60:     colBasketItems.Clear()

        'Save the basket to one PDF
70:     If lvBasket.Items.Count > 0 Then

80:         Dim oPDFFrm As New fSaveAsPdfEmails
90:         oPDFFrm.blnBasketMode = True
100:        If oPDFFrm.ShowDialog() = DialogResult.OK Then

                'Add entries in Basket collection
                Dim sourceItem As sBasketItem
                ' Filled only for email rows, from the sixth column of the basket row.
                Dim strAccountName As String
                ' Taken from the row's Tag, which is converted implicitly from Object to String.
                Dim strFolderStoreID As String
                ' The row's Name serves as the entry ID for email rows and as the file path for
                ' file rows.
                Dim trEntryID As String

110:            Dim intMode As Integer = 0
120:            intMode = 1

130:            With oPDFFrm
140:                blnMergeEmailsToOnePdf = True
150:                If .optCombineNone.Checked = True Then
160:                    intAttachmentType = enPDFExportMode.None
170:                ElseIf .optCombineExtractAttachment.Checked = True Then
180:                    intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately
190:                ElseIf .optCombineEmbedAttachment.Checked = True Then
200:                    intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf
210:                ElseIf .optCombineAttachmentToPdf.Checked = True Then
220:                    intAttachmentType = enPDFExportMode.AttachmentToPdf
230:                End If

240:                strOnePdfName = .tbOnePdfName.Text
250:                strPdfDestinationFolder = .tbDestinationFolder.Text
260:            End With
270:
280:            WorkMode = eBatchMode.eBasketToPdf

290:            If lvBasket.Items.Count > 0 Then
                    'EntryID in Advanced mode
                    Dim fItem As ListViewItem
300:                For Each fItem In lvBasket.Items


310:                    If colBasketItems.ContainsKey(fItem.Name) = False Then
320:                        If My.Computer.FileSystem.FileExists(fItem.Name) = True Then
                                'Add file    
330:                            sourceItem = New sBasketItem
340:                            sourceItem.EntryIDOrFilePath = fItem.Name
350:                            colBasketItems.Add(fItem.Name, sourceItem)
360:                        Else
                                'Add email
370:                            strAccountName = fItem.SubItems(5).Text
380:                            strFolderStoreID = fItem.Tag
390:                            trEntryID = fItem.Name

                                'Add element
400:                            sourceItem = New sBasketItem
410:                            sourceItem.PstAccount = strAccountName
420:                            sourceItem.PstFolderStoreID = strFolderStoreID
430:                            sourceItem.EntryIDOrFilePath = trEntryID

440:                            colBasketItems.Add(fItem.Name, sourceItem)
450:                        End If
460:                    End If
470:                Next
480:            End If

                'Lets do the magic
490:            Me.Hide()
500:            frmOutlookAlert = New fProgress
510:            Dim dlgResultString As DialogResult

520:            dlgResultString = frmOutlookAlert.ShowDialog(Me)
530:            If dlgResultString = DialogResult.OK Then
540:                lblSearchInfo.Text = "Export of Emails to PDF files successfully completed!"
550:            End If
560:            Me.Show()

570:        End If
580:    End If

590:    Exit Sub

' Errors after Me.Hide would otherwise leave the main form invisible, so the handler shows it
' again after reporting.
Err_Handler:
600:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.subBasketToPdf")
    ' Show is called even when the error happened before Me.Hide, which is harmless for a form
    ' that is already visible.
    Me.Show()
    End Sub


    ''' <summary>
    ''' Passes Nothing for sender and e, so cmdOpen_Click must not rely on either argument.
    ''' </summary>
    Private Sub lblAddImapAccount_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblAddImapAccount.LinkClicked
        cmdOpen_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Reuses the Add button's handler with Nothing arguments; cbAdd_Click must not depend on
    ''' sender or e.
    ''' </summary>
    Private Sub lblAddFiles_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblAddFiles.LinkClicked
        cbAdd_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Only the Delete key acts, removing the selected basket rows through cbRemove_Click; all
    ''' other keys fall through with no effect.
    ''' </summary>
    Private Sub lvBasket_KeyDown(sender As Object, e As KeyEventArgs) Handles lvBasket.KeyDown
        'lvFiles_KeyDown
10:     On Error GoTo Err_Handler

20:     Select Case e.KeyCode
            ' cbRemove_Click has its own error handler, so a failure there is reported under that
            ' routine's name, not this one.
            Case Keys.Delete
170:            cbRemove_Click(Nothing, Nothing)
260:    End Select

270:    Exit Sub
' The reported routine name differs from this handler's name, so error logs will show that label
' instead.
Err_Handler:
280:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmMergePDFs.lvFiles_KeyDown")
    End Sub

    ''' <summary>
    ''' Marks this form as cancelled and hides it, then opens the batch form with a copy of the
    ''' current account tree and blocks until that form closes. Nothing in this routine shows this
    ''' form again afterwards. Setting DialogResult to Cancel is what a caller that opened this form
    ''' with ShowDialog would see as the outcome.
    ''' </summary>
    Private Sub cmdSimpleMode_Click(sender As Object, e As EventArgs) Handles cmdSimpleMode.Click
10:     On Error GoTo Err_Handler

20:     blnCancel = True
30:     DialogResult = DialogResult.Cancel
40:     Me.Hide()

50:     frmbatch = New frmBatchConvert
60:     Call frmbatch.CopyAccountsFromAdvancedMode(tvAccounts)
70:     frmbatch.ShowDialog()
80:     frmbatch = Nothing

90:     Exit Sub
' A failure after Me.Hide leaves this form hidden, because unlike the export handlers this handler
' does not call Me.Show.
Err_Handler:
100:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmMergePDFs.cmdSimpleMode_Click")
    End Sub

    ''' <summary>
    ''' An empty email list makes the button do nothing, with no message shown.
    ''' </summary>
    Private Sub cmdSaveAsPdfEmails_Click(sender As Object, e As EventArgs) Handles cmdSaveAsPdfEmails.Click
10:     On Error GoTo Err_Handler

20:     If lvEmails.Items.Count > 0 Then
30:         subSaveFolderToPdfFiles()
40:     End If
50:     Exit Sub

' Only errors from the call itself reach here; subSaveFolderToPdfFiles handles its own.
Err_Handler:
60:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileOI.cmdSaveAsPdfEmails_Click")
    End Sub

    ''' <summary>
    ''' Exports the chosen folder's emails. All three merge flags and four shared dictionaries are
    ''' reset first, so results from an earlier run cannot leak into this one. The PDF name is
    ''' prefilled from the last segment of ChosenPstFolderPath. cmbPDF index 0 means one PDF per
    ''' email and index 1 means merge into one file; any other index skips both branches, leaving
    ''' merging off and intAttachmentType unchanged. Example: index 1 with optCombineEmbedAttachment
    ''' checked gives blnMergeFolderToOnePdf = True and EmbedAttachmentToPdf. The current filter Sql
    ''' is handed to the progress form.
    ''' </summary>
    Private Sub subSaveFolderToPdfFiles()

10:     On Error GoTo Err_Handler

        ''=========================== THIS IS THE MAIN BIT OF THE PROGRAM ==========================

20:     If mLicense.IsValidCall = False Then Exit Sub

30:     blnMergeEmailsToOnePdf = False
40:     blnMergeFolderToOnePdf = False
50:     blnMergeMailboxToOnePdf = False

60:     dicFilesToBeEmbeddedToPdf.Clear()

70:     dicBookmarkNames.Clear()
80:     dicPdfsList.Clear()
90:     dicFolderItemsCount.Clear()

        '===================================================================================
        'Now ask about the Merge operation
110:    Dim oSaveAs As New fSaveAsPdfEmails
120:    oSaveAs.tbOnePdfName.Text = GetFolderNameFromPath(ChosenPstFolderPath)
130:    If oSaveAs.ShowDialog = DialogResult.OK Then

140:        Dim intMode As Integer = 0
150:        intMode = oSaveAs.cmbPDF.SelectedIndex
160:        With oSaveAs
170:            Select Case intMode
                    ' The options are tested in order and the first checked one wins; if none is
                    ' checked the type falls back to None, unlike case 1, which keeps the previous
                    ' value.
                    Case 0
                        'Normal
180:                    blnMergeFolderToOnePdf = False

190:                    If .optAttachmentToPdf.Checked = True Then
200:                        intAttachmentType = enPDFExportMode.AttachmentToPdf

210:                    ElseIf .optExtractAttachment.Checked = True Then
220:                        intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately

230:                    ElseIf .optEmbedAttachment.Checked = True Then
240:                        intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf

250:                    ElseIf .optCombineAttachmentsToOnePdf.Checked = True Then
260:                        intAttachmentType = enPDFExportMode.CombineAttachmentsToOnePdf

270:                    ElseIf .optCombineEmailAndAttachmentsToOnePdf.Checked = True Then
280:                        intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf

290:                    Else
300:                        intAttachmentType = enPDFExportMode.None
310:                    End If
320:
                    ' strOnePdfName is assigned only in this branch, so in case 0 it keeps
                    ' whatever value an earlier export left.
                    Case 1
                        'Merge to one file
330:                    blnMergeFolderToOnePdf = True

340:                    If .optCombineNone.Checked = True Then
350:                        intAttachmentType = enPDFExportMode.None

360:                    ElseIf .optCombineExtractAttachment.Checked = True Then
370:                        intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately

380:                    ElseIf .optCombineEmbedAttachment.Checked = True Then
390:                        intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf

400:                    ElseIf .optCombineAttachmentToPdf.Checked = True Then
410:                        intAttachmentType = enPDFExportMode.AttachmentToPdf
420:                    End If
430:                    strOnePdfName = .tbOnePdfName.Text
440:            End Select
450:            strPdfDestinationFolder = .tbDestinationFolder.Text
460:        End With


470:        WorkMode = eBatchMode.eBatchFolderToPDF

            'Lets do the magic
490:        Me.Hide()
500:        frmOutlookAlert = New fProgress
510:        frmOutlookAlert.SQL = Sql

520:        Dim dlgResultString As DialogResult
530:        dlgResultString = frmOutlookAlert.ShowDialog(Me)

540:        If dlgResultString = DialogResult.OK Then
550:            lblSearchInfo.Text = "Export of Emails to PDF files successfully completed on " & Now
560:        End If
570:        Me.Show()

580:    End If

        '===================================================================================

600:    Exit Sub

' Reports the failure under this routine's name, then restores the form that may have been hidden.
Err_Handler:
610:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.subSaveFolderToPdfFiles")
    ' Needed because the error can happen after Me.Hide, while the progress dialog is running.
    Me.Show()
    End Sub

    ''' <summary>
    ''' Has no handler of its own; subSavePstToPdfs catches its own errors and shows the form again.
    ''' </summary>
    Private Sub cmdSaveAsPdfFolders_Click(sender As Object, e As EventArgs) Handles cmdSaveAsPdfFolders.Click
        subSavePstToPdfs()
    End Sub

    ''' <summary>
    ''' Exports whole PST stores. Shared state is reset: colPSTs is emptied and colFoldersCollection
    ''' is dropped and rebuilt. After the dialog, each root node is added to colPSTs (Name to Tag).
    ''' ScanPSTNodes collects its checked descendants, and only stores with at least one checked
    ''' folder enter colFoldersCollection. Example: store A with Inbox and Sent checked plus store B
    ''' with nothing checked gives 2 entries in colPSTs and one in colFoldersCollection (A, 2
    ''' folders). If no store has a checked folder, a message is shown and the form never hides. Two
    ''' roots with the same Name make colPSTs.Add fail, which sends control to the error handler.
    ''' </summary>
    Private Sub subSavePstToPdfs()

10:     On Error GoTo Err_Handler

        'Print entire PST(s) to PDF(s)
20:     If mLicense.IsValidCall = False Then Exit Sub

30:     Dim strParm As String = ""

40:     colPSTs.Clear()
50:     If colFoldersCollection IsNot Nothing Then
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
            'Lets do the magic

170:        Dim oSaveAs As New fSaveAsPdfPst

180:        If oSaveAs.ShowDialog = DialogResult.OK Then

190:            Dim intMode As Integer = 0
200:            intMode = oSaveAs.cmbPDF.SelectedIndex
210:            With oSaveAs
220:                Select Case intMode
                        ' No merge flag is set here, so all three stay False from the reset above.
                        Case 0
                            'Normal
                            'Normal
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
360:
                        ' Reads the Folder-prefixed option set; if none is checked,
                        ' intAttachmentType keeps its previous value.
                        Case 1
                            'Merge folder to one file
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
470:
                        ' Merges each whole mailbox into one PDF using the Pst-prefixed options;
                        ' again no fallback when none is checked.
                        Case 2
                            'Merge mailbox to one file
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

                ''======================================================
                ''======================================================
610:            WorkMode = eBatchMode.eBatchPstToPDF

620:            Dim strPstKey As String = ""
630:            Dim colItems As Dictionary(Of String, String) = Nothing
640:            colFoldersCollection = New Dictionary(Of String, Dictionary(Of String, String))
650:            For Each oPSTNode As TreeNode In tvAccounts.Nodes
660:                strPstKey = oPSTNode.Name
                    'Add PST to list
670:                colPSTs.Add(strPstKey, oPSTNode.Tag)

680:                If oPSTNode.Nodes.Count > 0 Then
690:                    colItems = New Dictionary(Of String, String)
700:                    Call ScanPSTNodes(oPSTNode, colItems)
710:                    If colItems.Count > 0 Then
                            'For each account, add the related folder collection
720:                        colFoldersCollection.Add(strPstKey, colItems)
730:                    End If
740:                End If
750:            Next

760:            If colFoldersCollection.Count = 0 Then
                    'Nothing to do
770:                MsgBox("You have not checked any folders in the PST stores", MsgBoxStyle.Information, "PST 2 PDF Converter")
780:                Exit Sub
                End If

800:            Me.Hide()
810:            frmOutlookAlert = New fProgress
820:            frmOutlookAlert.SQL = strParm

830:            Dim dlgResultString As DialogResult
840:            dlgResultString = frmOutlookAlert.ShowDialog(Me)

850:            If dlgResultString = DialogResult.OK Then
860:                lblSearchInfo.Text = "Export of Emails to PDF files successfully completed on " & Now
870:            End If
880:            Me.Show()
890:        End If
            ''=========================== THIS IS THE MAIN BIT OF THE PROGRAM ==========================

900:    End If
910:    Exit Sub

' The "nothing checked" exit returns before Me.Hide, so only errors reach this Show call.
Err_Handler:
920:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOffice.subSavePstToPdfs")
    ' Restores the main form in case the failure came while it was hidden for the progress dialog.
    Me.Show()
    End Sub


    ''' <summary>
    ''' Walks the tree depth-first below objCurrentNode, whose own checked state is never examined.
    ''' Each checked node is keyed by the folder path parsed from its Tag, with the raw Tag as the
    ''' value; a repeated path keeps its first entry. It descends into children even when the parent
    ''' is unchecked, so a checked subfolder under an unchecked folder is still collected. Each
    ''' recursive call handles its own errors and returns normally, so one failure skips only the
    ''' remainder of that subtree and the caller gets a partial dictionary.
    ''' </summary>
    Private Sub ScanPSTNodes(ByVal objCurrentNode As TreeNode, ByRef colFolders As Dictionary(Of String, String))


10:     On Error GoTo Err_Handler
20:     Dim strFolderPath As String = ""
30:     For Each oSubNode As TreeNode In objCurrentNode.Nodes

40:         If oSubNode.Checked = True Then
50:             strFolderPath = GetPstFolderPathFromTag(oSubNode.Tag) ' Save folderpath instead of ID
60:             If colFolders.ContainsKey(strFolderPath) = False Then
70:                 colFolders.Add(strFolderPath, oSubNode.Tag)  'Keep ID for reference
80:             End If
90:         End If
100:        If oSubNode.Nodes.Count > 0 Then
110:            Call ScanPSTNodes(oSubNode, colFolders)
120:        End If
130:    Next

140:    Exit Sub

' Reports and returns without raising, so the caller continues with whatever was collected.
Err_Handler:
150:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOffice.ScanPSTNodes")
    End Sub

    ''' <summary>
    ''' Rebuilds this form's account tree from the simple-mode tree, and only when at least one PST
    ''' session is open; otherwise the tree is left cleared and the panels stay unchanged. il16 is
    ''' attached before nodes are copied in. A non-empty Sql filter is shown as applied and
    ''' re-applied to the copied tree. The open-store count is shown in both labels.
    ''' </summary>
    Public Sub CopyAccountsFromSimpleMode(ByVal tvAccountsSimple As TreeView)

10:     On Error GoTo Err_Handler

20:     tvAccounts.Nodes.Clear()
30:     tvAccounts.ImageList = il16

40:     If objRdoSessionCollection.Count > 0 Then
50:         Call CopyTreeNodes(tvAccountsSimple, tvAccounts)
60:         lblPSTsOpened.Text = "PST Accounts: " & objRdoSessionCollection.Count
70:         lblAccountsList.Text = "PST Files (" & objRdoSessionCollection.Count & ")"
80:         If Sql <> "" Then
90:             cbFilterPst.Image = il16.Images("filter_applied")
100:            lblFilter.Text = CONST_FILTER_APPLIED
110:            Call ApplyFilterToTreeView()
120:        End If
130:        cbFilterPst.Enabled = True
140:        cbRemoveFilter.Enabled = True
150:        cmdClosePst.Enabled = True
160:        pAccountsInfo.Visible = False
170:        tvAccounts.Visible = True
180:    End If
190:    Exit Sub

' On failure the tree may be partly filled and the panels may not have been switched.
Err_Handler:
200:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.CopyAccountsFromSimpleMode")
    End Sub

    ''' <summary>
    ''' Closes the PST store that holds the selected node. For a child node, the file path is read
    ''' from its Tag and the node is replaced by its root, so the whole store subtree is removed; a
    ''' root node's Name is itself the path. Example: selecting Inbox under one of two open stores
    ''' removes that store's tree, leaving a count of 1. If the path is empty, the node is still
    ''' removed but no session is dropped. The email list and folder label are cleared, since they
    ''' may belong to the closed store.
    ''' </summary>
    Private Sub cmdClosePst_Click(sender As Object, e As EventArgs) Handles cmdClosePst.Click
10:     On Error GoTo Err_Handler

20:     Dim trNodeToRemove As TreeNode = Nothing
30:     Dim strPstFilePath As String = ""
40:     trNodeToRemove = tvAccounts.SelectedNode
50:     If trNodeToRemove IsNot Nothing Then
60:         If trNodeToRemove.Parent IsNot Nothing Then
70:             strPstFilePath = GetPstFilePathFromTag(trNodeToRemove.Tag)
80:             trNodeToRemove = FindRootNode(trNodeToRemove)
90:         Else
100:            strPstFilePath = trNodeToRemove.Name
110:        End If

120:        If strPstFilePath <> "" Then
                'Release function
130:            objRdoSession = objRdoSessionCollection.Item(strPstFilePath)
140:            objRdoSession = Nothing
150:            objRdoSessionCollection.Remove(strPstFilePath)
160:        End If
170:        trNodeToRemove.Remove()

180:        lblPSTsOpened.Text = "PST Accounts: " & objRdoSessionCollection.Count
190:        lblAccountsList.Text = "PST files (" & objRdoSessionCollection.Count & ")"

200:        lvEmails.Items.Clear()
210:        lblFolderName.Text = ""
220:    End If

230:    If objRdoSessionCollection.Count = 0 Then
240:        cmdClosePst.Enabled = False
250:    End If
260:    trNodeToRemove = Nothing
270:    Exit Sub

' An error before trNodeToRemove.Remove() leaves the tree and labels unchanged.
Err_Handler:
280:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cmdClosePst_Click")
    End Sub

    ''' <summary>
    ''' Parses the selected node's Tag into the four shared Chosen* values before calling the folder
    ''' export. The order matters because subSaveFolderToPdfFiles reads ChosenPstFolderPath to
    ''' prefill the PDF name. With no node selected nothing happens.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
10:     On Error GoTo Err_Handler

20:     Dim trNodeToConvert As TreeNode = Nothing
30:     trNodeToConvert = tvAccounts.SelectedNode
40:     If trNodeToConvert IsNot Nothing Then
50:         ChosenPstFilePath = GetPstFilePathFromTag(trNodeToConvert.Tag)
60:         ChosenPstFolderPath = GetPstFolderPathFromTag(trNodeToConvert.Tag)
70:         ChosenPstFolderStoreID = GetPstFolderStoreIDFromTag(trNodeToConvert.Tag)
80:         ChosenPstFolderEntryID = GetPstFolderEntryIDFromTag(trNodeToConvert.Tag)
90:         Call subSaveFolderToPdfFiles()
100:    End If

110:    trNodeToConvert = Nothing

120:    Exit Sub

' Errors inside subSaveFolderToPdfFiles are handled there, so this reports only failures in
' parsing the Tag.
Err_Handler:
130:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.ToolStripMenuItem1_Click")
    End Sub
End Class
