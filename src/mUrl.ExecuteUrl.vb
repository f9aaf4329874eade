Partial Public Module mUrl
    ''' <summary>
    ''' Sends an HTTP GET to strUrl and returns the response body as text. There is no error
    ''' handler here on purpose: a failed connection or an HTTP error status raises to the caller,
    ''' whose On Error Resume Next sees Err 5 and reports a connection problem. blnNoCache asks for
    ''' a fresh answer instead of a cached one; intTimeoutSeconds of 0 or less keeps the default
    ''' timeout.
    ''' </summary>
    Public Function ExecuteUrl(ByVal strUrl As String, ByVal blnNoCache As Boolean, ByVal intTimeoutSeconds As Integer) As String
        Dim objRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(strUrl)
        objRequest.Method = "GET"
        If blnNoCache Then
            objRequest.CachePolicy = New System.Net.Cache.RequestCachePolicy(System.Net.Cache.RequestCacheLevel.NoCacheNoStore)
        End If
        If intTimeoutSeconds > 0 Then
            objRequest.Timeout = intTimeoutSeconds * 1000
        End If
        Using objResponse As System.Net.WebResponse = objRequest.GetResponse()
            Using objReader As New System.IO.StreamReader(objResponse.GetResponseStream())
                Return objReader.ReadToEnd()
            End Using
        End Using
    End Function
End Module
