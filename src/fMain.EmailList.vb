' Handles the main form's email list: clicking a folder node loads that folder's emails, clicking
' column headers sorts them, items can be reordered by dragging, and checked emails can be
' exported to PDF. A node click splits the node's Tag into PST file path, folder path, store ID
' and entry ID, and stores them in the Chosen* fields before ListEmailsInLV fills lvEmails.
' Sorting state lives in m_SortingColumn and the ListViewItemSorter, and reloading the list
' depends on tvAccounts.SelectedNode. Dragging uses MouseDownPos, hitItem and blnFromInbox
' together. Batch export clears and refills the shared flags, dictionaries and colItems before the
' progress dialog runs.
Imports System
Imports System.Drawing.Imaging


Partial Public Class fMain
  Inherits System.Windows.Forms.Form

#Region "Drag and Drop"
#End Region

#Region "Folder Data Loading"

  ''' <summary>
  ''' Clicking the node that is already loaded exits early, because nodes are compared by Name, so
  ''' the list is not rebuilt. The Chosen* fields and objSelectedNode are set before ListEmailsInLV
  ''' runs, so the loader can read the new folder. The list is hidden and the info panel shown while
  ''' loading, then the two are swapped back.
  ''' </summary>
  Private Sub tvAccounts_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvAccounts.NodeMouseClick
10: On Error GoTo Err_Handler
20: If Not objSelectedNode Is Nothing Then
30:   If objSelectedNode.Name = e.Node.Name Then
        Exit Sub
      End If
40: End If
50: tvAccounts.SelectedNode = e.Node
60: setSelectedNodeImage(e.Node)
70: Dim strTagInfo As String = ""
80: strTagInfo = e.Node.Tag

90: ChosenPstFilePath = GetPstFilePathFromTag(strTagInfo)
100: ChosenPstFolderPath = GetPstFolderPathFromTag(strTagInfo)
110: ChosenPstFolderStoreID = GetPstFolderStoreIDFromTag(strTagInfo)
120: ChosenPstFolderEntryID = GetPstFolderEntryIDFromTag(strTagInfo)
130: objSelectedNode = e.Node
140: lblLoading.Text = ""
150: lblPercentage.Text = ""
160: lblSearchInfo.Text = "Tip: Double-click an email to preview the content"
170: pb.Value = 0
180: pb.Visible = False
190: lvEmails.Visible = False
200: pFolderInfo.Visible = True
210: lvEmails.Items.Clear()
220: ListEmailsInLV(e.Node)
230: pb.Visible = False
240: lvEmails.Visible = True
250: pFolderInfo.Visible = False

260: Exit Sub

Err_Handler:
270: subGlobalErrorHandler(Err.Description, Err.Number, Erl, "FileOI.tvAccounts_AfterSelect")
  End Sub

  Private Sub tvAccounts_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvAccounts.AfterSelect

  End Sub

  ''' <summary>
  ''' When column sorting is allowed, the current sort column and the clicked index go to
  ''' lvwBooks_ColumnClick. When it is not allowed, a sort left from earlier is cleared and the list
  ''' reloaded. With no earlier sort, the click does nothing.
  ''' </summary>
  Private Sub lvEmails_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles lvEmails.ColumnClick
10: On Error GoTo Err_Handler
20: If objGlobalSettings.intAllowColumnSorting Then
30:   lvwBooks_ColumnClick(lvEmails, m_SortingColumn, e.Column)
40: Else
50:   If m_SortingColumn IsNot Nothing Then
60:     ResetColumnSorting()
70:   End If
80: End If

90: Exit Sub

Err_Handler:
100: subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MSOffice.lvEmails_ColumnClick")
  End Sub
  Private Sub lvEmails_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvEmails.SelectedIndexChanged
  End Sub

#End Region

#Region "Column Sorting"

  ''' <summary>
  ''' A right-click is hit-tested at the pointer. Blank space in the list opens the header menu, and
  ''' a click on a row opens the email menu at the same point.
  ''' </summary>
  Private Sub lvEmails_MouseUp(sender As Object, e As MouseEventArgs) Handles lvEmails.MouseUp
    If e.Button = MouseButtons.Right Then
      Dim info As ListViewHitTestInfo = lvEmails.HitTest(e.Location)
      If info.Item Is Nothing Then
        cmsHeader.Show(lvEmails, e.Location)
      Else
        If info.Item IsNot Nothing Then
          cmsEmails.Show(lvEmails, e.Location)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Removes the "&gt; " or "&lt; " direction marker from the sorted column's header text, so "&gt;
  ''' Subject" becomes "Subject". It then forgets that column and, unless told not to, reloads the
  ''' selected folder so rows return to their loaded order.
  ''' </summary>
  Private Sub ResetColumnSorting(Optional blnRefreshListing As Boolean = True)
