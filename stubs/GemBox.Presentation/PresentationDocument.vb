' Stand-in for GemBox.Presentation (PresentationDocument load and PDF export), written from its
' callers in the program. pptx/pptm/ppsx/potx slides are read with DocumentFormat.OpenXml; ppt and
' other formats get a plain page. Pages are drawn with PDFsharp.
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports Pk = DocumentFormat.OpenXml.Packaging
Imports P = DocumentFormat.OpenXml.Presentation
Imports A = DocumentFormat.OpenXml.Drawing

Namespace GemBox.Presentation

    Public NotInheritable Class ComponentInfo
        ''' <summary>Accepts the key and does nothing else.</summary>
        Public Shared Sub SetLicense(ByVal key As String)
        End Sub
    End Class

    Public Class LoadOptions
        Friend ReadOnly Kind As String
        Private Sub New(ByVal kind As String)
            Me.Kind = kind
        End Sub
        Public Shared ReadOnly Property Pptx As LoadOptions = New LoadOptions("pptx")
        Public Shared ReadOnly Property Ppt As LoadOptions = New LoadOptions("ppt")
    End Class

    Public Class PdfSaveOptions
        ''' <summary>Receives a GemBox.Document conformance level; kept only.</summary>
        Public Property ConformanceLevel As Object
        Public Property ImageDpi As Integer
    End Class

    Public Class PresentationDocument
        ''' <summary>A text block or picture on a slide; Box is Nothing when the slide gives no position.</summary>
        Private Class SlideItem
            Public Box As XRect?
            Public Text As String
            Public IsTitle As Boolean
            Public Image As Byte()
        End Class

        Private ReadOnly Slides As New List(Of List(Of SlideItem))
        Private SlideSize As New XSize(720, 540)
        Private PlainTitle As String, PlainText As String

        Private Shared ReadOnly XmlTypes As String() = {".pptx", ".pptm", ".ppsx", ".ppsm", ".potx", ".potm"}

        ''' <summary>PresentationML by extension, anything else as a binary presentation.</summary>
        Public Shared Function Load(ByVal path As String) As PresentationDocument
            Return Load(path, If(XmlTypes.Contains(System.IO.Path.GetExtension(path).ToLowerInvariant()), LoadOptions.Pptx, LoadOptions.Ppt))
        End Function

        ''' <summary>
        ''' A zip package is read as PresentationML whatever the option; with Pptx anything else
        ''' raises. A binary presentation gets one plain page of the text found in it.
        ''' </summary>
        Public Shared Function Load(ByVal path As String, ByVal options As LoadOptions) As PresentationDocument
            Dim head(3) As Byte
            Using s = File.OpenRead(path)
                s.Read(head, 0, 4)
            End Using
            Dim doc As New PresentationDocument
            If head(0) = &H50 AndAlso head(1) = &H4B Then
                doc.ReadPresentationML(path)
            ElseIf options.Kind = "pptx" OrElse Not (head(0) = &HD0 AndAlso head(1) = &HCF) Then
                Throw New InvalidDataException("Not a presentation: " & path)
            Else
                doc.PlainTitle = System.IO.Path.GetFileName(path)
                doc.PlainText = StubSupport.PlainTextPdf.ReadText(path)
            End If
            Return doc
        End Function

        Private Sub ReadPresentationML(ByVal path As String)
            Using pd = Pk.PresentationDocument.Open(path, False)
                Dim part = pd.PresentationPart
                If part.Presentation.SlideSize IsNot Nothing Then SlideSize = New XSize(part.Presentation.SlideSize.Cx.Value / 12700.0, part.Presentation.SlideSize.Cy.Value / 12700.0)
                For Each sid In part.Presentation.SlideIdList.Elements(Of P.SlideId)()
                    Dim slidePart = CType(part.GetPartById(sid.RelationshipId), Pk.SlidePart)
                    Dim items As New List(Of SlideItem)
                    For Each el In slidePart.Slide.CommonSlideData.ShapeTree.Elements()
                        Dim item As New SlideItem
                        Dim xfrm = el.Descendants(Of A.Transform2D)().FirstOrDefault()
                        If xfrm IsNot Nothing AndAlso xfrm.Offset IsNot Nothing AndAlso xfrm.Extents IsNot Nothing Then
                            item.Box = New XRect(xfrm.Offset.X.Value / 12700.0, xfrm.Offset.Y.Value / 12700.0, xfrm.Extents.Cx.Value / 12700.0, xfrm.Extents.Cy.Value / 12700.0)
                        End If
                        Dim blip = el.Descendants(Of A.Blip)().FirstOrDefault()
                        If TypeOf el Is P.Picture AndAlso blip IsNot Nothing AndAlso blip.Embed IsNot Nothing Then
                            Using s = slidePart.GetPartById(blip.Embed.Value).GetStream(), ms As New MemoryStream
                                s.CopyTo(ms)
                                item.Image = ms.ToArray()
                            End Using
                        Else
                            item.Text = String.Join(vbLf, el.Descendants(Of A.Paragraph)().Select(Function(pa) String.Concat(pa.Descendants(Of A.Text)().Select(Function(t) t.Text))))
                            Dim ph = el.Descendants(Of P.PlaceholderShape)().FirstOrDefault()
                            item.IsTitle = ph IsNot Nothing AndAlso ph.Type IsNot Nothing AndAlso (ph.Type.Value = P.PlaceholderValues.Title OrElse ph.Type.Value = P.PlaceholderValues.CenteredTitle)
                            If item.Text.Trim() = "" Then Continue For
                        End If
                        items.Add(item)
                    Next
                    Slides.Add(items)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' A page of the slide size per slide: texts and pictures in their boxes, or one below the
        ''' other (titles first) when the slide gives no position. A binary presentation gives its
        ''' plain page.
        ''' </summary>
        Public Sub Save(ByVal path As String, ByVal options As PdfSaveOptions)
            If PlainText IsNot Nothing Then
                StubSupport.PlainTextPdf.Write(path, PlainTitle, PlainText, True)
                Return
            End If
            StubSupport.DejaVuFontResolver.Install()
            Dim doc As New PdfDocument
            For Each items In Slides
                Dim page = doc.AddPage()
                page.Width = XUnit.FromPoint(SlideSize.Width)
                page.Height = XUnit.FromPoint(SlideSize.Height)
                Using gfx = XGraphics.FromPdfPage(page)
                    Dim tf As New Layout.XTextFormatter(gfx)
                    Dim y = 30.0
                    For Each item In items.OrderBy(Function(i) If(i.IsTitle, 0, 1))
                        Dim font As New XFont("Helvetica", If(item.IsTitle, 28, 16), If(item.IsTitle, XFontStyle.Bold, XFontStyle.Regular))
                        Dim box = If(item.Box, New XRect(30, y, SlideSize.Width - 60, If(item.Image Is Nothing, (item.Text.Split(ChrW(10)).Length + 1) * font.GetHeight(), SlideSize.Height / 2)))
                        If item.Box Is Nothing Then y = box.Bottom
                        If item.Image Is Nothing Then
                            tf.DrawString(item.Text, font, XBrushes.Black, box, XStringFormats.TopLeft)
                        Else
                            Try
                                gfx.DrawImage(StubSupport.PdfPictures.ToXImage(item.Image), box)
                            Catch ex As Exception
                                gfx.DrawRectangle(XPens.Gray, box)
                            End Try
                        End If
                    Next
                End Using
            Next
            If doc.PageCount = 0 Then doc.AddPage()
            doc.Save(path)
        End Sub
    End Class

End Namespace
