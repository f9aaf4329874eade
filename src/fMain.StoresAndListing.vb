Partial Public Class fMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Store ID of the folder being listed; every listed email carries it as its Tag.
    ''' </summary>
    Private strListedStoreID As String = ""

    ''' <summary>
    ''' Sets tips, title, version and page size, and shows the tree instead of its placeholder when
    ''' PSTs were handed over from simple mode before this form loaded.
    ''' </summary>
    Private Sub fMain_Load(sender As Object, e As EventArgs) Handles Me.Load
10:     On Error GoTo Err_Handler
20:     PACKET_BATCH_SIZE = GetEmailsPerPage()
30:     subSetupTTForPages()
40:     tvAccounts.ImageList = il16
50:     lblFilter.Text = IIf(Sql = "", CONST_NO_FILTER, CONST_FILTER_APPLIED)
60:     DisableAllNavigationButtons()
70:     DisableBasketControls()
80:     If tvAccounts.Nodes.Count > 0 Then
90:         tlpAccounts.Controls.Remove(pAccountsInfo)
100:        tlpAccounts.Controls.Add(tvAccounts, 0, 1)
110:        tvAccounts.Dock = DockStyle.Fill
120:        pAccountsInfo.Visible = False
130:        tvAccounts.Visible = True
140:        cmdSaveAsPdfFolders.Enabled = True
150:        cbFilterPst.Enabled = True
160:        cbRemoveFilter.Enabled = True
170:    End If
180:    Dim strRegistrationStatus As String = IIf(blnRegistered, "REGISTERED EDITION", "TRIAL EDITION")
190:    Me.Text = "PST 2 PDF Converter - Advanced Mode (" & fncAppVersion() & ") " & strRegistrationStatus & " " & GetBitness()
200:    lblVersion.Text = "Version " & fncAppVersion()
210:    lblPSTsOpened.Text = "PSTs Opened: " & objRdoSessionCollection.Count
220:    Exit Sub
Err_Handler:
230:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.fMain_Load")
    End Sub

    ''' <summary>
    ''' Ends the application, except when the form was left for simple mode.
    ''' </summary>
    Private Sub fMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