10: On Error GoTo Err_Handler
20: If m_SortingColumn IsNot Nothing Then
30:   m_SortingColumn.Text = Replace(m_SortingColumn.Text, "> ", "")
40:   m_SortingColumn.Text = Replace(m_SortingColumn.Text, "< ", "")
50: End If
60: m_SortingColumn = Nothing
    ' With the sorter gone, the ListView stops re-sorting when items are added, so the reload
    ' keeps the loader's order.
    lvEmails.ListViewItemSorter = Nothing
    ' When the caller passes False, only the header marker and the sorter are cleared. The rows
    ' stay as they are.
    If blnRefreshListing Then
70:   If tvAccounts.SelectedNode IsNot Nothing Then
80:     ListEmailsInLV(tvAccounts.SelectedNode)
90:   End If
    End If

100: Exit Sub

Err_Handler:
110: subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MSOffice.ResetColumnSorting")
  End Sub

  ''' <summary>
  ''' Both menu items reset sorting with a reload.
  ''' </summary>
  Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
    ResetColumnSorting()
  End Sub

  Private Sub ResetColumnToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResetColumnToolStripMenuItem.Click
    ResetColumnSorting()
  End Sub

#End Region
#Region "Drag & Drop Event Handlers"
  ''' <summary>
  ''' Shell file drops always show Copy. Any other data format sets no effect, so the list refuses
  ''' that drop.
  ''' </summary>
  Private Sub lvFiles_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvEmails.DragEnter
10: On Error GoTo Err_Handler
20: If e.Data.GetDataPresent(DataFormats.FileDrop) Then
30:   e.Effect = DragDropEffects.Copy
40: ElseIf e.Data.GetDataPresent(GetType(ListView.SelectedListViewItemCollection)) Then
      'Assigns a value to the Effect property according to the ListView being dragged to determine if it is a copy or move operation.
50:   If ((e.KeyState And 8) = 8) Then  'Checks if the CTRL KEY is held down
60:     e.Effect = DragDropEffects.Copy
70:   Else
80:     e.Effect = DragDropEffects.Move
90:   End If
100: End If

110: Exit Sub
Err_Handler:
120: subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmShellOptions.lvFiles_DragEnter")
  End Sub

  ''' <summary>
  ''' The cursor position is turned into list coordinates to find the row under the drop. Dropping
  ''' on empty space appends clones at the end. Dropping on a row inserts each clone at that row's
  ''' current Index. The row moves down after each insert, so dropped items keep their order just
  ''' above it. Each clone gets the source item's Name, which is the key later used in colItems.
  ''' </summary>
  Private Sub lvFiles_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvEmails.DragDrop
10: On Error GoTo Err_Handler

20: Dim objListViewDest As ListView = CType(sender, ListView)
30: Dim pt As Point = objListViewDest.PointToClient(Cursor.Position)
40: Dim info As ListViewHitTestInfo = objListViewDest.HitTest(pt)

50: hitItem = Nothing

70: Dim selectedItems As ListView.SelectedListViewItemCollection =
        CType(e.Data.GetData(GetType(ListView.SelectedListViewItemCollection)), ListView.SelectedListViewItemCollection)

    ' Shell file drops carry no ListView selection and end here. The sorter is cleared next so a
    ' sort cannot move the inserted rows.
    If selectedItems Is Nothing Then Exit Sub
80: lvEmails.ListViewItemSorter = Nothing
90: Dim insertedItem As ListViewItem = Nothing
100: Dim oldIndex As String
110: If info IsNot Nothing Then
120:   hitItem = info.Item
130: End If

140: If hitItem Is Nothing Then
150:   For Each item As ListViewItem In selectedItems
160:     insertedItem = objListViewDest.Items.Add(item.Clone())
170:     insertedItem.Name = item.Name
180:   Next
190: Else
200:   For Each item As ListViewItem In selectedItems
210:     oldIndex = CStr(item.Name)
220:     insertedItem = objListViewDest.Items.Insert(info.Item.Index, item.Clone())
230:     insertedItem.Name = oldIndex
240:   Next
250: End If

260: Exit Sub

Err_Handler:
270: subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmShellOptions.lvFiles_DragDrop")
  End Sub
#End Region

#Region "'Move'DragListView Event Handlers"
  ''' <summary>
  ''' A drag starts only while the left button is held and the pointer has left the system
  ''' double-click rectangle around MouseDownPos. For example, with a 4x4 size, moving 3 pixels on
  ''' both axes does nothing, and moving 5 pixels in X starts a drag. DoDragDrop blocks until the
  ''' drop finishes. If the result is Move, the originals are removed from lvEmails, and together
  ''' with the clones inserted by the drop handler this gives a reorder. A Ctrl-drag copies, so the
  ''' originals stay.
  ''' </summary>
  Private Sub lvEmails_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvEmails.MouseMove
10: On Error GoTo Err_Handler

30: If ((e.Button And MouseButtons.Left) = MouseButtons.Left) Then
40:   Dim DeltaX As Integer = e.X - MouseDownPos.X
50:   Dim DeltaY As Integer = e.Y - MouseDownPos.Y
60:   If Math.Abs(DeltaX) < SystemInformation.DoubleClickSize.Width AndAlso
              Math.Abs(DeltaY) < SystemInformation.DoubleClickSize.Height Then
      Else
70:     Dim objListView As ListView = CType(sender, ListView)

80:     If objListView.Name = "lvEmails" Then
90:       blnFromInbox = True
100:    Else
110:      blnFromInbox = False
120:    End If

130:    If objListView.DoDragDrop(objListView.SelectedItems, (DragDropEffects.Copy Or DragDropEffects.Move)) = DragDropEffects.Move Then
140:      If blnFromInbox = True Then
160:        For Each lvi As ListViewItem In objListView.SelectedItems
170:          objListView.Items.Remove(lvi)
180:        Next lvi
190:        hitItem = Nothing
210:      End If
220:    End If
230:  End If
240: End If

250: Exit Sub

Err_Handler:
260: subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.lvEmails_MouseMove")
  End Sub
#End Region

#Region "Checked Emails"
  ''' <summary>
  ''' The header check box sets every row's check state to match its own, ticking or clearing all
  ''' rows at once.
  ''' </summary>
  Private Sub lblFolderName_CheckedChanged(sender As Object, e As EventArgs) Handles lblFolderName.CheckedChanged
10: On Error GoTo Err_Handler
20: For Each lvi As ListViewItem In lvEmails.Items
30:   lvi.Checked = lblFolderName.Checked
40: Next

50: Exit Sub

Err_Handler:
60: subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.lblFolderName_CheckedChanged")
  End Sub

  ''' <summary>
  ''' A single checked email is exported directly. Two or more go through the batch dialog and
  ''' progress path. With nothing checked, nothing happens.
  ''' </summary>
  Private Sub SaveCheckedEmailasAsPDFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveCheckedEmailasAsPDFToolStripMenuItem.Click
10: On Error GoTo Err_Handler
20: If lvEmails.CheckedItems Is Nothing Then Exit Sub
30: If lvEmails.CheckedItems.Count = 0 Then Exit Sub
40: If lvEmails.CheckedItems.Count = 1 Then
50:   Dim objItem As ListViewItem = Nothing
60:   objItem = lvEmails.CheckedItems(0)
70:   subSaveEmailToPdf(objItem)
80: Else
90:   subSavecheckedEmailsToPdfs()
100: End If

110: Exit Sub

Err_Handler:
120: subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.SaveCheckedEmailasAsPDFToolStripMenuItem_Click")
  End Sub

  ''' <summary>
  ''' Clears the merge flags and the shared export collections first, so nothing from an earlier
  ''' export carries over. cmbPDF index 0 writes one PDF per email. Index 1 merges them into one PDF
  ''' named from tbOnePdfName. colItems is keyed by each item's Name and holds its Tag. The main
  ''' form is hidden while the progress dialog runs and is shown again whatever the result. The
  ''' success text is set only on OK. colEmails are the emails to export, the checked ones when not given.
  ''' </summary>
  Private Sub subSavecheckedEmailsToPdfs(Optional ByVal colEmails As IList = Nothing)
