' Collects emails and files into the basket list (lvBasket), lets the user reorder or clear it,
' and keeps its buttons, placeholder panel and count labels in step with how many items it holds.
' Dragging runs through these handlers in order: MouseDown records the press point, MouseMove
' starts the drag once the pointer passes the system drag threshold and sets blnFromInbox,
' DragEnter picks Copy or Move, and DragDrop inserts the items. A file drop goes through
' LoadDraggedFilesToListView and AddFileToListView. A list-item drop inserts clones of the dragged
' items. The handlers share three form fields: MouseDownPos, blnFromInbox and hitItem, the item
' under the drop point. Items are keyed by Name (a message entry ID or a full file path), and the
' duplicate checks rely on that key.
Imports System.Deployment.Application
Imports System.IO
Imports AssistMyTeamFIWrapper64
Imports GemBox.Email
Imports GemBox.Email.Serialization.Json
Imports GemBox.Spreadsheet
Imports GemBox.Document
Imports GemBox.Presentation
Imports System.Management
Imports System.ServiceProcess
Imports System.Xml

Partial Public Class fMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the Redemption session stored under lvEmails.Tag and loads the message with the
    ''' given entry ID and store ID into mMain.objSelectedEmail. If there is no session for that
    ''' key, or the session is Nothing, objSelectedEmail stays Nothing.
    ''' </summary>
    Private Sub GetSelectedEmailMessageFromListView(ByVal MessageEntryID As String, ByVal strTempStoreId As String)
        On Error GoTo ErrHandler

        ' The previous message's COM object is released before its reference is cleared, so each
        ' selection does not leave a live COM reference behind.
        mRedemption.ReleaseCOM(mMain.objSelectedEmail, True)
        mMain.objSelectedEmail = Nothing

        If mRedemption.objRdoSessionCollection.Contains(lvEmails.Tag) Then
            'get redemption session object based on unique PST path
            mRedemption.objRdoSession = mRedemption.objRdoSessionCollection.Item(lvEmails.Tag)
            If mRedemption.objRdoSession IsNot Nothing Then
                mMain.objSelectedEmail = mRedemption.objRdoSession.GetMessageFromID(MessageEntryID, strTempStoreId)
            End If
        End If

        Exit Sub
ErrHandler:
        mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.lvEmails_ItemSelectionChanged")
    End Sub

    ''' <summary>
    ''' Records where the button went down on either list. ListView1_MouseMove measures its drag
    ''' threshold from this point.
    ''' </summary>
    Private Sub lvEmails_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lvEmails.MouseDown,
                lvBasket.MouseDown
        MouseDownPos = e.Location
    End Sub

    Private Sub ListView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles lvBasket.MouseMove
        On Error GoTo ErrHandler

        ' A drag only starts while the left button is held. Other buttons and plain hovering are
        ' ignored.
        If (e.Button And MouseButtons.Left) <> 0 Then

            Dim dx As Integer = e.X - Me.MouseDownPos.X
            Dim dy As Integer = e.Y - Me.MouseDownPos.Y

            ' The pointer must move at least the double-click rectangle's size on either axis
            ' before a drag starts. With a 4x4 size, moving 5 pixels right starts it, while moving
            ' 3 pixels right and 3 down does not.
            If Math.Abs(dx) >= SystemInformation.DoubleClickSize.Width OrElse _
               Math.Abs(dy) >= SystemInformation.DoubleClickSize.Height Then

                Dim FromLV As ListView = DirectCast(sender, ListView)
                ' The source is identified by the control's name. This flag later tells
                ' ListView1_DragDrop whether to skip duplicates and keep the Tag, or to treat the
                ' drop as a move within the basket.
                If FromLV.Name = "lvEmails" Then
                    blnFromInbox = True
                Else
                    blnFromInbox = False
                End If
                ' DoDragDrop blocks until the drop finishes and returns the effect the target
                ' chose. It returns Move only when ListView1_DragEnter saw an item drag without
                ' Ctrl held.
                If FromLV.DoDragDrop(FromLV.SelectedItems, DragDropEffects.Move Or DragDropEffects.Copy) = DragDropEffects.Move Then
                    ' On a Move within the basket, the drop has already inserted clones, so the
                    ' original items are removed here. This is what turns a drag into a reorder.
                    If blnFromInbox = False Then 'if dragged from Inbox, extra steps will be required in "Restoring" items
                        'and we don't want to allow that
                        For Each i As ListViewItem In FromLV.SelectedItems
                            FromLV.Items.Remove(i)
                        Next
                        ' Clears the drop target so a later drop does not reuse a stale item.
                        hitItem = Nothing
                    End If
                End If
            End If
        End If
        Exit Sub
ErrHandler:
        mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.ListView1_MouseMove")
    End Sub

    Private Sub ListView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
        Handles lvBasket.DragEnter, lblBasketInfo.DragEnter
        On Error GoTo ErrHandler

        ' A shell file drop is always a Copy. A list-item drop is a Copy when KeyState bit 8
        ' (Ctrl) is set and a Move otherwise. Any other data leaves the effect at None, so the
        ' drop is refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        ElseIf e.Data.GetDataPresent(GetType(ListView.SelectedListViewItemCollection)) Then
            If (e.KeyState And 8) = 8 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If

        Exit Sub
ErrHandler:
        mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.ListView1_DragEnter")
    End Sub

    Private Sub ListView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
        Handles lvBasket.DragDrop, lblBasketInfo.DragDrop
        On Error GoTo ErrHandler

        Dim dest As ListView = Nothing
        Dim dinfo As ListViewHitTestInfo = Nothing
        ' The label is only a drop target while the basket is empty and the placeholder panel is
        ' shown, so the drop always appends.
        If TypeOf sender Is Label Then
            dest = lvBasket
            hitItem = Nothing
        Else
            ' Cursor.Position is in screen coordinates and must be converted to the list's client
            ' coordinates before HitTest.
            dest = DirectCast(sender, ListView)
            ' Retrieve the Drop Location
            Dim dropPoint As Point = dest.PointToClient(Cursor.Position)
            ' Retrieve the item at the Drop location
            dinfo = dest.HitTest(dropPoint)
            hitItem = Nothing
            ' HitTest returns a result whose Item is Nothing over empty space. In that case
            ' hitItem stays Nothing and the later code appends instead of inserting.
            If dinfo IsNot Nothing Then
                hitItem = dinfo.Item
            End If
            ' If there is no item where we are dropping, 
            ' add it to the end of the list
        End If

        Dim loadedFiles As Boolean = False
        Dim filez As String() = Nothing
        ' GetData returns Nothing when the drag carries no file list, which sends control to the
        ' list-item branch below.
        filez = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

        If filez IsNot Nothing Then
            If filez.Count > 0 Then
                If filez.Count > 0 Then
                    loadedFiles = True
                    LoadDraggedFilesToListView(filez, hitItem)
                End If
            End If
        End If

        If loadedFiles = False Then
            Dim lvArray As ListView.SelectedListViewItemCollection = DirectCast(e.Data.GetData(GetType(ListView.SelectedListViewItemCollection)), ListView.SelectedListViewItemCollection)
            ' Removing the sorter keeps inserted items at their drop position instead of letting
            ' them be re-sorted.
            lvBasket.ListViewItemSorter = Nothing
            Dim NewItem As ListViewItem = Nothing

            Dim lvName As String
            ' Items from the email list are added only if their Name is not already a key in the
            ' basket. Items dragged within the basket are inserted without that check, because the
            ' originals are removed after a Move.
            If blnFromInbox Then
                If hitItem Is Nothing Then
                    For Each thisItem As ListViewItem In lvArray
                        'if not already present in the target list view
                        If dest.Items.ContainsKey(thisItem.Name) = False Then
                            'add the item
                            NewItem = dest.Items.Add(thisItem.Clone)
                            NewItem.Name = thisItem.Name
                            'store the email list's tag as a sub item
                            If NewItem IsNot Nothing Then
                                ' Adds the email list's Tag, the session key used by
                                ' GetSelectedEmailMessageFromListView, as an extra column so each
                                ' basket email remembers its source.
                                NewItem.SubItems.Add(lvEmails.Tag)
                            End If
                        End If
                    Next
                Else
                    ' Each clone is inserted at the hit item's current index, which grows by one
                    ' after each insert, so the dragged order is kept ahead of the target. For
                    ' example, with the target at index 2, A goes to 2 and B goes to 3, giving A,
                    ' B, target.
                    For Each thisItem As ListViewItem In lvArray
                        lvName = thisItem.Name
                        'if not already present in the target list view
                        If dest.Items.ContainsKey(thisItem.Name) = False Then
                            'add the item
                            NewItem = dest.Items.Insert(dinfo.Item.Index, thisItem.Clone)
                            NewItem.Name = lvName
                            'assign selected email folder path to list view item tag
                            NewItem.Tag = thisItem.Tag
                            If NewItem IsNot Nothing Then
                                NewItem.SubItems.Add(lvEmails.Tag)
                            End If
                        End If
                    Next
                End If
            Else
                If hitItem Is Nothing Then
                    For Each thisItem As ListViewItem In lvArray
                        NewItem = dest.Items.Add(thisItem.Clone)
                        NewItem.Name = thisItem.Name
                        'store the email list's tag as a sub item
                        If NewItem IsNot Nothing Then
                            NewItem.SubItems.Add(lvEmails.Tag)
                        End If
                    Next
                Else
                    For Each thisItem As ListViewItem In lvArray
                        lvName = thisItem.Name
                        NewItem = dest.Items.Insert(dinfo.Item.Index, thisItem.Clone)
                        NewItem.Name = lvName
                        'store the email list's tag as a sub item
                        If NewItem IsNot Nothing Then
                            NewItem.SubItems.Add(lvEmails.Tag)
                        End If
                    Next
                End If
            End If
        End If


        ' Button state follows the item count. With no items all basket buttons are off, and with
        ' exactly one item Up and Down stay off because there is nothing to swap with.
        If lvBasket.Items.Count = 0 Then
            DisableBasketControls()
        Else
            If lvBasket.Items.Count = 1 Then
                EnableBasketControls()
                cbUp.Enabled = False
                cbDown.Enabled = False
            Else
                EnableBasketControls()
            End If
        End If
        ' Row 1 of tlpBasket shows either the list or the placeholder panel pBasketInfo. The
        ' Contains check means the swap only happens when the shown control is the wrong one.
        If lvBasket.Items.Count > 0 Then
            If tlpBasket.Controls.Contains(pBasketInfo) Then
                tlpBasket.Controls.Remove(pBasketInfo)
                tlpBasket.Controls.Add(lvBasket, 0, 1)
                lvBasket.Dock = DockStyle.Fill
                pBasketInfo.Visible = False
                lvBasket.Visible = True
            End If
        Else
            If tlpBasket.Controls.Contains(lvBasket) Then
                tlpBasket.Controls.Remove(lvBasket)
                tlpBasket.Controls.Add(pBasketInfo, 0, 1)
                pBasketInfo.Dock = DockStyle.Fill
                pBasketInfo.Visible = True
                lvBasket.Visible = False
            End If
        End If
        ' Both labels are refreshed after every drop, whichever branch ran.
        lblBasketStatus.Text = "Basket: " & lvBasket.Items.Count & " items"
        lblBasket.Text = "Basket (" & lvBasket.Items.Count & ")"

        Exit Sub
ErrHandler:
        mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.ListView1_DragDrop")
    End Sub
    ''' <summary>
    ''' Expands each dropped path into files. A folder contributes only its top-level files, not its
    ''' subfolders, and every file is inserted before the same hitItem, so the dropped order is
    ''' kept.
    ''' </summary>
    Private Sub LoadDraggedFilesToListView(files As String(), hitItem As ListViewItem)
        On Error GoTo ErrHandler
        Dim draggedFile As String
        Dim fileInfo As FileInfo
        Dim folderInfo As DirectoryInfo = Nothing
        Dim fileInfoExtended As cFileInfo = Nothing

        For Each draggedFile In files
            If My.Computer.FileSystem.DirectoryExists(draggedFile) Then
                folderInfo = My.Computer.FileSystem.GetDirectoryInfo(draggedFile)
                If folderInfo IsNot Nothing Then
                    For Each fileInfo In folderInfo.GetFiles
                        AddFileToListView(fileInfo.FullName, hitItem)
                    Next
                End If
                folderInfo = Nothing
            Else
                AddFileToListView(draggedFile, hitItem)
            End If
        Next

        Exit Sub
