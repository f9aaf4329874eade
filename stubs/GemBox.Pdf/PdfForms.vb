' Stand-in for GemBox.Pdf.Forms (the interactive form, its fields and flattening), read from the
' /AcroForm dictionary through PDFsharp's object model. Flattening paints each widget's existing
' /AP /N appearance stream into the page as a Form XObject; appearances are not regenerated, so
' Appearance.Refresh does nothing. Fields.Remove takes a field and its widgets out of the document.
Imports System.Globalization
Imports PS = PdfSharp.Pdf

Namespace GemBox.Pdf.Forms

    Public Enum PdfFieldType
        Text
        Button
        Choice
        Signature
        Unknown
    End Enum

    ''' <summary>
    ''' The document's interactive form; empty when the document has none.
    ''' </summary>
    Public Class PdfInteractiveForm
        Public ReadOnly Property Fields As New PdfFieldCollection
        Public ReadOnly Property NeedAppearances As Boolean

        Friend Sub New(document As PdfDocument)
            Dim objForm = document.Doc.Internals.Catalog.Elements.GetDictionary("/AcroForm")
            If objForm Is Nothing Then Exit Sub
            NeedAppearances = objForm.Elements.GetBoolean("/NeedAppearances")
            Collect(document, objForm.Elements.GetArray("/Fields"))
        End Sub

        ''' <summary>
        ''' Adds the terminal fields: those whose kids (if any) carry no /T.
        ''' </summary>
        Private Sub Collect(document As PdfDocument, arr As PS.PdfArray)
            If arr Is Nothing Then Exit Sub
            For i = 0 To arr.Elements.Count - 1
                Dim d = arr.Elements.GetDictionary(i)
                If d Is Nothing Then Continue For
                Dim kids = d.Elements.GetArray("/Kids")
                If kids IsNot Nothing AndAlso Enumerable.Range(0, kids.Elements.Count).Any(Function(k) kids.Elements.GetDictionary(k)?.Elements.ContainsKey("/T")) Then
                    Collect(document, kids)
                Else
                    Fields.Add(New PdfField(document, d))
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The form's fields. Removing one takes it and its widgets out of the document.
    ''' </summary>
    Public Class PdfFieldCollection
        Inherits ObjectModel.Collection(Of PdfField)

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Detach()
            MyBase.RemoveItem(index)
        End Sub
    End Class

    ''' <summary>
    ''' Appearance of a field.
    ''' </summary>
    Public Class PdfFieldAppearance
        Private ReadOnly _field As PdfField

        Friend Sub New(field As PdfField)
            _field = field
        End Sub

        Public Sub Refresh()
        End Sub

        ''' <summary>
        ''' The normal appearance of the first widget, or Nothing.
        ''' </summary>
        Public Function [Get]() As Object
            Return _field.Widgets.Select(Function(w) PdfField.NormalAppearance(w)).FirstOrDefault(Function(a) a IsNot Nothing)
        End Function
    End Class

    ''' <summary>
    ''' A terminal form field with its widgets.
    ''' </summary>
    Public Class PdfField
        Private ReadOnly _document As PdfDocument
        Private ReadOnly _dict As PS.PdfDictionary
        Private Shared intCounter As Integer

        Friend Sub New(document As PdfDocument, dict As PS.PdfDictionary)
            _document = document
            _dict = dict
        End Sub

        Public ReadOnly Property Appearance As New PdfFieldAppearance(Me)

        Public ReadOnly Property FieldType As PdfFieldType
            Get
                Dim d = _dict
                Do While d IsNot Nothing
                    Select Case d.Elements.GetName("/FT")
                        Case "/Tx" : Return PdfFieldType.Text
                        Case "/Btn" : Return PdfFieldType.Button
                        Case "/Ch" : Return PdfFieldType.Choice
                        Case "/Sig" : Return PdfFieldType.Signature
                    End Select
                    d = d.Elements.GetDictionary("/Parent")
                Loop
                Return PdfFieldType.Unknown
            End Get
        End Property

        Friend ReadOnly Property Widgets As List(Of PS.PdfDictionary)
            Get
                Dim kids = _dict.Elements.GetArray("/Kids")
                If kids Is Nothing Then Return New List(Of PS.PdfDictionary) From {_dict}
                Return Enumerable.Range(0, kids.Elements.Count).Select(Function(k) kids.Elements.GetDictionary(k)).Where(Function(w) w IsNot Nothing).ToList()
            End Get
        End Property

        Private Shared Function HasWidget(page As PdfPage, widget As PS.PdfDictionary) As Boolean
            Dim annots = page.Page.Elements.GetArray("/Annots")
            If annots Is Nothing Then Return False
            Return Enumerable.Range(0, annots.Elements.Count).Any(Function(k) annots.Elements.GetDictionary(k) Is widget)
        End Function

        ''' <summary>
        ''' The page holding the field's first widget.
        ''' </summary>
        Public ReadOnly Property Page As PdfPage
            Get
                Return _document.Pages.FirstOrDefault(Function(p) Widgets.Any(Function(w) HasWidget(p, w)))
            End Get
        End Property

        ''' <summary>
        ''' Removes the widgets from the pages' /Annots and the field from its parent's /Kids or the
        ''' form's /Fields.
        ''' </summary>
        Friend Sub Detach()
            Dim lstWidgets = Widgets
            For Each p In _document.Pages
                RemoveFrom(p.Page.Elements.GetArray("/Annots"), Function(d) lstWidgets.Any(Function(w) w Is d))
            Next
            Dim parent = _dict.Elements.GetDictionary("/Parent")
            Dim arrOwner = If(parent IsNot Nothing, parent.Elements.GetArray("/Kids"), _document.Doc.Internals.Catalog.Elements.GetDictionary("/AcroForm").Elements.GetArray("/Fields"))
            RemoveFrom(arrOwner, Function(d) d Is _dict)
        End Sub

        Private Shared Sub RemoveFrom(arr As PS.PdfArray, fnMatch As Func(Of PS.PdfDictionary, Boolean))
            If arr Is Nothing Then Exit Sub
            For k = arr.Elements.Count - 1 To 0 Step -1
                If fnMatch(arr.Elements.GetDictionary(k)) Then arr.Elements.RemoveAt(k)
            Next
        End Sub

        ''' <summary>
        ''' /AP /N of a widget, the /AS state's stream for a state dictionary.
        ''' </summary>
        Friend Shared Function NormalAppearance(widget As PS.PdfDictionary) As PS.PdfDictionary
            Dim ap = widget.Elements.GetDictionary("/AP")
            If ap Is Nothing Then Return Nothing
            Dim n = ap.Elements.GetDictionary("/N")
            If n IsNot Nothing AndAlso n.Stream Is Nothing Then n = n.Elements.GetDictionary(widget.Elements.GetName("/AS"))
            If n Is Nothing OrElse n.Stream Is Nothing OrElse n.Reference Is Nothing Then Return Nothing
            Return n
        End Function

        ''' <summary>
        ''' Paints the appearance of each widget on the page into its /Rect.
        ''' </summary>
        Friend Sub Flatten(page As PdfPage)
            Dim res = page.Page.Elements.GetDictionary("/Resources")
            If res Is Nothing Then
                res = New PS.PdfDictionary(_document.Doc)
                page.Page.Elements("/Resources") = res
            End If
            Dim xobj = res.Elements.GetDictionary("/XObject")
            If xobj Is Nothing Then
                xobj = New PS.PdfDictionary(_document.Doc)
                res.Elements("/XObject") = xobj
            End If
            For Each w In Widgets.Where(Function(x) HasWidget(page, x))
                Dim n = NormalAppearance(w)
                If n Is Nothing Then Continue For
                n.Elements.SetName("/Type", "/XObject")
                n.Elements.SetName("/Subtype", "/Form")
                Dim r = w.Elements.GetRectangle("/Rect")
                Dim b = n.Elements.GetRectangle("/BBox")
                Dim sx = If(b.Width > 0, r.Width / b.Width, 1)
                Dim sy = If(b.Height > 0, r.Height / b.Height, 1)
                intCounter += 1
                Dim strName = "/FlatFld" & intCounter
                xobj.Elements(strName) = n.Reference
                Dim strOps = String.Format(CultureInfo.InvariantCulture, "q {0} 0 0 {1} {2} {3} cm {4} Do Q" & vbLf,
                                           sx, sy, r.X1 - b.X1 * sx, r.Y1 - b.Y1 * sy, strName)
                page.Page.Contents.AppendContent().CreateStream(Text.Encoding.ASCII.GetBytes(strOps))
            Next
        End Sub
    End Class

End Namespace
