' Manages the filter on the account and folder tree, paging through the emails listed for a
' folder, and export of one selected email to PDF on the main form. The filter dialog's fields go
' into enFilterData and GetSQL turns them into the shared Sql string. ApplyFilterToTreeView then
' walks each account node, switches objRdoSession to that account and recursively relabels its
' folders with match counts. The page buttons all go through NavigateToPage, whose Navigate
' routines move intCurrentPage within 1..intTotalPages, reload the list through
' ListEmailsFromFolderPage and set the buttons for the new position. Export stores its choices in
' shared fields (intAttachmentType, the merge flags, WorkMode), clears shared dictionaries, then
' shows fProgress modally while the main form is hidden.
Partial Public Class fMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the filter dialog and applies or removes the filter on the folders
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub cbFilterPst_Click(sender As Object, e As EventArgs) Handles cbFilterPst.Click

10:     On Error GoTo Err_Handler

20:     Dim frm As New frmFilters

40:     frm.setCaptions()

        ' Keeps the dialog's outcome so OK (apply a new filter) and Abort (remove the filter) can
        ' be told apart; any other result, such as Cancel, leaves the current filter, labels and
        ' tint as they were.
        Dim result As DialogResult

50:     With frm
            '   check if there is a filter, and then display it's options
60:         .tbKeywords.Text = enFilterData.fKeyword
70:         .cmbIn.SelectedIndex = enFilterData.fIn
80:         .tbFrom.Text = enFilterData.fFrom
90:         .tbTo.Text = enFilterData.fTo
100:        .cmbTime.Text = enFilterData.fTime
110:        .cmbTimeValue.Text = enFilterData.fTimeValue

120:        If IsValidDate(enFilterData.dteStartDate) Then
130:            .dtStart.Value = fNZ(enFilterData.dteStartDate, vbDate)
            End If

150:        If IsValidDate(enFilterData.dteEndDate) Then
160:            .dtEnd.Value = fNZ(enFilterData.dteEndDate, vbDate)
            End If

        End With

190:    result = frm.ShowDialog()

        'display dialog, proceed with user command if OK
200:    If result = Windows.Forms.DialogResult.OK Then

210:        enFilterData = Nothing

220:        With frm
                'fill in the form 
230:            enFilterData.fKeyword = .tbKeywords.Text
240:            enFilterData.fIn = .cmbIn.SelectedIndex
250:            enFilterData.fFrom = .tbFrom.Text
260:            enFilterData.fTo = .tbTo.Text
270:            enFilterData.fTime = .cmbTime.Text
280:            enFilterData.fTimeValue = .cmbTimeValue.Text
290:            enFilterData.dteStartDate = .dtStart.Value
300:            enFilterData.dteEndDate = .dtEnd.Value
            End With

320:        Sql = GetSQL()

            'change filter icon
330:        cbFilterPst.Image = il16.Images("filter_applied")

            'label with the filters applied
340:        lblFilter.Text = CONST_FILTER_APPLIED

            'apply the filter to the folders in the treeview
350:        ApplyFilterToTreeView()

        ElseIf result = Windows.Forms.DialogResult.Abort Then

370:        RemoveFilter()

        End If

        ' Reached on both the OK and Abort paths; a form shown with ShowDialog is not disposed
        ' when it closes, so it is released here.
        frm.Dispose()
390:    frm = Nothing
400:    Exit Sub