10:     On Error GoTo Err_Handler
20:     If blnCancel = False Then
30:         subEnd()
40:     End If
50:     Exit Sub
Err_Handler:
60:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.fMain_FormClosing")
    End Sub

    Private Sub cmdSettings_Click(sender As Object, e As EventArgs) Handles cmdSettings.Click
        subShowSettings(0)
    End Sub

    ''' <summary>
    ''' Pushes the check-all state onto every PST and all its folders.
    ''' </summary>
    Private Sub lblAccountsList_CheckedChanged(sender As Object, e As EventArgs) Handles lblAccountsList.CheckedChanged
10:     On Error GoTo Err_Handler
20:     For Each objNode As TreeNode In tvAccounts.Nodes
30:         objNode.Checked = lblAccountsList.Checked
40:         CheckChildNodes(objNode)
50:     Next
60:     Exit Sub
Err_Handler:
70:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.lblAccountsList_CheckedChanged")
    End Sub

    Private Sub HelpManualToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpManualToolStripMenuItem.Click
        OpenHelpPDFFile()
    End Sub

    Private Sub ProductWebsiteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProductWebsiteToolStripMenuItem.Click
        ProductUrl()
    End Sub

    ''' <summary>
    ''' Shows the license dialog, then rereads the settings so a registration made there shows in
    ''' the title.
    ''' </summary>
    Private Sub LicenseInformationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LicenseInformationToolStripMenuItem.Click
10:     On Error GoTo Err_Handler
20:     Dim frmLicense As New fLicense
30:     frmLicense.ShowDialog()
40:     On Error Resume Next
50:     frmLicense.Close()
60:     frmLicense = Nothing
70:     Err.Clear()
80:     On Error GoTo Err_Handler
90:     objGlobalSettings.ReadSettings()
100:    Me.Text = "PST 2 PDF Converter - Advanced Mode (" & fncAppVersion() & ") " & IIf(blnRegistered, "REGISTERED EDITION", "TRIAL EDITION")
110:    Exit Sub
Err_Handler:
120:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.LicenseInformationToolStripMenuItem_Click")
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
10:     On Error GoTo Err_Handler
20:     Dim objAbout As New frmAbout
30:     objAbout.ShowDialog()
40:     objAbout = Nothing
50:     Exit Sub
Err_Handler:
60:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.AboutToolStripMenuItem_Click")
    End Sub

    ''' <summary>
    ''' Multiselect open dialog on OFD (which cbAdd reconfigures, so everything is set each time).
    ''' Returns the chosen paths, or Nothing when cancelled; the first file's folder is remembered.
    ''' </summary>
    Public Function OpenFileFromDisk(strFilter As String) As String()
10:     On Error GoTo Err_Handler
20:     Dim arrFilePaths As String() = Nothing
30:     If My.Computer.FileSystem.DirectoryExists(objUISettings.strPSTFolder) Then
40:         OFD.InitialDirectory = objUISettings.strPSTFolder
50:     End If
60:     OFD.Filter = strFilter
70:     OFD.FilterIndex = 1
80:     OFD.Multiselect = True
90:     OFD.FileName = ""
100:    If OFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
110:        arrFilePaths = OFD.FileNames
120:        If arrFilePaths.Count > 0 AndAlso My.Computer.FileSystem.FileExists(arrFilePaths(0)) Then
130:            objUISettings.strPSTFolder = fncGetFolderPath(arrFilePaths(0))
140:            objUISettings.SaveUICommon()
150:        End If
160:    End If
170:    Return arrFilePaths
Err_Handler:
180:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.OpenFileFromDisk")
    End Function

    ''' <summary>
    ''' Opens one PST in its own session and adds it as a root node keyed by its path. Every node
    ''' Tag is "pstPath|folderName|folderPath|storeID|entryID|", as in simple mode. A path already
    ''' open is skipped.
    ''' </summary>
    Private Sub LoadPST(strPSTFilePath As String)
10:     On Error GoTo Err_Handler
20:     Dim objPSTStore As Object = Nothing
30:     Dim objRootFolder As Object = Nothing
40:     Dim objNode As TreeNode = Nothing
50:     If objRdoSessionCollection.Contains(strPSTFilePath) Then Exit Sub
60:     objRdoSession = Nothing
70:     If Not My.Computer.FileSystem.FileExists(strPSTFilePath) Then Exit Sub
80:     StartRdoSession()
90:     On Error Resume Next
100:    objPSTStore = objRdoSession.LogonPstStore(strPSTFilePath)
110:    If objPSTStore Is Nothing Then Exit Sub
120:    Err.Clear()
130:    On Error GoTo Err_Handler
140:    objRdoSessionCollection.Add(objRdoSession, strPSTFilePath)
150:    objRootFolder = objPSTStore.IPMRootFolder
160:    objNode = tvAccounts.Nodes.Add(strPSTFilePath, fncGetFileName(strPSTFilePath) & " (" & fncGetFolderPath(strPSTFilePath) & ")", "pst")
170:    objNode.Tag = strPSTFilePath & "|" & GetFolderNameFromPath(objRootFolder.FolderPath) & "|" & objRootFolder.FolderPath & "|" & objRootFolder.StoreID & "|" & objRootFolder.EntryID & "|"
180:    objNode.Checked = lblAccountsList.Checked
190:    ScanFolders(objNode, objRootFolder, strPSTFilePath)
200:    objNode.ExpandAll()
210:    lblAccountsList.Text = "PST Files (" & tvAccounts.Nodes.Count & ")"
220:    Exit Sub
Err_Handler:
230:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.LoadPST")
    End Sub

    ''' <summary>
    ''' Adds a node per subfolder, keyed by EntryID, with "Name (total)" or, under a filter,
    ''' "Name (found/total)", and recurses into folders that have children.
    ''' </summary>
    Private Sub ScanFolders(objFolderNode As TreeNode, objFolder As Object, strPSTFilePath As String)
