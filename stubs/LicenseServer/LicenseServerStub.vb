' Stands in for: the maker's online activation server (the RegisterProduct2.php address that
' fLicense.fncActivateLicense calls through ExecuteUrl).
' Hands on to: System.Net.Sockets.TcpListener on 127.0.0.1 (a free port), answering plain HTTP.
' It refuses every activation: the activation path gets a refusal text that never contains
' "RegistrationSuccessful"; any other path gets 404 Not Found.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace StubSupport

    Public Class LicenseServerStub
        Implements IDisposable

        Public Const ActivationPath As String = "/dbscripts/RegisterProduct2.php"
        Public Const RefusalText As String = "Registration-Refused: the e-mail address or licence key is not valid."

        Private ReadOnly objListener As TcpListener
        Private ReadOnly objThread As Thread
        Private blnStopped As Boolean

        ''' <summary>The request lines received so far, e.g. "GET /dbscripts/...?App=... HTTP/1.1".</summary>
        Public ReadOnly Requests As New List(Of String)

        Public Sub New()
            objListener = New TcpListener(IPAddress.Loopback, 0)
            objListener.Start()
            objThread = New Thread(AddressOf Serve) With {.IsBackground = True}
            objThread.Start()
        End Sub

        Public ReadOnly Property Port As Integer
            Get
                Return CType(objListener.LocalEndpoint, IPEndPoint).Port
            End Get
        End Property

        ''' <summary>The activation address on this server, without a query.</summary>
        Public ReadOnly Property ActivationUrl As String
            Get
                Return "http://127.0.0.1:" & Port & ActivationPath
            End Get
        End Property

        Private Sub Serve()
            Do Until blnStopped
                Dim objClient As TcpClient
                Try
                    objClient = objListener.AcceptTcpClient()
                Catch
                    Exit Do
                End Try
                Try
                    Answer(objClient)
                Catch
                Finally
                    objClient.Close()
                End Try
            Loop
        End Sub

        Private Sub Answer(objClient As TcpClient)
            Dim objStream = objClient.GetStream()
            Dim objReader As New IO.StreamReader(objStream, Encoding.ASCII)
            Dim strRequestLine = objReader.ReadLine()
            Do
                Dim strHeader = objReader.ReadLine()
                If String.IsNullOrEmpty(strHeader) Then Exit Do
            Loop
            SyncLock Requests
                Requests.Add(strRequestLine)
            End SyncLock
            Dim strPath = If(strRequestLine, "").Split(" "c).ElementAtOrDefault(1)
            Dim strStatus = "200 OK"
            Dim strBody = RefusalText
            If strPath Is Nothing OrElse strPath.Split("?"c)(0) <> ActivationPath Then
                strStatus = "404 Not Found"
                strBody = "Not Found"
            End If
            Dim arrBody = Encoding.UTF8.GetBytes(strBody)
            Dim arrHead = Encoding.ASCII.GetBytes("HTTP/1.1 " & strStatus & vbCrLf & "Content-Type: text/plain; charset=utf-8" & vbCrLf & "Content-Length: " & arrBody.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
            objStream.Write(arrHead, 0, arrHead.Length)
            objStream.Write(arrBody, 0, arrBody.Length)
            objStream.Flush()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            blnStopped = True
            objListener.Stop()
        End Sub
    End Class

End Namespace