' Any runtime error above jumps here; Erl() returns the numeric label of the failing line, so the
' report names the exact step.
Err_Handler:
410:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmShellOptions.cbFilterPst_Click")
    End Sub

    ''' <summary>
    ''' Root nodes are accounts whose Name is the key into objRdoSessionCollection. Each one becomes
    ''' the current objRdoSession before its folders are relabelled, because
    ''' ApplyFilterToTreeViewChild resolves folder paths through that shared session. After the
    ''' walk, the selected node's emails are listed again under the new Sql, and the tree is tinted
    ''' Honeydew while a filter is active and White when Sql is empty.
    ''' </summary>
    Private Sub ApplyFilterToTreeView()

10:     On Error GoTo Err_Handler

20:     Dim strName As String = ""
30:     Dim i As Integer = 0

60:     If tvAccounts.Nodes.Count > 0 Then

70:         For Each objNode As TreeNode In tvAccounts.Nodes
80:             i = i + 1

100:            strName = objNode.Name

                'change the current session object from the session collection
110:            objRdoSession = objRdoSessionCollection(strName)

120:            If objNode.Nodes.Count > 0 Then
130:                ApplyFilterToTreeViewChild(objNode)
                End If
            Next

        End If

170:    If tvAccounts.SelectedNode IsNot Nothing Then
180:        ListEmailsInLV(tvAccounts.SelectedNode)
        End If

200:    If Sql = "" Then
210:        tvAccounts.BackColor = Color.White
        Else
230:        tvAccounts.BackColor = Color.Honeydew
        End If

260:    Exit Sub

' An error here ends the walk, so accounts not yet reached keep their previous labels and the
' relisting and tint steps are skipped.
Err_Handler:
270:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmShellOptions.ApplyFilterToTreeView")

    End Sub

    ''' <summary>
    ''' Depth-first recursion over every descendant folder node. Each node's Tag is turned into a
    ''' folder path and resolved in the current objRdoSession. With a filter, the label shows
    ''' matching over total: a folder named Inbox holding 120 items, of which 7 pass
    ''' Items.Restrict(Sql), reads "Inbox (7/120)"; without a filter it reads "Inbox (120)". When a
    ''' path resolves to Nothing, the label is left unchanged, but the node's children are still
    ''' visited.
    ''' </summary>
    Private Sub ApplyFilterToTreeViewChild(objNodeParent As TreeNode)

10:     On Error GoTo Err_Handler

20:     Dim strName As String = ""
30:     Dim objRDOFolder = Nothing
40:     Dim objMapiItems = Nothing
50:     Dim intTotalEntries As Integer = 0
60:     Dim intNumberEntries As Integer = 0

70:     For Each objNode As TreeNode In objNodeParent.Nodes

80:         strName = GetPstFolderPathFromTag(objNode.Tag)

90:         objRDOFolder = objRdoSession.GetFolderFromPath(strName)

100:        If objRDOFolder IsNot Nothing Then

110:            intNumberEntries = objRDOFolder.Items.Count

120:            If Sql <> "" Then

130:                objMapiItems = objRDOFolder.Items.Restrict(Sql)

140:                intTotalEntries = objMapiItems.Count

150:                objNode.Text = objRDOFolder.Name & " (" & intTotalEntries & "/" & intNumberEntries & ")"
                Else

170:                objNode.Text = objRDOFolder.Name & " (" & intNumberEntries & ")"
                End If
            End If

            ' Drops the reference before descending; the recursive call works with its own local
            ' variable.
            objRDOFolder = Nothing

200:        If objNode.Nodes.Count > 0 Then
210:            ApplyFilterToTreeViewChild(objNode)
            End If
        Next

240:    objRDOFolder = Nothing

250:    Exit Sub

' Because the error is handled at this level, this call returns normally and the calling level
' carries on with its next sibling node.
Err_Handler:
260:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmShellOptions.ApplyFilterToTreeViewChild")

    End Sub

    ''' <summary>
    ''' Sql and enFilterData are cleared before ApplyFilterToTreeView runs, because that method
    ''' reads Sql to choose the label format and tint; with the order reversed, the old filter would
    ''' be applied again.
    ''' </summary>
    Private Sub RemoveFilter()

10:     On Error GoTo Err_Handler

20:     Sql = ""
30:     enFilterData = Nothing

40:     lblFilter.Text = CONST_NO_FILTER
50:     cbFilterPst.Image = il16.Images("filter")

60:     ApplyFilterToTreeView()

70:     Exit Sub

