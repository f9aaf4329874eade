Imports System.IO.Compression
Imports System.Reflection
Imports System.Windows.Forms
Imports Footprint.Pst2Pdf

''' <summary>
''' The advanced window's jobs, run through its own handlers on stand-in stores (zip archives of
''' .eml files). Dialogs are answered through UiDriver as a user would.
''' </summary>
Public Class AdvancedWindowTests
    Private ReadOnly strDir As String = Path.Combine(Path.GetTempPath(), "adv" & Guid.NewGuid().ToString("N"))
    Private frm As fMain
    Private blnDriving As Boolean
    Private ReadOnly setClicked As New HashSet(Of Form)

    ''' <summary>
    ''' Settings and licence as Sub Main loads them, then a new advanced window with a store of
    ''' intCount messages in Inbox ("Invoice" in every tenth subject) opened through its Open PST
    ''' button and file dialog, and Inbox listed by clicking it.
    ''' </summary>
    Private Sub OpenWindow(intCount As Integer, Optional intPerPage As Integer = 0)
        Sql = ""
        enFilterData = Nothing
        colItems = New Dictionary(Of String, String)
        colPSTs = New Dictionary(Of String, String)
        colBasketItems = New Dictionary(Of String, sBasketItem)
        objRdoSessionCollection = New Collection
        objGlobalSettings = New cSettings
        objGlobalSettings.ReadSettings()
        If objGlobalSettings.strLicenseXML = "" Then subMarkItem(False)
        objUISettings = New cUISettings
        subGetLicense()
        objGlobalSettings.intEmailsPerPage = intPerPage
        objGlobalSettings.intAllowColumnSorting = 1
        Directory.CreateDirectory(strDir)
        Dim strPst = Path.Combine(strDir, "Store.pst")
        Using objZip = ZipFile.Open(strPst, ZipArchiveMode.Create)
            For i = 1 To intCount
                Using w As New StreamWriter(objZip.CreateEntry("Inbox/m" & i & ".eml").Open())
                    w.Write("From: Sender " & i & " <s" & i & "@x.com>" & vbCrLf & "To: me@x.com" & vbCrLf & "Subject: " & If(i Mod 10 = 0, "Invoice ", "Note ") & i & vbCrLf & "Date: " & New DateTimeOffset(2024, 1, 1, 0, 0, 0, TimeSpan.Zero).AddHours(i).ToString("r") & vbCrLf & vbCrLf & "Body " & i & vbCrLf)
                End Using
            Next
            objZip.CreateEntry("Inbox/Sub/")
        End Using
        frm = New fMain
        frm.Show()
        Drive(Sub() Invoke("cmdOpen_Click", Nothing, Nothing), Sub(f) FillFileDialog(f, frm.OFD, strPst))
        Invoke("tvAccounts_NodeMouseClick", frm.tvAccounts, New TreeNodeMouseClickEventArgs(Inbox(), MouseButtons.Left, 1, 0, 0))
    End Sub

    Private Function Inbox() As TreeNode
        Return frm.tvAccounts.Nodes(0).Nodes(0)
    End Function

    ''' <summary>Calls a handler of the window; outside Drive it runs under the driver too, so an error report fails the test instead of waiting.</summary>
    Private Sub Invoke(strName As String, ParamArray arrArgs As Object())
        Dim objMethod = GetType(fMain).GetMethod(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If blnDriving Then objMethod.Invoke(frm, arrArgs) Else Drive(Sub() objMethod.Invoke(frm, arrArgs), Sub(f) Exit Sub)
    End Sub

    ''' <summary>Runs the action, answering windows with the handler; no error report may show.</summary>
    Private Sub Drive(action As Action, handler As Action(Of Form))
        setClicked.Clear()
        blnDriving = True
        Dim lstErrors = RunWithForms(action, handler, 60)
        blnDriving = False
        Assert.True(lstErrors.Count = 0, String.Join(vbLf, lstErrors))
    End Sub

    ''' <summary>Clicks once per window, after the driver's tick returns, so whatever the click opens cannot stall the driver.</summary>
    Private Sub ClickLater(f As Form, objButton As Button)
        If setClicked.Add(f) Then f.BeginInvoke(New Action(AddressOf objButton.PerformClick))
    End Sub

    ''' <summary>Drops the data on a basket target as a user's drag would.</summary>
    Private Sub Drop(objTarget As Control, objData As DataObject)
        Invoke("ListView1_DragDrop", objTarget, New DragEventArgs(objData, 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move))
    End Sub

    ''' <summary>Types a path into Mono's file dialog and presses its Open/Save button.</summary>
    Private Sub FillFileDialog(f As Form, objDialog As FileDialog, strPath As String)
        If f.GetType().Name <> "DialogForm" Then Return
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic
        CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(objDialog), ComboBox).Text = strPath
        ClickLater(f, GetType(FileDialog).GetField("openSaveButton", flags).GetValue(objDialog))
    End Sub

    ''' <summary>Answers the save-as dialogs with this test's folder and Convert.</summary>
    Private Sub SaveAsHandler(f As Form)
        If TypeOf f Is fSaveAsPdfEmails Then
            CType(f, fSaveAsPdfEmails).tbDestinationFolder.Text = strDir
            ClickLater(f, CType(f, fSaveAsPdfEmails).cmdConvert)
        ElseIf TypeOf f Is fSaveAsPdfPst Then
            CType(f, fSaveAsPdfPst).tbDestinationFolder.Text = strDir
            ClickLater(f, CType(f, fSaveAsPdfPst).cmdConvert)
        ElseIf TypeOf f Is fSaveAsPdfEmail Then
            ClickLater(f, CType(f, fSaveAsPdfEmail).cmdConvert)
        Else
            FillFileDialog(f, frm.SaveFileDialog1, Path.Combine(strDir, "one.pdf"))
        End If
    End Sub

    Private Function Pdfs() As String()
        Return Directory.GetFiles(strDir, "*.pdf", SearchOption.AllDirectories)
    End Function

    ''' <summary>Bookmarks without children in the PDF (one per merged item).</summary>
    Private Function LeafBookmarks(strPdf As String) As Integer
        Dim fnCount As Func(Of PdfSharp.Pdf.PdfOutlineCollection, Integer) = Function(c) c.Sum(Function(o) If(o.HasChildren, fnCount(o.Outlines), 1))
        Return fnCount(PdfSharp.Pdf.IO.PdfReader.Open(strPdf, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).Outlines)
    End Function

    Private Sub CloseWindow()
        frm.Close()
    End Sub

    <Fact>
    Public Sub OpenPst_CheckFolders_CheckAll_ClosePst()
        OpenWindow(3)
        Dim objRoot = frm.tvAccounts.Nodes(0)
        Assert.Equal(Path.Combine(strDir, "Store.pst"), objRoot.Name)
        Assert.Equal("Inbox (3)", Inbox().Text)
        Assert.True(frm.tvAccounts.Visible)
        Inbox().Checked = True
        Assert.True(Inbox().Nodes(0).Checked)
        frm.lblAccountsList.Checked = True
        Assert.True(objRoot.Checked AndAlso Inbox().Checked)
        frm.lblAccountsList.Checked = False
        Assert.False(Inbox().Nodes(0).Checked)
        frm.tvAccounts.SelectedNode = Inbox()
        Invoke("cmdClosePst_Click", Nothing, Nothing)
        Assert.Equal(0, frm.tvAccounts.Nodes.Count)
        Assert.Equal(0, objRdoSessionCollection.Count)
        CloseWindow()
    End Sub

    ''' <summary>
    ''' 250 emails at 100 a page: three pages, the last holding 50; First/Previous on page 1 and
    ''' Next/Last on page 3 stay put; a column sort marks its header and the reset removes it.
    ''' </summary>
    <Fact>
    Public Sub ListFolder_PagesWithinBounds_SortsAndChecksAll()
        OpenWindow(250)
        Assert.Equal(5, frm.lvEmails.Columns.Count)
        Assert.Equal(100, frm.lvEmails.Items.Count)
        Assert.Equal(5, frm.lvEmails.Items(0).SubItems.Count)
        Assert.False(frm.cbPrevious.Enabled)
        Invoke("cbLast_Click", Nothing, Nothing)
        Assert.Equal(50, frm.lvEmails.Items.Count)
        Assert.False(frm.cbNext.Enabled)
        Invoke("cbNext_Click", Nothing, Nothing)
        Assert.Equal(3, intCurrentPage)
        Invoke("cbPrevious_Click", Nothing, Nothing)
        Assert.Equal(2, intCurrentPage)
        Invoke("cbFirst_Click", Nothing, Nothing)
        Invoke("cbPrevious_Click", Nothing, Nothing)
        Assert.Equal(1, intCurrentPage)
        Assert.Contains("1-100 of 250", frm.tbPages.Text)
        Invoke("lvEmails_ColumnClick", frm.lvEmails, New ColumnClickEventArgs(1))
        Assert.StartsWith("> ", frm.lvEmails.Columns(1).Text)
        Invoke("ResetColumnToolStripMenuItem_Click", Nothing, Nothing)
        Assert.Equal("Subject", frm.lvEmails.Columns(1).Text)
        frm.lblFolderName.Checked = True
        Assert.Equal(100, frm.lvEmails.CheckedItems.Count)
        CloseWindow()
    End Sub

    <Fact>
    Public Sub FilterAndRemoveFilter_TreeCountsAndListFollow()
        OpenWindow(30)
        Drive(Sub() Invoke("cbFilterPst_Click", Nothing, Nothing),
              Sub(f)
                  If TypeOf f Is frmFilters Then
                      CType(f, frmFilters).tbKeywords.Text = "Invoice"
                      ClickLater(f, CType(f, frmFilters).cmdOK)
                  End If
              End Sub)
        Assert.Equal("Inbox (3/30)", Inbox().Text)
        Assert.Equal(3, frm.lvEmails.Items.Count)
        Invoke("cbRemoveFilter_Click", Nothing, Nothing)
        Assert.Equal("Inbox (30)", Inbox().Text)
        Assert.Equal(30, frm.lvEmails.Items.Count)
        CloseWindow()
    End Sub

    <Fact>
    Public Sub DoubleClickEmail_PreviewShowsIt()
        OpenWindow(2)
        frm.lvEmails.Items(0).Selected = True
        Invoke("lvEmails_DoubleClick", Nothing, Nothing)
        Dim objPreview = Application.OpenForms.OfType(Of frmPreviewEmail)().Single()
        Assert.Contains("Subject: " & frm.lvEmails.Items(0).SubItems(1).Text, objPreview.tbHeaders.Text)
        Assert.Contains("Body", objPreview.tbBody.Text)
        objPreview.Close()
        CloseWindow()
    End Sub

    <Fact>
    Public Sub SaveOneEmail_ThroughTheFileDialog()
        OpenWindow(2)
        frm.lvEmails.Items(0).Selected = True
        Drive(Sub() Invoke("SaveAsPDFToolStripMenuItem_Click", Nothing, Nothing), AddressOf SaveAsHandler)
        Assert.True(File.Exists(Path.Combine(strDir, "one.pdf")))
        CloseWindow()
    End Sub

    <Fact>
    Public Sub SaveSelectedEmails_OnePdfEach()
        OpenWindow(3)
        frm.lvEmails.Items(0).Selected = True
        frm.lvEmails.Items(2).Selected = True
        Drive(Sub() Invoke("SaveAsPDFToolStripMenuItem_Click", Nothing, Nothing), AddressOf SaveAsHandler)
        Assert.Equal(2, Pdfs().Length)
        CloseWindow()
    End Sub

    <Fact>
    Public Sub SaveCheckedEmails_OnePdfEach()
        OpenWindow(3)
        frm.lblFolderName.Checked = True
        Drive(Sub() Invoke("SaveCheckedEmailsAsPDFToolStripMenuItem_Click", Nothing, Nothing), AddressOf SaveAsHandler)
        Assert.Equal(3, Pdfs().Length)
        CloseWindow()
    End Sub

    <Fact>
    Public Sub SaveFolder_AndCheckedFoldersOfAllPsts()
        OpenWindow(2)
        Drive(Sub() Invoke("cmdSaveAsPdfEmails_Click", Nothing, Nothing), AddressOf SaveAsHandler)
        Assert.Equal(2, Pdfs().Length)
        Inbox().Checked = True
        Drive(Sub() Invoke("cmdSaveAsPdfFolders_Click", Nothing, Nothing), AddressOf SaveAsHandler)
        Assert.Equal(4, Pdfs().Length)
        CloseWindow()
    End Sub

    ''' <summary>
    ''' Two emails dragged in, a file added through the dialog and one dropped; reorder, remove,
    ''' then the basket becomes one PDF with a bookmark per item.
    ''' </summary>
    <Fact>
    Public Sub Basket_DragAddReorderRemove_SavesOneMergedPdf()
        OpenWindow(3)
        Dim strText = Path.Combine(strDir, "a.txt")
        File.WriteAllText(strText, "file a")
        File.WriteAllText(Path.Combine(strDir, "b.txt"), "file b")
        frm.lvEmails.Items(0).Selected = True
        frm.lvEmails.Items(1).Selected = True
        GetType(fMain).GetField("blnFromInbox", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frm, True)
        Drop(frm.lblBasketInfo, New DataObject(frm.lvEmails.SelectedItems))
        Drive(Sub() Invoke("cbAdd_Click", Nothing, Nothing), Sub(f) FillFileDialog(f, frm.OFD, strText))
        Dim objDrop As New DataObject(DataFormats.FileDrop, New String() {Path.Combine(strDir, "b.txt")})
        Drop(frm.lblBasketInfo, objDrop)
        Assert.Equal(4, frm.lvBasket.Items.Count)
        Assert.True(frm.lvBasket.Visible)
        frm.lvBasket.SelectedItems.Clear()
        frm.lvBasket.Items(3).Selected = True
        Invoke("cbUp_Click", Nothing, Nothing)
        Assert.Equal("b.txt", frm.lvBasket.Items(2).Text)
        Invoke("cbRemove_Click", Nothing, Nothing)
        Assert.Equal(3, frm.lvBasket.Items.Count)
        Drive(Sub() Invoke("cmdSaveAsPdfBasket_Click", Nothing, Nothing), AddressOf SaveAsHandler)
        Assert.Equal(3, LeafBookmarks(Pdfs().Single()))
        Invoke("cbReset_Click", Nothing, Nothing)
        Assert.Equal(0, frm.lvBasket.Items.Count)
        Assert.True(frm.pBasketInfo.Visible)
        CloseWindow()
    End Sub

    ''' <summary>
    ''' An empty basket saves nothing and opens no dialog; a basket file deleted after it was added
    ''' is left out of the merged PDF without an error report.
    ''' </summary>
    <Fact>
    Public Sub Basket_EmptySavesNothing_MissingFileIsSkipped()
        OpenWindow(1)
        Dim blnDialog = False
        Drive(Sub() Invoke("cmdSaveAsPdfBasket_Click", Nothing, Nothing), Sub(f) blnDialog = blnDialog OrElse f IsNot frm)
        Assert.False(blnDialog)
        frm.lvEmails.Items(0).Selected = True
        GetType(fMain).GetField("blnFromInbox", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frm, True)
        Drop(frm.lblBasketInfo, New DataObject(frm.lvEmails.SelectedItems))
        Dim strGone = Path.Combine(strDir, "gone.txt")
        File.WriteAllText(strGone, "gone")
        Drive(Sub() Invoke("cbAdd_Click", Nothing, Nothing), Sub(f) FillFileDialog(f, frm.OFD, strGone))
        File.Delete(strGone)
        Drive(Sub() Invoke("cmdSaveAsPdfBasket_Click", Nothing, Nothing), AddressOf SaveAsHandler)
        Assert.Equal(1, LeafBookmarks(Pdfs().Single()))
        CloseWindow()
    End Sub

    ''' <summary>
    ''' Simple mode gets a copy of the tree; leaving it returns here without ending the program;
    ''' closing this window then ends it (subEnd releases the sessions).
    ''' </summary>
    <Fact>
    Public Sub SwitchToBatchWindowAndBack_CloseEnds()
        OpenWindow(1)
        Dim intNodes As Integer = 0
        Drive(Sub() Invoke("cmdSimpleMode_Click", Nothing, Nothing),
              Sub(f)
                  If TypeOf f Is frmBatchConvert Then
                      intNodes = CType(f, frmBatchConvert).tvAccounts.Nodes.Count
                      ClickLater(f, CType(f, frmBatchConvert).cmdAdvancedMode)
                  ElseIf TypeOf f Is fMain AndAlso f IsNot frm Then
                      Assert.Equal(1, CType(f, fMain).tvAccounts.Nodes.Count)
                      f.Close()
                  End If
              End Sub)
        Assert.Equal(1, intNodes)
        Assert.Null(objGlobalSettings)
    End Sub
End Class
