' Converts a GemBox.Email message into GemBox.Document content. LoadHeaders appends an HTML table
' with sender, send time, recipients, subject and attachment names. LoadBody appends the body,
' taken either from the message or from an HTML file. Both append at the document's end, so the
' header table sits above the body only when LoadHeaders runs first. After an HTML body loads,
' each section takes page size, orientation and margins from shared settings, oversized pictures
' are scaled, and the first section gets a header with the given title. Most members report
' errors, with the failing numbered statement, to subGlobalErrorHandler.
Imports GemBox.Document
Imports GemBox.Email
Imports GemBox.Email.Mime

Public Module mGemBoxEmail

    ''' <summary>
    ''' A non-empty BodyHtml is loaded as HTML through GetEmbeddedBodyHtml, and then every section
    ''' is laid out. Otherwise BodyText is appended as plain text, with no section layout, picture
    ''' scaling or header. intPosition counts the sections so that only the first gets the header.
    ''' For a body that produces three sections, sections two and three get margins and scaling but
    ''' no header.
    ''' </summary>
    Public Sub LoadBody(ByVal message As MailMessage, ByVal document As DocumentModel, ByVal HeaderTitle As String)
10:     On Error GoTo ErrorHandler
20:     If String.IsNullOrEmpty(message.BodyHtml) = False Then
30:         document.Content.End.LoadText(message.GetEmbeddedBodyHtml, LoadOptions.HtmlDefault)

40:         Dim Sections As SectionCollection = Nothing
50:         Sections = document.Sections
60:         Dim intPosition As Integer = 0
70:         Dim objPageSetup As PageSetup = Nothing
80:         Dim objSection As Section = Nothing
90:         For Each objSection In Sections
100:            objPageSetup = objSection.PageSetup

                'We can set page orientation and size as user wants. Default setting is user provided setting. So work only if default setting is NOT selected
110:            If selectedOverwritePageSetup <> 0 Then
120:                objPageSetup.PaperType = GetPdfPageSize_GemBoxLib(selectedPaperSize)
130:                objPageSetup.Orientation = selectedPaperOrientation
140:            End If

                'Set margin so that we can add header to email body.
                'So we are reserving top margin of 60 units
150:            objPageSetup.PageMargins.Top = 60
                'Default Margin is 72.0!
160:            objPageSetup.PageMargins.Bottom = 60
170:            objPageSetup.PageMargins.Left = 60
180:            objPageSetup.PageMargins.Right = 60

                'Resize pictures to fit page margin = Page width - margin space usage
190:            ScaleLargerPictureElementToFitMargin(objSection)

                'We can add header to first section only
200:            If intPosition = 0 Then
210:                InsertEmailAttachmentNameToHeaderInDoc(document, objSection, HeaderTitle)
220:            End If
230:            intPosition = intPosition + 1
240:            ReleaseCOM(objSection, True)
250:            objSection = Nothing
260:        Next
270:    Else
280:        document.Content.End.LoadText(message.BodyText, LoadOptions.TxtDefault)
290:    End If

300:    Exit Sub
' Erl returns the numeric label of the failing statement, which is why every statement carries a
' number. The handler does not resume, so the routine ends after reporting.
ErrorHandler:
310:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mMain.LoadBody")
    End Sub

    ''' <summary>
    ''' Runs the same layout loop as the message overload, but the HTML is read from a file on disk
    ''' and is always loaded as HTML. A missing or unreadable file jumps to the handler before
    ''' anything is appended.
    ''' </summary>
    Public Sub LoadBody(ByVal HtmlFile As String, ByVal document As DocumentModel, ByVal HeaderTitle As String)
10:     On Error GoTo ErrorHandler
20:     Dim strHtml As String = ""
30:     strHtml = My.Computer.FileSystem.ReadAllText(HtmlFile)
40:     document.Content.End.LoadText(strHtml, LoadOptions.HtmlDefault)

50:     Dim Sections As SectionCollection = Nothing
60:     Sections = document.Sections
70:     Dim intPosition As Integer = 0
80:     Dim objSection As Section = Nothing
90:     Dim objPageSetup As PageSetup = Nothing
100:    For Each objSection In Sections
110:        objPageSetup = objSection.PageSetup

            'We can set page orientation and size as user wants. Default setting is user provided setting. So work only if default setting is NOT selected
120:        If selectedOverwritePageSetup <> 0 Then
130:            objPageSetup.PaperType = GetPdfPageSize_GemBoxLib(selectedPaperSize)
140:            objPageSetup.Orientation = selectedPaperOrientation
150:        End If

            'Set margin so that we can add header to email body.
            'So we are reserving top margin of 60 units
160:        objPageSetup.PageMargins.Top = 60
            'Default Margin is 72.0!
170:        objPageSetup.PageMargins.Bottom = 60
180:        objPageSetup.PageMargins.Left = 60
190:        objPageSetup.PageMargins.Right = 60

            'Resize pictures to fit page margin = Page width - margin space usage