Err_Handler:
80:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmShellOptions.cbRemoveFilter_Click")

    End Sub

    ''' <summary>
    ''' Same effect as choosing Abort in the filter dialog.
    ''' </summary>
    Private Sub cbRemoveFilter_Click(sender As Object, e As EventArgs) Handles cbRemoveFilter.Click
        RemoveFilter()
    End Sub

    Private Sub tvFolders_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvAccounts.AfterCheck
        ' Setting Checked on a child raises AfterCheck again for that child, so the cascade is
        ' re-entered from each child; the final state is the same, with every descendant matching
        ' the node the user clicked.
        CheckChildNodes(e.Node)
    End Sub

    ''' <summary>
    ''' Copies the parent's checked state to every descendant, depth first.
    ''' </summary>
    Private Sub CheckChildNodes(objParentNode As TreeNode)

10:     On Error GoTo Err_Handler

20:     For Each objChildNode As TreeNode In objParentNode.Nodes
30:         objChildNode.Checked = objParentNode.Checked

40:         If objChildNode.Nodes.Count > 0 Then
50:             CheckChildNodes(objChildNode)
            End If
        Next

80:     Exit Sub

Err_Handler:
90:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.CheckChildNodes")
    End Sub

#Region "ALL CONTROLS IN NAVIGATION FRAME ARE HERE"

    ''' <summary>
    ''' Enables everything, and basket export when the basket holds items. Callers then switch off
    ''' the buttons that do not apply to the current page.
    ''' </summary>
    Private Sub EnableAllNavigationButtons()

        cbFirst.Enabled = True
        cbPrevious.Enabled = True
        cbNext.Enabled = True
        cbLast.Enabled = True

        cbFilterPst.Enabled = True
        cbRemoveFilter.Enabled = True

        cmdSaveAsPdfFolders.Enabled = True
        cmdSaveAsPdfEmails.Enabled = True
        cmdSaveAsPdfBasket.Enabled = (lvBasket.Items.Count > 0)

    End Sub

    ''' <summary>
    ''' Called before each page load so that navigation, filtering and export are locked while
    ''' ListEmailsFromFolderPage runs. It also clears tbPages, which the caller refills with that
    ''' function's result.
    ''' </summary>
    Private Sub DisableAllNavigationButtons()

10:     On Error GoTo Err_Handler

20:     cbFirst.Enabled = False
30:     cbPrevious.Enabled = False
40:     cbNext.Enabled = False
50:     cbLast.Enabled = False

60:     tbPages.Text = ""

70:     cbFilterPst.Enabled = False
80:     cbRemoveFilter.Enabled = False

90:     cmdSaveAsPdfFolders.Enabled = False
100:    cmdSaveAsPdfEmails.Enabled = False
110:    cmdSaveAsPdfBasket.Enabled = False

120:    Exit Sub

Err_Handler:
130:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.DisableAllNavigationButtons")

    End Sub

    ''' <summary>
    ''' Sets the buttons for the first page of a newly listed folder. First and Previous are always
    ''' off, and Next and Last are on only when there is more than one page. Basket export is only
    ''' ever switched on when the basket holds items.
    ''' </summary>
    Private Sub InitializeNavigationButtons()

10:     On Error GoTo Err_Handler

20:     cbFilterPst.Enabled = True
30:     cbRemoveFilter.Enabled = True

40:     cmdSaveAsPdfEmails.Enabled = True
50:     cmdSaveAsPdfFolders.Enabled = True

60:     If lvBasket.Items.Count > 0 Then
70:         cmdSaveAsPdfBasket.Enabled = True
        End If


90:     If intTotalPages <= 1 Then
100:        cbNext.Enabled = False
110:        cbLast.Enabled = False
120:        cbPrevious.Enabled = False
130:        cbFirst.Enabled = False

        Else
150:        EnableAllNavigationButtons()
160:        cbFirst.Enabled = False
170:        cbPrevious.Enabled = False

        End If
190:    Exit Sub

Err_Handler:
200:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.InitializeNavigationButtons")

    End Sub

    ''' <summary>
    ''' Hides the email list behind the folder info panel and clears it, then dispatches to one
    ''' Navigate routine. Each routine changes the page only when the move is possible. Afterwards
    ''' the list is shown again and, if a column was sorted earlier, lvwBooks_Load is run again so
    ''' the new page appears in that column's order.
    ''' </summary>
    Private Sub NavigateToPage(NavigateButton As eNavigate)

10:     On Error GoTo Err_Handler

