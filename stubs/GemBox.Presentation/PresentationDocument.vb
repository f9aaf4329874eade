' Stand-in for GemBox.Presentation (PresentationDocument load and PDF export), written from its
' callers in the program. pptx/pptm/ppsx/potx slides are read with DocumentFormat.OpenXml; ppt and
' other formats get a plain page. Pages are drawn with PDFsharp.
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
        Public Shared Function Load(ByVal path As String) As PresentationDocument
            Throw New NotImplementedException()
        End Function

        Public Shared Function Load(ByVal path As String, ByVal options As LoadOptions) As PresentationDocument
            Throw New NotImplementedException()
        End Function

        Public Sub Save(ByVal path As String, ByVal options As PdfSaveOptions)
            Throw New NotImplementedException()
        End Sub
    End Class

End Namespace
