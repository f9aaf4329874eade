Imports Footprint.Pst2Pdf
Imports PdfSharp.Pdf.IO
Imports W = DocumentFormat.OpenXml.Wordprocessing

''' <summary>
''' Documents through the program's dispatch (ConvertFileToPdf, GemBoxDocumentToPdf) and emails through
''' its header and body builders (mGemBoxEmail), on the GemBox.Document and GemBox.Email stand-ins.
''' </summary>
Public Class DocumentEmailTests
    Implements IDisposable
    ''' <summary>
    ''' Each test instance gets its own uniquely named folder under the temp path.
    ''' </summary>
    Private ReadOnly strDir As String = Path.Combine(Path.GetTempPath(), "doctests_" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Besides CC and BCC, the file name is printed in the header; selectedOverwritePageSetup 1
    ''' turns the page setup override on, and paper 0 with orientation 1 gives the 792×612 points
    ''' the theory expects.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(strDir)
        objGlobalSettings = New cSettings With {.IncludeCC = 1, .IncludeBCC = 1, .intPrintFileNameInHeader = 1}
        selectedOverwritePageSetup = 1
        selectedPaperSize = 0
        selectedPaperOrientation = 1
    End Sub

    ''' <summary>
    ''' The page setup fields are reset so tests in other classes do not inherit the override.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        selectedOverwritePageSetup = 0
        selectedPaperSize = 0
        selectedPaperOrientation = 0
    End Sub

    Private Function InDir(strName As String) As String
        Return Path.Combine(strDir, strName)
    End Function

    Private Sub MakeDocx(strPath As String)
        ' The Open XML SDK writes a document with one paragraph and a one-row table of two cells,
        ' so the test can check that table text (CellTwo) survives.
        Using wd = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Create(strPath, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            wd.AddMainDocumentPart().Document = New W.Document(New W.Body(New W.Paragraph(New W.Run(New W.Text("Marker docx"))),
                New W.Table(New W.TableRow(New W.TableCell(New W.Paragraph(New W.Run(New W.Text("CellOne")))), New W.TableCell(New W.Paragraph(New W.Run(New W.Text("CellTwo"))))))))
        End Using
    End Sub

    ''' <summary>Each document type becomes a Letter landscape PDF (the page setup override) with its text and the file name in the header.</summary>
    <Theory>
    <InlineData("Report.docx")>
    <InlineData("Report.rtf")>
    <InlineData("Report.txt")>
    <InlineData("Report.html")>
    Public Sub DocumentBecomesPdfWithPageSetupAndFileNameHeader(strName As String)
        Dim strSource = InDir(strName)
        ' Each format gets the smallest content that carries the word "Marker".
        Select Case Path.GetExtension(strName)
            Case ".docx" : MakeDocx(strSource)
            Case ".rtf" : File.WriteAllText(strSource, "{\rtf1\ansi{\fonttbl\f0 Arial;}\f0 Marker {\b rtf}\par}")
            Case ".txt" : File.WriteAllText(strSource, "Marker txt" & vbLf & "second line")
            Case ".html" : File.WriteAllText(strSource, "<html><body><h1>Marker html</h1></body></html>")
        End Select

        ' ConvertFileToPdf picks the converter from the extension and must return the output path
        ' it was given.
        Dim strPdf = ConvertFileToPdf(strSource, InDir(strName & ".pdf"))

        Assert.Equal(InDir(strName & ".pdf"), strPdf)
        Dim objPage = PdfReader.Open(strPdf, PdfDocumentOpenMode.Import).Pages(0)
        ' 792×612 points is 11×8.5 inches, wider than high.
        Assert.Equal({792, 612}, {CInt(objPage.Width.Point), CInt(objPage.Height.Point)})
        Dim strText = PdfText(strPdf)
        Assert.Contains("Marker", strText)
        ' The header must hold the name in lower case, e.g. "report.docx" for Report.docx.
        Assert.Contains(LCase(strName), strText)
        If strName.EndsWith("docx") Then Assert.Contains("CellTwo", strText)
    End Sub

    ''' <summary>
    ''' The override's paper is the position in the save dialogs' list, on an HTML email page and on an
    ''' attachment page alike: 4 is A4, 1 is Legal.
    ''' </summary>
    <Fact>
    Public Sub OverridePaperIsTheSaveDialogsListPosition()
        ' Orientation 0 gives portrait pages, so the expected width is the smaller number.
        selectedPaperOrientation = 0
        File.WriteAllText(InDir("page.html"), "<p>Marker</p>")
        File.WriteAllText(InDir("mail.eml"), "From: a@example.com" & vbCrLf & "Subject: S" & vbCrLf & "Content-Type: text/html" & vbCrLf & vbCrLf & "<p>Body</p>" & vbCrLf)
        ' Each case holds the paper's list position, then the expected width and height in points.
        For Each arrCase In {({4, 595, 842}), ({1, 612, 1008})}
            selectedPaperSize = arrCase(0)
            For Each strSource In {"page.html", "mail.eml"}
                ' The paper index goes into the output name, e.g. "page.html4.pdf", so no case
                ' overwrites another.
                Dim objPage = PdfReader.Open(ConvertFileToPdf(InDir(strSource), InDir(strSource & arrCase(0) & ".pdf")), PdfDocumentOpenMode.Import).Pages(0)
                Assert.Equal({arrCase(1), arrCase(2)}, {CInt(objPage.Width.Point), CInt(objPage.Height.Point)})
            Next
        Next
    End Sub

    ''' <summary>A picture wider than the page is shrunk to the width inside the 60-point margins.</summary>
    <Fact>
    Public Sub HtmlPictureIsShrunkToFitTheMargins()
        ' At 2000 pixels the picture is wider than any page, so it has to be scaled down.
        Using objBitmap As New Drawing.Bitmap(2000, 100)
            objBitmap.Save(InDir("wide.png"), Drawing.Imaging.ImageFormat.Png)
        End Using
        File.WriteAllText(InDir("pic.html"), "<img src=""wide.png"">")

        Dim strPdf = GemBoxDocumentToPdf(InDir("pic.html"), InDir("pic.pdf"))

        ' The first and fourth numbers of the matrix set just before an image name are the drawn
        ' width and height; group 1 is the width.
        Dim objMatch = Text.RegularExpressions.Regex.Match(PdfText(strPdf), "([\d.]+) 0 0 ([\d.]+) [\d.-]+ [\d.-]+ cm\s*/I")
        Assert.True(objMatch.Success)
        ' 792 − 120 = 672 points is the Letter landscape width inside two 60-point margins; the
        ' lower bound of 600 shows the picture fills that width rather than being shrunk further.
        Assert.InRange(Double.Parse(objMatch.Groups(1).Value, Globalization.CultureInfo.InvariantCulture), 600, 792 - 120)
    End Sub

    ''' <summary>An unknown extension is tried as DOCX, then recognised by its content.</summary>
    <Fact>
    Public Sub UnknownExtensionIsReadByItsContent()
        ' RTF content behind an extension no converter is chosen by.
        File.WriteAllText(InDir("note.xyz"), "{\rtf1\ansi Marker xyz\par}")

        Dim strPdf = GemBoxDocumentToPdf(InDir("note.xyz"), InDir("note.pdf"))

        Assert.Contains("Marker", PdfText(strPdf))
    End Sub

    ''' <summary>A .msg gives the header table (From, To, CC, subject as text, attachment names) and its HTML body.</summary>
    <Fact>
    Public Sub MsgLoadsHeadersBodyAndAttachments()
        File.WriteAllText(InDir("notes.txt"), "attached")
        ' Angle brackets in the subject check that the subject is printed as text and not read as
        ' markup.
        Using objMsg As New MsgKit.Email(New MsgKit.Sender("alice@example.com", "Alice"), "Quarterly <Q3>")
            objMsg.Recipients.AddTo("bob@example.com", "Bob")
            objMsg.Recipients.AddCc("carol@example.com", "Carol")
            objMsg.BodyHtml = "<p>Bodytext here</p>"
            objMsg.Attachments.Add(InDir("notes.txt"))
            objMsg.Save(InDir("mail.msg"))
        End Using
        ' The test drives the builders itself: headers, then body, into a fresh document that it
        ' saves as PDF.
        Dim objMessage = GemBox.Email.MailMessage.Load(InDir("mail.msg"))
        Dim objDocument As New GemBox.Document.DocumentModel

        LoadHeaders(objMessage, objDocument)
        LoadBody(objMessage, objDocument, "mail.msg")
        objDocument.Save(InDir("mail.pdf"), New GemBox.Document.PdfSaveOptions)

        Dim strText = PdfText(InDir("mail.pdf"))
        ' "CC:" is uppercase here too, although the message was built through AddCc.
        For Each strPart In {"Alice", "alice@example.com", "Bob", "CC:", "Carol", "Quarterly", "<Q3>", "notes.txt", "Bodytext"}
            Assert.Contains(strPart, strText)
        Next
    End Sub

    ''' <summary>An inline (cid:) image of an .eml is drawn in the body and not listed as an attachment.</summary>
    <Fact>
    Public Sub EmlInlineImageIsEmbeddedAndNotListed()
        Dim strPng As String
        Using objBitmap As New Drawing.Bitmap(50, 50), ms As New MemoryStream
            objBitmap.Save(ms, Drawing.Imaging.ImageFormat.Png)
            strPng = Convert.ToBase64String(ms.ToArray())
        End Using
        ' The part's Content-ID <pic1> is what the body's cid:pic1 refers to; multipart/related
        ' and the inline disposition make it a body picture, not an attachment.
        File.WriteAllText(InDir("mail.eml"), "From: Dan <dan@example.com>" & vbCrLf & "Subject: Pics" & vbCrLf & "MIME-Version: 1.0" & vbCrLf &
            "Content-Type: multipart/related; boundary=XX" & vbCrLf & vbCrLf & "--XX" & vbCrLf & "Content-Type: text/html" & vbCrLf & vbCrLf &
            "<p>Body</p><img src=""cid:pic1"">" & vbCrLf & "--XX" & vbCrLf & "Content-Type: image/png; name=logo.png" & vbCrLf & "Content-ID: <pic1>" & vbCrLf &
            "Content-Disposition: inline; filename=logo.png" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & strPng & vbCrLf & "--XX--" & vbCrLf)
        Dim objMessage = GemBox.Email.MailMessage.Load(InDir("mail.eml"))
        Dim objDocument As New GemBox.Document.DocumentModel

        LoadHeaders(objMessage, objDocument)
        LoadBody(objMessage, objDocument, "mail.eml")
        objDocument.Save(InDir("mail.pdf"), New GemBox.Document.PdfSaveOptions)

        Dim strText = PdfText(InDir("mail.pdf"))
        ' A "Do" operator on an /I resource means a picture was drawn in the page.
        Assert.Matches("/I\d+ Do", strText)
        Assert.DoesNotContain("logo.png", strText)
    End Sub

    ''' <summary>Palette pictures inline in an .eml, a GIF and an 8-bit PNG, are both drawn in the body.</summary>
    <Fact>
    Public Sub EmlPalettePicturesAreDrawn()
        Dim strParts = ""
        For Each objType In {Tuple.Create("gif", Drawing.Imaging.ImageFormat.Gif), Tuple.Create("png", Drawing.Imaging.ImageFormat.Png)}
            ' Both pictures use an 8-bit indexed pixel format, so each is a palette image: a GIF
            ' and an 8-bit PNG.
            Using objBitmap As New Drawing.Bitmap(40, 30, Drawing.Imaging.PixelFormat.Format8bppIndexed), ms As New MemoryStream
                objBitmap.Save(ms, objType.Item2)
                strParts &= "--XX" & vbCrLf & "Content-Type: image/" & objType.Item1 & vbCrLf & "Content-ID: <" & objType.Item1 & ">" & vbCrLf &
                    "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & Convert.ToBase64String(ms.ToArray()) & vbCrLf
            End Using
        Next
        ' The body refers to both parts by Content-ID, and neither part has a file name.
        File.WriteAllText(InDir("pal.eml"), "From: Dan <dan@example.com>" & vbCrLf & "Subject: Palette" & vbCrLf & "MIME-Version: 1.0" & vbCrLf &
            "Content-Type: multipart/related; boundary=XX" & vbCrLf & vbCrLf & "--XX" & vbCrLf & "Content-Type: text/html" & vbCrLf & vbCrLf &
            "<img src=""cid:gif""><img src=""cid:png"">" & vbCrLf & strParts & "--XX--" & vbCrLf)
        Dim objDocument As New GemBox.Document.DocumentModel

        ' Only the body is built; no header table is needed to check the pictures.
        LoadBody(GemBox.Email.MailMessage.Load(InDir("pal.eml")), objDocument, "pal.eml")
        objDocument.Save(InDir("pal.pdf"), New GemBox.Document.PdfSaveOptions)

        ' pdfimages -list prints one row per image with its width and height, so exactly two 40×30
        ' rows means both pictures are in the PDF at full size.
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(PdfTests.Tool("pdfimages", "-list """ & InDir("pal.pdf") & """"), " image +40 +30 ").Count)
    End Sub

    ''' <summary>Files that are not emails (text without message headers, a missing file) are not taken for .eml.</summary>
    <Fact>
    Public Sub NonEmailFileIsNotEml()
        ' A file without an extension whose second line looks like a "Key: value" header but which
        ' has no message headers.
        File.WriteAllText(InDir("plain"), "just some words" & vbCrLf & "Key: value" & vbCrLf)

        Assert.False(IsEmlFileUsingGemboxLib(InDir("plain")))
        ' A path that does not exist must give False, not an exception.
        Assert.False(IsEmlFileUsingGemboxLib(InDir("missing")))
    End Sub
End Class
