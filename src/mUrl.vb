''' <summary>
''' Opens the product web site by passing its fixed address to mFileHandling.ExecuteShell.
''' </summary>
Public Module mUrl
    Public Sub ProductUrl()
        mFileHandling.ExecuteShell("https://www.product-site.example/")
    End Sub
End Module
