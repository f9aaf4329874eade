' Part of the GemBox.Document stand-in: reads files into HTML.
Namespace GemBox.Document
    Friend Module DocumentLoader
        Friend Function ReadAsHtml(ByVal strPath As String, ByVal strFormat As String) As String
            Throw New NotImplementedException()
        End Function
        Friend Function TextToHtml(ByVal strText As String) As String
            Throw New NotImplementedException()
        End Function
    End Module
End Namespace
