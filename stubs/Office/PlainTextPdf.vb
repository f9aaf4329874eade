' Shared helper of the Office and GemBox.Presentation stand-ins: writes a plain PDF (file name and
' text) with PDFsharp, for formats that no served package reads.
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Namespace StubSupport

    Public NotInheritable Class PlainTextPdf

        ''' <summary>
        ''' The file's text: decoded as text when it has no NUL byte; the paragraphs of content.xml
        ''' for an OpenDocument package; otherwise the runs of at least four printable characters,
        ''' single-byte or UTF-16, one a line (like the strings tool).
        ''' </summary>
        Public Shared Function ReadText(ByVal path As String) As String
            Dim bytes = File.ReadAllBytes(path)
            If Array.IndexOf(bytes, CByte(0)) < 0 Then
                Using r As New StreamReader(New MemoryStream(bytes), True)
                    Return r.ReadToEnd()
                End Using
            End If
            If bytes.Length > 4 AndAlso bytes(0) = &H50 AndAlso bytes(1) = &H4B Then
                Try
                    Using zip As New System.IO.Compression.ZipArchive(New MemoryStream(bytes)), s = zip.GetEntry("content.xml").Open()
                        Dim xml As New Xml.XmlDocument
                        xml.Load(s)
                        Return String.Join(vbLf, xml.GetElementsByTagName("text:p").Cast(Of Xml.XmlNode)().Select(Function(n) n.InnerText))
                    End Using
                Catch ex As Exception
                End Try
            End If
            Dim sb As New System.Text.StringBuilder
            For Each stride In {1, 2}
                Dim run As New System.Text.StringBuilder
                For i = 0 To bytes.Length - stride Step stride
                    If bytes(i) >= 32 AndAlso bytes(i) < 127 AndAlso (stride = 1 OrElse bytes(i + 1) = 0) Then
                        run.Append(ChrW(bytes(i)))
                    Else
                        If run.Length >= 4 Then sb.AppendLine(run.ToString())
                        run.Clear()
                    End If
                Next
                If run.Length >= 4 Then sb.AppendLine(run.ToString())
            Next
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' A4 pages with 50-pt margins: the title in bold, then the text in a monospaced font,
        ''' long lines wrapped, as many pages as it needs.
        ''' </summary>
        Public Shared Sub Write(ByVal pdfPath As String, ByVal title As String, ByVal text As String, Optional ByVal landscape As Boolean = False)
            DejaVuFontResolver.Install()
            Dim doc As New PdfDocument
            Dim titleFont As New XFont("Helvetica", 12, XFontStyle.Bold)
            Dim font As New XFont("Courier", 9)
            Dim gfx As XGraphics = Nothing
            Dim page As PdfPage = Nothing
            Dim y As Double = 0, lineH = font.GetHeight()
            Dim newPage = Sub()
                              If gfx IsNot Nothing Then gfx.Dispose()
                              page = doc.AddPage()
                              page.Size = PdfSharp.PageSize.A4
                              If landscape Then page.Orientation = PdfSharp.PageOrientation.Landscape
                              gfx = XGraphics.FromPdfPage(page)
                              y = 50
                          End Sub
            newPage()
            gfx.DrawString(title, titleFont, XBrushes.Black, New XRect(50, y, page.Width.Point - 100, 20), XStringFormats.TopLeft)
            y += 24
            Dim perLine = Math.Max(10, CInt(Math.Floor((page.Width.Point - 100) / gfx.MeasureString("M", font).Width)))
            For Each raw In text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbTab, "    ").Split(ChrW(10))
                Dim rest = raw
                Do
                    If y + lineH > page.Height.Point - 50 Then newPage()
                    Dim part = If(rest.Length > perLine, rest.Substring(0, perLine), rest)
                    gfx.DrawString(part, font, XBrushes.Black, 50, y, XStringFormats.TopLeft)
                    y += lineH
                    rest = rest.Substring(part.Length)
                Loop While rest.Length > 0
            Next
            gfx.Dispose()
            doc.Save(pdfPath)
        End Sub

    End Class

End Namespace
