' Handles option events on the settings form. Two checkboxes enable their dependent controls to
' match their checked state. Two buttons add extensions typed in a text box to the extension list
' box, or remove the list's selected entries. Errors in the button handlers go to
' subGlobalErrorHandler with the handler's name.
Partial Public Class fSettings
    Inherits System.Windows.Forms.Form

    Private Sub chkEnableImageDpi_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableImageDpi.CheckedChanged
        ' This runs on every change of the box, including a change made in code, so the DPI list
        ' stays editable only while the box is ticked.
        cboImageDPI.Enabled = chkEnableImageDpi.Checked
    End Sub
    Private Sub chkPrintFileNameInHeader_CheckedChanged(sender As Object, e As EventArgs) Handles chkPrintFileNameInHeader.CheckedChanged
        optFileNameTop.Enabled = chkPrintFileNameInHeader.Checked
        optFileNameBottom.Enabled = chkPrintFileNameInHeader.Checked
    End Sub
    ''' <summary>
    ''' Input may list several extensions separated by commas. Lowercasing the whole text first
    ''' makes the duplicate check ignore case, so "PDF,doc" adds "pdf" and "doc". Each piece is
    ''' trimmed, and empty pieces are skipped.
    ''' </summary>
    Private Sub cmdAddNewExtension_Click(sender As Object, e As EventArgs) Handles cmdAddNewExtension.Click
10:     On Error GoTo L0

20:     Dim arr As Object
        ' ext first holds the whole lowercased input and is then reused as the loop variable. The
        ' text box is cleared only when at least one new extension is added, so input made only of
        ' duplicates stays visible.
        Dim ext As String

30:     ext = LCase(Trim(txtNewExtension.Text))
40:     If ext <> "" Then
50:         arr = Split(ext, ",")
60:         For Each ext In arr
70:             If Trim(ext) <> "" AndAlso lbExtensions.Items.Contains(Trim(ext)) = False Then
80:                 lbExtensions.Items.Add(Trim(ext))
90:                 txtNewExtension.Text = ""
100:            End If
110:        Next
120:    End If

130:    Exit Sub
L0:
140:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fSettings.cmdAddNewExtension_Click")
    End Sub
    ''' <summary>
    ''' Each pass removes SelectedItems(0), because removing an item shifts the selection
    ''' collection, and indexing forward would skip entries.
    ''' </summary>
    Private Sub cmdRemoveExtensions_Click(sender As Object, e As EventArgs) Handles cmdRemoveExtensions.Click
10:     On Error GoTo L0

20:     If lbExtensions.Items.Count = 0 Then Exit Sub
30:     If lbExtensions.SelectedItems Is Nothing Then Exit Sub
40:     If lbExtensions.SelectedItems.Count > 0 Then
50:         Do While lbExtensions.SelectedItems.Count > 0
60:             lbExtensions.Items.Remove(lbExtensions.SelectedItems(0))
70:         Loop
80:     End If

90:     Exit Sub
L0:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fSettings.cmdRemoveExtensions_Click")
    End Sub

End Class
