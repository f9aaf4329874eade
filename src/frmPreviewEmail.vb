''' <summary>
''' Modeless preview of one email: headers, plain-text body and attachment names. fMain sets the
''' four identifiers before Show; the message is read once, when the form loads.
''' </summary>
Public Class frmPreviewEmail

    ''' <summary>Entry ID of the message (the list item's Name).</summary>
    Public MessageEntryID As String = ""
    ''' <summary>Store ID of the message (the list item's Tag).</summary>
    Public FolderStoreID As String = ""
    ''' <summary>PST file path, the key into objRdoSessionCollection.</summary>
    Public PstAccount As String = ""
    ''' <summary>Folder path of the listed folder, shown in the caption.</summary>
    Public EmailFolderPath As String = ""

    Private objMessage As Object = Nothing

    ''' <summary>
    ''' Looks the message up in the PST's own session and fills the three areas. Members the item
    ''' does not have are left empty. Without a session or message the form stays empty.
    ''' </summary>
    Private Sub frmPreviewEmail_Load(sender As Object, e As EventArgs) Handles Me.Load
10:     On Error GoTo Err_Handler
20:     Me.Text = "Preview - " & EmailFolderPath
30:     If Not objRdoSessionCollection.Contains(PstAccount) Then Exit Sub
40:     objMessage = objRdoSessionCollection(PstAccount).GetMessageFromID(MessageEntryID, FolderStoreID)
50:     If objMessage Is Nothing Then Exit Sub
60:     Me.Text = objMessage.Subject & " - " & EmailFolderPath
70:     On Error Resume Next
80:     tbHeaders.Text = "From: " & objMessage.SenderName & vbCrLf & "To: " & objMessage.To & vbCrLf & "CC: " & objMessage.CC & vbCrLf & "Date: " & objMessage.ReceivedTime & vbCrLf & "Subject: " & objMessage.Subject
90:     Dim strBody As String = ""
100:    strBody = objMessage.Body
110:    If strBody = "" Then
120:        strBody = System.Net.WebUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Replace(System.Text.RegularExpressions.Regex.Replace(objMessage.HtmlBody, "(?is)<(head|style|script)[^>]*>.*?</\1>", ""), "<[^>]+>", ""))
130:    End If
140:    tbBody.Text = strBody
150:    For Each objAttachment In objMessage.Attachments
160:        lstAttachments.Items.Add(objAttachment.FileName)
170:    Next
180:    Err.Clear()
190:    Exit Sub
Err_Handler:
200:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmPreviewEmail.frmPreviewEmail_Load")
    End Sub

    Private Sub frmPreviewEmail_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ReleaseCOM(objMessage, True)
        objMessage = Nothing
    End Sub

End Class