10: On Error GoTo Err_Handler
15: If colEmails Is Nothing Then colEmails = lvEmails.CheckedItems
20: If Not IsValidCall() Then Exit Sub
30: blnMergeEmailsToOnePdf = False
40: blnMergeFolderToOnePdf = False
50: blnMergeMailboxToOnePdf = False
60: dicFilesToBeEmbeddedToPdf.Clear()
70: dicBookmarkNames.Clear()
80: dicPdfsList.Clear()
90: dicFolderItemsCount.Clear()
100: colItems.Clear()
110: If colEmails.Count > 0 Then
120:   Dim frmSaveAsPdf As New fSaveAsPdfEmails
130:   If frmSaveAsPdf.ShowDialog() = DialogResult.OK Then
140:     Dim intPdfMode As Integer = 0
150:     intPdfMode = frmSaveAsPdf.cmbPDF.SelectedIndex
160:     With frmSaveAsPdf
170:       Select Case intPdfMode
            ' Mode 0 uses the first checked attachment option, and falls back to None when no
            ' option is checked. Mode 1 has no fallback, so intAttachmentType keeps its earlier
            ' value if no option is checked. strOnePdfName is set only in mode 1. Any other index
            ' skips both branches, leaves all merge flags False, and still reads the destination
            ' folder.
            Case 0