10:     On Error GoTo Err_Handler
20:     Dim objNewNode As TreeNode = Nothing
30:     Dim strNode As String = ""
40:     For Each objSubFolder In objFolder.Folders
50:         strNode = objSubFolder.Name & " (" & objSubFolder.Items.Count & ")"
60:         If Sql <> "" Then
70:             strNode = objSubFolder.Name & " (" & objSubFolder.Items.Restrict(Sql).Count & "/" & objSubFolder.Items.Count & ")"
80:         End If
90:         objNewNode = objFolderNode.Nodes.Add(objSubFolder.EntryID, strNode, getIconForMapiItemType(objSubFolder.DefaultItemType))
100:        objNewNode.Tag = strPSTFilePath & "|" & objSubFolder.Name & "|" & objSubFolder.FolderPath & "|" & objSubFolder.StoreID & "|" & objSubFolder.EntryID & "|"
110:        objNewNode.Checked = lblAccountsList.Checked
120:        If objSubFolder.Folders.Count > 0 Then
130:            ScanFolders(objNewNode, objSubFolder, strPSTFilePath)
140:        End If
150:    Next
160:    Exit Sub
Err_Handler:
170:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.ScanFolders")
    End Sub

    ''' <summary>
    ''' Maps a folder's default item type to an il16 key: 1 appointment, 2 contact, 3 task,
    ''' 4 journal, anything else "folder".
    ''' </summary>
    Private Function getIconForMapiItemType(intType As Integer) As String
        Select Case intType
            Case 1
                Return "appointment"
            Case 2
                Return "contact"
            Case 3
                Return "task"
            Case 4
                Return "journal"
            Case Else
                Return "folder"
        End Select
    End Function

    ''' <summary>
    ''' Walks up to the top-level node, which is the PST root.
    ''' </summary>
    Private Function FindRootNode(objTreeNode As TreeNode) As TreeNode
10:     On Error GoTo Err_Handler
20:     While objTreeNode.Parent IsNot Nothing
30:         objTreeNode = objTreeNode.Parent
40:     End While
50:     Return objTreeNode
Err_Handler:
60:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.FindRootNode")
    End Function

    ''' <summary>
    ''' Lists the node's folder: its items, restricted by Sql and sorted by ReceivedTime, are kept
    ''' in objFilteredItems and paged by PACKET_BATCH_SIZE; page 1 is shown.
    ''' </summary>
    Private Sub ListEmailsInLV(objNode As TreeNode)
10:     On Error GoTo Err_Handler
20:     Dim strPstFilePath As String = GetPstFilePathFromTag(objNode.Tag)
30:     Dim objFolder As Object = Nothing
40:     lvEmails.Items.Clear()
50:     If Not objRdoSessionCollection.Contains(strPstFilePath) Then Exit Sub
60:     objRdoSession = objRdoSessionCollection(strPstFilePath)
70:     On Error Resume Next
80:     objFolder = objRdoSession.GetFolderFromPath(GetPstFolderPathFromTag(objNode.Tag))
90:     If objFolder Is Nothing Then
100:        Err.Clear()
110:        objFolder = objRdoSession.GetFolderFromID(GetPstFolderEntryIDFromTag(objNode.Tag), GetPstFolderStoreIDFromTag(objNode.Tag))
120:    End If
130:    On Error GoTo Err_Handler
140:    If objFolder Is Nothing Then Exit Sub
150:    objFilteredItems = objFolder.Items
160:    If Sql <> "" Then
170:        objFilteredItems = objFilteredItems.Restrict(Sql)
180:    End If
190:    objFilteredItems.Sort("ReceivedTime", objGlobalSettings.intEmailsListingInFolderView <> 0)
200:    TotalEmails = objFilteredItems.Count
210:    PACKET_BATCH_SIZE = GetEmailsPerPage()
220:    intTotalPages = Math.Ceiling(TotalEmails / PACKET_BATCH_SIZE)
230:    intCurrentPage = 1
240:    lvEmails.Tag = strPstFilePath
250:    strListedStoreID = GetPstFolderStoreIDFromTag(objNode.Tag)
260:    SelectedEmailFolderPath = GetPstFolderPathFromTag(objNode.Tag)
270:    lblFolderName.Text = objFolder.Name
280:    lblActiveFolder.Text = "Folder: " & SelectedEmailFolderPath
290:    lblFolderStatus.Text = TotalEmails & " emails"
300:    tbPages.Text = ListEmailsFromFolderPage(1)
310:    InitializeNavigationButtons()
320:    If m_SortingColumn IsNot Nothing Then
330:        lvwBooks_Load(lvEmails, m_SortingColumn, m_SortingColumn.Index)
340:    End If
350:    Exit Sub
Err_Handler:
360:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.ListEmailsInLV")
    End Sub

    ''' <summary>
    ''' Fills lvEmails with page intPage (from 1) of objFilteredItems: Name = EntryID, Tag = store
    ''' ID, Text plus four sub items (subject, received, size in KB, attachment count). Returns the
    ''' page text for tbPages, e.g. "Page 2 of 3 (301-600 of 750)".
    ''' </summary>
    Private Function ListEmailsFromFolderPage(intPage As Integer) As String
