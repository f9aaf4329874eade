' Stand-in for GemBox.Pdf embedded files (document attachments). PDFsharp 1.50 has no API for
' them, so this reads and writes the catalog's /Names /EmbeddedFiles name tree with PDFsharp's
' object model (PdfDictionary, PdfArray, Flate-encoded /EmbeddedFile streams).
Imports System.IO
Imports PS = PdfSharp.Pdf

Namespace GemBox.Pdf

    ''' <summary>
    ''' The document's embedded files by name-tree key.
    ''' </summary>
    Public Class PdfEmbeddedFileCollection
        Implements IEnumerable(Of KeyValuePair(Of String, PdfFileSpecification))
        Private ReadOnly _doc As PS.PdfDocument
        Private ReadOnly _dic As New SortedDictionary(Of String, PdfFileSpecification)(StringComparer.Ordinal)
        Private _blnChanged As Boolean

        Friend Sub New(doc As PS.PdfDocument)
            _doc = doc
            Dim objNames = doc.Internals.Catalog.Elements.GetDictionary("/Names")
            If objNames IsNot Nothing Then ReadNode(objNames.Elements.GetDictionary("/EmbeddedFiles"))
        End Sub

        Private Sub ReadNode(node As PS.PdfDictionary)
            If node Is Nothing Then Exit Sub
            Dim arr = node.Elements.GetArray("/Names")
            If arr IsNot Nothing Then
                For i = 0 To arr.Elements.Count - 2 Step 2
                    Dim spec = arr.Elements.GetDictionary(i + 1)
                    If spec IsNot Nothing Then _dic(arr.Elements.GetString(i)) = New PdfFileSpecification(spec)
                Next
            End If
            Dim kids = node.Elements.GetArray("/Kids")
            If kids IsNot Nothing Then
                For i = 0 To kids.Elements.Count - 1
                    ReadNode(kids.Elements.GetDictionary(i))
                Next
            End If
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _dic.Count
            End Get
        End Property

        ''' <summary>
        ''' Embeds the file under its file name; a name already present raises ArgumentException.
        ''' </summary>
        Public Function Add(fileName As String) As KeyValuePair(Of String, PdfFileSpecification)
            Dim strKey = Path.GetFileName(fileName)
            If _dic.ContainsKey(strKey) Then Throw New ArgumentException("An embedded file named '" & strKey & "' already exists.")
            Dim bytes = File.ReadAllBytes(fileName)
            Dim objStream As New PS.PdfDictionary(_doc)
            objStream.Elements.SetName("/Type", "/EmbeddedFile")
            objStream.Elements.SetName("/Filter", "/FlateDecode")
            Dim objParams As New PS.PdfDictionary(_doc)
            objParams.Elements.SetInteger("/Size", bytes.Length)
            objStream.Elements("/Params") = objParams
            objStream.CreateStream(PdfSharp.Pdf.Filters.Filtering.FlateDecode.Encode(bytes, PS.PdfFlateEncodeMode.Default))
            _doc.Internals.AddObject(objStream)
            Dim objEF As New PS.PdfDictionary(_doc)
            objEF.Elements("/F") = objStream.Reference
            Dim objSpec As New PS.PdfDictionary(_doc)
            objSpec.Elements.SetName("/Type", "/Filespec")
            objSpec.Elements("/EF") = objEF
            _doc.Internals.AddObject(objSpec)
            Dim result As New PdfFileSpecification(objSpec) With {.Name = strKey}
            _dic.Add(strKey, result)
            _blnChanged = True
            Return New KeyValuePair(Of String, PdfFileSpecification)(strKey, result)
        End Function

        ''' <summary>
        ''' Replaces the catalog's /EmbeddedFiles tree by one sorted /Names array.
        ''' </summary>
        Friend Sub WriteNameTree()
            If Not _blnChanged Then Exit Sub
            Dim arr As New PS.PdfArray(_doc)
            For Each kv In _dic
                arr.Elements.Add(New PS.PdfString(kv.Key))
                arr.Elements.Add(kv.Value.Spec.Reference)
            Next
            Dim objTree As New PS.PdfDictionary(_doc)
            objTree.Elements("/Names") = arr
            Dim objNames = _doc.Internals.Catalog.Elements.GetDictionary("/Names")
            If objNames Is Nothing Then
                objNames = New PS.PdfDictionary(_doc)
                _doc.Internals.Catalog.Elements("/Names") = objNames
            End If
            objNames.Elements("/EmbeddedFiles") = objTree
            _blnChanged = False
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of String, PdfFileSpecification)) Implements IEnumerable(Of KeyValuePair(Of String, PdfFileSpecification)).GetEnumerator
            Return _dic.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return _dic.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' File specification of an embedded file (/F, /UF, /Desc, /EF).
    ''' </summary>
    Public Class PdfFileSpecification
        Friend ReadOnly Spec As PS.PdfDictionary

        Friend Sub New(spec As PS.PdfDictionary)
            Me.Spec = spec
        End Sub

        Public Property Name As String
            Get
                If Spec.Elements.ContainsKey("/UF") Then Return Spec.Elements.GetString("/UF")
                Return Spec.Elements.GetString("/F")
            End Get
            Set(value As String)
                Spec.Elements("/F") = New PS.PdfString(value)
                Spec.Elements("/UF") = New PS.PdfString(value)
            End Set
        End Property

        Public Property Description As String
            Get
                If Not Spec.Elements.ContainsKey("/Desc") Then Return Nothing
                Return Spec.Elements.GetString("/Desc")
            End Get
            Set(value As String)
                Spec.Elements("/Desc") = New PS.PdfString(value)
            End Set
        End Property

        Public ReadOnly Property EmbeddedFile As PdfEmbeddedFile
            Get
                Dim objEF = Spec.Elements.GetDictionary("/EF")
                If objEF Is Nothing Then Return Nothing
                Return New PdfEmbeddedFile(objEF.Elements.GetDictionary("/F"))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The /EmbeddedFile stream; OpenRead gives its decoded bytes.
    ''' </summary>
    Public Class PdfEmbeddedFile
        Private ReadOnly _stream As PS.PdfDictionary

        Friend Sub New(stream As PS.PdfDictionary)
            _stream = stream
        End Sub

        Public Function OpenRead() As Stream
            Return New MemoryStream(_stream.Stream.UnfilteredValue, False)
        End Function
    End Class

End Namespace
