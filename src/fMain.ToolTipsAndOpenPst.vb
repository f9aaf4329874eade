' Sets tooltip text on the form's paging, basket, filter and PDF-export buttons, and opens PST
' files picked from disk. The open handler passes each existing path to LoadPST, then reads the
' count of objRdoSessionCollection to refresh the labels and, once at least one PST is open, swaps
' the info panel for the account tree and enables the close and bulk-save buttons. Both routines
' send errors to subGlobalErrorHandler along with Erl.
Option Explicit On

Partial Public Class fMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The paging tooltips embed PACKET_BATCH_SIZE, so a batch size of 50 gives "Display the next
    ''' 50 emails".
    ''' </summary>
    Private Sub subSetupTTForPages()
10:     On Error GoTo ERROR_HANDLER
60:     With TT
70:         .SetToolTip(cbFirst, "Display the 1st " & PACKET_BATCH_SIZE & " emails")
80:         .SetToolTip(cbPrevious, "Display the previous " & PACKET_BATCH_SIZE & " emails")
90:         .SetToolTip(tbPages, "Currently displaying the " & PACKET_BATCH_SIZE & " emails)")
100:        .SetToolTip(cbNext, "Display the next " & PACKET_BATCH_SIZE & " emails")
110:        .SetToolTip(cbLast, "Display the last " & PACKET_BATCH_SIZE & " emails")
120:        .SetToolTip(cbUp, "Place the selected item one level up in the basket")
130:        .SetToolTip(cbDown, "Place the selected item one level down in the baseket")
140:        .SetToolTip(cbAdd, "Add files from your computer to the basket")
150:        .SetToolTip(cbRemove, "Remove the selected emails/files from the basket")
160:        .SetToolTip(cbReset, "Clear all items from the basket")
170:        .SetToolTip(cbFilterPst, "Apply filter to emails listing of the current PST folder")
180:        .SetToolTip(cbRemoveFilter, "Remove filter from the emails listing of the current PST folder")
190:        .SetToolTip(cmdSaveAsPdfFolders, "Save emails from the checked PST folders to PDF in bulk")
200:        .SetToolTip(cmdSaveAsPdfEmails, "Save checked emails from the current PST folder to PDF in bulk")
210:        .SetToolTip(cmdSaveAsPdfBasket, "Save the emails/files from the basket to PDF")

220:    End With

230:    Exit Sub
' Erl returns the numbered line that raised the error, which is why each statement carries a
' number.
ERROR_HANDLER:
240:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.subSetupTTForPages")
    End Sub

    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenPst.Click
10:     On Error GoTo ERROR_HANDLER
20:     Dim sPST() As String = Nothing
30:     Dim pstNew As String = ""
40:     sPST = OpenFileFromDisk("PST File (*.pst)|*.pst")
50:     If Not sPST Is Nothing Then
60:         If sPST.Count = 0 Then
                ' An empty selection leaves before the labels are refreshed; a Nothing result
                ' skips the loop but still refreshes them, using the count of PSTs already open.
                Exit Sub
            End If
70:         For Each pstNew In sPST
80:             If My.Computer.FileSystem.FileExists(pstNew) Then
90:                 LoadPST(pstNew)

100:            End If
110:        Next
120:    End If

270:    lblPSTsOpened.Text = "PSTs Opened: " & objRdoSessionCollection.Count
280:    lblAccountsList.Text = "PST Files (" & objRdoSessionCollection.Count & ")"
290:    If objRdoSessionCollection.Count > 0 Then
            ' This block runs on every successful open, so the tree replaces the info panel again
            ' even if it is already shown.
            cmdClosePst.Enabled = True
300:        cmdSaveAsPdfFolders.Enabled = True
310:        tlpAccounts.Controls.Remove(pAccountsInfo)
320:        tlpAccounts.Controls.Add(tvAccounts, 0, 1)
330:        tvAccounts.Dock = DockStyle.Fill
340:        tvAccounts.ExpandAll()
350:        pAccountsInfo.Visible = False
360:        tvAccounts.Visible = True
370:    End If
380:    Exit Sub
' The handler name passed here lets the global handler report which routine failed.
ERROR_HANDLER:
390:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fMain.cmdOpen_Click")
    End Sub

End Class