10:     On Error GoTo Err_Handler
20:     Dim intFirst As Integer = PACKET_BATCH_SIZE * (intPage - 1) + 1
30:     Dim intLast As Integer = Math.Min(PACKET_BATCH_SIZE * intPage, TotalEmails)
40:     Dim intIndex As Integer = 0
50:     Dim lvItem As ListViewItem = Nothing
60:     Dim intAttachments As Integer = 0
70:     lvEmails.Items.Clear()
80:     If objFilteredItems Is Nothing OrElse intLast < intFirst Then Return ""
90:     pb.Maximum = intLast - intFirst + 1
100:    pb.Value = 0
110:    For Each objItem In objFilteredItems
120:        intIndex += 1
130:        If intIndex > intLast Then Exit For
140:        If intIndex >= intFirst AndAlso objItem IsNot Nothing Then
150:            intAttachments = objItem.Attachments.Count
160:            lvItem = New ListViewItem(CStr(objItem.SenderName), If(intAttachments > 0, "mail_attach", "mail"))
170:            lvItem.Name = objItem.EntryID
180:            lvItem.Tag = strListedStoreID
190:            lvItem.SubItems.Add(CStr(objItem.Subject))
200:            lvItem.SubItems.Add(CStr(objItem.ReceivedTime))
210:            lvItem.SubItems.Add(CStr(Math.Ceiling(objItem.Size / 1024)))
220:            lvItem.SubItems.Add(CStr(intAttachments))
230:            lvItem.Checked = lblFolderName.Checked
240:            lvEmails.Items.Add(lvItem)
250:            pb.Value = intIndex - intFirst + 1
260:            lblLoading.Text = "Loading email " & pb.Value & " of " & pb.Maximum
270:        End If
280:    Next
290:    Return "Page " & intPage & " of " & intTotalPages & " (" & intFirst & "-" & intLast & " of " & TotalEmails & ")"
Err_Handler:
300:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.ListEmailsFromFolderPage")
    End Function

    ''' <summary>
    ''' Exports the selected emails (more than one) as subSavecheckedEmailsToPdfs does the checked ones.
    ''' </summary>
    Private Sub subSaveEmailsToPdfs()
        subSavecheckedEmailsToPdfs(lvEmails.SelectedItems)
    End Sub

    ''' <summary>
    ''' Asks where to save one email's PDF, starting from the given default name. Returns the full
    ''' path, or "" when cancelled.
    ''' </summary>
    Private Function AskForFilePathToSave(strDefaultName As String) As String
10:     On Error GoTo Err_Handler
20:     SaveFileDialog1.Filter = "PDF File (*.pdf)|*.pdf"
30:     SaveFileDialog1.FileName = strDefaultName
40:     If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
50:         Return SaveFileDialog1.FileName
60:     End If
70:     Return ""
Err_Handler:
80:     subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.AskForFilePathToSave")
    End Function

End Class
