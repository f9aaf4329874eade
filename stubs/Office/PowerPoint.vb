' Stand-in for the PowerPoint host: CreateObject("PowerPoint.Application") finds it by its ProgId.
' Opening hands on to the GemBox.Presentation stand-in; pps, odp and others become a plain PDF of
' their text through StubSupport.PlainTextPdf.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.PowerPoint

    <ProgId("PowerPoint.Application")>
    Public Class Application
        Public Property Visible As Object
        Public ReadOnly Property Version As String = "16.0"
        Public ReadOnly Property Presentations As New Presentations

        Public Sub Quit()
        End Sub
    End Class

    Public Class Presentations
        Public Function Open(ByVal FileName As String, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Untitled As Object = Nothing, Optional ByVal WithWindow As Object = Nothing) As Presentation
            Return New Presentation(FileName)
        End Function
    End Class

    Public Class Presentation
        Public Property Saved As Object
        Private ReadOnly Path As String
        Private ReadOnly Doc As GemBox.Presentation.PresentationDocument

        Private Shared ReadOnly XmlTypes As String() = {".pptx", ".pptm", ".ppsx", ".ppsm", ".potx", ".potm"}

        ''' <summary>
        ''' Reads the file with the GemBox.Presentation stand-in; a PresentationML file it cannot
        ''' read raises, any other type is kept as text for a plain page.
        ''' </summary>
        Friend Sub New(ByVal path As String)
            If Not System.IO.File.Exists(path) Then Throw New System.IO.FileNotFoundException(path)
            Me.Path = path
            Try
                Doc = GemBox.Presentation.PresentationDocument.Load(path)
            Catch ex As Exception
                If XmlTypes.Contains(System.IO.Path.GetExtension(path).ToLowerInvariant()) Then Throw
            End Try
        End Sub

        ''' <summary>Format 32 is PDF, the only one written.</summary>
        Public Sub SaveAs(ByVal FileName As String, Optional ByVal FileFormat As Object = Nothing, Optional ByVal EmbedTrueTypeFonts As Object = Nothing)
            If CInt(FileFormat) <> 32 Then Throw New NotSupportedException("Only PDF is written")
            If Doc Is Nothing Then
                StubSupport.PlainTextPdf.Write(FileName, System.IO.Path.GetFileName(Path), StubSupport.PlainTextPdf.ReadText(Path), True)
            Else
                Doc.Save(FileName, New GemBox.Presentation.PdfSaveOptions)
            End If
        End Sub

        Public Sub Close()
        End Sub
    End Class

End Namespace