ErrHandler:
        mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.LoadDraggedFilesToListView")
    End Sub
    ''' <summary>
    ''' Adds one file to the basket if its extension is supported and its full path is not already a
    ''' key. It also makes sure the image list has an icon under the extension name and fills the
    ''' columns from the file's metadata.
    ''' </summary>
    Private Sub AddFileToListView(strFile As String, hitItem As ListViewItem)
        On Error GoTo ErrHandler
        Dim lvItem As ListViewItem = Nothing
        Dim icon As Icon
        Dim strExtensionName As String = ""
        Dim strExtensionNameWithoutDot As String = ""
        Dim myFileInfo As System.IO.FileInfo = Nothing
        If mFileFormats.IsFileExtensionSupported(strFile) Then
            If lvBasket.Items.ContainsKey(strFile) = False Then
                strExtensionName = mFileHandling.GetExtensionNameFromFileName(strFile)
                strExtensionNameWithoutDot = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
                If il16.Images.ContainsKey(strExtensionName) = False Then
                    ' Errors are suppressed while fetching the shell icon. If the fetch or the add
                    ' fails, a blank image is stored under the same key so the item still has an
                    ' icon. The normal error handler is restored afterwards.
                    On Error Resume Next
                    icon = FileAssociatedIcon.GetIconForExtension(strExtensionName, ShellIconSize.SmallIcon)
                    il16.Images.Add(strExtensionNameWithoutDot, icon)
                    If Err.Number <> 0 Then
                        il16.Images.Add(strExtensionNameWithoutDot, My.Resources.Resource1.blank)
                    End If
                    Err.Clear()
                End If
                On Error GoTo ErrHandler
                If hitItem Is Nothing Then
                    ' The full path is passed as the item key, which is what the ContainsKey check
                    ' above tests. The display text is the file name, and the image key is the
                    ' extension without the dot.
                    lvItem = lvBasket.Items.Add(strFile, mFileHandling.fncGetFileName(strFile), strExtensionNameWithoutDot)

                Else
                    lvItem = lvBasket.Items.Insert(hitItem.Index, strFile, mFileHandling.fncGetFileName(strFile), strExtensionNameWithoutDot)

                End If
                'assign full file path to list view item tag
                lvItem.Tag = strFile

                '"File Name", "Type", "Folder Path", "Date Modified", "Size"
                myFileInfo = My.Computer.FileSystem.GetFileInfo(strFile)
                ' The blank subitem fills the Type column so that folder path, modified date and
                ' size land under their headers, as listed in the comment above.
                lvItem.SubItems.Add("")
                lvItem.SubItems.Add(mFileHandling.fncGetFolderPath(strFile))
                lvItem.SubItems.Add(myFileInfo.LastWriteTime)
                lvItem.SubItems.Add(mFileHandling.GetFileSizeFromBytes(myFileInfo.Length))
            End If
        End If
        Exit Sub
ErrHandler:
        mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.AddFileToListView")
    End Sub

    ''' <summary>
    ''' Acts only when exactly one email is selected. It opens a non-modal preview form, given the
    ''' entry ID from Name, the store ID from Tag, the session key from lvEmails.Tag and the current
    ''' folder path.
    ''' </summary>
    Private Sub lvEmails_DoubleClick(sender As Object, e As EventArgs) Handles lvEmails.DoubleClick
        On Error GoTo ErrHandler
        If lvEmails.SelectedItems Is Nothing Then Exit Sub
        If lvEmails.SelectedItems.Count = 0 Then Exit Sub
        If lvEmails.SelectedItems.Count > 1 Then
            Exit Sub
        End If
        Dim li As ListViewItem = Nothing
        li = lvEmails.SelectedItems(0)
        If li IsNot Nothing Then
            ' Inverts the item's check state on each double-click.
            li.Checked = Not li.Checked
            Dim f As New frmPreviewEmail
            f.MessageEntryID = li.Name
            f.FolderStoreID = li.Tag
            f.PstAccount = lvEmails.Tag
            f.EmailFolderPath = SelectedEmailFolderPath
            f.Show()
        End If
        li = Nothing
        Exit Sub
