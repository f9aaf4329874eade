Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO.Compression
Imports Footprint.Pst2Pdf
Imports PdfSharp.Pdf.IO

''' <summary>
''' The program's own email, attachment, image and PowerPoint converters, driven through
''' ConvertFileToPdf (a dropped file) as the program calls them.
''' </summary>
Public Class ConversionTests
    ''' <summary>
    ''' Each test instance gets its own uniquely named folder under the temp path, so the fixed file
    ''' names used below never collide between tests.
    ''' </summary>
    Private ReadOnly strDir As String = Path.Combine(Path.GetTempPath(), "convtests_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test starts with CC and BCC headers on,
    ''' each email and its attachments combined into one PDF, an empty PstFolderPrefix (the expected
    ''' bookmarks start at the file name), and an empty dicPdfsList for the bookmark assertions to
    ''' read.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(strDir)
        objGlobalSettings = New cSettings With {.IncludeCC = 1, .IncludeBCC = 1}
        intAttachmentType = enPDFExportMode.CombineEmailAndAttachmentsToOnePdf
        PstFolderPrefix = ""
        dicPdfsList.Clear()
    End Sub

    Private Function InDir(strName As String) As String
        Return Path.Combine(strDir, strName)
    End Function

    ''' <summary>The PDF's text as pdftotext reads it.</summary>
    Private Shared Function PdfText(strPdf As String) As String
        ' The "-" output argument makes pdftotext write to standard output, which is redirected
        ' and read to the end; redirection needs UseShellExecute off.
        Dim objProcess = Process.Start(New ProcessStartInfo("pdftotext", """" & strPdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Return objProcess.StandardOutput.ReadToEnd()
    End Function

    Private Shared Function Pages(strPdf As String) As PdfSharp.Pdf.PdfPages
        ' Import mode is enough to count pages and read their sizes.
        Return PdfReader.Open(strPdf, PdfDocumentOpenMode.Import).Pages
    End Function

    ''' <summary>
    ''' Writes a multipart/mixed message with a boundary of XX: From, To, Cc, Subject and Date
    ''' headers, an HTML body part and one base64 attachment under the given name and bytes.
    ''' </summary>
    Private Function MakeEml(strName As String, strAttachmentName As String, bytAttachment As Byte()) As String
        Dim strEml = InDir(strName)
        File.WriteAllText(strEml, "From: Alice <alice@example.com>" & vbCrLf & "To: Bob <bob@example.com>" & vbCrLf & "Cc: Carol <carol@example.com>" & vbCrLf &
            "Subject: Quarterly report" & vbCrLf & "Date: Mon, 2 Jan 2023 10:00:00 +0000" & vbCrLf & "MIME-Version: 1.0" & vbCrLf &
            "Content-Type: multipart/mixed; boundary=XX" & vbCrLf & vbCrLf & "--XX" & vbCrLf & "Content-Type: text/html" & vbCrLf & vbCrLf &
            "<p>Bodytext here</p>" & vbCrLf & "--XX" & vbCrLf & "Content-Type: application/octet-stream; name=" & strAttachmentName & vbCrLf &
            "Content-Disposition: attachment; filename=" & strAttachmentName & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf &
            Convert.ToBase64String(bytAttachment) & vbCrLf & "--XX--" & vbCrLf)
        Return strEml
    End Function

    ''' <summary>
    ''' The file name only names the file; the encoding comes from objFormat, which defaults to PNG,
    ''' so "j.jpg" is written as JPEG only because the caller passes ImageFormat.Jpeg.
    ''' </summary>
    Private Function MakePng(strName As String, intWidth As Integer, intHeight As Integer, Optional objFormat As ImageFormat = Nothing) As String
        Using objBitmap As New Bitmap(intWidth, intHeight)
            objBitmap.Save(InDir(strName), If(objFormat, ImageFormat.Png))
        End Using
        Return InDir(strName)
    End Function

    ''' <summary>
    ''' The converter relabels headers: the message has "Date:" and "Cc:", yet the PDF must show
    ''' "Sent:" and "CC:", plus an "Attachments:" line naming the file.
    ''' </summary>
    <Fact>
    Public Sub EmlBecomesPdfWithHeaderTableBodyAndAttachmentListedBeforeItsChild()
        Dim strEml = MakeEml("mail.eml", "notes.txt", System.Text.Encoding.ASCII.GetBytes("attached notes"))

        Dim strPdf = ConvertFileToPdf(strEml, InDir("mail.pdf"))

        Assert.Equal(InDir("mail.pdf"), strPdf)
        Dim strText = PdfText(strPdf)
        For Each strPart In {"From:", "Sent:", "To:", "CC:", "Subject:", "Quarterly", "Attachments:", "notes.txt", "Bodytext"}
            Assert.Contains(strPart, strText)
        Next
        ' The email's own PDF is listed first, then the attachment's, whose bookmark is the parent
        ' bookmark, "---" and the attachment name.
        Assert.Equal({"mail.eml", "mail.eml---notes.txt"}, dicPdfsList.Values.Select(Function(c) c.pdfBookmark).ToArray())
    End Sub

    <Fact>
    Public Sub MsgWithNestedEmlAndZipBecomePdfs()
        Dim strZip = InDir("pack.zip")
        Using objZip = ZipFile.Open(strZip, ZipArchiveMode.Create)
            Using objWriter As New StreamWriter(objZip.CreateEntry("readme.txt").Open())
                objWriter.Write("zip text")
            End Using
            objZip.CreateEntryFromFile(MakePng("dot.png", 20, 20), "dot.png")
        End Using
        ' This builds three levels of nesting: a .msg holds an .eml, which holds a zip with a text
        ' file and a PNG.
        Dim strEml = MakeEml("inner.eml", "pack.zip", File.ReadAllBytes(strZip))
        Using objMsg As New MsgKit.Email(New MsgKit.Sender("alice@example.com", "Alice"), "Outer")
            objMsg.Recipients.AddTo("bob@example.com", "Bob")
            objMsg.BodyText = "outer body"
            objMsg.Attachments.Add(strEml)
            objMsg.Save(InDir("outer.msg"))
        End Using

        ' Only a non-empty result is required here; the nested results are checked through
        ' dicPdfsList.
        Assert.NotEqual("", ConvertFileToPdf(InDir("outer.msg"), InDir("outer.pdf")))

        ' The zip adds a path level but no entry of its own; only its two files get PDFs, in the
        ' order they were written into the archive.
        Assert.Equal({"outer.msg", "outer.msg---inner.eml", "outer.msg---inner.eml---pack.zip---readme.txt", "outer.msg---inner.eml---pack.zip---dot.png"}, dicPdfsList.Values.Select(Function(c) c.pdfBookmark).ToArray())
        ' Keys are the produced PDF paths, and each must open with at least one page.
        Assert.All(dicPdfsList.Keys, Sub(k) Assert.True(Pages(k).Count > 0))
    End Sub

    <Fact>
    Public Sub ImagesBecomeOnePagePerFrameWithTheEmailPageSize()
        ' The email PDF gives the reference page size the images must match.
        Dim strEmailPdf = ConvertFileToPdf(MakeEml("m.eml", "a.txt", {65}), InDir("m.pdf"))
        ' Three 4x4 RGB frames, each an uncompressed IFD, its BitsPerSample and its pixels (libgdiplus cannot SaveAdd).
        Dim strTif = InDir("three.tif")
        Using objWriter As New BinaryWriter(File.Create(strTif))
            objWriter.Write({73, 73, 42, 0, 8, 0, 0, 0}.Select(Function(b) CByte(b)).ToArray())
            For intPage = 0 To 2
                ' Each frame takes 168 bytes: 2 for the entry count, 9 entries of 12, 4 for the
                ' next-frame offset, 6 for three shorts and 48 (4×4×3) pixel bytes; after the
                ' 8-byte header frames start at 8, 176 and 344.
                Dim intIfd = 8 + intPage * 168
                objWriter.Write(CShort(9))
                ' Each entry is two shorts and two Integers, 12 bytes; intIfd + 114 (2 + 108 + 4)
                ' points at the three shorts written after the entries and intIfd + 120 at the
                ' pixels, e.g. 290 and 296 for the second frame.
                For Each arrTag In {({256, 3, 1, 4}), ({257, 3, 1, 4}), ({258, 3, 3, intIfd + 114}), ({259, 3, 1, 1}), ({262, 3, 1, 2}), ({273, 4, 1, intIfd + 120}), ({277, 3, 1, 3}), ({278, 3, 1, 4}), ({279, 4, 1, 48})}
                    objWriter.Write(CShort(arrTag(0))) : objWriter.Write(CShort(arrTag(1))) : objWriter.Write(arrTag(2)) : objWriter.Write(arrTag(3))
                Next
                ' The first two frames link to the next one; 0 ends the chain after the third.
                objWriter.Write(If(intPage < 2, intIfd + 168, 0))
                objWriter.Write({8S, 8S, 8S}.SelectMany(Function(x) BitConverter.GetBytes(x)).ToArray())
                ' Byte(47) has 48 elements, the zero-filled pixel data.
                objWriter.Write(New Byte(47) {})
            Next
        End Using

        ' A page-sized PNG, a small JPEG and the three-frame TIFF, each with its expected page
        ' count.
        For Each objCase In {Tuple.Create(MakePng("p.png", 900, 1400), 1), Tuple.Create(MakePng("j.jpg", 40, 40, ImageFormat.Jpeg), 1), Tuple.Create(strTif, 3)}
            ' Every window that opens is closed, and the returned list must be empty.
            Assert.Empty(RunWithForms(Sub() ConvertFileToPdf(objCase.Item1, objCase.Item1 & ".pdf"), Sub(f) f.Close(), 60))
            Dim objPages = Pages(objCase.Item1 & ".pdf")
            Assert.Equal(objCase.Item2, objPages.Count)
            ' Every image page takes the email page's width and height, whatever the picture's
            ' size.
            Assert.Equal(Pages(strEmailPdf)(0).Width.Point, objPages(0).Width.Point)
            Assert.Equal(Pages(strEmailPdf)(0).Height.Point, objPages(0).Height.Point)
        Next
    End Sub

    <Fact>
    Public Sub PpsGoesThroughPowerPointAutomation()
        ' The file is plain text; only the dispatch and the PowerPoint automation object are
        ' checked, not the slides.
        File.WriteAllText(InDir("slides.pps"), "slide text")

        Dim strPdf = ConvertFileToPdf(InDir("slides.pps"), InDir("slides.pdf"))

        Assert.Equal(InDir("slides.pdf"), strPdf)
        Assert.NotNull(objPowerPointApp)
        ' ShutdownPowerPoint must clear objPowerPointApp so a later test does not reuse the
        ' instance.
        ShutdownPowerPoint()
        Assert.Null(objPowerPointApp)
    End Sub

    <Fact>
    Public Sub MissingOrUnreadableMessageGivesNoPdf()
        File.WriteAllText(InDir("bad.msg"), "not a message")

        ' Both a missing file and content that is not a message give "" and, as the next
        ' assertions show, write no PDF.
        Assert.Equal("", ConvertMsgFileToPdf(InDir("missing.msg"), InDir("a.pdf"), "missing.msg", ""))
        Assert.Equal("", ConvertMsgFileToPdf(InDir("bad.msg"), InDir("b.pdf"), "bad.msg", ""))
        Assert.Empty(Directory.GetFiles(strDir, "*.pdf"))
    End Sub

    <Fact>
    Public Sub ImageUrlsComeInDocumentOrder()
        ' Tags and attributes match in any case, with double, single or no quotes, and a space
        ' inside quotes stays in the URL.
        Assert.Equal({"a.png", "b c.jpg", "cid:x"}, GetAllImagesUrlsFromHTML("<p><img src=""a.png""><IMG alt='q' SRC='b c.jpg'/><img src=cid:x></p>").ToArray())
    End Sub
End Class
