' Stand-in for: Redemption RDOMail, RDOAddressEntry, RDOAttachments and RDOAttachment (a MAPI
' message of a store, its sender and attachments).
' Hands on to: MsgReader (parses the message's .eml bytes; a .msg entry is first turned into
' .eml by MsgKit's Converter) and MsgKit (SaveAs olMSG writes a real .msg). SaveAs olHTML writes
' the message as HTML with a header block (From, Sent, To, Cc, Subject, Attachments).
' Every message has MessageClass "IPM.Note". ReceivedTime is the newest Received header's date
' (else the Date header); CreationTime equals it; LastModificationTime is the archive entry's time.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

Namespace Redemption
    ''' <summary>
    ''' A message of a stand-in store, parsed on first use. Safe to use from any thread.
    ''' </summary>
    Public Class RDOMail
        Private Const olMSG As Integer = 3
        Private Const olHTML As Integer = 5
        Private ReadOnly arrBytes As Byte()
        Private ReadOnly blnIsMsg As Boolean
        Private ReadOnly dteEntryTime As Date
        Private objParsed As MsgReader.Mime.Message

        Public ReadOnly Property EntryID As String
        Public ReadOnly Property StoreID As String

        Friend Sub New(strEntryID As String, strStoreID As String, arrData As Byte(), blnMsg As Boolean, dteTime As Date)
            EntryID = strEntryID
            StoreID = strStoreID
            arrBytes = arrData
            blnIsMsg = blnMsg
            dteEntryTime = dteTime
        End Sub

        Private ReadOnly Property Mime As MsgReader.Mime.Message
            Get
                SyncLock arrBytes
                    If objParsed Is Nothing Then
                        Dim arrEml = arrBytes
                        If blnIsMsg Then
                            Using objIn As New MemoryStream(arrBytes), objOut As New MemoryStream()
                                MsgKit.Converter.ConvertMsgToEml(objIn, objOut)
                                arrEml = objOut.ToArray()
                            End Using
                        End If
                        objParsed = New MsgReader.Mime.Message(arrEml, True, False, True)
                    End If
                    Return objParsed
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property MessageClass As String = "IPM.Note"

        Public ReadOnly Property Subject As String
            Get
                Return If(Mime.Headers.Subject, "")
            End Get
        End Property

        Public ReadOnly Property Sender As RDOAddressEntry
            Get
                Dim objFrom = Mime.Headers.From
                If objFrom Is Nothing Then Return Nothing
                Return New RDOAddressEntry(If(objFrom.DisplayName <> "", objFrom.DisplayName, objFrom.Address), If(objFrom.Address, ""))
            End Get
        End Property

        Public ReadOnly Property SenderName As String
            Get
                Dim objSender = Sender
                Return If(objSender Is Nothing, "", objSender.Name)
            End Get
        End Property

        Public ReadOnly Property SenderEmailAddress As String
            Get
                Dim objSender = Sender
                Return If(objSender Is Nothing, "", objSender.SmtpAddress)
            End Get
        End Property

        Public ReadOnly Property [To] As String
            Get
                Return Names(Mime.Headers.To)
            End Get
        End Property

        Public ReadOnly Property CC As String
            Get
                Return Names(Mime.Headers.Cc)
            End Get
        End Property

        Public ReadOnly Property BCC As String
            Get
                Return Names(Mime.Headers.Bcc)
            End Get
        End Property

        ''' <summary>
        ''' The first To recipient, standing for the mailbox that received the message.
        ''' </summary>
        Public ReadOnly Property ReceivedByName As String
            Get
                Return Names(Mime.Headers.To.Take(1))
            End Get
        End Property

        Public ReadOnly Property SentOn As Date
            Get
                Dim dteSent = Mime.Headers.DateSent
                If dteSent = DateTimeOffset.MinValue Then Return dteEntryTime
                Return dteSent.LocalDateTime
            End Get
        End Property

        Public ReadOnly Property ReceivedTime As Date
            Get
                Dim objReceived = Mime.Headers.Received.FirstOrDefault(Function(r) r.Date.HasValue)
                If objReceived Is Nothing Then Return SentOn
                Return objReceived.Date.Value.LocalDateTime
            End Get
        End Property

        Public ReadOnly Property CreationTime As Date
            Get
                Return ReceivedTime
            End Get
        End Property

        Public ReadOnly Property LastModificationTime As Date
            Get
                Return dteEntryTime
            End Get
        End Property

        Public ReadOnly Property Size As Integer
            Get
                Return arrBytes.Length
            End Get
        End Property

        Public ReadOnly Property Categories As String
            Get
                Return String.Join(", ", Mime.Headers.Keywords)
            End Get
        End Property

        Public ReadOnly Property Companies As String = ""
        Public ReadOnly Property Mileage As String = ""

        ''' <summary>
        ''' The plain-text body, or the HTML body's text when the message has no text part.
        ''' </summary>
        Public ReadOnly Property Body As String
            Get
                If Mime.TextBody IsNot Nothing Then Return Mime.TextBody.GetBodyAsText()
                If Mime.HtmlBody Is Nothing Then Return ""
                Return WebUtility.HtmlDecode(Regex.Replace(Mime.HtmlBody.GetBodyAsText(), "<[^>]*>", " "))
            End Get
        End Property

        ''' <summary>
        ''' The HTML body; a plain-text message gives its text inside a pre block.
        ''' </summary>
        Public ReadOnly Property HtmlBody As String
            Get
                If Mime.HtmlBody IsNot Nothing Then Return Mime.HtmlBody.GetBodyAsText()
                Return "<html><body><pre>" & WebUtility.HtmlEncode(Body) & "</pre></body></html>"
            End Get
        End Property

        Public ReadOnly Property Attachments As RDOAttachments
            Get
                Return New RDOAttachments(Mime.Attachments.Select(Function(p) New RDOAttachment(p)).ToList())
            End Get
        End Property

        ''' <summary>
        ''' Writes the message to Path as a .msg (Type 3) or as HTML with its header block (Type 5).
        ''' Any other type raises an error and writes nothing.
        ''' </summary>
        Public Sub SaveAs(Path As String, Optional Type As Object = olMSG)
            Select Case CInt(Type)
                Case olMSG
                    If blnIsMsg Then
                        File.WriteAllBytes(Path, arrBytes)
                    Else
                        Using objIn As New MemoryStream(arrBytes), objOut = File.Create(Path)
                            MsgKit.Converter.ConvertEmlToMsg(objIn, objOut)
                        End Using
                    End If
                Case olHTML
                    File.WriteAllText(Path, HtmlWithHeader(), Text.Encoding.UTF8)
                Case Else
                    Throw New ArgumentException("Save type " & CStr(Type) & " is not supported.")
            End Select
        End Sub

        Private Function HtmlWithHeader() As String
            Dim objHead As New Text.StringBuilder("<table>")
            Dim fnRow = Sub(strLabel As String, strValue As String)
                            If strValue <> "" Then objHead.Append("<tr><td><b>" & strLabel & ":</b></td><td>" & WebUtility.HtmlEncode(strValue) & "</td></tr>")
                        End Sub
            fnRow("From", SenderName & If(SenderEmailAddress <> "", " <" & SenderEmailAddress & ">", ""))
            fnRow("Sent", SentOn.ToString("F"))
            fnRow("To", [To])
            fnRow("Cc", CC)
            fnRow("Subject", Subject)
            fnRow("Attachments", String.Join("; ", Mime.Attachments.Where(Function(p) String.IsNullOrEmpty(p.ContentId)).Select(Function(p) p.FileName)))
            objHead.Append("</table><hr>")
            Dim strHtml = HtmlBody
            Dim objBodyTag = Regex.Match(strHtml, "<body[^>]*>", RegexOptions.IgnoreCase)
            If objBodyTag.Success Then Return strHtml.Insert(objBodyTag.Index + objBodyTag.Length, objHead.ToString())
            Return "<html><head><meta charset=""utf-8""></head><body>" & objHead.ToString() & strHtml & "</body></html>"
        End Function

        Private Shared Function Names(lstAddresses As IEnumerable(Of MsgReader.Mime.Header.RfcMailAddress)) As String
            Return String.Join("; ", lstAddresses.Select(Function(a) If(a.DisplayName <> "", a.DisplayName, a.Address)))
        End Function
    End Class

    ''' <summary>
    ''' The sender of a message.
    ''' </summary>
    Public Class RDOAddressEntry
        Public ReadOnly Property Name As String
        Public ReadOnly Property SmtpAddress As String

        Friend Sub New(strName As String, strSmtpAddress As String)
            Name = strName
            SmtpAddress = strSmtpAddress
        End Sub
    End Class

    ''' <summary>
    ''' The attachments of a message, inline images included.
    ''' </summary>
    Public Class RDOAttachments
        Implements IEnumerable
        Private ReadOnly lstAttachments As List(Of RDOAttachment)

        Friend Sub New(lst As List(Of RDOAttachment))
            lstAttachments = lst
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return lstAttachments.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return lstAttachments.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' One attachment: its file name, bytes and Content-ID.
    ''' </summary>
    Public Class RDOAttachment
        Private Const PR_ATTACH_CONTENT_ID_A As Integer = &H3712001E
        Private Const PR_ATTACH_CONTENT_ID_W As Integer = &H3712001F
        Private ReadOnly objPart As MsgReader.Mime.MessagePart

        Friend Sub New(objMimePart As MsgReader.Mime.MessagePart)
            objPart = objMimePart
        End Sub

        Public ReadOnly Property FileName As String
            Get
                Return If(objPart.FileName, "")
            End Get
        End Property

        ''' <summary>
        ''' MAPI property by tag: only the Content-ID is known; other tags give Nothing.
        ''' </summary>
        Public Function Fields(PropTag As Integer) As Object
            If PropTag = PR_ATTACH_CONTENT_ID_A OrElse PropTag = PR_ATTACH_CONTENT_ID_W Then Return If(objPart.ContentId, "")
            Return Nothing
        End Function

        Public Sub SaveAsFile(Path As String)
            File.WriteAllBytes(Path, objPart.Body)
        End Sub
    End Class
End Namespace