200:        ScaleLargerPictureElementToFitMargin(objSection)

            'We can add header to first section only
210:        If intPosition = 0 Then
220:            InsertEmailAttachmentNameToHeaderInDoc(document, objSection, HeaderTitle)
230:        End If

240:        intPosition = intPosition + 1
250:        ReleaseCOM(objSection, True)
260:        objSection = Nothing
270:    Next

280:    Exit Sub
ErrorHandler:
290:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mMain.LoadBodyHtml")
    End Sub

#Region "Email Header"
    ''' <summary>
    ''' Builds the optional CC row for LoadHeaders. Entries are joined with "; " and their angle
    ''' brackets are escaped, so the address part shows as text inside the HTML. It returns an empty
    ''' string when the list is empty, which leaves the {3} slot of the header table blank instead
    ''' of showing an empty row.
    ''' </summary>
    Public Function GetCCOfMessage(ByVal message As MailMessage) As String
        'CC [0 to any]
10:     On Error GoTo ErrorHandler
20:     GetCCOfMessage = ""
        ' The result is set to empty before this check, so when the IncludeCC setting is 0 the
        ' early exit returns an empty string rather than Nothing.
        If objGlobalSettings.IncludeCC = 0 Then Exit Function

30:     If (message.Cc.Count > 0) Then
            Dim CcAddress As MailAddress
40:         For Each CcAddress In message.Cc
50:             If GetCCOfMessage = "" Then
60:                 GetCCOfMessage = CcAddress.ToString().Replace("<", "&lt;").Replace(">", "&gt;")
70:             Else
80:                 GetCCOfMessage = GetCCOfMessage & "; " & CcAddress.ToString().Replace("<", "&lt;").Replace(">", "&gt;")
90:             End If
100:        Next
110:    End If
120:    If GetCCOfMessage <> "" Then
130:        GetCCOfMessage = "<tr><th style=""vertical-align:top;"">CC:</th><td style=""vertical-align:top;"">" & GetCCOfMessage & "</td></tr>"
140:    End If

150:    Exit Function
ErrorHandler:
170:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mBox.GetCCOfMessage")
    End Function

    ''' <summary>
    ''' Mirrors GetCCOfMessage for BCC: it is gated by IncludeBCC and fills the {4} slot. With two
    ''' BCC entries the cell reads "first; second".
    ''' </summary>
    Public Function GetBCCOfMessage(ByVal message As MailMessage) As String
        'BCC [0 to any]
10:     On Error GoTo ErrorHandler
20:     GetBCCOfMessage = ""
        If objGlobalSettings.IncludeBCC = 0 Then Exit Function

30:     If (message.Bcc.Count > 0) Then
            Dim BCCAddress As MailAddress
40:         For Each BCCAddress In message.Bcc
50:             If GetBCCOfMessage = "" Then
60:                 GetBCCOfMessage = BCCAddress.ToString().Replace("<", "&lt;").Replace(">", "&gt;")
70:             Else
80:                 GetBCCOfMessage = GetBCCOfMessage & "; " & BCCAddress.ToString().Replace("<", "&lt;").Replace(">", "&gt;")
90:             End If
100:        Next
110:    End If
120:    If GetBCCOfMessage <> "" Then
130:        GetBCCOfMessage = "<tr><th style=""vertical-align:top;"">BCC:</th><td style=""vertical-align:top;"">" & GetBCCOfMessage & "</td></tr>"
140:    End If

150:    Exit Function
ErrorHandler:
170:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mBox.GetBCCOfMessage")
    End Function


    ''' <summary>
    ''' Returns only the escaped, "; "-joined To list, without row markup. The To row is fixed in
    ''' the LoadHeaders template and is shown even when this returns an empty string.
    ''' </summary>
    Public Function GetToOfMessage(ByVal message As MailMessage) As String
        'To [0 to any]
10:     On Error GoTo ErrorHandler
20:     GetToOfMessage = ""

30:     If (message.To.Count > 0) Then
            Dim ToAddress As MailAddress
40:         For Each ToAddress In message.To
50:             If GetToOfMessage = "" Then
60:                 GetToOfMessage = ToAddress.ToString().Replace("<", "&lt;").Replace(">", "&gt;")
70:             Else
80:                 GetToOfMessage = GetToOfMessage & "; " & ToAddress.ToString().Replace("<", "&lt;").Replace(">", "&gt;")
90:             End If
100:        Next
110:    End If

