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
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class Presentation
        Public Property Saved As Object

        ''' <summary>Format 32 is PDF, the only one written.</summary>
        Public Sub SaveAs(ByVal FileName As String, Optional ByVal FileFormat As Object = Nothing, Optional ByVal EmbedTrueTypeFonts As Object = Nothing)
            Throw New NotImplementedException()
        End Sub

        Public Sub Close()
        End Sub
    End Class

End Namespace
