' Stand-in for GemBox.Document's DocumentModel, LoadOptions, PdfSaveOptions and ComponentInfo, written from the
' program's calls. The document is kept as HTML: files are read by DocumentLoader (GemBox.Document/DocumentLoader.vb)
' and saving hands the HTML to HtmlRenderer.PdfSharp 1.5.1-beta1 on PDFsharp 1.50.4000-beta3b.
Namespace GemBox.Document

    Public Enum PdfConformanceLevel
        None
        PdfA1b
        PdfA1a
        PdfA2b
        PdfA2u
        PdfA2a
        PdfA3b
        PdfA3u
        PdfA3a
    End Enum

    <Flags>
    Public Enum PdfPermissions
        None = 0
        Print = 4
        ContentEdit = 8
        TextExtraction = 16
        InteractiveFormFilling = 256
        TextAccessibilityExtraction = 512
        ReverseAssemblyEdit = 1024
        PrintFaithful = 2048
    End Enum

    Public Enum PdfBookmarksCreateOptions
        None
    End Enum

    Public NotInheritable Class ComponentInfo
        ''' <summary>Takes the key and does nothing else.</summary>
        Public Shared Sub SetLicense(ByVal serialKey As String)
        End Sub
    End Class

    ''' <summary>The format a file is read as; the Shared defaults are one object each.</summary>
    Public Class LoadOptions
        Friend Sub New(ByVal strFormat As String)
            Format = strFormat
        End Sub
        Friend ReadOnly Property Format As String
        Public Property PreserveUnsupportedFeatures As Boolean = True

        Public Shared ReadOnly Property DocxDefault As New LoadOptions("docx")
        Public Shared ReadOnly Property DocDefault As New LoadOptions("doc")
        Public Shared ReadOnly Property TxtDefault As New LoadOptions("txt")
        Public Shared ReadOnly Property RtfDefault As New LoadOptions("rtf")
        Public Shared ReadOnly Property HtmlDefault As New LoadOptions("html")
        Public Shared ReadOnly Property OdtDefault As New LoadOptions("odt")
        Public Shared ReadOnly Property XmlDefault As New LoadOptions("xml")
    End Class

    Public Class PdfSaveOptions
        Public Property ConformanceLevel As PdfConformanceLevel
        Public Property ImageDpi As Integer
        Public Property BookmarksCreateOptions As PdfBookmarksCreateOptions
    End Class

    ''' <summary>The insertion point at the end of the document.</summary>
    Public Class ContentPosition
        Private ReadOnly objDocument As DocumentModel
        Friend Sub New(ByVal document As DocumentModel)
            objDocument = document
        End Sub

        ''' <summary>Appends HTML as it is, or any other format's text as an escaped block.</summary>
        Public Function LoadText(ByVal text As String, ByVal options As LoadOptions) As ContentPosition
            objDocument.AppendHtml(If(options IsNot Nothing AndAlso options.Format = "html", If(text, ""), DocumentLoader.TextToHtml(text)))
            Return Me
        End Function
    End Class

    Public Class ContentRange
        Friend Sub New(ByVal document As DocumentModel)
            [End] = New ContentPosition(document)
        End Sub
        Public ReadOnly Property [End] As ContentPosition
    End Class

    Public Class DocumentModel
        Private ReadOnly sbHtml As New Text.StringBuilder
        Friend ReadOnly Pictures As New List(Of Element)
        ''' <summary>Folder that relative image paths are resolved against.</summary>
        Friend Property BaseFolder As String = ""

        Public Sub New()
            Sections.Add(New Section(Me))
            Content = New ContentRange(Me)
        End Sub

        Public ReadOnly Property Sections As New SectionCollection
        Public ReadOnly Property Content As ContentRange

        ''' <summary>Reads the file in the format its extension (or content) names.</summary>
        Public Shared Function Load(ByVal path As String) As DocumentModel
            Return Load(path, Nothing)
        End Function

        ''' <summary>Reads the file in the format of the options; throws when the file is not in that format.</summary>
        Public Shared Function Load(ByVal path As String, ByVal options As LoadOptions) As DocumentModel
            Dim doc As New DocumentModel
            doc.BaseFolder = IO.Path.GetDirectoryName(path)
            doc.AppendHtml(DocumentLoader.ReadAsHtml(path, If(options Is Nothing, Nothing, options.Format)))
            Return doc
        End Function

        Friend Sub AppendHtml(ByVal strHtml As String)
            sbHtml.Append(DocumentRenderer.TagPictures(Me, strHtml))
        End Sub

        Friend Function GetHtml() As String
            Return sbHtml.ToString()
        End Function

        ''' <summary>Writes a PDF; conformance level, image DPI and bookmarks have no counterpart and are left aside.</summary>
        Public Sub Save(ByVal path As String, ByVal options As PdfSaveOptions)
            DocumentRenderer.SaveAsPdf(Me, path)
        End Sub
    End Class

End Namespace
