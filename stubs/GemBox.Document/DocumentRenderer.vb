' Part of the GemBox.Document stand-in: renders the HTML to PDF.
Namespace GemBox.Document
    Friend Module DocumentRenderer
        Friend Function TagPictures(ByVal document As DocumentModel, ByVal strHtml As String) As String
            Throw New NotImplementedException()
        End Function
        Friend Sub SaveAsPdf(ByVal document As DocumentModel, ByVal strPath As String)
            Throw New NotImplementedException()
        End Sub
    End Module
End Namespace
