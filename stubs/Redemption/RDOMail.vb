' Stand-in for: Redemption RDOMail, RDOAddressEntry, RDOAttachments and RDOAttachment (a MAPI
' message of a store, its sender and attachments).
' Hands on to: MsgReader (parses the message's .eml bytes; a .msg entry is first turned into
' .eml by MsgKit's Converter, and its MAPI properties are read with MsgReader's Storage.Message)
' and MsgKit (SaveAs olMSG writes a real .msg). SaveAs olHTML writes the message as HTML with a
' header block (a mail: From, Sent, To, Cc, Subject, Attachments).
' MessageClass is the class a .msg holds (an .eml is "IPM.Note"); RDOPstStore makes appointments
' and meeting items RDOAppointmentItem and tasks RDOTaskItem. ReceivedTime is the newest Received
' header's date (else the Date header); CreationTime is the one a .msg holds, else ReceivedTime;
' LastModificationTime is the archive entry's time. A property the .msg does not hold reads as
' "", 0, False or an empty Date (Date.MinValue).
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
        ''' <summary>The MAPI properties of a .msg; empty for an .eml.</summary>
        Friend ReadOnly Props As MsgProperties

        Public ReadOnly Property EntryID As String
        Public ReadOnly Property StoreID As String

        Friend Sub New(strEntryID As String, strStoreID As String, arrData As Byte(), blnMsg As Boolean, dteTime As Date, objProps As MsgProperties)
            EntryID = strEntryID
            StoreID = strStoreID
            arrBytes = arrData
            blnIsMsg = blnMsg
            dteEntryTime = dteTime
            Props = objProps
            MessageClass = If(Props.Text("001A") <> "", Props.Text("001A"), "IPM.Note")
        End Sub

        ''' <summary>
        ''' The message of a store entry, as the item type of its class: an appointment or meeting
        ''' item (IPM.Appointment*, IPM.Schedule.Meeting*), a task (IPM.Task*) or a mail.
        ''' </summary>
        Friend Shared Function Create(strEntryID As String, strStoreID As String, arrData As Byte(), blnMsg As Boolean, dteTime As Date) As RDOMail
            Dim objProps = If(blnMsg, New MsgProperties(arrData), New MsgProperties())
            Dim strClass = UCase(objProps.Text("001A"))
            If strClass.StartsWith("IPM.APPOINTMENT") OrElse strClass.StartsWith("IPM.SCHEDULE.MEETING") Then Return New RDOAppointmentItem(strEntryID, strStoreID, arrData, blnMsg, dteTime, objProps)
            If strClass.StartsWith("IPM.TASK") Then Return New RDOTaskItem(strEntryID, strStoreID, arrData, blnMsg, dteTime, objProps)
            Return New RDOMail(strEntryID, strStoreID, arrData, blnMsg, dteTime, objProps)
        End Function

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

        Public ReadOnly Property MessageClass As String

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
                If Props.Has("3007") Then Return Props.Time("3007")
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

        Public ReadOnly Property Companies As String
            Get
                Return Props.Text("8539")
            End Get
        End Property

        Public ReadOnly Property Mileage As String
            Get
                Return Props.Text("8534")
            End Get
        End Property

        Public ReadOnly Property BillingInformation As String
            Get
                Return Props.Text("8535")
            End Get
        End Property

        ''' <summary>
        ''' 0 low, 1 normal, 2 high: a .msg's own value; an .eml's Importance header (normal without).
        ''' </summary>
        Public ReadOnly Property Importance As Integer
            Get
                If blnIsMsg Then Return CInt(Props.Number("0017"))
                Select Case Mime.Headers.Importance
                    Case Net.Mail.MailPriority.Low : Return 0
                    Case Net.Mail.MailPriority.High : Return 2
                    Case Else : Return 1
                End Select
            End Get
        End Property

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

        ''' <summary>
        ''' The labels and values of the header block above the body; an empty value gives no row.
        ''' </summary>
        Protected Overridable Function HeaderFields() As String(,)
            Return {{"From", SenderName & If(SenderEmailAddress <> "", " <" & SenderEmailAddress & ">", "")},
                    {"Sent", SentOn.ToString("F")}, {"To", [To]}, {"Cc", CC}, {"Subject", Subject}}
        End Function

        ''' <summary>A date as text in strFormat; an empty date (not held) gives "".</summary>
        Protected Shared Function Shown(dte As Date, strFormat As String) As String
            Return If(dte = Date.MinValue, "", dte.ToString(strFormat))
        End Function

        Private Function HtmlWithHeader() As String
            Dim objHead As New Text.StringBuilder("<table>")
            Dim fnRow = Sub(strLabel As String, strValue As String)
                            If strValue <> "" Then objHead.Append("<tr><td><b>" & strLabel & ":</b></td><td>" & WebUtility.HtmlEncode(strValue) & "</td></tr>")
                        End Sub
            Dim arrFields = HeaderFields()
            For i = 0 To arrFields.GetUpperBound(0)
                fnRow(arrFields(i, 0), arrFields(i, 1))
            Next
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
    ''' The MAPI properties of a .msg that the stand-in reads, by MsgReader's property id (the tag's
    ''' id for a named property: "8208" for an appointment's location), read once when the store is
    ''' opened; and the display names of its recipients by type (1 To, 2 Cc, 3 Bcc, 4 resource,
    ''' 5 room). An .eml has none. A property that is not held reads as "", 0, False or Date.MinValue.
    ''' </summary>
    Friend Class MsgProperties
        Private Shared ReadOnly arrIds As String() = {"001A", "0017", "0042", "3007", "8534", "8535", "8539",
            "8205", "8208", "820D", "820E", "8213", "8217", "8223", "823B", "823C",
            "8101", "8102", "8103", "8104", "8105", "810F", "8110", "8111", "811C", "811F", "8121", "8126", "8127", "8129", "812A", "853A"}
        Private ReadOnly dicValues As New Dictionary(Of String, Object)
        Private ReadOnly lstRecipients As New List(Of KeyValuePair(Of Integer, String))

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Reads a .msg. One that MsgReader cannot open has no properties here (a mail); reading
        ''' its message then raises the error, as before the store kept classes.
        ''' </summary>
        Friend Sub New(arrMsg As Byte())
            Try
                Using objIn As New MemoryStream(arrMsg), objMsg As New MsgReader.Outlook.Storage.Message(objIn)
                    For Each strId In arrIds
                        Dim objValue = objMsg.GetMapiProperty(strId)
                        If objValue IsNot Nothing Then dicValues(strId) = objValue
                    Next
                    For Each objRecipient In objMsg.Recipients
                        lstRecipients.Add(New KeyValuePair(Of Integer, String)(objRecipient.Type, If(objRecipient.DisplayName <> "", objRecipient.DisplayName, objRecipient.Email)))
                    Next
                End Using
            Catch ex As Exception
                dicValues.Clear()
                lstRecipients.Clear()
            End Try
        End Sub

        Friend Function Has(strId As String) As Boolean
            Return dicValues.ContainsKey(strId)
        End Function

        ''' <summary>Text; a multi-valued property gives its values joined by "; ".</summary>
        Friend Function Text(strId As String) As String
            If Not Has(strId) Then Return ""
            Dim objValue = dicValues(strId)
            If TypeOf objValue Is String Then Return CStr(objValue)
            If TypeOf objValue Is IEnumerable Then Return String.Join("; ", CType(objValue, IEnumerable).Cast(Of Object)())
            Return CStr(objValue)
        End Function

        Friend Function Number(strId As String) As Double
            Return If(Has(strId), CDbl(dicValues(strId)), 0)
        End Function

        Friend Function Flag(strId As String) As Boolean
            Return Has(strId) AndAlso CBool(dicValues(strId))
        End Function

        ''' <summary>A time held in UTC, as local time.</summary>
        Friend Function Time(strId As String) As Date
            If Not Has(strId) Then Return Date.MinValue
            Dim objValue = dicValues(strId)
            If TypeOf objValue Is DateTimeOffset Then Return CType(objValue, DateTimeOffset).LocalDateTime
            Return CDate(objValue).ToLocalTime()
        End Function

        ''' <summary>
        ''' A time held as local time (a task's dates): the stored value as it is.
        ''' </summary>
        Friend Function LocalTime(strId As String) As Date
            If Not Has(strId) Then Return Date.MinValue
            Dim objValue = dicValues(strId)
            Dim dteStored = If(TypeOf objValue Is DateTimeOffset, CType(objValue, DateTimeOffset).UtcDateTime, CDate(objValue))
            Return Date.SpecifyKind(dteStored, DateTimeKind.Local)
        End Function

        Friend Function Recipients(ParamArray arrTypes As Integer()) As String
            Return String.Join("; ", lstRecipients.Where(Function(r) arrTypes.Contains(r.Key)).Select(Function(r) r.Value))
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
