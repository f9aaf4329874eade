' Stand-in for GemBox.Pdf (documents, loading with password events, saving, pages, page geometry),
' handed on to PDFsharp 1.50 (PdfReader/PdfDocument). A loaded file is read into memory, so saving
' back in place works. Drawing on pages is recorded and rendered with XGraphics at save or clone.
' Encrypted input: PDFsharp reads RC4 (40/128) only; an AES-encrypted file raises LoadingEncrypted
' and then fails with NotSupportedException when a password is tried.
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf.IO
Imports PS = PdfSharp.Pdf

Namespace GemBox.Pdf

    ''' <summary>
    ''' Licensing entry point; the key is accepted and nothing else is done.
    ''' </summary>
    Public NotInheritable Class ComponentInfo
        Public Shared Sub SetLicense(serialKey As String)
        End Sub
    End Class

    ''' <summary>
    ''' Raised by Load when a password is needed and none of the supplied ones opened the file.
    ''' </summary>
    Public Class InvalidPdfPasswordException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' Arguments of PdfLoadOptions.LoadingEncrypted; SetPassword tries a password.
    ''' </summary>
    Public Class LoadingEncryptedEventArgs
        Inherits EventArgs
        Private ReadOnly _bytes As Byte()
        Friend Document As PS.PdfDocument

        Friend Sub New(bytes As Byte())
            _bytes = bytes
        End Sub

        ''' <summary>
        ''' True when the password (user or owner) opens the document.
        ''' </summary>
        Public Function SetPassword(password As String) As Boolean
            If PdfDocument.UsesAes(_bytes) Then Throw New NotSupportedException("AES-encrypted PDF files cannot be opened.")
            Try
                Document = PdfDocument.OpenBytes(_bytes, password)
                Return True
            Catch ex As PdfReaderException
                Return False
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Options of PdfDocument.Load.
    ''' </summary>
    Public Class PdfLoadOptions
        Public Property AuthorizationOnDocumentOpen As Boolean
        Public Property [ReadOnly] As Boolean
        Public Event LoadingEncrypted As EventHandler(Of LoadingEncryptedEventArgs)

        Friend Sub OnLoadingEncrypted(e As LoadingEncryptedEventArgs)
            RaiseEvent LoadingEncrypted(Me, e)
        End Sub
    End Class

    ''' <summary>
    ''' Options of PdfDocument.Save; SetPasswordEncryption switches password encryption on.
    ''' </summary>
    Public Class PdfSaveOptions
        Private _objEncryption As Security.PdfPasswordEncryption

        Public Function SetPasswordEncryption() As Security.PdfPasswordEncryption
            _objEncryption = New Security.PdfPasswordEncryption()
            Return _objEncryption
        End Function

        Friend Sub Apply(doc As PS.PdfDocument)
            If _objEncryption IsNot Nothing Then _objEncryption.Apply(doc)
        End Sub
    End Class

    Public Enum PdfPageMode
        UseNone = 0
        UseOutlines = 1
        UseThumbs = 2
        FullScreen = 3
        UseOC = 4
        UseAttachments = 5
    End Enum

    Public Enum PdfDestinationViewType
        Fit = 0
    End Enum

    ''' <summary>
    ''' Viewer preferences of the document catalog.
    ''' </summary>
    Public Class PdfViewerPreferences
        Private ReadOnly _doc As PS.PdfDocument
        Private _enMode As PdfPageMode = PdfPageMode.UseNone

        Friend Sub New(doc As PS.PdfDocument)
            _doc = doc
        End Sub

        Public Property NonFullScreenPageMode As PdfPageMode
            Get
                Return _enMode
            End Get
            Set(value As PdfPageMode)
                _enMode = value
                _doc.ViewerPreferences.Elements.SetName("/NonFullScreenPageMode", "/" & value.ToString())
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Document information dictionary.
    ''' </summary>
    Public Class PdfDocumentInformation
        Private ReadOnly _info As PS.PdfDocumentInformation

        Friend Sub New(doc As PS.PdfDocument)
            _info = doc.Info
        End Sub

        Public Property Title As String
            Get
                Return _info.Title
            End Get
            Set(value As String)
                _info.Title = value
            End Set
        End Property

        Public Property Author As String
            Get
                Return _info.Author
            End Get
            Set(value As String)
                _info.Author = value
            End Set
        End Property

        Public Property Subject As String
            Get
                Return _info.Subject
            End Get
            Set(value As String)
                _info.Subject = value
            End Set
        End Property

        Public Property Keywords As String
            Get
                Return _info.Keywords
            End Get
            Set(value As String)
                _info.Keywords = value
            End Set
        End Property

        Public Property CreationDate As Date
            Get
                Return _info.CreationDate
            End Get
            Set(value As Date)
                _info.CreationDate = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A PDF document held in memory.
    ''' </summary>
    Public Class PdfDocument
        Friend Doc As PS.PdfDocument
        Private _strPath As String
        Private _objEmbeddedFiles As PdfEmbeddedFileCollection
        Private _objForm As Forms.PdfInteractiveForm

        Public ReadOnly Property Pages As PdfPages
        Public ReadOnly Property Outlines As PdfOutlineCollection
        Public ReadOnly Property Info As PdfDocumentInformation
        Public ReadOnly Property ViewerPreferences As PdfViewerPreferences
        Public ReadOnly Property SaveOptions As New PdfSaveOptions()

        Public Sub New()
            Me.New(New PS.PdfDocument())
        End Sub

        Friend Sub New(doc As PS.PdfDocument)
            StubSupport.DejaVuFontResolver.Install()
            Me.Doc = doc
            Pages = New PdfPages(Me)
            For Each p As PS.PdfPage In doc.Pages
                Pages.Items.Add(New PdfPage(Me, p))
            Next
            Outlines = New PdfOutlineCollection(doc.Outlines)
            Info = New PdfDocumentInformation(doc)
            ViewerPreferences = New PdfViewerPreferences(doc)
        End Sub

        Public Property PageMode As PdfPageMode
            Get
                Return CType(CInt(Doc.PageMode), PdfPageMode)
            End Get
            Set(value As PdfPageMode)
                Doc.PageMode = CType(CInt(value), PS.PdfPageMode)
            End Set
        End Property

        Public ReadOnly Property EmbeddedFiles As PdfEmbeddedFileCollection
            Get
                If _objEmbeddedFiles Is Nothing Then _objEmbeddedFiles = New PdfEmbeddedFileCollection(Doc)
                Return _objEmbeddedFiles
            End Get
        End Property

        Public ReadOnly Property Form As Forms.PdfInteractiveForm
            Get
                If _objForm Is Nothing Then _objForm = New Forms.PdfInteractiveForm(Me)
                Return _objForm
            End Get
        End Property

        Public Shared Function Load(path As String) As PdfDocument
            Return Load(path, New PdfLoadOptions())
        End Function

        ''' <summary>
        ''' Reads the file; an encrypted one raises LoadingEncrypted inside this call and ends in
        ''' InvalidPdfPasswordException unless a handler's SetPassword succeeded.
        ''' </summary>
        Public Shared Function Load(path As String, options As PdfLoadOptions) As PdfDocument
            Dim bytes As Byte() = File.ReadAllBytes(path)
            Dim doc As PS.PdfDocument
            Try
                doc = OpenBytes(bytes, Nothing)
            Catch ex As Exception
                If Not IsEncrypted(bytes) Then Throw
                Dim e As New LoadingEncryptedEventArgs(bytes)
                If options IsNot Nothing Then options.OnLoadingEncrypted(e)
                If UsesAes(bytes) Then Throw New NotSupportedException("AES-encrypted PDF files cannot be opened.")
                If e.Document Is Nothing Then Throw New InvalidPdfPasswordException("The PDF file is password-protected and no valid password was given.")
                doc = e.Document
            End Try
            Return New PdfDocument(doc) With {._strPath = path}
        End Function

        ''' <summary>
        ''' Opens for modification; a user password only allows a copy of the pages.
        ''' </summary>
        Friend Shared Function OpenBytes(bytes As Byte(), password As String) As PS.PdfDocument
            Try
                Return PdfReader.Open(New MemoryStream(bytes), password, PdfDocumentOpenMode.Modify)
            Catch ex As PdfReaderException When IsEncrypted(bytes)
                Dim objImport = PdfReader.Open(New MemoryStream(bytes), password, PdfDocumentOpenMode.Import)
                Dim doc As New PS.PdfDocument()
                For Each p As PS.PdfPage In objImport.Pages
                    doc.AddPage(p)
                Next
                Return doc
            End Try
        End Function

        Private Shared Function Latin1(bytes As Byte()) As String
            Return Text.Encoding.GetEncoding(28591).GetString(bytes)
        End Function

        Friend Shared Function IsEncrypted(bytes As Byte()) As Boolean
            Return Latin1(bytes).Contains("/Encrypt")
        End Function

        Friend Shared Function UsesAes(bytes As Byte()) As Boolean
            Dim s = Latin1(bytes)
            Return s.Contains("/AESV2") OrElse s.Contains("/AESV3")
        End Function

        ''' <summary>
        ''' Renders the recorded drawing, writes the embedded files name tree and the outline titles.
        ''' </summary>
        Friend Sub Flush()
            For Each p In Pages.Items
                p.Render()
            Next
            If _objEmbeddedFiles IsNot Nothing Then _objEmbeddedFiles.WriteNameTree()
            PdfOutlineCollection.WriteTitles(Doc.Outlines)
            ' PDFsharp writes an empty outline tree that it cannot read back, so none is written.
            If Doc.Outlines.Count = 0 Then Doc.Internals.Catalog.Elements.Remove("/Outlines")
        End Sub

        ''' <summary>
        ''' Saves back to the file it was loaded from, with SaveOptions.
        ''' </summary>
        Public Sub Save()
            Save(_strPath, SaveOptions)
        End Sub

        Public Sub Save(path As String, options As PdfSaveOptions)
            Flush()
            If options IsNot Nothing Then options.Apply(Doc)
            Doc.Save(path)
        End Sub

        Public Sub Close()
            If Doc IsNot Nothing Then Doc.Dispose()
            Doc = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Rectangle in user space (Top is the upper y).
    ''' </summary>
    Public Structure PdfRectangle
        Public ReadOnly Property Left As Double
        Public ReadOnly Property Bottom As Double
        Public ReadOnly Property Right As Double
        Public ReadOnly Property Top As Double

        Public Sub New(left As Double, bottom As Double, right As Double, top As Double)
            Me.Left = left : Me.Bottom = bottom : Me.Right = right : Me.Top = top
        End Sub

        Public ReadOnly Property Width As Double
            Get
                Return Right - Left
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                Return Top - Bottom
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' The pages of a document (or the pages returned by Kids.AddClone).
    ''' </summary>
    Public Class PdfPages
        Implements IEnumerable(Of PdfPage)
        Friend ReadOnly Owner As PdfDocument
        Friend ReadOnly Items As New List(Of PdfPage)

        Friend Sub New(owner As PdfDocument)
            Me.Owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As PdfPage
            Get
                Return Items(index)
            End Get
        End Property

        Public ReadOnly Property Kids As PdfPageKids
            Get
                Return New PdfPageKids(Me)
            End Get
        End Property

        ''' <summary>
        ''' Adds a blank Letter page (612 x 792 pt).
        ''' </summary>
        Public Function Add() As PdfPage
            Dim p = Owner.Doc.AddPage()
            p.Width = XUnit.FromPoint(612)
            p.Height = XUnit.FromPoint(792)
            Dim objPage As New PdfPage(Owner, p)
            Owner.Pages.Items.Add(objPage)
            Return objPage
        End Function

        Public Function GetEnumerator() As IEnumerator(Of PdfPage) Implements IEnumerable(Of PdfPage).GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Page tree children; AddClone appends copies of another document's pages.
    ''' </summary>
    Public Class PdfPageKids
        Private ReadOnly _pages As PdfPages

        Friend Sub New(pages As PdfPages)
            _pages = pages
        End Sub

        ''' <summary>
        ''' Copies all source pages (with their pending drawing) to the end of this document and
        ''' returns the copies.
        ''' </summary>
        Public Function AddClone(source As PdfPages) As PdfPages
            Dim src = source.Owner
            src.Flush()
            Dim ms As New MemoryStream()
            src.Doc.Save(ms, False)
            ms.Position = 0
            Dim objImport = PdfReader.Open(ms, PdfDocumentOpenMode.Import)
            Dim target = _pages.Owner
            Dim result As New PdfPages(target)
            For Each p As PS.PdfPage In objImport.Pages
                Dim objPage As New PdfPage(target, target.Doc.AddPage(p))
                target.Pages.Items.Add(objPage)
                result.Items.Add(objPage)
            Next
            Return result
        End Function
    End Class

    ''' <summary>
    ''' A page; drawing through Content is recorded and rendered when the document is saved.
    ''' </summary>
    Public Class PdfPage
        Friend ReadOnly Owner As PdfDocument
        Friend ReadOnly Page As PS.PdfPage
        Friend ReadOnly Ops As New List(Of Action(Of PS.PdfPage))

        Friend Sub New(owner As PdfDocument, page As PS.PdfPage)
            Me.Owner = owner
            Me.Page = page
        End Sub

        Public ReadOnly Property Content As Content.PdfContent
            Get
                Return New Content.PdfContent(Me)
            End Get
        End Property

        ''' <summary>
        ''' The CropBox, or the MediaBox when there is none.
        ''' </summary>
        Public ReadOnly Property CropBox As PdfRectangle
            Get
                Dim r = Page.CropBox
                If r.IsEmpty Then r = Page.MediaBox
                Return New PdfRectangle(r.X1, r.Y1, r.X2, r.Y2)
            End Get
        End Property

        Private ReadOnly Property Rotation As Integer
            Get
                Return ((Page.Rotate Mod 360) + 360) Mod 360
            End Get
        End Property

        ''' <summary>
        ''' Visible page size: the crop box with /Rotate applied.
        ''' </summary>
        Public ReadOnly Property Size As Content.PdfSize
            Get
                Dim c = CropBox
                If Rotation = 90 OrElse Rotation = 270 Then Return New Content.PdfSize(c.Height, c.Width)
                Return New Content.PdfSize(c.Width, c.Height)
            End Get
        End Property

        ''' <summary>
        ''' Maps user space to the visible (cropped, rotated) page space.
        ''' </summary>
        Public ReadOnly Property Transform As Content.PdfMatrix
            Get
                Dim c = CropBox
                Select Case Rotation
                    Case 90
                        Return New Content.PdfMatrix(0, -1, 1, 0, -c.Bottom, c.Right)
                    Case 180
                        Return New Content.PdfMatrix(-1, 0, 0, -1, c.Right, c.Top)
                    Case 270
                        Return New Content.PdfMatrix(0, 1, -1, 0, c.Top, -c.Left)
                End Select
                Return New Content.PdfMatrix(1, 0, 0, 1, -c.Left, -c.Bottom)
            End Get
        End Property

        ''' <summary>
        ''' Runs the recorded drawing inside q/Q after the existing (wrapped) content.
        ''' </summary>
        Friend Sub Render()
            If Ops.Count = 0 Then Exit Sub
            Page.Contents.PrependContent().CreateStream(Text.Encoding.ASCII.GetBytes("q" & vbLf))
            Page.Contents.AppendContent().CreateStream(Text.Encoding.ASCII.GetBytes("Q" & vbLf))
            For Each op In Ops
                op(Page)
            Next
            Ops.Clear()
        End Sub
    End Class

End Namespace
