' Stand-in for GemBox.Email (MailMessage, MailAddress, Attachment, ComponentInfo) and GemBox.Email.Mime
' (ContentDispositionType), written from the program's calls. Loading hands .msg files to MsgReader 6.1.2
' (MsgReader.Outlook.Storage.Message) and .eml/MIME files to MimeKit (which comes with MsgKit).
Namespace GemBox.Email.Mime
    Public Enum ContentDispositionType
        Inline
        Attachment
    End Enum
End Namespace

Namespace GemBox.Email

    Public NotInheritable Class ComponentInfo
        ''' <summary>Takes the key and does nothing else.</summary>
        Public Shared Sub SetLicense(ByVal serialKey As String)
        End Sub
    End Class

    ''' <summary>A display name and an address; ToString gives "Name &lt;address&gt;".</summary>
    Public Class MailAddress
        ''' <summary>
        ''' The constructor is Friend here and takes the display name first, unlike GemBox.Email,
        ''' whose MailAddress has public constructors taking the address first and the display name
        ''' second.
        ''' </summary>
        Friend Sub New(ByVal strName As String, ByVal strAddress As String)
            DisplayName = If(strName, "")
            Address = If(strAddress, "")
        End Sub
        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property Address As String

        Public Overrides Function ToString() As String
            If DisplayName = "" Then Return Address
            If Address = "" Then Return DisplayName
            Return DisplayName & " <" & Address & ">"
        End Function
    End Class

    Public Class MailAddressCollection
        Inherits List(Of MailAddress)
    End Class

    Public Class Attachment
        ''' <summary>
        ''' The constructor is Friend here, so callers cannot build attachments themselves, unlike
        ''' GemBox.Email, whose Attachment has public constructors such as one taking a file path.
        ''' </summary>
        Friend Sub New(ByVal strFileName As String, ByVal enDisposition As Mime.ContentDispositionType, ByVal bytData As Byte(), ByVal strContentId As String, ByVal strMediaType As String)
            FileName = If(String.IsNullOrEmpty(strFileName), "Untitled Attachment", strFileName)
            DispositionType = enDisposition
            bytContent = bytData
            ContentId = strContentId
            MediaType = strMediaType
        End Sub
        Public ReadOnly Property FileName As String
        Public ReadOnly Property DispositionType As Mime.ContentDispositionType
        Friend ReadOnly bytContent As Byte()

        ''' <summary>The attachment's bytes, as a new stream at each call.</summary>
        Public ReadOnly Property Data As IO.Stream
            Get
                Return New IO.MemoryStream(If(bytContent, New Byte() {}), False)
            End Get
        End Property
        Friend ReadOnly Property ContentId As String
        Friend ReadOnly Property MediaType As String
    End Class

    Public Class AttachmentCollection
        Inherits List(Of Attachment)
    End Class

    Public Class MailMessage
        Public ReadOnly Property From As New MailAddressCollection
        Public ReadOnly Property [To] As New MailAddressCollection
        Public ReadOnly Property Cc As New MailAddressCollection
        Public ReadOnly Property Bcc As New MailAddressCollection
        Public Property [Date] As Date
        Public Property Subject As String = ""
        Public Property BodyHtml As String = ""
        Public Property BodyText As String = ""
        Public ReadOnly Property Attachments As New AttachmentCollection

        ''' <summary>Reads a .msg (OLE compound file) or a MIME (.eml) message; throws when the file is neither.</summary>
        Public Shared Function Load(ByVal path As String) As MailMessage
            Dim bytHead(7) As Byte
            Using fs = IO.File.OpenRead(path)
                fs.Read(bytHead, 0, 8)
            End Using
            If BitConverter.ToUInt64(bytHead, 0) = &HE11AB1A1E011CFD0UL Then Return LoadMsg(path)
            Return LoadMime(path)
        End Function

        Private Shared Function LoadMsg(ByVal path As String) As MailMessage
            Dim objMail As New MailMessage
            Using msg As New MsgReader.Outlook.Storage.Message(path)
                If msg.Sender IsNot Nothing Then objMail.From.Add(New MailAddress(msg.Sender.DisplayName, msg.Sender.Email))
                For Each objRecipient In msg.Recipients
                    Dim colList = If(objRecipient.Type = MsgReader.Outlook.RecipientType.Cc, objMail.Cc, If(objRecipient.Type = MsgReader.Outlook.RecipientType.Bcc, objMail.Bcc, objMail.To))
                    colList.Add(New MailAddress(objRecipient.DisplayName, objRecipient.Email))
                Next
                If msg.SentOn.HasValue Then objMail.Date = msg.SentOn.Value.UtcDateTime
                objMail.Subject = If(msg.Subject, "")
                objMail.BodyText = If(msg.BodyText, "")
                objMail.BodyHtml = If(msg.BodyHtml, "")
                For Each objItem In msg.Attachments
                    If TypeOf objItem Is MsgReader.Outlook.Storage.Attachment Then
                        Dim objAtt = CType(objItem, MsgReader.Outlook.Storage.Attachment)
                        objMail.Attachments.Add(New Attachment(objAtt.FileName, If(objAtt.IsInline, Mime.ContentDispositionType.Inline, Mime.ContentDispositionType.Attachment), objAtt.Data, objAtt.ContentId, objAtt.MimeType))
                    ElseIf TypeOf objItem Is MsgReader.Outlook.Storage.Message Then
                        Dim objInner = CType(objItem, MsgReader.Outlook.Storage.Message)
                        Using ms As New IO.MemoryStream
                            objInner.Save(ms)
                            objMail.Attachments.Add(New Attachment(objInner.FileName, Mime.ContentDispositionType.Attachment, ms.ToArray(), "", "application/vnd.ms-outlook"))
                        End Using
                    End If
                Next
            End Using
            Return objMail
        End Function

        ''' <summary>MIME text; throws unless it carries at least one real message header, since almost any bytes parse as MIME.</summary>
        Private Shared Function LoadMime(ByVal path As String) As MailMessage
            Dim msg = MimeKit.MimeMessage.Load(path)
            If Not msg.Headers.Any(Function(h) h.Id = MimeKit.HeaderId.From OrElse h.Id = MimeKit.HeaderId.Date OrElse h.Id = MimeKit.HeaderId.Subject OrElse h.Id = MimeKit.HeaderId.Received OrElse h.Id = MimeKit.HeaderId.MimeVersion) Then
                Throw New IO.InvalidDataException("Not an email message: " & path)
            End If
            Dim objMail As New MailMessage
            AddMailboxes(objMail.From, msg.From)
            AddMailboxes(objMail.To, msg.To)
            AddMailboxes(objMail.Cc, msg.Cc)
            AddMailboxes(objMail.Bcc, msg.Bcc)
            objMail.Date = msg.Date.UtcDateTime
            objMail.Subject = If(msg.Subject, "")
            objMail.BodyText = If(msg.TextBody, "")
            objMail.BodyHtml = If(msg.HtmlBody, "")
            For Each objEntity In msg.BodyParts
                Using ms As New IO.MemoryStream
                    If TypeOf objEntity Is MimeKit.MessagePart Then
                        CType(objEntity, MimeKit.MessagePart).Message.WriteTo(ms)
                        objMail.Attachments.Add(New Attachment(If(objEntity.ContentDisposition?.FileName, "message.eml"), Mime.ContentDispositionType.Attachment, ms.ToArray(), objEntity.ContentId, "message/rfc822"))
                    ElseIf TypeOf objEntity Is MimeKit.MimePart Then
                        Dim objPart = CType(objEntity, MimeKit.MimePart)
                        If Not objPart.IsAttachment AndAlso String.IsNullOrEmpty(objPart.ContentId) AndAlso objPart.ContentType.MediaType = "text" Then Continue For
                        objPart.Content.DecodeTo(ms)
                        objMail.Attachments.Add(New Attachment(objPart.FileName, If(objPart.IsAttachment, Mime.ContentDispositionType.Attachment, Mime.ContentDispositionType.Inline), ms.ToArray(), objPart.ContentId, objPart.ContentType.MimeType))
                    End If
                End Using
            Next
            Return objMail
        End Function

        Private Shared Sub AddMailboxes(ByVal colList As MailAddressCollection, ByVal colSource As MimeKit.InternetAddressList)
            For Each objBox In colSource.Mailboxes
                colList.Add(New MailAddress(objBox.Name, objBox.Address))
            Next
        End Sub

        ''' <summary>BodyHtml with each "cid:" reference to an attached part replaced by a data URI of its bytes.</summary>
        Public Function GetEmbeddedBodyHtml() As String
            Dim strHtml = BodyHtml
            For Each objAtt In Attachments
                If String.IsNullOrEmpty(objAtt.ContentId) OrElse objAtt.bytContent Is Nothing Then Continue For
                Dim strType = If(String.IsNullOrEmpty(objAtt.MediaType), "application/octet-stream", objAtt.MediaType)
                strHtml = Text.RegularExpressions.Regex.Replace(strHtml, "cid:" & Text.RegularExpressions.Regex.Escape(objAtt.ContentId.Trim("<"c, ">"c)), "data:" & strType & ";base64," & Convert.ToBase64String(objAtt.bytContent), Text.RegularExpressions.RegexOptions.IgnoreCase)
            Next
            Return strHtml
        End Function
    End Class

End Namespace
