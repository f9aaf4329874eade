' Stand-in for the page-setup and element types of GemBox.Document (sections, margins, paper, headers and
' footers, pictures), written from the program's calls. It hands nothing on: DocumentModel.Save reads these
' objects when it renders the document with HtmlRenderer.PdfSharp on PDFsharp.
Namespace GemBox.Document

    Public Enum PaperType
        A4
        Letter
        Royal
        Legal
        A2
        A3
        A5
        A6
        B4
        B5
        Paper11x17
    End Enum

    Public Enum Orientation
        Portrait = 0
        Landscape = 1
    End Enum

    Public Enum ElementType
        Picture
    End Enum

    Public Enum HeaderFooterType
        HeaderDefault
        FooterDefault
    End Enum

    Public Enum HorizontalAlignment
        Left
    End Enum

    ''' <summary>Width and height in points.</summary>
    Public Class Size
        Public Sub New(ByVal dblWidth As Double, ByVal dblHeight As Double)
            Width = dblWidth
            Height = dblHeight
        End Sub
        Public ReadOnly Property Width As Double
        Public ReadOnly Property Height As Double
    End Class

    Public Class PageMargins
        Public Property Top As Double = 72
        Public Property Bottom As Double = 72
        Public Property Left As Double = 72
        Public Property Right As Double = 72
    End Class

    ''' <summary>Paper and orientation give the page size in points.</summary>
    Public Class PageSetup
        Public Property PaperType As PaperType = PaperType.A4
        Public Property Orientation As Orientation = Orientation.Portrait
        Public Property PageMargins As New PageMargins

        Public ReadOnly Property PageWidth As Double
            Get
                Dim sz = GetPaperSize(PaperType)
                Return If(Orientation = Orientation.Landscape, sz.Height, sz.Width)
            End Get
        End Property

        Public ReadOnly Property PageHeight As Double
            Get
                Dim sz = GetPaperSize(PaperType)
                Return If(Orientation = Orientation.Landscape, sz.Width, sz.Height)
            End Get
        End Property

        ''' <summary>Portrait size of a paper in points (72 per inch); B4 is JIS, B5 ISO.</summary>
        Friend Shared Function GetPaperSize(ByVal type As PaperType) As PdfSharp.Drawing.XSize
            Select Case type
                Case PaperType.Letter : Return PdfSharp.PageSizeConverter.ToSize(PdfSharp.PageSize.Letter)
                Case PaperType.Royal : Return PdfSharp.PageSizeConverter.ToSize(PdfSharp.PageSize.Royal)
                Case PaperType.Legal : Return PdfSharp.PageSizeConverter.ToSize(PdfSharp.PageSize.Legal)
                Case PaperType.A2 : Return PdfSharp.PageSizeConverter.ToSize(PdfSharp.PageSize.A2)
                Case PaperType.A3 : Return PdfSharp.PageSizeConverter.ToSize(PdfSharp.PageSize.A3)
                Case PaperType.A5 : Return PdfSharp.PageSizeConverter.ToSize(PdfSharp.PageSize.A5)
                Case PaperType.A6 : Return New PdfSharp.Drawing.XSize(105 * 72 / 25.4, 148 * 72 / 25.4)
                Case PaperType.B4 : Return New PdfSharp.Drawing.XSize(257 * 72 / 25.4, 364 * 72 / 25.4)
                Case PaperType.B5 : Return New PdfSharp.Drawing.XSize(176 * 72 / 25.4, 250 * 72 / 25.4)
                Case PaperType.Paper11x17 : Return New PdfSharp.Drawing.XSize(11 * 72, 17 * 72)
                Case Else : Return PdfSharp.PageSizeConverter.ToSize(PdfSharp.PageSize.A4)
            End Select
        End Function
    End Class

    Public Class Element
    End Class

    Public Class Block
        Inherits Element
    End Class

    Public Class ParagraphFormat
        ''' <summary>
        ''' Alignment is stored but not used: header and footer text is always drawn left-aligned,
        ''' unlike GemBox.Document, which honours it.
        ''' </summary>
        Public Property Alignment As HorizontalAlignment
    End Class

    Public Class Paragraph
        Inherits Block
        Public Sub New(ByVal document As DocumentModel, ByVal strText As String)
            Text = strText
        End Sub
        Public Property ParagraphFormat As New ParagraphFormat
        Friend ReadOnly Property Text As String
    End Class

    Public Class HeaderFooter
        Public Sub New(ByVal document As DocumentModel, ByVal headerFooterType As HeaderFooterType, ByVal ParamArray blocks As Block())
            Me.HeaderFooterType = headerFooterType
            If blocks IsNot Nothing Then Me.Blocks.AddRange(blocks)
        End Sub
        Public ReadOnly Property Blocks As New List(Of Block)
        Friend ReadOnly Property HeaderFooterType As HeaderFooterType

        ''' <summary>The paragraphs' text, one line each.</summary>
        Friend Function GetText() As String
            Return String.Join(vbLf, Blocks.OfType(Of Paragraph).Select(Function(p) p.Text))
        End Function
    End Class

    Public Class HeaderFooterCollection
        Private ReadOnly colItems As New List(Of HeaderFooter)

        ''' <summary>Nothing when the section has no header or footer of that type.</summary>
        Default Public ReadOnly Property Item(ByVal headerFooterType As HeaderFooterType) As HeaderFooter
            Get
                Return colItems.FirstOrDefault(Function(h) h.HeaderFooterType = headerFooterType)
            End Get
        End Property

        Public Sub Add(ByVal headerFooter As HeaderFooter)
            colItems.RemoveAll(Function(h) h.HeaderFooterType = headerFooter.HeaderFooterType)
            colItems.Add(headerFooter)
        End Sub
    End Class

    Public Class Layout
        Public Property Size As Size
    End Class

    ''' <summary>An &lt;img&gt; of the document's HTML; Index is its number in the HTML, Layout.Size its size in points.</summary>
    Public Class Picture
        Inherits Element
        Friend Sub New(ByVal intIndex As Integer, ByVal objSize As Size)
            Index = intIndex
            Layout.Size = objSize
        End Sub
        Public ReadOnly Property Layout As New Layout
        Friend ReadOnly Property Index As Integer
    End Class

    Public Class Section
        Friend Sub New(ByVal document As DocumentModel)
            objDocument = document
        End Sub
        Private ReadOnly objDocument As DocumentModel
        Public ReadOnly Property PageSetup As New PageSetup
        Public ReadOnly Property HeadersFooters As New HeaderFooterCollection

        Public Function GetChildElements(ByVal recursive As Boolean, ByVal elementType As ElementType) As IEnumerable(Of Element)
            ' Both arguments are ignored and every picture of the whole document is returned,
            ' unlike GemBox.Document, which returns only elements of the given type within this
            ' section.
            Return objDocument.Pictures
        End Function
    End Class

    Public Class SectionCollection
        Inherits List(Of Section)
    End Class

End Namespace
