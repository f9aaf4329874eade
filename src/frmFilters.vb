''' <summary>
''' The filter dialog. Callers run setCaptions, fill the fields from enFilterData, show the dialog
''' and read the fields back. OK applies the filter, Abort removes it and Cancel leaves it as it
''' was. The combo texts are the ones mFilter.GetSQL and GetTimePeriod compare with.
''' </summary>
Public Class frmFilters

    ''' <summary>
    ''' Fills the three combo boxes and selects their first entries, so the caller can set
    ''' SelectedIndex and Text at once.
    ''' </summary>
    Public Sub setCaptions()
10:     On Error GoTo L0
20:     cmbIn.Items.Clear()
30:     cmbIn.Items.AddRange(New Object() {"Subject", "Body", "Subject and Body"})
40:     cmbTime.Items.Clear()
50:     cmbTime.Items.AddRange(New Object() {"None", "Received", "Sent", "Created", "Modified"})
60:     cmbTimeValue.Items.Clear()
70:     cmbTimeValue.Items.AddRange(New Object() {"None", "Today", "Yesterday", "Last 7 Days", "This Week", "Last Week", "This Month", "Last Month", "This Year", "Last Year", "Custom", "On"})
80:     cmbIn.SelectedIndex = 0
90:     cmbTime.SelectedIndex = 0
100:    cmbTimeValue.SelectedIndex = 0
110:    Exit Sub
L0:
120:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmFilters.setCaptions")
    End Sub

    ''' <summary>
    ''' A time text the combo does not hold (an empty stored filter) falls back to "None". For
    ''' "On" the end date follows the start date, so the period is that one day.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
10:     On Error GoTo L0
20:     If cmbTime.SelectedIndex < 0 Then cmbTime.SelectedIndex = 0
30:     If cmbTimeValue.SelectedIndex < 0 Then cmbTimeValue.SelectedIndex = 0
40:     If cmbTimeValue.Text = "On" Then dtEnd.Value = dtStart.Value
50:     Me.DialogResult = DialogResult.OK
60:     Exit Sub
L0:
70:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmFilters.cmdOK_Click")
    End Sub

    ''' <summary>
    ''' The date pickers are used only for "Custom" (both) and "On" (the start date).
    ''' </summary>
    Private Sub cmbTimeValue_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTimeValue.SelectedIndexChanged
        dtStart.Enabled = (cmbTimeValue.Text = "Custom" Or cmbTimeValue.Text = "On")
        dtEnd.Enabled = (cmbTimeValue.Text = "Custom")
    End Sub
End Class
