' Stand-in for GemBox.Pdf.Content (formatted text, images, colours and geometry drawn on a page),
' handed on to PDFsharp's XGraphics: text with XFont/XSolidBrush (opacity as alpha), images with
' XImage written as image XObjects with raw operators under an ExtGState for the group opacity. Drawing is
' recorded per page and rendered at save or clone, so later changes of a reused text object or of
' a group's opacity reach the drawing as the caller meant them. Fonts come from
' StubSupport.DejaVuFontResolver. FromRgb also takes 0-255 components (divided by 255).
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Namespace GemBox.Pdf.Content

    Public Enum PdfFontWeight
        Normal = 400
        Bold = 700
        ExtraBold = 800
    End Enum

    Public Enum PdfFontStyle
        Normal = 0
        Italic = 1
        Oblique = 2
    End Enum

    ''' <summary>
    ''' A font family by name.
    ''' </summary>
    Public Class PdfFontFamily
        Public ReadOnly Property Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>
    ''' RGB colour, components 0-1.
    ''' </summary>
    Public Structure PdfColor
        Friend R, G, B As Double

        ''' <summary>
        ''' Components 0-1; when any is above 1 all are read on the 0-255 scale.
        ''' </summary>
        Public Shared Function FromRgb(red As Double, green As Double, blue As Double) As PdfColor
            If red > 1 OrElse green > 1 OrElse blue > 1 Then
                red /= 255 : green /= 255 : blue /= 255
            End If
            Return New PdfColor() With {.R = red, .G = green, .B = blue}
        End Function

        Friend Function ToXColor(opacity As Double) As XColor
            Return XColor.FromArgb(CInt(Math.Max(0, Math.Min(1, opacity)) * 255), CInt(R * 255), CInt(G * 255), CInt(B * 255))
        End Function
    End Structure

    Public Structure PdfPoint
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
    End Structure

    Public Structure PdfSize
        Public ReadOnly Property Width As Double
        Public ReadOnly Property Height As Double

        Public Sub New(width As Double, height As Double)
            Me.Width = width : Me.Height = height
        End Sub
    End Structure

    ''' <summary>
    ''' Four corner points; Left/Right/Top/Bottom are their extremes.
    ''' </summary>
    Public Structure PdfQuad
        Friend P As PdfPoint()

        Public Sub New(p0 As PdfPoint, p1 As PdfPoint, p2 As PdfPoint, p3 As PdfPoint)
            P = {p0, p1, p2, p3}
        End Sub

        Public ReadOnly Property Left As Double
            Get
                Return P.Min(Function(q) q.X)
            End Get
        End Property

        Public ReadOnly Property Right As Double
            Get
                Return P.Max(Function(q) q.X)
            End Get
        End Property

        Public ReadOnly Property Bottom As Double
            Get
                Return P.Min(Function(q) q.Y)
            End Get
        End Property

        Public ReadOnly Property Top As Double
            Get
                Return P.Max(Function(q) q.Y)
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Affine matrix [M11 M12 M21 M22 OffsetX OffsetY] (row vectors, as in PDF). Translate, Rotate
    ''' and Scale prepend: they act on local coordinates before the existing matrix.
    ''' </summary>
    Public Structure PdfMatrix
        Public ReadOnly Property M11 As Double
        Public ReadOnly Property M12 As Double
        Public ReadOnly Property M21 As Double
        Public ReadOnly Property M22 As Double
        Public ReadOnly Property OffsetX As Double
        Public ReadOnly Property OffsetY As Double

        Public Sub New(m11 As Double, m12 As Double, m21 As Double, m22 As Double, offsetX As Double, offsetY As Double)
            Me.M11 = m11 : Me.M12 = m12 : Me.M21 = m21 : Me.M22 = m22 : Me.OffsetX = offsetX : Me.OffsetY = offsetY
        End Sub

        ''' <summary>
        ''' a then b.
        ''' </summary>
        Friend Shared Function Multiply(a As PdfMatrix, b As PdfMatrix) As PdfMatrix
            Return New PdfMatrix(a.M11 * b.M11 + a.M12 * b.M21, a.M11 * b.M12 + a.M12 * b.M22,
                                 a.M21 * b.M11 + a.M22 * b.M21, a.M21 * b.M12 + a.M22 * b.M22,
                                 a.OffsetX * b.M11 + a.OffsetY * b.M21 + b.OffsetX, a.OffsetX * b.M12 + a.OffsetY * b.M22 + b.OffsetY)
        End Function

        Friend Function Apply(pt As PdfPoint) As PdfPoint
            Return New PdfPoint(pt.X * M11 + pt.Y * M21 + OffsetX, pt.X * M12 + pt.Y * M22 + OffsetY)
        End Function

        Private Sub Assign(m As PdfMatrix)
            _M11 = m.M11 : _M12 = m.M12 : _M21 = m.M21 : _M22 = m.M22 : _OffsetX = m.OffsetX : _OffsetY = m.OffsetY
        End Sub

        Public Sub Invert()
            Dim d = M11 * M22 - M12 * M21
            Assign(New PdfMatrix(M22 / d, -M12 / d, -M21 / d, M11 / d,
                               (M21 * OffsetY - M22 * OffsetX) / d, (M12 * OffsetX - M11 * OffsetY) / d))
        End Sub

        Public Sub Translate(offsetX As Double, offsetY As Double)
            Assign(Multiply(New PdfMatrix(1, 0, 0, 1, offsetX, offsetY), Me))
        End Sub

        ''' <summary>
        ''' Counter-clockwise by the angle in degrees about the centre point.
        ''' </summary>
        Public Sub Rotate(angle As Double, centerX As Double, centerY As Double)
            Dim a = angle * Math.PI / 180
            Dim r = New PdfMatrix(Math.Cos(a), Math.Sin(a), -Math.Sin(a), Math.Cos(a), 0, 0)
            Assign(Multiply(Multiply(Multiply(New PdfMatrix(1, 0, 0, 1, -centerX, -centerY), r), New PdfMatrix(1, 0, 0, 1, centerX, centerY)), Me))
        End Sub

        Public Sub Scale(scaleX As Double, scaleY As Double, centerX As Double, centerY As Double)
            Dim s = New PdfMatrix(scaleX, 0, 0, scaleY, 0, 0)
            Assign(Multiply(Multiply(Multiply(New PdfMatrix(1, 0, 0, 1, -centerX, -centerY), s), New PdfMatrix(1, 0, 0, 1, centerX, centerY)), Me))
        End Sub

        Public Sub Transform(ByRef quad As PdfQuad)
            quad = New PdfQuad(Apply(quad.P(0)), Apply(quad.P(1)), Apply(quad.P(2)), Apply(quad.P(3)))
        End Sub
    End Structure

    ''' <summary>
    ''' A run of text in one font.
    ''' </summary>
    Friend Class TextRun
        Friend Text As String
        Friend Font As XFont
        Friend Width As Double
    End Class

    ''' <summary>
    ''' Text made of lines of runs; Width/Height are the block size in points.
    ''' </summary>
    Public Class PdfFormattedText
        Implements IDisposable
        Private Shared ReadOnly objMeasureLock As New Object()
        Private Shared gfxMeasure As XGraphics
        Private _lines As New List(Of List(Of TextRun)) From {New List(Of TextRun)}

        Public Property FontFamily As New PdfFontFamily("Helvetica")
        Public Property FontSize As Double = 11
        Public Property FontWeight As PdfFontWeight = PdfFontWeight.Normal
        Public Property FontStyle As PdfFontStyle = PdfFontStyle.Normal
        Public Property Color As PdfColor
        Public Property Opacity As Double = 1

        Public Sub New()
            StubSupport.DejaVuFontResolver.Install()
        End Sub

        Private Function CurrentFont() As XFont
            Dim st = XFontStyle.Regular
            If FontWeight >= PdfFontWeight.Bold Then st = st Or XFontStyle.Bold
            If FontStyle <> PdfFontStyle.Normal Then st = st Or XFontStyle.Italic
            Return New XFont(If(FontFamily Is Nothing, "Helvetica", FontFamily.Name), FontSize, st, New XPdfFontOptions(PdfFontEncoding.Unicode))
        End Function

        ''' <summary>
        ''' Appends text in the current font; CR/LF start new lines.
        ''' </summary>
        Public Sub Append(text As String)
            Dim parts = Split(Replace(Replace(text & "", vbCrLf, vbLf), vbCr, vbLf), vbLf)
            Dim font = CurrentFont()
            For i = 0 To parts.Length - 1
                If i > 0 Then _lines.Add(New List(Of TextRun))
                If parts(i) <> "" Then
                    Dim w As Double
                    SyncLock objMeasureLock
                        If gfxMeasure Is Nothing Then gfxMeasure = XGraphics.CreateMeasureContext(New XSize(2000, 2000), XGraphicsUnit.Point, XPageDirection.Downwards)
                        w = gfxMeasure.MeasureString(parts(i), font).Width
                    End SyncLock
                    _lines(_lines.Count - 1).Add(New TextRun With {.Text = parts(i), .Font = font, .Width = w})
                End If
            Next
        End Sub

        Public Sub AppendLine(text As String)
            Append(text & vbLf)
        End Sub

        ''' <summary>
        ''' Removes the text; the font settings stay.
        ''' </summary>
        Public Sub Clear()
            _lines = New List(Of List(Of TextRun)) From {New List(Of TextRun)}
        End Sub

        ''' <summary>
        ''' Lines counted in the block: a last line without text is not.
        ''' </summary>
        Private Function BlockLines() As List(Of List(Of TextRun))
            If _lines.Count > 1 AndAlso _lines(_lines.Count - 1).Count = 0 Then Return _lines.Take(_lines.Count - 1).ToList()
            Return _lines.ToList()
        End Function

        Private Function LineHeight(line As List(Of TextRun)) As Double
            If line.Count = 0 Then Return CurrentFont().GetHeight()
            Return line.Max(Function(r) r.Font.GetHeight())
        End Function

        Public ReadOnly Property Width As Double
            Get
                Return BlockLines().Max(Function(l) l.Sum(Function(r) r.Width))
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                Return BlockLines().Sum(Function(l) LineHeight(l))
            End Get
        End Property

        ''' <summary>
        ''' Records the block drawn through the matrix (block space: origin lower-left, y up).
        ''' </summary>
        Friend Sub DrawTo(page As PdfPage, transform As PdfMatrix)
            Dim lines = BlockLines().Select(Function(l) Tuple.Create(l.ToList(), LineHeight(l))).ToList()
            Dim hBlock = Height
            Dim col = Color.ToXColor(Opacity)
            page.Ops.Add(Sub(p)
                             Using gfx = XGraphics.FromPdfPage(p, XGraphicsPdfPageOptions.Append)
                             Dim w = PdfMatrix.Multiply(PdfMatrix.Multiply(New PdfMatrix(1, 0, 0, -1, 0, hBlock), transform), New PdfMatrix(1, 0, 0, -1, 0, gfx.PageSize.Height))
                             gfx.MultiplyTransform(New XMatrix(w.M11, w.M12, w.M21, w.M22, w.OffsetX, w.OffsetY))
                             Dim brush As New XSolidBrush(col)
                             Dim y As Double = 0
                             For Each l In lines
                                 Dim x As Double = 0
                                 For Each r In l.Item1
                                     gfx.DrawString(r.Text, r.Font, brush, x, y, XStringFormats.TopLeft)
                                     x += r.Width
                                 Next
                                 y += l.Item2
                             Next
                             End Using
                         End Sub)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' An image file to draw.
    ''' </summary>
    Public Class PdfImage
        Friend Image As XImage

        Private ReadOnly _dicImages As New Dictionary(Of PdfSharp.Pdf.PdfDocument, PdfSharp.Pdf.Advanced.PdfImage)

        ''' <summary>
        ''' The image XObject of this image in the document, made once.
        ''' </summary>
        Friend Function ForDocument(doc As PdfSharp.Pdf.PdfDocument) As PdfSharp.Pdf.Advanced.PdfImage
            If Not _dicImages.ContainsKey(doc) Then
                Dim img As New PdfSharp.Pdf.Advanced.PdfImage(doc, Image)
                If img.Reference Is Nothing Then doc.Internals.AddObject(img)
                _dicImages(doc) = img
            End If
            Return _dicImages(doc)
        End Function

        Public Shared Function Load(path As String) As PdfImage
            Return New PdfImage() With {.Image = StubSupport.PdfPictures.ToXImage(System.IO.File.ReadAllBytes(path))}
        End Function

        ''' <summary>
        ''' Natural size in points.
        ''' </summary>
        Public ReadOnly Property Size As PdfSize
            Get
                Return New PdfSize(Image.PointWidth, Image.PointHeight)
            End Get
        End Property
    End Class

    Public Class PdfFillFormat
        Public Property Opacity As Double = 1
    End Class

    Public Class PdfContentFormat
        Public ReadOnly Property Fill As New PdfFillFormat()
    End Class

    ''' <summary>
    ''' A group of images sharing the group's fill opacity.
    ''' </summary>
    Public Class PdfContentGroup
        Friend ReadOnly Images As New List(Of Tuple(Of PdfImage, PdfPoint))
        Public ReadOnly Property Format As New PdfContentFormat()

        ''' <summary>
        ''' Draws the image at its natural size with origin as its lower-left corner.
        ''' </summary>
        Public Sub DrawImage(image As PdfImage, origin As PdfPoint)
            Images.Add(Tuple.Create(image, origin))
        End Sub

        ''' <summary>
        ''' Writes "q /GS gs w 0 0 h x y cm /Im Do Q" per image: XGraphics resets the fill alpha before
        ''' an image, so the group opacity goes in as its own ExtGState.
        ''' </summary>
        Friend Sub Render(page As PdfSharp.Pdf.PdfPage)
            Dim doc = page.Owner
            Dim objGS As New PdfSharp.Pdf.Advanced.PdfExtGState(doc) With {.NonStrokeAlpha = Math.Max(0, Math.Min(1, Format.Fill.Opacity))}
            doc.Internals.AddObject(objGS)
            Dim sb As New Text.StringBuilder("q /" & page.Resources.AddExtGState(objGS).TrimStart("/"c) & " gs" & vbLf)
            For Each t In Images
                Dim sz = t.Item1.Size
                sb.AppendFormat(Globalization.CultureInfo.InvariantCulture, "q {0} 0 0 {1} {2} {3} cm /{4} Do Q" & vbLf,
                                sz.Width, sz.Height, t.Item2.X, t.Item2.Y, page.Resources.AddImage(t.Item1.ForDocument(doc)).TrimStart("/"c))
            Next
            sb.Append("Q" & vbLf)
            page.Contents.AppendContent().CreateStream(Text.Encoding.ASCII.GetBytes(sb.ToString()))
        End Sub
    End Class

    Public Class PdfContentElementCollection
        Private ReadOnly _page As PdfPage

        Friend Sub New(page As PdfPage)
            _page = page
        End Sub

        Public Function AddGroup() As PdfContentGroup
            Dim grp As New PdfContentGroup()
            _page.Ops.Add(AddressOf grp.Render)
            Return grp
        End Function
    End Class

    ''' <summary>
    ''' Drawing on one page.
    ''' </summary>
    Public Class PdfContent
        Private ReadOnly _page As PdfPage

        Friend Sub New(page As PdfPage)
            _page = page
        End Sub

        Public ReadOnly Property Elements As PdfContentElementCollection
            Get
                Return New PdfContentElementCollection(_page)
            End Get
        End Property

        ''' <summary>
        ''' Draws the text block with its lower-left corner at origin.
        ''' </summary>
        Public Sub DrawText(text As PdfFormattedText, origin As PdfPoint)
            text.DrawTo(_page, New PdfMatrix(1, 0, 0, 1, origin.X, origin.Y))
        End Sub

        Public Sub DrawText(text As PdfFormattedText, transform As PdfMatrix)
            text.DrawTo(_page, transform)
        End Sub

        ''' <summary>
        ''' Paints the field's widget appearance into the page content.
        ''' </summary>
        Public Sub DrawAnnotation(field As Forms.PdfField)
            field.Flatten(_page)
        End Sub
    End Class

End Namespace