ErrHandler:
        mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.lvEmails_DoubleClick")
    End Sub

    ''' <summary>
    ''' Empties the basket and shows the placeholder panel again. Removing lvBasket when it is not
    ''' in tlpBasket does nothing, so this also works on an already empty basket.
    ''' </summary>
    Private Sub cbReset_Click(sender As Object, e As EventArgs) Handles cbReset.Click
        On Error GoTo ErrHandler

        lvBasket.Items.Clear()
        DisableBasketControls()
        DisableBasketControls()
        tlpBasket.Controls.Remove(lvBasket)
        tlpBasket.Controls.Add(pBasketInfo, 0, 1)
        pBasketInfo.Dock = DockStyle.Fill
        pBasketInfo.Visible = True
        lvBasket.Visible = False

        lblBasketStatus.Text = "Basket: " & lvBasket.Items.Count & " items"
        lblBasket.Text = "Basket (" & lvBasket.Items.Count & ")"

        Exit Sub
ErrHandler:
        mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.cbReset_Click")
    End Sub

    ''' <summary>
    ''' Swaps the single selected item with the one below it, and exits for no selection, several
    ''' selected, or the last item. For example, with five items and index 2 selected, items 2 and 3
    ''' trade places, the selection moves to 3, and index 4 does nothing.
    ''' </summary>
    Private Sub cbDown_Click(sender As Object, e As EventArgs) Handles cbDown.Click
        On Error GoTo ErrHandler
        If lvBasket.SelectedIndices.Count = 0 Then Exit Sub
        If lvBasket.SelectedIndices.Count > 1 Then Exit Sub
        Dim index As Integer = lvBasket.SelectedIndices(0)
        If index = lvBasket.Items.Count - 1 Then Exit Sub
        'for ".Tag" value to get swapped over as well
        Dim tempItem As ListViewItem = lvBasket.Items(index + 1)
        Dim tempName As String = tempItem.Name
        ' Names are saved first and reassigned after the swap, so each item keeps the key that the
        ' duplicate checks use.
        Dim tempName2 As String = lvBasket.Items(index).Name
        lvBasket.Items(index + 1) = lvBasket.Items(index).Clone
        lvBasket.Items(index) = tempItem.Clone
        lvBasket.Items(index + 1).Name = tempName2
        lvBasket.Items(index).Name = tempName
        lvBasket.Items(index + 1).Focused = True
        lvBasket.Items(index + 1).Selected = True
        ' Returns focus to the list so the moved selection is visible and the button can be
        ' pressed again.
        lvBasket.Select()

        Exit Sub
ErrHandler:
        mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.cbDown_Click")
    End Sub

    ''' <summary>
    ''' The mirror of cbDown_Click: it swaps the selected item with the one above, and exits at
    ''' index 0 or when the selection is not exactly one item.
    ''' </summary>
    Private Sub cbUp_Click(sender As Object, e As EventArgs) Handles cbUp.Click
        On Error GoTo ErrHandler
        If lvBasket.SelectedIndices.Count = 0 Then Exit Sub
        If lvBasket.SelectedIndices.Count > 1 Then Exit Sub
        Dim index As Integer = lvBasket.SelectedIndices(0)
        If index = 0 Then Exit Sub
        'for ".Tag" value to get swapped over as well
        Dim tempItem As ListViewItem = lvBasket.Items(index - 1)
        Dim tempName As String = tempItem.Name
        Dim tempName2 As String = lvBasket.Items(index).Name
        lvBasket.Items(index - 1) = lvBasket.Items(index).Clone
        lvBasket.Items(index) = tempItem.Clone
        lvBasket.Items(index - 1).Name = tempName2
        lvBasket.Items(index).Name = tempName
        lvBasket.Items(index - 1).Focused = True
        lvBasket.Items(index - 1).Selected = True
        lvBasket.Select()

        Exit Sub
ErrHandler:
        mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.cbUp_Click")
    End Sub

    ''' <summary>
    ''' Turns off every basket action. Callers use this when the basket is empty.
    ''' </summary>
    Private Sub DisableBasketControls()
        cbUp.Enabled = False
        cbDown.Enabled = False
        cbRemove.Enabled = False
        cbReset.Enabled = False
        cmdSaveAsPdfBasket.Enabled = False
    End Sub
    ''' <summary>
    ''' Turns on every basket action. Callers then switch Up and Down off again when only one item
    ''' remains.
    ''' </summary>
    Private Sub EnableBasketControls()
        cbUp.Enabled = True
        cbDown.Enabled = True
        cbRemove.Enabled = True
        cbReset.Enabled = True
        cmdSaveAsPdfBasket.Enabled = True
    End Sub
    ''' <summary>
    ''' Lets the user pick files in a dialog. Each supported path not already in the basket becomes
    ''' an item, gathered in a list and appended in one AddRange call.
    ''' </summary>
    Private Sub cbAdd_Click(sender As Object, e As EventArgs) Handles cbAdd.Click
        On Error GoTo ErrHandler
        Dim strFile As String
        Dim lvItem As ListViewItem = Nothing
        Dim icon As Icon
        Dim myFileInfo As System.IO.FileInfo
        Dim lvEmailItemsCollection As New List(Of ListViewItem)
        Dim strExtensionName As String = ""
        Dim strExtensionNameWithoutDot As String = ""
        OFD.Filter = "Supported Files|*.docx;*.docm;*.xml;*.doc;*.htm;*.html;*.mht;*.mhtml;*.dotx;*.dotm;*.dot;*.rtf;*.txt;*.odt;*.wpd;*.wps;*.pdf;*.log;*.vb;*.c;*.h;*.config;*.ini;*.css;*.xl;*.xlsx;*.xlsm;*.xlsb;*.xlam;*.xltx;*.xltm;*.xls;*.xlt;*.xla;*.xlm;*.xlw;*.odc;*.uxdc;*.ods;*.csv;*.prn;*.pptx;*.ppt;*.pptm;*.ppsx;*.pps;*.ppsm;*.potx;*.pot;*.potm;*.odp;*.bmp;*.cut;*.dds;*.ico;*.gif;*.jpg;*.jpeg;*.lbm;*.pcd;*.pcx;*.pic;*.png;*.psd;*.sgi;*.tga;*.tif;*.tiff;*.zip;*.eml;*.msg;*.j2k;*.jp2;*.jb2;*.jbig2;*.wmf;*.exr;*.hdr;*.iff;*.jng;*.ppm;*.pgm;*.pbm;*.pfm;*.ras;*.wbmp;*.xbm;*.xpm;*.mng;*.koa;*.raw;*.nef;*.nrw;*.cr2;*.crw;*.pef;*.arw;*.srw;*.sr2;*.orf;*.mrw;*.mdc;*.dcr;*.kdc;*.mos;*.erf;*.raf;*.3fr;*.dng;*.mef;*.rw2;*.x3f;*.srf;*.ari;*.bay;*.cri;*.cap;*.iiq;*.eip;*.dcs;*.drf;*.k25;*.fff;*.ptx;*.pxn;*.r3d;*.rwl;*.rwz;*.cs1;*.cxi;*.j6i"
        OFD.FilterIndex = 3
        OFD.Multiselect = True
        If OFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For Each strFile In OFD.FileNames
                ' Each chosen path is filtered by supported format and by key, so re-adding a file
                ' already in the basket is skipped.
                If mFileFormats.IsSupportedSourceFileFormat(strFile) Then
                    If lvBasket.Items.ContainsKey(strFile) = False Then

                        strExtensionName = mFileHandling.GetExtensionNameFromFileName(strFile)
                        strExtensionNameWithoutDot = mFileHandling.GetExtensionNameWithoutDotFromFileName(strFile)
                        ' The same icon lookup as AddFileToListView, with errors suppressed so a
                        ' failed shell lookup falls back to the blank image.
                        If il16.Images.ContainsKey(strExtensionName) = False Then
                            On Error Resume Next
                            icon = FileAssociatedIcon.GetIconForExtension(strExtensionName, ShellIconSize.SmallIcon)
                            il16.Images.Add(strExtensionNameWithoutDot, icon)
                            If Err.Number <> 0 Then
                                il16.Images.Add(strExtensionNameWithoutDot, My.Resources.Resource1.blank)
                            End If
                            Err.Clear()
                        End If
                        On Error GoTo ErrHandler

                        myFileInfo = My.Computer.FileSystem.GetFileInfo(strFile)
                        ' The item is keyed by full path through Name. The folder path is followed
                        ' by two blank columns, then the modified date and size.
                        lvItem = New ListViewItem(mFileHandling.fncGetFileName(strFile), strExtensionNameWithoutDot)
                        lvItem.Name = strFile
                        lvItem.SubItems.Add("")
                        myFileInfo = My.Computer.FileSystem.GetFileInfo(strFile)
                        lvItem.SubItems.Add(mFileHandling.fncGetFolderPath(strFile))
                        lvItem.SubItems.Add("")
                        lvItem.SubItems.Add("")
                        lvItem.SubItems.Add(myFileInfo.LastWriteTime)
                        lvItem.SubItems.Add(mFileHandling.GetFileSizeFromBytes(myFileInfo.Length))

                        lvEmailItemsCollection.Add(lvItem)

                    End If
                End If
            Next
            ' The list and its buttons are only switched on when at least one new item was added.
            ' Cancelling, or choosing only duplicates, changes nothing.
            If lvEmailItemsCollection.Count > 0 Then
                EnableBasketControls()
                lvBasket.Items.AddRange(lvEmailItemsCollection.ToArray)

                If tlpBasket.Controls.Contains(pBasketInfo) Then
                    tlpBasket.Controls.Remove(pBasketInfo)
                    tlpBasket.Controls.Add(lvBasket, 0, 1)
                    lvBasket.Dock = DockStyle.Fill
                    pBasketInfo.Visible = False
                    lvBasket.Visible = True
                End If
            End If
            lvEmailItemsCollection.Clear()
            lvEmailItemsCollection = Nothing
            ' A basket of exactly one item cannot be reordered.
            If lvBasket.Items.Count = 1 Then
                cbUp.Enabled = False
                cbDown.Enabled = False
            End If
        End If
        ' The labels are refreshed even when the dialog was cancelled.
        lblBasketStatus.Text = "Basket: " & lvBasket.Items.Count & " items"
        lblBasket.Text = "Basket (" & lvBasket.Items.Count & ")"
        Exit Sub
ErrHandler:
        mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.cbAdd_Click")
    End Sub

End Class
