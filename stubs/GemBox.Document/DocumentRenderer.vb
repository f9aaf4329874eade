' Part of the GemBox.Document stand-in (see DocumentModel.vb): finds the pictures of the HTML and renders the HTML
' to PDF. It hands the layout to HtmlRenderer.PdfSharp 1.5.1-beta1 (PdfGenerator) and draws the header/footer
' text with PDFsharp 1.50.4000-beta3b. Pictures go to it through StubSupport.PdfPictures (palette ones redrawn).
Imports System.Text.RegularExpressions
Imports PdfSharp.Drawing

Namespace GemBox.Document
    Friend Module DocumentRenderer

        Private ReadOnly rxImg As New Regex("<img\b[^>]*>", RegexOptions.IgnoreCase)

        ''' <summary>Marks each &lt;img&gt; with its picture number and adds a Picture of its size to the document.</summary>
        Friend Function TagPictures(ByVal document As DocumentModel, ByVal strHtml As String) As String
            Return rxImg.Replace(strHtml, Function(m)
                                              Dim intIndex = document.Pictures.Count
                                              document.Pictures.Add(New Picture(intIndex, GetImageSize(document, m.Value)))
                                              Return "<img data-pic=""" & intIndex & """" & m.Value.Substring(4)
                                          End Function)
        End Function

        Private Function GetAttribute(ByVal strTag As String, ByVal strName As String) As String
            Dim m = Regex.Match(strTag, "\s" & strName & "\s*=\s*(""([^""]*)""|'([^']*)'|([^\s>]+))", RegexOptions.IgnoreCase)
            If Not m.Success Then Return ""
            Return m.Groups(2).Value & m.Groups(3).Value & m.Groups(4).Value
        End Function

        ''' <summary>Width and height attributes, else the image's own size in pixels (one pixel is one point here); 0 x 0 when unknown.</summary>
        Private Function GetImageSize(ByVal document As DocumentModel, ByVal strTag As String) As Size
            Dim dblW, dblH As Double
            If Double.TryParse(GetAttribute(strTag, "width"), dblW) AndAlso Double.TryParse(GetAttribute(strTag, "height"), dblH) Then Return New Size(dblW, dblH)
            Try
                Dim bytData = LoadImageBytes(document.BaseFolder, Net.WebUtility.HtmlDecode(GetAttribute(strTag, "src")))
                If bytData IsNot Nothing Then
                    Using img = Drawing.Image.FromStream(New IO.MemoryStream(bytData))
                        Return New Size(img.Width, img.Height)
                    End Using
                End If
            Catch
            End Try
            Return New Size(0, 0)
        End Function

        ''' <summary>The bytes of a data URI, an absolute or file: path, or a path relative to the document's folder; Nothing when none of these.</summary>
        Private Function LoadImageBytes(ByVal strBase As String, ByVal strSrc As String) As Byte()
            If strSrc.StartsWith("data:", StringComparison.OrdinalIgnoreCase) Then Return Convert.FromBase64String(strSrc.Substring(strSrc.IndexOf(","c) + 1))
            Dim strFile = FindImageFile(strBase, strSrc)
            If strFile = "" Then Return Nothing
            Return IO.File.ReadAllBytes(strFile)
        End Function

        Private Function FindImageFile(ByVal strBase As String, ByVal strSrc As String) As String
            If strSrc = "" Then Return ""
            If strSrc.StartsWith("file:", StringComparison.OrdinalIgnoreCase) Then strSrc = New Uri(strSrc).LocalPath
            If IO.File.Exists(strSrc) Then Return strSrc
            If strBase <> "" AndAlso IO.File.Exists(IO.Path.Combine(strBase, strSrc)) Then Return IO.Path.Combine(strBase, strSrc)
            Return ""
        End Function

        ''' <summary>The HTML with each picture's current size written into its tag.</summary>
        Private Function ApplyPictureSizes(ByVal document As DocumentModel) As String
            Return rxImg.Replace(document.GetHtml(), Function(m)
                                                         Dim intIndex As Integer
                                                         If Not Integer.TryParse(GetAttribute(m.Value, "data-pic"), intIndex) Then Return m.Value
                                                         Dim objSize = CType(document.Pictures(intIndex), Picture).Layout.Size
                                                         If objSize Is Nothing OrElse objSize.Width <= 0 OrElse objSize.Height <= 0 Then Return m.Value
                                                         Dim strTag = Regex.Replace(m.Value, "\s(width|height)\s*=\s*(""[^""]*""|'[^']*'|[^\s>]+)", "", RegexOptions.IgnoreCase)
                                                         Return "<img width=""" & CInt(objSize.Width) & """ height=""" & CInt(objSize.Height) & """" & strTag.Substring(4)
                                                     End Function)
        End Function

        ''' <summary>
        ''' Lays the HTML out on pages of the first section's paper, orientation and margins, then writes that
        ''' section's default header or footer text on every page, inside the top or bottom margin.
        ''' </summary>
        Friend Sub SaveAsPdf(ByVal document As DocumentModel, ByVal strPath As String)
            StubSupport.DejaVuFontResolver.Install()
            Dim objSection = document.Sections(0)
            Dim objSetup = objSection.PageSetup
            Dim objMargins = objSetup.PageMargins
            Dim objConfig As New TheArtOfDev.HtmlRenderer.PdfSharp.PdfGenerateConfig
            objConfig.ManualPageSize = New XSize(objSetup.PageWidth, objSetup.PageHeight)
            objConfig.MarginTop = CInt(objMargins.Top)
            objConfig.MarginBottom = CInt(objMargins.Bottom)
            objConfig.MarginLeft = CInt(objMargins.Left)
            objConfig.MarginRight = CInt(objMargins.Right)
            Dim strBase = document.BaseFolder
            Dim pdf = TheArtOfDev.HtmlRenderer.PdfSharp.PdfGenerator.GeneratePdf(ApplyPictureSizes(document), objConfig, Nothing, Nothing,
                Sub(sender, e)
                    Dim bytData = LoadImageBytes(strBase, e.Src)
                    If bytData IsNot Nothing Then e.Callback(StubSupport.PdfPictures.ToXImage(bytData))
                End Sub)
            If pdf.PageCount = 0 Then pdf.AddPage()

            Dim objFont As New XFont("Arial", 9)
            For Each page As PdfSharp.Pdf.PdfPage In pdf.Pages
                Using gfx = XGraphics.FromPdfPage(page)
                    Dim objHeader = objSection.HeadersFooters(HeaderFooterType.HeaderDefault)
                    If objHeader IsNot Nothing Then
                        gfx.DrawString(objHeader.GetText(), objFont, XBrushes.Black, New XRect(objMargins.Left, 0, objSetup.PageWidth - objMargins.Left - objMargins.Right, objMargins.Top), XStringFormats.CenterLeft)
                    End If
                    Dim objFooter = objSection.HeadersFooters(HeaderFooterType.FooterDefault)
                    If objFooter IsNot Nothing Then
                        gfx.DrawString(objFooter.GetText(), objFont, XBrushes.Black, New XRect(objMargins.Left, objSetup.PageHeight - objMargins.Bottom, objSetup.PageWidth - objMargins.Left - objMargins.Right, objMargins.Bottom), XStringFormats.CenterLeft)
                    End If
                End Using
            Next
            pdf.Save(strPath)
        End Sub

    End Module
End Namespace
