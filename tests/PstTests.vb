Imports System.IO.Compression
Imports System.Reflection
Imports System.Windows.Forms
Imports Footprint.Pst2Pdf

''' <summary>
''' The batch window's PST jobs on stand-in stores (zip archives of .eml files), through the
''' program's own code. Each test makes its stores in a fresh temp folder.
''' </summary>
Public Class PstTests
    ''' <summary>
    ''' A folder unique to this test object, since the Guid's "N" format gives 32 hex digits with no
    ''' hyphens; xUnit builds a new instance for every test, so no two tests share stores or output.
    ''' It is declared before strOut so that strOut's initializer can use it, because field
    ''' initializers run in declaration order.
    ''' </summary>
    Private ReadOnly strDir As String = Path.Combine(Path.GetTempPath(), "pst" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' The session list, Sql and enFilterData live outside this instance, so they are reset here so
    ''' that values left by an earlier test cannot change how stores load or filter.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(strDir)
        objRdoSessionCollection.Clear()
        Sql = ""
        enFilterData = Nothing
    End Sub

    ''' <summary>
    ''' Inbox: five mails, only a.eml matching keyword "budget", sender "alice", recipient "bob"
    ''' and 5 March 2024; each other mail misses exactly one of them. Inbox\Sub: one mail.
    ''' </summary>
    Friend Function MakeStore(strName As String) As String
        ' The file name without ".pst" is the store's name in folder paths, so MakeStore("Rules")
        ' is reached as "\\Rules\Inbox\Sub".
        Dim strPath = Path.Combine(strDir, strName & ".pst")
        Using objZip = ZipFile.Open(strPath, ZipArchiveMode.Create)
            ' a.eml meets all four criteria; b.eml misses the sender (Carol), c.eml the recipient
            ' (Dan), d.eml the date (6 March) and e.eml the keyword (Lunch).
            AddMail(objZip, "Inbox/a.eml", "Alice <alice@x.com>", "Bob <bob@y.com>", "Budget 2024", "05 Mar 2024 12:00")
            AddMail(objZip, "Inbox/b.eml", "Carol <carol@z.org>", "Bob <bob@y.com>", "Budget", "05 Mar 2024 12:00")
            AddMail(objZip, "Inbox/c.eml", "Alice <alice@x.com>", "Dan <dan@y.com>", "Budget", "05 Mar 2024 12:00")
            AddMail(objZip, "Inbox/d.eml", "Alice <alice@x.com>", "Bob <bob@y.com>", "Budget", "06 Mar 2024 12:00")
            AddMail(objZip, "Inbox/e.eml", "Alice <alice@x.com>", "Bob <bob@y.com>", "Lunch", "05 Mar 2024 12:00")
            ' The apostrophe exercises quoting in the generated filter SQL, and 23:30 on 4 March
            ' tests the end of a whole-day range.
            AddMail(objZip, "Inbox/Sub/f.eml", "Eve <eve@x.com>", "Bob <bob@y.com>", "O'Brien notes", "04 Mar 2024 23:30")
        End Using
        Return strPath
    End Function

    ''' <summary>
    ''' Builds a minimal RFC 822 message. The date gains ":00" seconds and the local machine's
    ''' current offset with the colon removed, so "05 Mar 2024 12:00" becomes "05 Mar 2024 12:00:00
    ''' +0100" on a machine at +01:00, and expected names such as 2024-03-05-12-00-00 use that same
    ''' wall-clock time.
    ''' </summary>
    Friend Shared Sub AddMail(objZip As ZipArchive, strEntry As String, strFrom As String, strTo As String, strSubject As String, strDate As String, Optional strBody As String = "Hello", Optional strAttachment As String = "")
        Using w As New StreamWriter(objZip.CreateEntry(strEntry).Open())
            w.Write("From: " & strFrom & vbCrLf & "To: " & strTo & vbCrLf & "Subject: " & strSubject & vbCrLf &
                    "Date: " & strDate & ":00 " & Date.Now.ToString("zzz").Replace(":", "") & vbCrLf)
            ' With no attachment name the mail is a single text/plain part. Otherwise it is
            ' multipart/mixed with boundary XX, holding the body part and then a text part,
            ' "attached text", whose name and filename are both strAttachment, closed by "--XX--".
            If strAttachment = "" Then
                w.Write("Content-Type: text/plain" & vbCrLf & vbCrLf & strBody & vbCrLf)
            Else
                w.Write("Content-Type: multipart/mixed; boundary=XX" & vbCrLf & vbCrLf & "--XX" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & strBody & vbCrLf &
                        "--XX" & vbCrLf & "Content-Type: text/plain; name=" & strAttachment & vbCrLf & "Content-Disposition: attachment; filename=" & strAttachment & vbCrLf & vbCrLf &
                        "attached text" & vbCrLf & "--XX--" & vbCrLf)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Writes objMsg (a MsgKit appointment, task or email) as the .msg entry strEntry. Late bound:
    ''' Appointment.Save and Task.Save hide Email.Save, which would write an IPM.Note.
    ''' </summary>
    Private Shared Sub AddMsg(objZip As ZipArchive, strEntry As String, objMsg As Object)
        ' A zip entry stream opened in Create mode can only be written forward, so the message is
        ' saved to a MemoryStream first and its bytes are then copied into the entry.
        Using objMem As New MemoryStream(), objOut = objZip.CreateEntry(strEntry).Open()
            objMsg.Save(objMem)
            objMsg.Dispose()
            Dim arrBytes = objMem.ToArray()
            objOut.Write(arrBytes, 0, arrBytes.Length)
        End Using
    End Sub

    ''' <summary>
    ''' Reflection finds a non-public instance method by name and calls it. Event handlers take
    ''' (sender, e), so callers pass Nothing and EventArgs.Empty. A wrong name makes GetMethod
    ''' return Nothing and the call fail, and an exception thrown inside the method arrives wrapped
    ''' in a TargetInvocationException.
    ''' </summary>
    Friend Shared Sub CallPrivate(o As Object, strName As String, ParamArray args As Object())
        o.GetType().GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Sub

    ''' <summary>
    ''' Opens the filter dialog of f, lets fnAnswer fill and close it, and checks no error report.
    ''' </summary>
    Private Shared Sub Filter(f As frmBatchConvert, fnAnswer As Action(Of frmFilters))
        ' The flag limits fnAnswer to the first frmFilters the callback sees, and the assertion
        ' after the run proves the dialog appeared at all. The list RunWithForms returns must be
        ' empty.
        Dim blnSeen = False
        Assert.Empty(RunWithForms(Sub() CallPrivate(f, "cbFilterPst_Click", Nothing, EventArgs.Empty),
                                  Sub(d)
                                      If TypeOf d Is frmFilters AndAlso Not blnSeen Then blnSeen = True : fnAnswer(d)
                                  End Sub))
        Assert.True(blnSeen)
    End Sub

    ''' <summary>
    ''' The window is created but never shown. Stores load in argument order, and that order becomes
    ''' the order of the tree's root nodes that the tests index.
    ''' </summary>
    Private Function OpenWindow(ParamArray arrStores As String()) As frmBatchConvert
        Dim f As New frmBatchConvert
        For Each strStore In arrStores
            CallPrivate(f, "LoadPST", strStore)
        Next
        Return f
    End Function

    ''' <summary>
    ''' For every store root, each top-level folder becomes "Text/ImageKey/child count", all joined
    ''' by commas; "Inbox (5)/folder/1" is an Inbox holding five mails, with the folder image and
    ''' one subfolder.
    ''' </summary>
    Private Shared Function Texts(f As frmBatchConvert) As String
        Return String.Join(",", f.tvAccounts.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text & "/" & c.ImageKey & "/" & c.Nodes.Count)))
    End Function

    <Fact>
    Public Sub OpenTwoStoresThenCloseTheSelectedOne()
        Dim strFirst = MakeStore("First"), strSecond = MakeStore("Second")
        Dim f = OpenWindow(strFirst, strSecond)
        Dim tv = f.tvAccounts
        ' Both stores have the same layout, so their rows match.
        Assert.Equal("Inbox (5)/folder/1,Inbox (5)/folder/1", Texts(f))
        Assert.Equal("Sub (1)", tv.Nodes(1).Nodes(0).Nodes(0).Text)
        ' The node Name serves as the folder ID (it is later passed to GetFolderFromID), so the
        ' same folder in two stores must get different Names.
        Assert.NotEqual(tv.Nodes(0).Nodes(0).Name, tv.Nodes(1).Nodes(0).Name)
        ' A grandchild, Sub, is selected to show that closing acts on the store that contains the
        ' selection, not only on a selected root.
        tv.SelectedNode = tv.Nodes(0).Nodes(0).Nodes(0)
        CallPrivate(f, "cmdClosePst_Click", Nothing, EventArgs.Empty)
        ' After the close only the second store's root remains, named by its file path, and one
        ' session is left.
        Assert.Equal(strSecond, tv.Nodes.Cast(Of TreeNode)().Single().Name)
        Assert.Equal(1, objRdoSessionCollection.Count)
    End Sub

    <Fact>
    Public Sub FilterDialogAppliesRemovesAndIgnoresAnEmptyFilter()
        Dim f = OpenWindow(MakeStore("Filtered"))
        Filter(f, Sub(d)
                      ' "ALICE" against a sender "alice" checks that matching ignores case. Only
                      ' a.eml meets all criteria, hence "(1/5)" below.
                      d.tbKeywords.Text = "budget"
                      d.tbFrom.Text = "ALICE"
                      d.tbTo.Text = "bob"
                      d.cmbTime.Text = "Received"
                      d.cmbTimeValue.Text = "Custom"
                      d.dtStart.Value = #3/5/2024#
                      d.dtEnd.Value = #3/5/2024#
                      d.cmdOK.PerformClick()
                  End Sub)
        Assert.Equal("Inbox (1/5)/folder/1", Texts(f))
        ' Removing the filter brings the plain count back and empties Sql.
        Filter(f, Sub(d) d.cmdRemoveFilter.PerformClick())
        Assert.Equal("Inbox (5)/folder/1", Texts(f))
        Assert.Equal("", Sql)
        ' Pressing OK with every field empty leaves the counts unfiltered.
        Filter(f, Sub(d) d.cmdOK.PerformClick())
        Assert.Equal("Inbox (5)/folder/1", Texts(f))
    End Sub

    ''' <summary>
    ''' Subject-or-Body keywords, a doubled quote, and a day range whose end bound is 23:59:00.
    ''' </summary>
    <Fact>
    Public Sub FilterSqlMatchesSubjectOrBodyQuotesAndWholeDays()
        ' Opening the window loads the store into objRdoSession, which the path lookup below uses.
        ' Each GetSQL() call builds the filter from enFilterData as it stands at that moment.
        Dim f = OpenWindow(MakeStore("Rules"))
        Dim objSub = objRdoSession.GetFolderFromPath("\\Rules\Inbox\Sub")
        ' With fIn = 2, "o'brien" matches the subject only if its quote is doubled in the SQL, and
        ' "HELLO" matches the default body "Hello". With fIn = 0 the same body-only word finds
        ' nothing.
        enFilterData.fIn = 2
        enFilterData.fKeyword = "o'brien"
        Assert.Equal(1, objSub.Items.Restrict(GetSQL()).Count)
        enFilterData.fKeyword = "HELLO"
        Assert.Equal(1, objSub.Items.Restrict(GetSQL()).Count)
        enFilterData.fIn = 0
        Assert.Equal(0, objSub.Items.Restrict(GetSQL()).Count)
        ' Assigning Nothing resets enFilterData to its default field values; the fields are set
        ' again right after, so it is a value type.
        enFilterData = Nothing
        enFilterData.fTime = "Sent"
        enFilterData.fTimeValue = "Custom"
        enFilterData.dteStartDate = #3/5/2024#
        enFilterData.dteEndDate = #3/5/2024#
        ' f.eml was sent at 23:30 on 4 March, so a 5 March range misses it. A 4 March range
        ' catches it because the end bound is 23:59:00 that day.
        Assert.Equal(0, objSub.Items.Restrict(GetSQL()).Count)
        enFilterData.dteStartDate = #3/4/2024#
        enFilterData.dteEndDate = #3/4/2024#
        Assert.Equal(1, objSub.Items.Restrict(GetSQL()).Count)
    End Sub

    <Fact>
    Public Sub SortByReceivedTimeFollowsTheDirection()
        Dim f = OpenWindow(MakeStore("Sorted"))
        Dim objItems = objRdoSession.GetFolderFromPath("\\Sorted\Inbox").Items
        ' Sorting with True as the second argument is descending: d.eml (6 March) must come first
        ' and the whole list must already be in descending order.
        objItems.Sort("ReceivedTime", True)
        Dim lstDates = CType(objItems, IEnumerable).Cast(Of Object)().Select(Function(m) CDate(m.ReceivedTime)).ToList()
        Assert.Equal(#3/6/2024 12:00:00 PM#, lstDates(0))
        Assert.Equal(lstDates.OrderByDescending(Function(d) d), lstDates)
        objItems.Sort("ReceivedTime", False)
        ' In ascending order a.eml must come first, although it shares its 5 March 12:00 time with
        ' b, c and e, so this line also fixes how those ties are ordered.
        Assert.Equal("Budget 2024", CType(objItems, IEnumerable).Cast(Of Object)().First().Subject)
    End Sub

    <Fact>
    Public Sub UnknownIdsGiveNothingAndAnUnreadableStoreIsSkipped()
        Dim strBad = Path.Combine(strDir, "Bad.pst")
        ' A text file that cannot be read as a store; loading must skip it and still load the good
        ' store after it.
        File.WriteAllText(strBad, "not a store")
        Dim f = OpenWindow(strBad, MakeStore("Good"))
        Assert.Equal(1, objRdoSessionCollection.Count)
        ' Each lookup must return Nothing rather than throw: an unknown message ID, a missing
        ' folder path, and a real folder ID paired with the wrong store ID.
        Assert.Null(objRdoSession.GetMessageFromID("unknown", ""))
        Assert.Null(objRdoSession.GetFolderFromPath("\\Good\Nowhere"))
        Assert.Null(objRdoSession.GetFolderFromID(f.tvAccounts.Nodes(0).Nodes(0).Name, "other store"))
    End Sub

    Friend ReadOnly strOut As String = Path.Combine(strDir, "out")
    ''' <summary>
    ''' Collects every message box seen, so each is closed only once and tests can count them.
    ''' </summary>
    Private ReadOnly lstBoxes As New List(Of Form)

    ''' <summary>
    ''' Starts the program (Sub Main) and, in the batch window it opens, runs fnJob outside the
    ''' driver's timer tick (so the job's own modal windows get their turns), then closes the window.
    ''' fnDialog handles every other window; message boxes (the trial one comes from the worker
    ''' thread) are closed on their own thread and kept in lstBoxes. Returns the error reports.
    ''' </summary>
    Friend Function RunInWindow(fnJob As Action(Of frmBatchConvert), Optional fnDialog As Action(Of Form) = Nothing) As List(Of String)
        ' Main starts the program from scratch, so the store list and sessions are reset before it
        ' runs.
        Dim blnStarted = False
        Directory.CreateDirectory(strOut)
        colPSTs = New Dictionary(Of String, String)
        objRdoSessionCollection.Clear()
        Return RunWithForms(AddressOf mMain.Main,
            Sub(f)
                If TypeOf f Is frmBatchConvert Then
                    ' BeginInvoke queues the job on the window's thread to run after this callback
                    ' returns, so modal dialogs the job opens are reported to the callback in
                    ' turn. The flag queues the job only once, and closing the window afterwards
                    ' lets Main return.
                    If Not blnStarted Then f.BeginInvoke(Sub()
                                                             fnJob(CType(f, frmBatchConvert))
                                                             f.Close()
                                                         End Sub)
                    blnStarted = True
                ElseIf f.GetType().Name = "MessageBoxForm" Then
                    ' Each new message box is closed asynchronously on its own thread and recorded
                    ' once.
                    If Not lstBoxes.Contains(f) Then lstBoxes.Add(f) : f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                ElseIf fnDialog IsNot Nothing Then
                    fnDialog(f)
                End If
            End Sub)
    End Function

    ''' <summary>
    ''' Opens arrStores in the window, checks all folders and starts the batch conversion; its
    ''' options dialog gets PDF type intType and the radio button strOption.
    ''' </summary>
    Friend Function RunBatch(intType As Integer, strOption As String, ParamArray arrStores As String()) As List(Of String)
        Return RunInWindow(Sub(b)
                               For Each strStore In arrStores
                                   CallPrivate(b, "LoadPST", strStore)
                               Next
                               ' Checking the accounts label checks every folder of every loaded
                               ' store.
                               b.lblAccountsList.Checked = True
                               CallPrivate(b, "cmdStartBatchConversionToPdf_Click", Nothing, EventArgs.Empty)
                           End Sub, Sub(d) Convert(d, intType, strOption))
    End Function

    ''' <summary>Fills a save dialog (fSaveAsPdfPst or fSaveAsPdfEmails) and presses Convert.</summary>
    Friend Sub Convert(d As Form, intType As Integer, strOption As String)
        ' Only the two save dialogs are filled; any other window passed as fnDialog is left alone.
        If Not (TypeOf d Is fSaveAsPdfPst OrElse TypeOf d Is fSaveAsPdfEmails) Then Return
        ' The dialog's controls are non-public instance properties, so reflection reads them, and
        ' the late-bound calls below set their members.
        Dim fnCtl = Function(strName As String) d.GetType().GetProperty(strName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d)
        fnCtl("tbDestinationFolder").Text = strOut
        ' The tests use index 0 for one PDF per email, 1 for one per folder and 2 for one per PST.
        fnCtl("cmbPDF").SelectedIndex = intType
        fnCtl(strOption).Checked = True
        fnCtl("cmdConvert").PerformClick()
    End Sub

    Private Function OutFiles(strSub As String) As String
        ' Lists only the files directly under strOut\strSub, sorted ordinally and joined by
        ' commas; "" means strOut itself. A missing folder throws.
        Return String.Join(",", Directory.GetFiles(Path.Combine(strOut, strSub)).Select(Function(s) Path.GetFileName(s)).OrderBy(Function(s) s, StringComparer.Ordinal))
    End Function

    Private Shared Function Bookmarks(c As PdfSharp.Pdf.PdfOutlineCollection) As String
        ' Outline titles are joined recursively, with each node's children in brackets, as in
        ' "Inbox (5)[...,Sub (1)[...]]".
        Return String.Join(",", c.Select(Function(o) o.Title & If(o.Outlines.Count > 0, "[" & Bookmarks(o.Outlines) & "]", "")))
    End Function

    ''' <summary>
    ''' The six attachment options of the batch run with one PDF per email, on two mails with a
    ''' text attachment each: PDFs named by the naming settings (received time and subject).
    ''' </summary>
    <Fact>
    Public Sub BatchEachEmailGivesEachAttachmentOptionItsResult()
        Dim strStore = Path.Combine(strDir, "Att.pst")
        Using objZip = ZipFile.Open(strStore, ZipArchiveMode.Create)
            AddMail(objZip, "Inbox/a.eml", "Alice <alice@x.com>", "Bob <bob@y.com>", "First", "05 Mar 2024 12:00", "Hello", "notes.txt")
            AddMail(objZip, "Inbox/b.eml", "Alice <alice@x.com>", "Bob <bob@y.com>", "Second", "06 Mar 2024 12:00", "Hello", "b.txt")
        End Using
        ' Expected names are the received time as yyyy-MM-dd-HH-mm-ss, a hyphen, then the subject.
        Const First = "2024-03-05-12-00-00-First", Second = "2024-03-06-12-00-00-Second"
        For Each objCase In {({"optNone", ""}), ({"optAttachmentToPdf", "---notes.txt.pdf"}), ({"optExtractAttachment", "---notes.txt"}),
                             ({"optEmbedAttachment", ""}), ({"optCombineAttachmentsToOnePdf", "_AttachmentsMerged.pdf"}), ({"optCombineEmailAndAttachmentsToOnePdf", ""})}
            ' Output is deleted before each option so that files from earlier options cannot
            ' count.
            If Directory.Exists(strOut) Then Directory.Delete(strOut, True)
            Assert.Empty(RunBatch(0, objCase(0), strStore))
            ' For the second mail "notes" becomes "b", so "---notes.txt.pdf" turns into
            ' "---b.txt.pdf"; "_AttachmentsMerged.pdf" has no "notes" and stays as it is.
            Dim lstExpected = {First & ".pdf", Second & ".pdf"}.Concat(If(objCase(1) = "", {}, {First & objCase(1), Second & objCase(1).Replace("notes", "b")}))
            Assert.Equal(String.Join(",", lstExpected.OrderBy(Function(s) s, StringComparer.Ordinal)), OutFiles("Att\Inbox"))
            Dim strPdf = Path.Combine(strOut, "Att", "Inbox", First & ".pdf")
            ' Only combining the email with its attachments adds the attachment as a second page.
            Assert.Equal(If(objCase(0) = "optCombineEmailAndAttachmentsToOnePdf", 2, 1), PdfSharp.Pdf.IO.PdfReader.Open(strPdf, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount)
            ' This needs pdfdetach on the PATH. Its listing of embedded files must name notes.txt
            ' for optEmbedAttachment alone.
            Dim objDetach = Process.Start(New ProcessStartInfo("pdfdetach", "-list """ & strPdf & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Assert.Equal(objCase(0) = "optEmbedAttachment", objDetach.StandardOutput.ReadToEnd().Contains("notes.txt"))
        Next
    End Sub

    ''' <summary>
    ''' One PDF per folder, then one per PST, from the checked folders of two stores (Sub of the
    ''' second store unchecked): merged PDFs with bookmarks per folder and email.
    ''' </summary>
    <Fact>
    Public Sub BatchMergesPerFolderAndPerPstWithBookmarks()
        Dim strOne = MakeStore("One"), strTwo = MakeStore("Two")
        For intType = 1 To 2
            ' The loop value is copied into a local so the lambda reads a variable of its own.
            Dim intRun = intType
            Assert.Empty(RunInWindow(Sub(b)
                                         CallPrivate(b, "LoadPST", strOne)
                                         CallPrivate(b, "LoadPST", strTwo)
                                         b.lblAccountsList.Checked = True
                                         ' Unchecking the second store's Sub folder must keep it
                                         ' out of both runs.
                                         b.tvAccounts.Nodes(1).Nodes(0).Nodes(0).Checked = False
                                         CallPrivate(b, "cmdStartBatchConversionToPdf_Click", Nothing, EventArgs.Empty)
                                     End Sub, Sub(d) Convert(d, intRun, If(intRun = 1, "optCombineFolderNone", "optCombinePstNone"))))
        Next
        ' strOut is not cleared between the two runs, so the per-folder files and the per-PST
        ' files sit side by side.
        Assert.Equal("Inbox.pdf", OutFiles("One\Inbox"))
        Assert.Equal("Sub.pdf", OutFiles("One\Inbox\Sub"))
        Assert.False(Directory.Exists(Path.Combine(strOut, "Two", "Inbox", "Sub")))
        Assert.Equal("One.pdf,Two.pdf", OutFiles(""))
        Dim objPdf = PdfSharp.Pdf.IO.PdfReader.Open(Path.Combine(strOut, "One.pdf"), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
        ' Five Inbox mails plus one in Sub, one page each.
        Assert.Equal(6, objPdf.PageCount)
        ' Newest first as listed. b.eml and c.eml would get the same name, so the later one gets
        ' "- 001" appended. The apostrophe is dropped from "O'Brien" in the title.
        Const Inbox = "2024-03-06-12-00-00-Budget,2024-03-05-12-00-00-Budget 2024,2024-03-05-12-00-00-Budget,2024-03-05-12-00-00-Budget- 001,2024-03-05-12-00-00-Lunch"
        Assert.Equal("Inbox (5)[" & Inbox & ",Sub (1)[2024-03-04-23-30-00-OBrien notes]]", Bookmarks(objPdf.Outlines))
        Assert.Equal(Inbox, Bookmarks(PdfSharp.Pdf.IO.PdfReader.Open(Path.Combine(strOut, "One", "Inbox", "Inbox.pdf"), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).Outlines))
    End Sub

    ''' <summary>
    ''' The tree's context menu converts the clicked folder only, with the filter applied (keyword
    ''' "budget" from "alice": three of Inbox's five mails), into the chosen folder itself.
    ''' </summary>
    <Fact>
    Public Sub ContextMenuConvertsTheClickedFolderWithTheFilter()
        Dim strOne = MakeStore("One")
        Assert.Empty(RunInWindow(Sub(b)
                                     CallPrivate(b, "LoadPST", strOne)
                                     Dim objNode = b.tvAccounts.Nodes(0).Nodes(0)
                                     ' A right-click on Inbox makes it the node the context menu
                                     ' acts on.
                                     CallPrivate(b, "tvAccounts_NodeMouseClick", Nothing, New TreeNodeMouseClickEventArgs(objNode, MouseButtons.Right, 1, 0, 0))
                                     CallPrivate(b, "cbFilterPst_Click", Nothing, EventArgs.Empty)
                                     CallPrivate(b, "ToolStripMenuItem3_Click", Nothing, EventArgs.Empty)
                                 End Sub,
                                 Sub(d)
                                     If TypeOf d Is frmFilters Then
                                         CType(d, frmFilters).tbKeywords.Text = "budget"
                                         CType(d, frmFilters).tbFrom.Text = "alice"
                                         CType(d, frmFilters).cmdOK.PerformClick()
                                     ElseIf TypeOf d Is fSaveAsPdfEmails Then
                                         Convert(d, 0, "optNone")
                                     End If
                                 End Sub))
        ' The filter keeps a.eml, c.eml and d.eml, which match "budget" from alice; b.eml (Carol)
        ' and e.eml (Lunch) drop out. The PDFs land directly in the chosen folder, with no store
        ' or folder subfolders.
        Assert.Equal("2024-03-05-12-00-00-Budget 2024.pdf,2024-03-05-12-00-00-Budget.pdf,2024-03-06-12-00-00-Budget.pdf", OutFiles(""))
    End Sub

    ''' <summary>
    ''' In trial a folder stops after 101 of its 102 mails, and the program says so once.
    ''' </summary>
    <Fact>
    Public Sub TrialCapStopsAFolderAfter101ItemsWithTheProgramsMessage()
        Dim strStore = Path.Combine(strDir, "Big.pst")
        Using objZip = ZipFile.Open(strStore, ZipArchiveMode.Create)
            ' 102 mails is one more than the 101 the folder may produce in this run.
            For i = 1 To 102
                AddMail(objZip, "Inbox/" & i & ".eml", "a@x.com", "b@y.com", "Mail " & i, "05 Mar 2024 12:00")
            Next
        End Using
        Assert.Empty(RunBatch(0, "optNone", strStore))
        Assert.Equal(101, Directory.GetFiles(Path.Combine(strOut, "Big", "Inbox")).Length)
        ' Single requires exactly one message box, and it must carry the program's title.
        Assert.Equal("PST 2 PDF Converter", lstBoxes.Single().Text)
    End Sub

    ''' <summary>
    ''' With no folder checked the batch run tells the user and converts nothing.
    ''' </summary>
    <Fact>
    Public Sub BatchWithNoFolderCheckedConvertsNothing()
        Dim strOne = MakeStore("One")
        Assert.Empty(RunInWindow(Sub(b)
                                     CallPrivate(b, "LoadPST", strOne)
                                     ' With nothing checked the run must show one box and leave
                                     ' strOut, created by RunInWindow, empty.
                                     b.lblAccountsList.Checked = False
                                     CallPrivate(b, "cmdStartBatchConversionToPdf_Click", Nothing, EventArgs.Empty)
                                 End Sub, Sub(d) Convert(d, 0, "optNone")))
        Assert.Single(lstBoxes)
        Assert.Empty(Directory.GetFileSystemEntries(strOut))
    End Sub

    ''' <summary>
    ''' A store with Inbox (a mail), Calendar (two appointments) and Tasks (two tasks); in Settings,
    ''' Naming, appointments get Subject then Start and tasks Subject then DueDate. Each item's PDF
    ''' is named from its own class's fields and shows them above its body; the mail as before.
    ''' </summary>
    <Fact>
    Public Sub BatchNamesAndShowsAppointmentsAndTasksByTheirOwnFields()
        Dim strStore = Path.Combine(strDir, "Cal.pst")
        Using objZip = ZipFile.Open(strStore, ZipArchiveMode.Create)
            AddMail(objZip, "Inbox/a.eml", "Alice <alice@x.com>", "Bob <bob@y.com>", "First", "05 Mar 2024 12:00")
            For i = 1 To 2
                ' Start and end are passed in UTC. The expected names show local 09:00, so Meeting
                ' 1 (7 March plus one day) becomes 2024-03-08-09-00-00.
                Dim objAppt As New MsgKit.Appointment(New MsgKit.Sender("olga@x.com", "Olga"), "Meeting " & i) With {.Location = "Room " & i, .BodyText = "Agenda " & i,
                    .MeetingStart = #3/7/2024 9:00:00 AM#.AddDays(i).ToUniversalTime(), .MeetingEnd = #3/7/2024 10:30:00 AM#.AddDays(i).ToUniversalTime()}
                objAppt.Recipients.AddTo("bob@y.com", "Bob")
                AddMsg(objZip, "Calendar/" & i & ".msg", objAppt)
                ' Due dates 14 March plus i give 15 and 16 March, and 0.25 * i gives 25 and 50 in
                ' the names.
                AddMsg(objZip, "Tasks/" & i & ".msg", New MsgKit.Task(New MsgKit.Sender("olga@x.com", "Olga"), "Task " & i) With {.BodyText = "Steps " & i,
                    .StartDate = #3/1/2024#, .DueDate = #3/14/2024#.AddDays(i), .Status = MsgKit.Enums.TaskStatus.InProgress, .PercentageComplete = 0.25 * i, .Owner = "Tom"})
            Next
        End Using
        ' The Settings dialog saves naming choices that would outlast this test, so they are
        ' captured first and restored in Finally even if the run fails.
        Dim dicStored = SettingsTests.Snapshot()
        Try
            Assert.Empty(RunInWindow(Sub(b)
                                         ' Settings is opened first so the naming choices are
                                         ' saved before the store loads and the batch starts.
                                         b.cmdSettings.PerformClick()
                                         CallPrivate(b, "LoadPST", strStore)
                                         b.lblAccountsList.Checked = True
                                         CallPrivate(b, "cmdStartBatchConversionToPdf_Click", Nothing, EventArgs.Empty)
                                     End Sub,
                                     Sub(d)
                                         Dim s = TryCast(d, fSettings)
                                         If s Is Nothing Then Convert(d, 0, "optNone") : Return
                                         ' RecurrenceState as the third field appears as
                                         ' "Appointment Not Recurring" in the names below.
                                         s.cboAppointment1.SelectedItem = "Subject" : s.cboAppointment2.SelectedItem = "Start" : s.cboAppointment3.SelectedItem = "RecurrenceState" : s.cboSeparatorAppointment.SelectedItem = "Hypen (-)" : s.cboSeparatorAppointment2.SelectedItem = "Hypen (-)"
                                         s.cboTask1.SelectedItem = "Subject" : s.cboTask2.SelectedItem = "DueDate" : s.cboTask3.SelectedItem = "PercentComplete" : s.cboSeparatorTask.SelectedItem = "Hypen (-)" : s.cboSeparatorTask2.SelectedItem = "Hypen (-)"
                                         s.cmdSave.PerformClick()
                                     End Sub))
        Finally
            SettingsTests.Restore(dicStored)
        End Try
        Assert.Equal("2024-03-05-12-00-00-First.pdf", OutFiles("Cal\Inbox"))
        Assert.Equal("Meeting 1-2024-03-08-09-00-00-Appointment Not Recurring.pdf,Meeting 2-2024-03-09-09-00-00-Appointment Not Recurring.pdf", OutFiles("Cal\Calendar"))
        Assert.Equal("Task 1-2024-03-15-00-00-00-25.pdf,Task 2-2024-03-16-00-00-00-50.pdf", OutFiles("Cal\Tasks"))
        ' pdftotext -raw output has its newlines turned into spaces so that the header fields can
        ' be matched as one line.
        Dim fnText = Function(strPdf As String) PdfTests.Tool("pdftotext", "-raw """ & Path.Combine(strOut, "Cal", strPdf) & """ -").Replace(vbLf, " ")
        Dim strAppt = fnText("Calendar/Meeting 2-2024-03-09-09-00-00-Appointment Not Recurring.pdf"), strTask = fnText("Tasks/Task 2-2024-03-16-00-00-00-50.pdf")
        ' Dates are formatted with the local culture's "F" and "D" patterns, the same ones the PDF
        ' header must use.
        Assert.Contains("Subject: Meeting 2 Location: Room 2 Start: " & #3/9/2024 9:00:00 AM#.ToString("F") & " End: " & #3/9/2024 10:30:00 AM#.ToString("F") & " Organizer: Olga Required Attendees: Bob Agenda 2", strAppt)
        Assert.Contains("Subject: Task 2 Start date: " & #3/1/2024#.ToString("D") & " Due date: " & #3/16/2024#.ToString("D") & " Status: In Progress % Complete: 50% Owner: Tom Steps 2", strTask)
    End Sub
End Class
