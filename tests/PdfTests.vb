Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Footprint.Pst2Pdf
Imports PdfSharp.Pdf.IO

''' <summary>
''' PDF jobs of the program (merge, stamps, Bates, security, encrypted attachments, embedded files)
''' on PDFs made by its own CreateBlankPdf, checked with poppler's pdfinfo/pdftotext/pdfdetach.
''' </summary>
Public Class PdfTests
    Implements IDisposable
    ''' <summary>
    ''' Each test instance gets its own uniquely named folder under the temp path.
    ''' </summary>
    Private ReadOnly strDir As String = Path.Combine(Path.GetTempPath(), "pdftests_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit runs each test on a new instance, so every test starts with default settings, no
    ''' watermark, security or Bates stamp, and empty PDF and embedding lists.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(strDir)
        objGlobalSettings = New cSettings
        PDFWatermark = New cWatermark
        PDFSecurity = New cSecurity
        PDFBates = New cBate
        dicPdfsList.Clear()
        dicFilesToBeEmbeddedToPdf.Clear()
    End Sub

    ''' <summary>
    ''' Leaves no stamp or security behind for the other classes' jobs.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        PDFWatermark = New cWatermark
        PDFSecurity = New cSecurity
        PDFBates = New cBate
    End Sub

    ''' <summary>
    ''' Builds a multi-page file by merging: each pass creates a one-page PDF whose text is the name
    ''' plus the page number, e.g. "b.pdf2", merges the current file and that page into strFile
    ''' &amp; ".m" through dicPdfsList, then copies the result back over strFile.
    ''' </summary>
    Private Function MakePdf(strName As String, Optional intPages As Integer = 1) As String
        Dim strFile = Path.Combine(strDir, strName)
        CreateBlankPdf(strFile, strName)
        For i = 2 To intPages
            Dim strNext = strFile & i & ".pdf"
            CreateBlankPdf(strNext, strName & i)
            dicPdfsList.Clear()
            ' The keys are added in order so the existing pages come before the new one.
            dicPdfsList.Add("1", New mPDF.cPdf With {.PdfPath = strFile})
            dicPdfsList.Add("2", New mPDF.cPdf With {.PdfPath = strNext})
            CombinePdfs(strFile & ".m")
            File.Copy(strFile & ".m", strFile, True)
        Next
        ' The list is emptied so the caller starts with nothing queued for merging.
        dicPdfsList.Clear()
        Return strFile
    End Function

    ''' <summary>
    ''' Encryption goes through the normal stamping pass with only an open password set, and
    ''' security is reset afterwards so later stamps do not encrypt.
    ''' </summary>
    Private Function MakeEncryptedPdf(strName As String, strPassword As String) As String
        Dim strFile = MakePdf(strName)
        PDFSecurity = New cSecurity With {.blnOpenPassword = True, .strOpenPassword = strPassword}
        Stamp(strFile)
        PDFSecurity = New cSecurity
        Return strFile
    End Function

    ''' <summary>
    ''' Stamps as the program does after a conversion; any window (an error report) fails the test.
    ''' </summary>
    Private Shared Sub Stamp(strFile As String)
        ' AddPageNumberAndFooterCaption applies every stamp and the security settings in one pass;
        ' each window that opens is closed, and the returned list must be empty.
        Assert.Empty(RunWithForms(Sub() AddPageNumberAndFooterCaption(strFile), Sub(f) f.Close(), 30))
    End Sub

    ''' <summary>
    ''' Standard output and then standard error are read and joined, so a tool's error message (such
    ''' as a password failure) can be asserted like normal output.
    ''' </summary>
    Friend Shared Function Tool(strExe As String, strArgs As String) As String
        Dim p = Process.Start(New ProcessStartInfo(strExe, strArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim strOut = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
        p.WaitForExit()
        Return strOut
    End Function

    ''' <summary>
    ''' (word, x, y from the top) of every word pdftotext finds.
    ''' </summary>
    Private Shared Function Words(strFile As String, Optional strArgs As String = "") As List(Of Tuple(Of String, Double, Double))
        ' pdftotext -bbox writes an HTML page with one element per word carrying xMin, yMin, xMax
        ' and yMax; only xMin, yMin and the word are kept, and Val parses them with "." as the
        ' decimal point in any culture.
        Return Regex.Matches(Tool("pdftotext", strArgs & " -bbox """ & strFile & """ -"), "xMin=""([\d.]+)"" yMin=""([\d.]+)""[^>]*>([^<]*)<").Cast(Of Match)().
            Select(Function(m) Tuple.Create(m.Groups(3).Value, CDbl(Val(m.Groups(1).Value)), CDbl(Val(m.Groups(2).Value)))).ToList()
    End Function

    ''' <summary>
    ''' Bookmarks are on with page counts, and merging a mailbox into one PDF makes path segments
    ''' ending in ".folder" into nested outline levels named without that suffix.
    ''' </summary>
    <Fact>
    Public Sub Merge_AddsPagesAndNestedBookmarksPerFolderAndFile()
        objGlobalSettings.intAddBookmark = 1
        objGlobalSettings.intAddPagesCountInBookmark = 1
        blnMergeMailboxToOnePdf = True
        ' a.pdf has one page and b.pdf two, so the merge must give 3.
        Dim strA = MakePdf("a.pdf"), strB = MakePdf("b.pdf", 2)
        dicPdfsList.Add("a", New mPDF.cPdf With {.PdfPath = strA, .pdfBookmark = "Box.folder---Inbox.folder---a.pdf"})
        dicPdfsList.Add("b", New mPDF.cPdf With {.PdfPath = strB, .pdfBookmark = "Box.folder---Inbox.folder---b.pdf"})
        Dim strOut = PerformPDFMerger(Path.Combine(strDir, "out.pdf"))
        Dim doc = PdfReader.Open(strOut, PdfDocumentOpenMode.Import)
        Assert.Equal(3, doc.PageCount)
        Dim objInbox = doc.Outlines.Single().Outlines.Single()
        Assert.Equal({"Box", "Inbox"}, {doc.Outlines(0).Title, objInbox.Title})
        ' Only the two-page file's title gets "(2 Pages)"; the one-page a.pdf keeps its bare name.
        Assert.Equal({"a.pdf", "b.pdf (2 Pages)"}, objInbox.Outlines.Select(Function(o) o.Title).ToArray())
        ' b.pdf's outline points at page index 1, the first page after a.pdf's single page.
        Assert.Same(doc.Pages(1), objInbox.Outlines(1).DestinationPage)
        Assert.Contains("b.pdf2", Tool("pdftotext", """" & strOut & """ -"))
        ' With the page count off and a bookmark without folder segments, the result is one
        ' top-level outline with the plain name.
        objGlobalSettings.intAddPagesCountInBookmark = 0
        dicPdfsList.Clear()
        dicPdfsList.Add("b", New mPDF.cPdf With {.PdfPath = strB, .pdfBookmark = "b.pdf"})
        Assert.Equal("b.pdf", PdfReader.Open(PerformPDFMerger(Path.Combine(strDir, "out2.pdf")), PdfDocumentOpenMode.Import).Outlines.Single().Title)
    End Sub

    ''' <summary>
    ''' A two-page file is stamped at each of the six page number locations.
    ''' </summary>
    <Fact>
    Public Sub PageNumbers_AreDrawnAtEachOfTheSixPositions()
        objGlobalSettings.intAddPageNumber = 1
        For intLoc = 0 To 5
            Dim strFile = MakePdf("p" & intLoc & ".pdf", 2)
            objGlobalSettings.intPageNumberLocation = intLoc
            Stamp(strFile)
            Dim w = Words(strFile).Where(Function(x) x.Item1 = "Page").ToList()
            Assert.Equal(2, w.Count)
            ' Locations 0 to 2 put the number near the top (under 100 points from it), 3 to 5 near
            ' the bottom.
            Assert.Equal(intLoc < 3, w(0).Item3 < 100)
            ' intLoc Mod 3 picks the band: x divided by 204 and rounded down is 0, 1 or 2, e.g.
            ' location 4 must place "Page" at an x from 204 up to 408.
            Assert.Equal(intLoc Mod 3, CInt(Math.Floor(w(0).Item2 / 204)))
            ' -f 2 starts the text at page 2, where the second number must read "Page 2 of 2".
            Assert.Contains("Page 2 of 2", Tool("pdftotext", "-f 2 """ & strFile & """ -"))
        Next
    End Sub

    <Fact>
    Public Sub TitleCaption_GoesToHeaderOrFooter()
        objGlobalSettings.intAddTitleCaption = 1
        objGlobalSettings.strTitleCaption = "Case Caption"
        For intLoc = 0 To 1
            Dim strFile = MakePdf("c" & intLoc & ".pdf")
            objGlobalSettings.intTitleCaptionLocation = intLoc
            Stamp(strFile)
            Dim w = Words(strFile).Single(Function(x) x.Item1 = "Caption")
            ' Location 0 puts the caption in the header, near the top; 1 puts it in the footer.
            Assert.Equal(intLoc = 0, w.Item3 < 100)
        Next
    End Sub

    <Fact>
    Public Sub TextWatermark_IsDrawnRotatedAcrossThePage()
        ' Two watermark lines, bold italic 40-point Arial at -45 degrees and opacity 30, with font
        ' colour 10.
        PDFWatermark = New cWatermark With {.WatermarkType = enWatermarkType.Text, .watermarkText = {"DRAFT", "COPY"}, .FontName = "Arial",
            .blnBold = True, .blnItalics = True, .intFontColor = 10, .watermarkFontSize = 40, .watermarkRotation = -45, .watermarkFontOpacity = 30}
        Dim strFile = MakePdf("w.pdf")
        Stamp(strFile)
        ' -raw keeps reading order, and with line breaks removed both lines must come out as
        ' "DRAFTCOPY".
        Assert.Contains("DRAFTCOPY", Tool("pdftotext", "-raw """ & strFile & """ -").Replace(vbLf, ""))
        Dim doc = PdfReader.Open(strFile, PdfDocumentOpenMode.Import)
        ' All the first page's content streams are joined and decoded so the drawing operators can
        ' be matched as text.
        Dim strContent = Text.Encoding.ASCII.GetString(doc.Pages(0).Contents.CreateSingleContent().Stream.UnfilteredValue)
        ' -45 degrees, scaled to fill the page: [s -s s s x y] with s > 1.
        Assert.Matches("\n([2-9][\d.]*) -\1 \1 \1 [\d.]+ [\d.]+ cm\n", strContent)
        ' The fill colour must come out as the RGB values 1 0 0.
        Assert.Contains("1 0 0 rg", strContent)
    End Sub

    <Fact>
    Public Sub ImageWatermark_IsDrawnOnEveryPage()
        ' The 100×50 size lets pdfimages rows be counted by their dimensions.
        Dim strImage = Path.Combine(strDir, "logo.png")
        Using bmp As New Drawing.Bitmap(100, 50)
            bmp.Save(strImage, Drawing.Imaging.ImageFormat.Png)
        End Using
        PDFWatermark = New cWatermark With {.WatermarkType = enWatermarkType.Image, .WatermarkImagePath = strImage, .watermarkFontOpacity = 40}
        Dim strFile = MakePdf("i.pdf", 2)
        Stamp(strFile)
        Assert.Equal(2, Regex.Matches(Tool("pdfimages", "-list """ & strFile & """"), " image +100 +50 ").Count)
        ' An opacity of 40 must be written as a fill alpha of 0.4.
        Assert.Contains("/ca 0.4", File.ReadAllText(strFile))
    End Sub

    <Fact>
    Public Sub Bates_StampsNumbersAndKeepsTheCounterPerTemplate()
        ' The counter is kept in the registry per template name, so a fresh name each run starts
        ' the count at batesStartAt.
        Dim strTemplate = "T" & Guid.NewGuid().ToString("N")
        ' Four digits starting at 7 with prefix AB and suffix X gives "AB0007X".
        PDFBates = New cBate With {.BatesTemplateName = strTemplate, .batesDigits = 4, .batesStartAt = 7, .batesPrefix = "AB", .batesSuffix = "X",
            .batesFontSize = 9, .batesPlacement = enBatesPlacement.BottomRight, .FontName = "Courier"}
        Dim strFirst = MakePdf("b1.pdf", 2)
        Dim strSecond = MakePdf("b2.pdf")
        ' The counter carries on across files: the two pages of the first file get 7 and 8, the
        ' second file 9, and the last number used, 9, is stored under "BATES_" plus the template
        ' name.
        Stamp(strFirst)
        Stamp(strSecond)
        Dim w = Words(strFirst)
        Assert.Equal({"AB0007X", "AB0008X"}, w.Where(Function(x) x.Item1.StartsWith("AB")).Select(Function(x) x.Item1).ToArray())
        ' BottomRight must place the number more than 400 points from the left.
        Assert.True(w.First(Function(x) x.Item1 = "AB0007X").Item2 > 400)
        Assert.Contains("AB0009X", Tool("pdftotext", """" & strSecond & """ -"))
        Assert.Equal("9", CStr(ReadSettingFromRegistry("", "BATES_" & strTemplate)))
    End Sub

    <Fact>
    Public Sub Security_SetsOpenAndPermissionsPasswordsWithTheChosenPermissions()
        ' Only printing is allowed, so copying, changing and notes must be refused.
        PDFSecurity = New cSecurity With {.blnOpenPassword = True, .strOpenPassword = "open1", .blnPermissionsPassword = True,
            .strPermissionsPassword = "perm1", .blnAllowPrinting = True}
        ' With the advanced settings on, algorithm 1 must give RC4 encryption, as pdfinfo reports.
        objGlobalSettings.intApplyAdvancedEncryptionSettings = 1
        objGlobalSettings.intEncryptionAlgorithm = 1
        Dim strFile = MakePdf("s.pdf")
        Stamp(strFile)
        ' Without a password pdfinfo cannot open the file at all.
        Assert.Contains("Incorrect password", Tool("pdfinfo", """" & strFile & """"))
        Dim strInfo = Tool("pdfinfo", "-upw open1 """ & strFile & """")
        Assert.Contains("print:yes copy:no change:no addNotes:no", strInfo)
        Assert.Contains("RC4", strInfo)
        ' The permissions password opens the file as its owner.
        Assert.DoesNotContain("Incorrect password", Tool("pdfinfo", "-opw perm1 """ & strFile & """"))
        ' Without an open password the file opens freely, yet the permissions still apply.
        PDFSecurity.blnOpenPassword = False
        strFile = MakePdf("s2.pdf")
        Stamp(strFile)
        Assert.Contains("print:yes copy:no", Tool("pdfinfo", """" & strFile & """"))
    End Sub

    <Fact>
    Public Sub EncryptedAttachment_PromptsForThePasswordAndMergesIt()
        Dim strLocked = MakeEncryptedPdf("locked.pdf", "pw1")
        ' The path carries CONST_PASSWORD_EXTENSION after the real file name; the policy test
        ' below finds the entry under the name without it.
        dicPdfsList.Add("x", New mPDF.cPdf With {.PdfPath = strLocked & CONST_PASSWORD_EXTENSION, .pdfBookmark = "locked.pdf"})
        Dim strPrompt As String = Nothing
        Dim strOut As String = Nothing
        ' Only the password window is answered, with the right password and OK; any other window
        ' is left as it is.
        Dim lstErrors = RunWithForms(Sub() strOut = PerformPDFMerger(Path.Combine(strDir, "m.pdf")),
            Sub(f)
                If TypeOf f Is frmPassword Then
                    strPrompt = CType(f, frmPassword).lblEnterPassword.Text
                    CType(f, frmPassword).tbPassword.Text = "pw1"
                    f.DialogResult = DialogResult.OK
                End If
            End Sub)
        Assert.Empty(lstErrors)
        ' The prompt names the file by its bookmark.
        Assert.Contains("'locked.pdf' file is password-protected", strPrompt)
        ' The decrypted page's text must be in the merged output.
        Assert.Contains("locked.pdf", Tool("pdftotext", """" & strOut & """ -"))
    End Sub

    <Fact>
    Public Sub EncryptedAttachment_IsEmbeddedOrDiscardedByPolicy()
        Dim strLocked = MakeEncryptedPdf("locked.pdf", "pw1")
        ' Policy 1 keeps the locked file to embed, 2 drops it; either way the merged output has
        ' only a.pdf's one page.
        For intPolicy = 1 To 2
            objGlobalSettings.intEncryptedPdfPolicy = intPolicy
            dicPdfsList.Clear()
            dicPdfsList.Add("a", New mPDF.cPdf With {.PdfPath = MakePdf("a.pdf")})
            dicPdfsList.Add("x", New mPDF.cPdf With {.PdfPath = strLocked & CONST_PASSWORD_EXTENSION, .pdfBookmark = "locked.pdf"})
            Dim strOut = PerformPDFMerger(Path.Combine(strDir, "m" & intPolicy & ".pdf"))
            Assert.Equal(intPolicy = 1, dicFilesToBeEmbeddedToPdf.ContainsKey(strLocked))
            ' EmbedUnsupportedFilesToPdf returns True only when it embedded something, here only
            ' under policy 1.
            Assert.Equal(intPolicy = 1, EmbedUnsupportedFilesToPdf(strOut))
            Assert.Equal(intPolicy = 1, Tool("pdfdetach", "-list """ & strOut & """").Contains("locked.pdf"))
            Assert.Contains("Pages:           1", Tool("pdfinfo", """" & strOut & """"))
        Next
    End Sub

    <Fact>
    Public Sub UnsupportedFiles_AreEmbeddedAndComeBackOutWhenMerged()
        Dim strNote = Path.Combine(strDir, "note.txt")
        File.WriteAllText(strNote, "hello attachment")
        Dim strPdf = MakePdf("e.pdf")
        ' The file is queued with an empty value.
        dicFilesToBeEmbeddedToPdf.Add(strNote, "")
        Assert.True(EmbedUnsupportedFilesToPdf(strPdf))
        Dim strList = Tool("pdfdetach", "-list """ & strPdf & """")
        Assert.Contains("1 embedded files", strList)
        Assert.Contains("note.txt", strList)
        dicPdfsList.Add("e", New mPDF.cPdf With {.PdfPath = strPdf, .pdfBookmark = "e.pdf"})
        ' Merging a PDF with an embedded file extracts it again: afterwards the queue holds
        ' exactly one file, with the original text.
        PerformPDFMerger(Path.Combine(strDir, "em.pdf"))
        Dim strBack = dicFilesToBeEmbeddedToPdf.Keys.Single()
        Assert.Equal("hello attachment", File.ReadAllText(strBack))
    End Sub

    ''' <summary>
    ''' The order is merge, embed, then encrypt through the stamping pass; the attachment's name and
    ''' the nested bookmarks must survive the encryption.
    ''' </summary>
    <Fact>
    Public Sub EncryptedMerge_KeepsBookmarkTitlesAndEmbeddedFileNames()
        objGlobalSettings.intAddBookmark = 1
        objGlobalSettings.intAddPagesCountInBookmark = 1
        blnMergeMailboxToOnePdf = True
        Dim strNote = Path.Combine(strDir, "note.txt")
        File.WriteAllText(strNote, "hello attachment")
        dicPdfsList.Add("a", New mPDF.cPdf With {.PdfPath = MakePdf("a.pdf"), .pdfBookmark = "Box.folder---Inbox.folder---Quarterly report"})
        dicFilesToBeEmbeddedToPdf.Add(strNote, "")
        Dim strOut = PerformPDFMerger(Path.Combine(strDir, "out.pdf"))
        Assert.True(EmbedUnsupportedFilesToPdf(strOut))
        PDFSecurity = New cSecurity With {.blnOpenPassword = True, .strOpenPassword = "pw1"}
        Stamp(strOut)
        Assert.Contains("1: note.txt", Tool("pdfdetach", "-upw pw1 -list """ & strOut & """"))
        ' PdfSharp needs the open password to read the outlines of the encrypted file.
        Dim objInbox = PdfReader.Open(strOut, "pw1", PdfDocumentOpenMode.Import).Outlines.Single().Outlines.Single()
        Assert.Equal({"Inbox", "Quarterly report"}, {objInbox.Title, objInbox.Outlines.Single().Title})
    End Sub

    <Fact>
    Public Sub WrongPassword_PromptsAgain_AndCancelFailsTheLoad()
        Dim strLocked = MakeEncryptedPdf("locked.pdf", "pw1")
        Dim intPrompts = 0
        Dim blnOk = True
        ' The initial password is wrong, and every window is cancelled.
        Dim lstErrors = RunWithForms(Sub() blnOk = TryPasswordProtectedPDF(Nothing, strLocked, "wrong"),
            Sub(f)
                If TypeOf f Is frmPassword Then intPrompts += 1
                f.DialogResult = DialogResult.Cancel
            End Sub)
        Assert.Empty(lstErrors)
        Assert.False(blnOk)
        ' A wrong password gives exactly one prompt; cancelling it ends the attempt with False and
        ' no error.
        Assert.Equal(1, intPrompts)
    End Sub

    <Fact>
    Public Sub UnreadablePdf_IsReportedAndQueuedAsAttachment()
        Dim strBad = Path.Combine(strDir, "bad.pdf")
        File.WriteAllText(strBad, "not a pdf at all")
        dicPdfsList.Add("a", New mPDF.cPdf With {.PdfPath = MakePdf("a.pdf")})
        dicPdfsList.Add("bad", New mPDF.cPdf With {.PdfPath = strBad, .pdfBookmark = "bad.pdf"})
        ' The set counts distinct windows, whatever the handler is called with.
        Dim setBoxes As New HashSet(Of Form)
        Dim strOut As String = Nothing
        Dim lstErrors = RunWithForms(Sub() strOut = PerformPDFMerger(Path.Combine(strDir, "u.pdf")),
            Sub(f)
                setBoxes.Add(f)
                f.Close()
            End Sub)
        Assert.Empty(lstErrors)
        ' The unreadable file must raise exactly one window, be queued for embedding, and leave
        ' a.pdf's single page as the whole output.
        Assert.Single(setBoxes)
        Assert.True(dicFilesToBeEmbeddedToPdf.ContainsKey(strBad))
        Assert.Contains("Pages:           1", Tool("pdfinfo", """" & strOut & """"))
    End Sub
End Class