20:     lblLoading.Text = ""
30:     lblPercentage.Text = ""

40:     pb.Visible = False

50:     lvEmails.Visible = False
60:     pFolderInfo.Visible = True

70:     lvEmails.Items.Clear()

80:     Select Case NavigateButton
            ' In each case the status text is set first and the matching Navigate routine is
            ' called after it.
            Case eNavigate.FirstPage
100:            lblStatusInfo.Text = "Please wait... Displaying the first " & PACKET_BATCH_SIZE & " emails of the selected folder"
90:             NavigateFirst()
            Case eNavigate.PreviousPage
130:            lblStatusInfo.Text = "Please wait... Displaying the previous " & PACKET_BATCH_SIZE & " emails of the selected folder"
120:            NavigatePrevious()
            Case eNavigate.NextPage
160:            lblStatusInfo.Text = "Please wait... Displaying the next " & PACKET_BATCH_SIZE & " emails of the selected folder"
150:            NavigateNext()
            ' The last page can hold fewer than PACKET_BATCH_SIZE emails, hence the "or remaining"
            ' wording.
            Case eNavigate.LastPage
190:            lblStatusInfo.Text = "Please wait... Displaying the last " & PACKET_BATCH_SIZE & " or remaining emails of the selected folder"
180:            NavigateLast()
        End Select

210:    pb.Visible = False

220:    lvEmails.Visible = True
230:    pFolderInfo.Visible = False

320:    If m_SortingColumn IsNot Nothing Then
330:        lvwBooks_Load(lvEmails, m_SortingColumn, m_SortingColumn.Index)
        End If

240:    Exit Sub

Err_Handler:

250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.BackgroundWorker2_DoWork")
    End Sub

    ''' <summary>
    ''' Runs only when a later page exists. Because the new page is at least 2, First and Previous
    ''' stay on from EnableAllNavigationButtons. Example: intTotalPages 3, intCurrentPage 2 becomes
    ''' 3, so Next and Last are turned off.
    ''' </summary>
    Private Sub NavigateNext()

10:     On Error GoTo Err_Handler

20:     If intCurrentPage < intTotalPages Then
60:         DisableAllNavigationButtons()

70:         intCurrentPage = intCurrentPage + 1
            ' The page box shows whatever text ListEmailsFromFolderPage returns for the page it
            ' loaded.
            tbPages.Text = ListEmailsFromFolderPage(intCurrentPage)

140:        EnableAllNavigationButtons()

150:        If intCurrentPage = intTotalPages Then
160:            cbNext.Enabled = False
170:            cbLast.Enabled = False
            Else
190:            cbNext.Enabled = True
200:            cbLast.Enabled = True
            End If

        End If

230:    Exit Sub

Err_Handler:
240:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cbNext_Click")
    End Sub

    Private Sub cbLast_Click(sender As Object, e As EventArgs) Handles cbLast.Click

10:     On Error GoTo Err_Handler

20:     NavigateToPage(eNavigate.LastPage)

30:     Exit Sub

Err_Handler:
40:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cbLast_Click")

    End Sub
    ''' <summary>
    ''' Jumps straight to intTotalPages and does nothing when already there; for example, with a
    ''' single page and intCurrentPage 1, no reload happens. After a jump the page is the last and
    ''' is not the first, so Next and Last go off and First and Previous go on.
    ''' </summary>
    Private Sub NavigateLast()

10:     On Error GoTo Err_Handler

20:     If intCurrentPage <> intTotalPages Then
30:         DisableAllNavigationButtons()

40:         intCurrentPage = intTotalPages
50:         tbPages.Text = ListEmailsFromFolderPage(intCurrentPage)

60:         EnableAllNavigationButtons()

70:         cbNext.Enabled = False
80:         cbLast.Enabled = False
90:         cbPrevious.Enabled = True
100:        cbFirst.Enabled = True
        End If
120:    Exit Sub

Err_Handler:
130:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cbLast_Click")
    End Sub

    Private Sub cbPrevious_Click(sender As Object, e As EventArgs) Handles cbPrevious.Click

10:     On Error GoTo Err_Handler

20:     NavigateToPage(eNavigate.PreviousPage)


