Imports System.IO.Compression
Imports System.Reflection
Imports System.Windows.Forms
Imports Footprint.Pst2Pdf

''' <summary>
''' The batch window's PST jobs on stand-in stores (zip archives of .eml files), through the
''' program's own code. Each test makes its stores in a fresh temp folder.
''' </summary>
Public Class PstTests
    Private ReadOnly strDir As String = Path.Combine(Path.GetTempPath(), "pst" & Guid.NewGuid().ToString("N"))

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
    Private Function MakeStore(strName As String) As String
        Dim strPath = Path.Combine(strDir, strName & ".pst")
        Using objZip = ZipFile.Open(strPath, ZipArchiveMode.Create)
            AddMail(objZip, "Inbox/a.eml", "Alice <alice@x.com>", "Bob <bob@y.com>", "Budget 2024", "05 Mar 2024 12:00")
            AddMail(objZip, "Inbox/b.eml", "Carol <carol@z.org>", "Bob <bob@y.com>", "Budget", "05 Mar 2024 12:00")
            AddMail(objZip, "Inbox/c.eml", "Alice <alice@x.com>", "Dan <dan@y.com>", "Budget", "05 Mar 2024 12:00")
            AddMail(objZip, "Inbox/d.eml", "Alice <alice@x.com>", "Bob <bob@y.com>", "Budget", "06 Mar 2024 12:00")
            AddMail(objZip, "Inbox/e.eml", "Alice <alice@x.com>", "Bob <bob@y.com>", "Lunch", "05 Mar 2024 12:00")
            AddMail(objZip, "Inbox/Sub/f.eml", "Eve <eve@x.com>", "Bob <bob@y.com>", "O'Brien notes", "04 Mar 2024 23:30")
        End Using
        Return strPath
    End Function

    Private Shared Sub AddMail(objZip As ZipArchive, strEntry As String, strFrom As String, strTo As String, strSubject As String, strDate As String, Optional strBody As String = "Hello")
        Using w As New StreamWriter(objZip.CreateEntry(strEntry).Open())
            w.Write("From: " & strFrom & vbCrLf & "To: " & strTo & vbCrLf & "Subject: " & strSubject & vbCrLf &
                    "Date: " & strDate & ":00 " & Date.Now.ToString("zzz").Replace(":", "") & vbCrLf &
                    "Content-Type: text/plain" & vbCrLf & vbCrLf & strBody & vbCrLf)
        End Using
    End Sub

    Private Shared Sub CallPrivate(o As Object, strName As String, ParamArray args As Object())
        o.GetType().GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Sub

    ''' <summary>
    ''' Opens the filter dialog of f, lets fnAnswer fill and close it, and checks no error report.
    ''' </summary>
    Private Shared Sub Filter(f As frmBatchConvert, fnAnswer As Action(Of frmFilters))
        Dim blnSeen = False
        Assert.Empty(RunWithForms(Sub() CallPrivate(f, "cbFilterPst_Click", Nothing, EventArgs.Empty),
                                  Sub(d)
                                      If TypeOf d Is frmFilters AndAlso Not blnSeen Then blnSeen = True : fnAnswer(d)
                                  End Sub))
        Assert.True(blnSeen)
    End Sub

    Private Function OpenWindow(ParamArray arrStores As String()) As frmBatchConvert
        Dim f As New frmBatchConvert
        For Each strStore In arrStores
            CallPrivate(f, "LoadPST", strStore)
        Next
        Return f
    End Function

    Private Shared Function Texts(f As frmBatchConvert) As String
        Return String.Join(",", f.tvAccounts.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text & "/" & c.ImageKey & "/" & c.Nodes.Count)))
    End Function

    <Fact>
    Public Sub OpenTwoStoresThenCloseTheSelectedOne()
        Dim strFirst = MakeStore("First"), strSecond = MakeStore("Second")
        Dim f = OpenWindow(strFirst, strSecond)
        Dim tv = f.tvAccounts
        Assert.Equal("Inbox (5)/folder/1,Inbox (5)/folder/1", Texts(f))
        Assert.Equal("Sub (1)", tv.Nodes(1).Nodes(0).Nodes(0).Text)
        Assert.NotEqual(tv.Nodes(0).Nodes(0).Name, tv.Nodes(1).Nodes(0).Name)
        tv.SelectedNode = tv.Nodes(0).Nodes(0).Nodes(0)
        CallPrivate(f, "cmdClosePst_Click", Nothing, EventArgs.Empty)
        Assert.Equal(strSecond, tv.Nodes.Cast(Of TreeNode)().Single().Name)
        Assert.Equal(1, objRdoSessionCollection.Count)
    End Sub

    <Fact>
    Public Sub FilterDialogAppliesRemovesAndIgnoresAnEmptyFilter()
        Dim f = OpenWindow(MakeStore("Filtered"))
        Filter(f, Sub(d)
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
        Filter(f, Sub(d) d.cmdRemoveFilter.PerformClick())
        Assert.Equal("Inbox (5)/folder/1", Texts(f))
        Assert.Equal("", Sql)
        Filter(f, Sub(d) d.cmdOK.PerformClick())
        Assert.Equal("Inbox (5)/folder/1", Texts(f))
    End Sub

    ''' <summary>
    ''' Subject-or-Body keywords, a doubled quote, and a day range whose end bound is 23:59:00.
    ''' </summary>
    <Fact>
    Public Sub FilterSqlMatchesSubjectOrBodyQuotesAndWholeDays()
        Dim f = OpenWindow(MakeStore("Rules"))
        Dim objSub = objRdoSession.GetFolderFromPath("\\Rules\Inbox\Sub")
        enFilterData.fIn = 2
        enFilterData.fKeyword = "o'brien"
        Assert.Equal(1, objSub.Items.Restrict(GetSQL()).Count)
        enFilterData.fKeyword = "HELLO"
        Assert.Equal(1, objSub.Items.Restrict(GetSQL()).Count)
        enFilterData.fIn = 0
        Assert.Equal(0, objSub.Items.Restrict(GetSQL()).Count)
        enFilterData = Nothing
        enFilterData.fTime = "Sent"
        enFilterData.fTimeValue = "Custom"
        enFilterData.dteStartDate = #3/5/2024#
        enFilterData.dteEndDate = #3/5/2024#
        Assert.Equal(0, objSub.Items.Restrict(GetSQL()).Count)
        enFilterData.dteStartDate = #3/4/2024#
        enFilterData.dteEndDate = #3/4/2024#
        Assert.Equal(1, objSub.Items.Restrict(GetSQL()).Count)
    End Sub

    <Fact>
    Public Sub SortByReceivedTimeFollowsTheDirection()
        Dim f = OpenWindow(MakeStore("Sorted"))
        Dim objItems = objRdoSession.GetFolderFromPath("\\Sorted\Inbox").Items
        objItems.Sort("ReceivedTime", True)
        Dim lstDates = CType(objItems, IEnumerable).Cast(Of Object)().Select(Function(m) CDate(m.ReceivedTime)).ToList()
        Assert.Equal(#3/6/2024 12:00:00 PM#, lstDates(0))
        Assert.Equal(lstDates.OrderByDescending(Function(d) d), lstDates)
        objItems.Sort("ReceivedTime", False)
        Assert.Equal("Budget 2024", CType(objItems, IEnumerable).Cast(Of Object)().First().Subject)
    End Sub

    <Fact>
    Public Sub UnknownIdsGiveNothingAndAnUnreadableStoreIsSkipped()
        Dim strBad = Path.Combine(strDir, "Bad.pst")
        File.WriteAllText(strBad, "not a store")
        Dim f = OpenWindow(strBad, MakeStore("Good"))
        Assert.Equal(1, objRdoSessionCollection.Count)
        Assert.Null(objRdoSession.GetMessageFromID("unknown", ""))
        Assert.Null(objRdoSession.GetFolderFromPath("\\Good\Nowhere"))
        Assert.Null(objRdoSession.GetFolderFromID(f.tvAccounts.Nodes(0).Nodes(0).Name, "other store"))
    End Sub

    ''' <summary>
    ''' Starts the program (Sub Main); in its batch window opens arrStores, checks every folder and
    ''' starts the batch conversion, whose options dialog fnOptions fills. Returns the error reports.
    ''' </summary>
    Private Function RunBatch(fnOptions As Action(Of fSaveAsPdfPst), ParamArray arrStores As String()) As List(Of String)
        Dim blnStarted = False
        colPSTs = New Dictionary(Of String, String)
        Return RunWithForms(AddressOf mMain.Main,
            Sub(f)
                If TypeOf f Is frmBatchConvert AndAlso Not blnStarted Then
                    blnStarted = True
                    Dim b = CType(f, frmBatchConvert)
                    For Each strStore In arrStores
                        CallPrivate(b, "LoadPST", strStore)
                    Next
                    b.lblAccountsList.Checked = True
                    ' Posted, so the modal windows it opens run outside this timer tick.
                    b.BeginInvoke(Sub()
                                      CallPrivate(b, "cmdStartBatchConversionToPdf_Click", Nothing, EventArgs.Empty)
                                      b.Close()
                                  End Sub)
                ElseIf TypeOf f Is fSaveAsPdfPst Then
                    Dim d = CType(f, fSaveAsPdfPst)
                    d.tbDestinationFolder.Text = Path.Combine(strDir, "out")
                    fnOptions(d)
                    d.cmdConvert.PerformClick()
                End If
            End Sub)
    End Function

    <Fact>
    Public Sub BatchEachEmail()
        Directory.CreateDirectory(Path.Combine(strDir, "out"))
        Dim lst = RunBatch(Sub(d) d.cmbPDF.SelectedIndex = 0, MakeStore("One"), MakeStore("Two"))
        Console.WriteLine(String.Join(vbLf, lst))
        Console.WriteLine(String.Join(vbLf, Directory.GetFiles(strDir, "*", SearchOption.AllDirectories)))
        Assert.Empty(lst)
    End Sub
End Class
