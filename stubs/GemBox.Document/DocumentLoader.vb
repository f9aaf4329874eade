' Part of the GemBox.Document stand-in (see DocumentModel.vb): reads a file into HTML. It hands docx/docm/dotx/dotm
' to DocumentFormat.OpenXml 2.20.0, rtf to RtfPipe (comes with MsgReader), mht/mhtml to MimeKit (comes with MsgKit)
' and doc/dot to OpenMcdf (comes with MsgReader); html is taken as it is, txt/log/xml as escaped text, odt as the
' paragraphs of its content.xml.
Imports W = DocumentFormat.OpenXml.Wordprocessing

Namespace GemBox.Document
    Friend Module DocumentLoader

        ''' <summary>
        ''' strFormat Nothing means: by extension, else by the first bytes; a file that is not in the format
        ''' throws, as does one whose format is not known.
        ''' </summary>
        Friend Function ReadAsHtml(ByVal strPath As String, ByVal strFormat As String) As String
            If strFormat Is Nothing Then strFormat = GetFormat(strPath)
            Select Case strFormat
                Case "docx" : Return DocxToHtml(strPath)
                ' Binary Word keeps only runs of four or more readable characters of the
                ' WordDocument stream, so formatting, tables and pictures are lost and stray
                ' readable bytes of the binary stream can show up as text, unlike GemBox.Document,
                ' which reads the whole document.
                Case "doc" : Return PlainPage(strPath, ScrapeWordText(strPath))
                ' Only the text of paragraphs and headings survives, one per line; formatting and
                ' pictures are dropped.
                Case "odt" : Return PlainPage(strPath, OdtText(strPath))
                Case "rtf" : Return RtfPipe.Rtf.ToHtml(IO.File.ReadAllText(strPath, Text.Encoding.Default))
                Case "html" : Return IO.File.ReadAllText(strPath)
                Case "mht" : Return MhtToHtml(strPath)
                Case Else : Return TextToHtml(IO.File.ReadAllText(strPath))
            End Select
        End Function

        Private Function GetFormat(ByVal strPath As String) As String
            Select Case IO.Path.GetExtension(strPath).ToLowerInvariant()
                Case ".docx", ".docm", ".dotx", ".dotm" : Return "docx"
                Case ".doc", ".dot" : Return "doc"
                Case ".odt" : Return "odt"
                Case ".rtf" : Return "rtf"
                Case ".htm", ".html" : Return "html"
                Case ".mht", ".mhtml", ".mhtm" : Return "mht"
                Case ".txt", ".log", ".xml" : Return "txt"
            End Select
            Dim bytHead(4) As Byte
            Using fs = IO.File.OpenRead(strPath)
                fs.Read(bytHead, 0, 5)
            End Using
            Dim strHead = Text.Encoding.ASCII.GetString(bytHead)
            If strHead.StartsWith("PK") Then Return "docx"
            If bytHead(0) = &HD0 AndAlso bytHead(1) = &HCF Then Return "doc"
            If strHead = "{\rtf" Then Return "rtf"
            Throw New NotSupportedException("Unknown document format: " & strPath)
        End Function

        ''' <summary>Text as an HTML block that keeps its line breaks.</summary>
        Friend Function TextToHtml(ByVal strText As String) As String
            Return "<div style=""white-space:pre-wrap"">" & Net.WebUtility.HtmlEncode(If(strText, "")).Replace(vbCrLf, vbLf).Replace(vbLf, "<br>") & "</div>"
        End Function

        Private Function PlainPage(ByVal strPath As String, ByVal strText As String) As String
            Return "<h3>" & Net.WebUtility.HtmlEncode(IO.Path.GetFileName(strPath)) & "</h3>" & TextToHtml(strText)
        End Function

        ''' <summary>Paragraphs (with bold/italic runs and pictures) and tables of the main part.</summary>
        Private Function DocxToHtml(ByVal strPath As String) As String
            Dim sb As New Text.StringBuilder
            Using wd = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(strPath, False)
                Dim objMain = wd.MainDocumentPart
                ' Only top-level paragraphs and tables of the body are kept; headers, footers,
                ' numbering, other block types and all run formatting but bold and italic are
                ' dropped, unlike GemBox.Document.
                For Each el In objMain.Document.Body.ChildElements
                    If TypeOf el Is W.Paragraph Then
                        sb.Append("<p>").Append(ParagraphToHtml(el, objMain)).Append("</p>")
                    ElseIf TypeOf el Is W.Table Then
                        sb.Append("<table border=""1"" cellspacing=""0"" cellpadding=""3"">")
                        For Each tr In el.Elements(Of W.TableRow)()
                            sb.Append("<tr>")
                            For Each tc In tr.Elements(Of W.TableCell)()
                                sb.Append("<td>").Append(String.Join("<br>", tc.Elements(Of W.Paragraph)().Select(Function(p) ParagraphToHtml(p, objMain)))).Append("</td>")
                            Next
                            sb.Append("</tr>")
                        Next
                        sb.Append("</table>")
                    End If
                Next
            End Using
            Return sb.ToString()
        End Function

        Private Function ParagraphToHtml(ByVal objPara As DocumentFormat.OpenXml.OpenXmlElement, ByVal objMain As DocumentFormat.OpenXml.Packaging.MainDocumentPart) As String
            Dim sb As New Text.StringBuilder
            For Each el In objPara.Descendants()
                If TypeOf el Is W.Text Then
                    Dim objProps = el.Parent.GetFirstChild(Of W.RunProperties)()
                    Dim strText = Net.WebUtility.HtmlEncode(el.InnerText)
                    ' A w:b or w:i element counts as on even when its value turns it off, so a run
                    ' marked not bold is still wrapped in b.
                    If objProps IsNot Nothing AndAlso objProps.Bold IsNot Nothing Then strText = "<b>" & strText & "</b>"
                    If objProps IsNot Nothing AndAlso objProps.Italic IsNot Nothing Then strText = "<i>" & strText & "</i>"
                    sb.Append(strText)
                ElseIf TypeOf el Is W.Break Then
                    sb.Append("<br>")
                ElseIf TypeOf el Is W.TabChar Then
                    sb.Append(" ")
                ElseIf TypeOf el Is DocumentFormat.OpenXml.Drawing.Blip Then
                    Dim objPart = TryCast(objMain.GetPartById(CType(el, DocumentFormat.OpenXml.Drawing.Blip).Embed.Value), DocumentFormat.OpenXml.Packaging.ImagePart)
                    If objPart IsNot Nothing Then
                        Using ms As New IO.MemoryStream
                            objPart.GetStream().CopyTo(ms)
                            sb.Append("<img src=""data:" & objPart.ContentType & ";base64," & Convert.ToBase64String(ms.ToArray()) & """>")
                        End Using
                    End If
                End If
            Next
            Return sb.ToString()
        End Function

        ''' <summary>HTML body of the web archive, its related parts put in as data URIs.</summary>
        Private Function MhtToHtml(ByVal strPath As String) As String
            Dim objMessage = MimeKit.MimeMessage.Load(strPath)
            Dim strHtml = objMessage.HtmlBody
            If strHtml Is Nothing Then Return TextToHtml(objMessage.TextBody)
            For Each objPart In objMessage.BodyParts.OfType(Of MimeKit.MimePart)()
                If objPart.ContentType.IsMimeType("text", "html") Then Continue For
                Using ms As New IO.MemoryStream
                    objPart.Content.DecodeTo(ms)
                    Dim strData = "data:" & objPart.ContentType.MimeType & ";base64," & Convert.ToBase64String(ms.ToArray())
                    If Not String.IsNullOrEmpty(objPart.ContentId) Then strHtml = strHtml.Replace("cid:" & objPart.ContentId, strData)
                    If objPart.ContentLocation IsNot Nothing Then strHtml = strHtml.Replace("""" & objPart.ContentLocation.OriginalString & """", """" & strData & """")
                End Using
            Next
            Return strHtml
        End Function

        ''' <summary>Paragraphs and headings of an OpenDocument text's content.xml.</summary>
        Private Function OdtText(ByVal strPath As String) As String
            Using zip = IO.Compression.ZipFile.OpenRead(strPath)
                Using s = zip.GetEntry("content.xml").Open()
                    Dim xdoc = Xml.Linq.XDocument.Load(s)
                    Return String.Join(vbLf, xdoc.Descendants().Where(Function(x) x.Name.LocalName = "p" OrElse x.Name.LocalName = "h").Select(Function(x) x.Value))
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Binary Word: the runs of readable characters of the WordDocument stream, read as UTF-16 and as 8-bit
        ''' text, whichever gives more.
        ''' </summary>
        Private Function ScrapeWordText(ByVal strPath As String) As String
            Dim bytData As Byte()
            Using root = OpenMcdf.RootStorage.OpenRead(strPath)
                Using s = root.OpenStream("WordDocument")
                    Using ms As New IO.MemoryStream
                        s.CopyTo(ms)
                        bytData = ms.ToArray()
                    End Using
                End Using
            End Using
            Dim strWide = String.Join(vbLf, Text.RegularExpressions.Regex.Matches(Text.Encoding.Unicode.GetString(bytData), "[\u0020-\u024F\r]{4,}").Cast(Of Text.RegularExpressions.Match).Select(Function(x) x.Value))
            Dim strNarrow = String.Join(vbLf, Text.RegularExpressions.Regex.Matches(Text.Encoding.GetEncoding(1252).GetString(bytData), "[\u0020-\u007E\u00A0-\u00FF\r]{4,}").Cast(Of Text.RegularExpressions.Match).Select(Function(x) x.Value))
            Return If(strWide.Length >= strNarrow.Length, strWide, strNarrow).Replace(vbCr, vbLf)
        End Function

    End Module
End Namespace