30:     Exit Sub

Err_Handler:
40:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cbPrevious_Click")

    End Sub
    ''' <summary>
    ''' Runs only from page 2 upward. Trace with intTotalPages 3: going from page 2 to page 1 takes
    ''' the inner branch and turns First and Previous off, while Next and Last stay on from
    ''' EnableAllNavigationButtons. Going from page 3 to page 2 turns First and Previous on.
    ''' </summary>
    Private Sub NavigatePrevious()

10:     On Error GoTo Err_Handler

20:     If intCurrentPage > 1 Then

30:         DisableAllNavigationButtons()

40:         intCurrentPage = intCurrentPage - 1

50:         tbPages.Text = ListEmailsFromFolderPage(intCurrentPage)

60:         EnableAllNavigationButtons()

70:         If intCurrentPage = intTotalPages Then
80:             cbNext.Enabled = False
90:             cbLast.Enabled = False
            Else
                ' Reached only when the new page is not the last one.
                If intCurrentPage = 1 Then
110:                cbFirst.Enabled = False
120:                cbPrevious.Enabled = False
                Else
140:                cbFirst.Enabled = True
150:                cbPrevious.Enabled = True
                End If
            End If
        End If

180:    Exit Sub

Err_Handler:
190:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cbPrevious_Click")

    End Sub

    Private Sub cbFirst_Click(sender As Object, e As EventArgs) Handles cbFirst.Click

10:     On Error GoTo Err_Handler

20:     NavigateToPage(eNavigate.FirstPage)

30:     Exit Sub

Err_Handler:
40:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cbFirst_Click")

    End Sub

    ''' <summary>
    ''' Has no handler of its own; errors raised during the move are handled inside NavigateToPage
    ''' and the Navigate routine.
    ''' </summary>
    Private Sub cbNext_Click(sender As Object, e As EventArgs) Handles cbNext.Click
        NavigateToPage(eNavigate.NextPage)
    End Sub

    ''' <summary>
    ''' Resets to page 1 unless already there. First and Previous are always turned off, and Next
    ''' and Last are set on explicitly when more than one page exists.
    ''' </summary>
    Private Sub NavigateFirst()

10:     On Error GoTo Err_Handler

20:     If intCurrentPage <> 1 Then

30:         DisableAllNavigationButtons()

40:         intCurrentPage = 1

50:         tbPages.Text = ListEmailsFromFolderPage(intCurrentPage)

60:         EnableAllNavigationButtons()

70:         cbFirst.Enabled = False
80:         cbPrevious.Enabled = False

90:         If intTotalPages > 1 Then
100:            cbNext.Enabled = True
110:            cbLast.Enabled = True
            End If
        End If

140:    Exit Sub

Err_Handler:
150:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.cbFirst_Click")
    End Sub

#End Region

#Region "PDF and HTML SECTION HERE"


    ''' <summary>
    ''' Returns without action when nothing is selected. A single selected email goes through the
    ''' options dialog and a save prompt; several go to subSaveEmailsToPdfs.
    ''' </summary>
    Private Sub SaveAsPDFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAsPDFToolStripMenuItem.Click

10:     On Error GoTo Err_Handler

20:     If lvEmails.SelectedItems Is Nothing Then Exit Sub
30:     If lvEmails.SelectedItems.Count = 0 Then Exit Sub

        'called by clicking on a menu option item
40:     If lvEmails.SelectedItems.Count = 1 Then

50:         Dim objEmailItem As ListViewItem = Nothing
60:         objEmailItem = lvEmails.SelectedItems(0)

70:         subSaveEmailToPdf(objEmailItem)
        Else
90:         subSaveEmailsToPdfs()
        End If

110:    Exit Sub

Err_Handler:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.SaveAsPDFToolStripMenuItem_Click")

    End Sub

    ''' <summary>
    ''' Returns early when IsValidCall reports False. On OK, the dialog's option buttons are mapped
    ''' to the shared intAttachmentType: the first checked option in the order tested wins, and None
    ''' applies when none is checked. On Cancel, intAttachmentType is left as it was and nothing is
    ''' exported.
    ''' </summary>
    Private Sub subSaveEmailToPdf(objItem As ListViewItem)

10:     On Error GoTo Err_Handler

20:     If IsValidCall() = False Then Exit Sub

30:     Dim frm As New fSaveAsPdfEmail

40:     If frm.ShowDialog() = DialogResult.OK Then
50:         With frm
60:             blnMergeEmailsToOnePdf = False

70:             If .optAttachmentToPdf.Checked Then
80:                 intAttachmentType = enPDFExportMode.AttachmentToPdf
                ElseIf .optExtractAttachment.Checked Then
100:                intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately
                ElseIf .optEmbedAttachment.Checked Then
120:                intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf
                ElseIf .optCombineAttachmentsToOnePdf.Checked Then
140:                intAttachmentType = enPDFExportMode.CombineAttachmentsToOnePdf
                ElseIf .optCombineEmailAndAttachmentsToOnePdf.Checked Then
160:                intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf
                Else
180:                intAttachmentType = enPDFExportMode.None
                End If
            End With

210:        SaveEmailToPdf(objItem)

        End If

230:    Exit Sub

Err_Handler:
240:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.subSaveEmailToPdf")

    End Sub


    ''' <summary>
    ''' Resets the three merge flags and clears four shared dictionaries so that no state from an
    ''' earlier export carries into this one. The entry id comes from the item's Tag, and
    ''' GetSelectedEmailMessageFromListView sets objSelectedEmail from it. An empty path from the
    ''' save prompt means cancel. Otherwise the path is stripped of its extension, shortened by
    ''' GetFileName250characters, stripped of a trailing slash and given ".pdf", then passed through
    ''' GetFileNamePathWithoutOverwriting. WorkMode is set to single-email before fProgress is shown
    ''' modally with this form as owner, while this form is hidden.
    ''' </summary>
    Private Sub SaveEmailToPdf(objItem As ListViewItem)

