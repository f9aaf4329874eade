''' <summary>
''' Shows the product name, version and edition, with a link to the product website. OK closes
''' the dialog.
''' </summary>
Public Class frmAbout

    ''' <summary>
    ''' The edition follows blnRegistered as it stands when the dialog opens.
    ''' </summary>
    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
10:     On Error GoTo L0
20:     Me.Text = "About " & APP_TITLE
30:     lblTitle.Text = APP_TITLE
40:     lblVersion.Text = fileVersion()
50:     If blnRegistered Then
60:         lblEdition.Text = LANG_REGISTERED_EDITION
70:     Else
80:         lblEdition.Text = LANG_FREE_EDITION
90:     End If
100:    Exit Sub
L0:
110:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmAbout.frmAbout_Load")
    End Sub

    Private Sub llWebsite_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles llWebsite.LinkClicked
        Call ProductUrl()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub
End Class