120:    Exit Function
ErrorHandler:
140:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mBox.GetToOfMessage")
    End Function


    ''' <summary>
    ''' Returns the first From entry as text. Three fixed bracketed addresses are stripped below,
    ''' leaving just the display name for senders using them. With blnHtml True the remaining angle
    ''' brackets become entities, and a space is added before the opening one.
    ''' </summary>
    Public Function GetFromOfMessage(ByVal message As MailMessage, Optional ByVal blnHtml As Boolean = False) As String
        'From [1]
10:     On Error GoTo ErrorHandler
20:     GetFromOfMessage = ""
30:     If (message.From.Count > 0) Then
40:         GetFromOfMessage = message.From.Item(0).ToString()
50:         GetFromOfMessage = GetFromOfMessage.Replace("<nobody@nowhere.invalid>", "")
60:         GetFromOfMessage = GetFromOfMessage.Replace("<nobody1@nowhere.invalid>", "")
70:         GetFromOfMessage = GetFromOfMessage.Replace("<nobody2@nowhere.invalid>", "")
80:         If blnHtml = True Then
90:             GetFromOfMessage = GetFromOfMessage.Replace("<", " &lt;").Replace(">", "&gt;")
100:        End If
110:    End If

120:    Exit Function
ErrorHandler:
140:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mBox.GetFromOfMessage")
    End Function


    ''' <summary>
    ''' Converts to local time before formatting. No return type is declared, so the string comes
    ''' back typed as Object. The pattern gives the full weekday, an unpadded day, a short month
    ''' name, a four-digit year and a 12-hour clock with an AM/PM marker.
    ''' </summary>
    Private Function GetDateSent(ByVal myDate As Date)
        Return myDate.ToLocalTime.ToString("dddd, d MMM yyyy hh:mm tt")
    End Function

    ''' <summary>
    ''' Appends the header table only when intDiscardMessageHeaders is 0. The CSS braces are doubled
    ''' because String.Format treats single braces as placeholders. Slots {3}, {4} and {6} receive
    ''' whole rows or empty strings from the helper functions, while the subject is HTML-encoded
    ''' here.
    ''' </summary>
    Public Sub LoadHeaders(ByVal message As MailMessage, ByVal document As DocumentModel)

10:     On Error GoTo ErrorHandler

        'From [1]
        'To [0 to any]
        'CC [0 to any]
        'BCC [0 to any]
        'Subject [1]
        'Message Body 
        'Attachments [0 to any]


20:     If objGlobalSettings.intDiscardMessageHeaders = 0 Then
30:         Dim strBodyHtml As String = String.Format(
                                                    "
            <style>
              * {{ font-size: 12px; font-family: Calibri; }}
              th {{ text-align: left; padding-right: 24px; }}
            </style>
            <table>
              <tr><th style=""vertical-align:top;"">From:</th><td style=""vertical-align:top;"">{0}</td></tr>
              <tr><th style=""vertical-align:top;"">Sent:</th><td style=""vertical-align:top;"">{1}</td></tr>
              <tr><th style=""vertical-align:top;"">To:</th><td style=""vertical-align:top;"">{2}</td></tr>{3}{4}
              <tr><th style=""vertical-align:top;"">Subject:</th><td style=""vertical-align:top;"">{5}</td></tr>
              {6}
            </table><hr>", GetFromOfMessage(message, True), GetDateSent(message.Date), GetToOfMessage(message), GetCCOfMessage(message), GetBCCOfMessage(message), System.Net.WebUtility.HtmlEncode(message.Subject), GetAttachmentNames(message.Attachments))

40:         document.Content.End.LoadText(strBodyHtml, LoadOptions.HtmlDefault)
50:     End If

60:     Exit Sub
ErrorHandler:
70:     subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mBox.LoadHeaders")
    End Sub

    ''' <summary>
    ''' Lists only parts whose disposition is Attachment, so inline parts are left out. Names are
    ''' joined with ", " and wrapped in a table row for the {6} slot. When no such parts exist, it
    ''' returns an empty string.
    ''' </summary>
    Private Function GetAttachmentNames(ByVal Attachments As AttachmentCollection) As String
10:     On Error GoTo ErrorHandler
20:     If Attachments Is Nothing Then Exit Function
30:     GetAttachmentNames = ""
40:     If (Attachments.Count > 0) Then
            Dim Attachment As Attachment
50:         For Each Attachment In Attachments.Where(Function(a) a.DispositionType.Equals(ContentDispositionType.Attachment))
60:             If GetAttachmentNames = "" Then
70:                 GetAttachmentNames = Attachment.FileName
80:             Else
90:                 GetAttachmentNames = GetAttachmentNames & ", " & Attachment.FileName
100:            End If
110:        Next
120:    End If

130:    If GetAttachmentNames <> "" Then
140:        GetAttachmentNames = "<tr><th style=""vertical-align:top;"">Attachments:</th><td style=""vertical-align:top;"">" & GetAttachmentNames & "</td></tr>"
150:    End If

160:    Exit Function
ErrorHandler:
180:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mBox.GetAttachmentNames")
    End Function
#End Region

    ''' <summary>
    ''' Treats a path as an email file when GemBox.Email can parse it. Any exception from loading,
    ''' whether the file is missing or is not a valid message, yields False.
    ''' </summary>
    Public Function IsEmlFileUsingGemboxLib(ByVal filePath As String) As Boolean
        Try
            ' The parsed message serves only as a probe and is discarded.
            Dim m As MailMessage = MailMessage.Load(filePath)

            m = Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


End Module