10:     On Error GoTo Err_Handler

20:     blnMergeEmailsToOnePdf = False
30:     blnMergeFolderToOnePdf = False
40:     blnMergeMailboxToOnePdf = False

50:     dicFilesToBeEmbeddedToPdf.Clear()
60:     dicBookmarkNames.Clear()
70:     dicPdfsList.Clear()
80:     dicFolderItemsCount.Clear()

90:     Dim strEntryId As String = ""

120:    If objItem IsNot Nothing Then
130:        strEntryId = objItem.Tag
140:        Call GetSelectedEmailMessageFromListView(objItem.Name, strEntryId)

150:        If objSelectedEmail Is Nothing Then Exit Sub

160:        If objSelectedEmail IsNot Nothing Then
170:            strOutputEmailPdfFile = Trim(AskForFilePathToSave(GetDefaultNameForDocument(objSelectedEmail)))

180:            If strOutputEmailPdfFile <> "" Then

190:                strOutputEmailPdfFile = GetFilePathWithoutExtension(strOutputEmailPdfFile)

200:                strOutputEmailPdfFile = GetFileName250characters(strOutputEmailPdfFile)

210:                strOutputEmailPdfFile = fncClearEndSlash(strOutputEmailPdfFile) & ".pdf"

220:                strOutputEmailPdfFile = GetFileNamePathWithoutOverwriting(strOutputEmailPdfFile)

230:                WorkMode = eBatchMode.eSingleEmailToPDF

240:                Me.Hide()

250:                frmOutlookAlert = New fProgress
260:                frmOutlookAlert.lblPST.Text = "Saving Email to PDF"
270:                frmOutlookAlert.lblStatusParent.Text = objSelectedEmail.Subject

290:                Dim dlgResult As DialogResult = frmOutlookAlert.ShowDialog(Me)

300:                If dlgResult = Windows.Forms.DialogResult.OK Then
310:                    lblSearchInfo.Text = "Export of Email to PDF files successfully completed on " & Now()
                    End If

330:                MyBase.Show()
                End If
            End If
        End If

380:    Exit Sub

Err_Handler:
390:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.SaveEmailToPdf")
    ' The error may occur while the form is hidden, so the handler shows it again as well.
    MyBase.Show()

    End Sub

#End Region

End Class
