' Stand-in for GemBox.Pdf outlines (bookmarks), handed on to PDFsharp's PdfOutline and
' PdfOutlineCollection (Fit destinations, Opened = Not Closed; titles written as plain strings at save).
Imports PS = PdfSharp.Pdf

Namespace GemBox.Pdf

    ''' <summary>
    ''' Outlines of a document or the children of an outline.
    ''' </summary>
    Public Class PdfOutlineCollection
        Implements IEnumerable(Of PdfOutline)
        Private ReadOnly _coll As PS.PdfOutlineCollection

        Friend Sub New(coll As PS.PdfOutlineCollection)
            _coll = coll
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _coll.Count
            End Get
        End Property

        Public Sub RemoveAt(index As Integer)
            _coll.RemoveAt(index)
        End Sub

        Public Function AddLast(title As String) As PdfOutline
            Dim o As New PS.PdfOutline() With {.Title = title}
            _coll.Add(o)
            Return New PdfOutline(o)
        End Function

        Public Function AddBefore(outline As PdfOutline, title As String) As PdfOutline
            Dim o As New PS.PdfOutline() With {.Title = title}
            _coll.Insert(_coll.IndexOf(outline.Outline), o)
            Return New PdfOutline(o)
        End Function

        ''' <summary>
        ''' Sets every title again as a plain text string, as PDFsharp writes the document title: it writes
        ''' an outline title (also one read from a file) as a Unicode string, whose FEFF mark it leaves
        ''' outside the encryption, so an encrypted file's bookmarks would read as garbage.
        ''' </summary>
        Friend Shared Sub WriteTitles(coll As PS.PdfOutlineCollection)
            For Each o In coll
                o.Elements("/Title") = New PS.PdfString(o.Title)
                If o.HasChildren Then WriteTitles(o.Outlines)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of PdfOutline) Implements IEnumerable(Of PdfOutline).GetEnumerator
            Return _coll.Select(Function(o) New PdfOutline(o)).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' One outline (bookmark).
    ''' </summary>
    Public Class PdfOutline
        Friend ReadOnly Outline As PS.PdfOutline

        Friend Sub New(outline As PS.PdfOutline)
            Me.Outline = outline
        End Sub

        Public ReadOnly Property Outlines As PdfOutlineCollection
            Get
                Return New PdfOutlineCollection(Outline.Outlines)
            End Get
        End Property

        Public Property Closed As Boolean
            Get
                Return Not Outline.Opened
            End Get
            Set(value As Boolean)
                Outline.Opened = Not value
            End Set
        End Property

        Public Sub SetDestination(page As PdfPage, viewType As PdfDestinationViewType)
            Outline.DestinationPage = page.Page
            Outline.PageDestinationType = PS.PdfPageDestinationType.Fit
        End Sub
    End Class

End Namespace
