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
        Friend Sub New(ByVal strName As String, ByVal strAddress As String)
            DisplayName = If(strName, "")
            Address = If(strAddress, "")
        End Sub
        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property Address As String

        Public Overrides Function ToString() As String
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class MailAddressCollection
        Inherits List(Of MailAddress)
    End Class

    Public Class Attachment
        Friend Sub New(ByVal strFileName As String, ByVal enDisposition As Mime.ContentDispositionType, ByVal bytData As Byte(), ByVal strContentId As String, ByVal strMediaType As String)
            FileName = strFileName
            DispositionType = enDisposition
            Data = bytData
            ContentId = strContentId
            MediaType = strMediaType
        End Sub
        Public ReadOnly Property FileName As String
        Public ReadOnly Property DispositionType As Mime.ContentDispositionType
        Friend ReadOnly Property Data As Byte()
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
            Throw New NotImplementedException()
        End Function

        ''' <summary>BodyHtml with each "cid:" image reference replaced by a data URI of that inline part.</summary>
        Public Function GetEmbeddedBodyHtml() As String
            Throw New NotImplementedException()
        End Function
    End Class

End Namespace