180:          blnMergeEmailsToOnePdf = False
190:          If .optAttachmentToPdf.Checked Then
200:            intAttachmentType = enPDFExportMode.AttachmentToPdf
210:          ElseIf .optExtractAttachment.Checked Then
220:            intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately
230:          ElseIf .optEmbedAttachment.Checked Then
240:            intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf
250:          ElseIf .optCombineAttachmentsToOnePdf.Checked Then
260:            intAttachmentType = enPDFExportMode.CombineAttachmentsToOnePdf
270:          ElseIf .optCombineEmailAndAttachmentsToOnePdf.Checked Then
280:            intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf
290:          Else
300:            intAttachmentType = enPDFExportMode.None
310:          End If
320:        Case 1
330:          blnMergeEmailsToOnePdf = True
340:          If .optCombineNone.Checked Then
350:            intAttachmentType = enPDFExportMode.None
360:          ElseIf .optCombineExtractAttachment.Checked Then
370:            intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately
380:          ElseIf .optCombineEmbedAttachment.Checked Then
390:            intAttachmentType = enPDFExportMode.EmbedAttachmentToPdf
400:          ElseIf .optCombineAttachmentToPdf.Checked Then
410:            intAttachmentType = enPDFExportMode.AttachmentToPdf
420:          End If
430:          strOnePdfName = .tbOnePdfName.Text
440:      End Select
450:      strPdfDestinationFolder = .tbDestinationFolder.Text
460:    End With
470:    WorkMode = eBatchMode.eBatchEmailsToPDF
480:    For Each objItem As ListViewItem In colEmails
490:      colItems.Add(objItem.Name, CStr(objItem.Tag))
500:    Next
520:    Me.Hide()
530:    frmOutlookAlert = New fProgress
540:    Dim result As DialogResult
550:    result = frmOutlookAlert.ShowDialog(Me)
560:    If result = DialogResult.OK Then
570:      lblSearchInfo.Text = "Export of Emails to PDF files successfully completed on " & Now
580:    End If
590:    MyBase.Show()
600:  End If
610: End If

620: Exit Sub

Err_Handler:
630: subGlobalErrorHandler(Err.Description, Err.Number, Erl, "MSOffice.subSavecheckedEmailsToPdfs")
    ' The form is shown again after an error, so a failure while it is hidden for the progress
    ' dialog does not leave it invisible.
    MyBase.Show()
  End Sub

  ''' <summary>
  ''' Uses the same single-or-batch branching as the other checked-emails menu item, wired to a
  ''' second menu entry.
  ''' </summary>
  Private Sub SaveCheckedEmailsAsPDFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveCheckedEmailsAsPDFToolStripMenuItem.Click
10: On Error GoTo Err_Handler
20: If lvEmails.CheckedItems Is Nothing Then Exit Sub
30: If lvEmails.CheckedItems.Count = 0 Then Exit Sub
40: If lvEmails.CheckedItems.Count = 1 Then
50:   Dim objItem As ListViewItem = Nothing
60:   objItem = lvEmails.CheckedItems(0)
70:   subSaveEmailToPdf(objItem)
80: Else
90:   subSavecheckedEmailsToPdfs()
100: End If

110: Exit Sub

Err_Handler:
120: subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.SaveCheckedEmailsAsPDFToolStripMenuItem_Click")
  End Sub
#End Region

  ''' <summary>
  ''' Plain field holder with no behaviour. Its flags are independent Booleans, so no combination
  ''' among them is enforced.
  ''' </summary>
  Private Class cFileInfo
    Public SourceFile As String
    Public OutputFile As String
    Public AttachmentsFolder As String
    Public IsMsgEml As Boolean
    Public IsMsg As Boolean
    Public IsEml As Boolean
    Public IsFolderPdf As Boolean
    Public ParentFolderPrefix As String
    Public SourceFolder As String
  End Class

  ''' <summary>
  ''' Explicit values 0 to 3 let these members be stored or compared as plain integers.
  ''' </summary>
  Private Enum eNavigate As Integer
    FirstPage = 0
    PreviousPage = 1
    NextPage = 2
    LastPage = 3
  End Enum

End Class
