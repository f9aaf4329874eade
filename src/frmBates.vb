''' <summary>
''' Edits one named Bates template (blnSettingsMode True, the only mode its callers use). The
''' caller sets blnSettingsMode and TemplateNameToEdit before showing the dialog; after OK,
''' TemplateNameToEdit holds the name the template was saved under.
''' </summary>
Public Class frmBates
    Public blnSettingsMode As Boolean = False
    ''' <summary>
    ''' On entry, the template to edit ("" means new). After OK, the saved name.
    ''' </summary>
    Public TemplateNameToEdit As String = ""
    Public tmpPDFBates As New cBate

    ''' <summary>
    ''' The six placement options in enBatesPlacement order, so the index is the stored value.
    ''' </summary>
    Private Function PlacementOptions() As RadioButton()
        Return New RadioButton() {optTopLeft, optTopCenter, optTopRight, optBottomLeft, optBottomCenter, optBottomRight}
    End Function

    ''' <summary>
    ''' Fills the pick lists, then shows the template named by TemplateNameToEdit, or the values of
    ''' the built-in sample for a new one. An existing name is read-only, so editing cannot rename
    ''' it. The colours run 0 to 12 in the same order as the watermark swatches.
    ''' </summary>
    Private Sub frmBates_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
10:     On Error GoTo L0
20:     cboFonts.Items.AddRange(New Object() {"Courier", "Helvetica", "Times Roman"})
30:     For i As Integer = 6 To 72
40:         cboSize.Items.Add(CStr(i))
50:     Next
60:     cboColor.Items.AddRange(New Object() {"Black", "Blue", "Cyan", "Dark gray", "Gray", "Green", "Light gray", "Magenta", "Orange", "Pink", "Red", "White", "Yellow"})
70:     tbTemplateName.Text = TemplateNameToEdit
80:     If TemplateNameToEdit <> "" Then
90:         tbTemplateName.ReadOnly = True
100:        tbTemplateName.BackColor = System.Drawing.SystemColors.Info
110:        lblBates.Text = "Edit Bates"
120:    Else
130:        lblBates.Text = "New Bates"
140:    End If
150:    If TemplateNameToEdit <> "" And objGlobalSettings.Bates.dicList.ContainsKey(TemplateNameToEdit) Then
160:        tmpPDFBates = objGlobalSettings.Bates.dicList.Item(TemplateNameToEdit)
170:    Else
180:        tmpPDFBates = New cBate With {.batesDigits = 4, .batesStartAt = 1, .batesPrefix = "COMPANY_", .batesSuffix = "_FILE", .FontName = "Helvetica", .batesFontSize = 10, .intFontColor = 0, .batesPlacement = enBatesPlacement.TopCenter}
190:    End If
200:    With tmpPDFBates
210:        tbPrefix.Text = .batesPrefix
220:        tbSuffix.Text = .batesSuffix
230:        nudDigits.Value = Math.Max(nudDigits.Minimum, Math.Min(nudDigits.Maximum, .batesDigits))
240:        nudStartAt.Value = Math.Max(nudStartAt.Minimum, Math.Min(nudStartAt.Maximum, .batesStartAt))
250:        cboFonts.SelectedItem = .FontName
260:        If cboFonts.SelectedIndex < 0 Then cboFonts.SelectedItem = "Helvetica"
270:        cboSize.Text = CStr(.batesFontSize)
280:        If .intFontColor >= 0 And .intFontColor <= 12 Then cboColor.SelectedIndex = .intFontColor Else cboColor.SelectedIndex = 0
290:        If .batesPlacement >= 0 And .batesPlacement <= 5 Then PlacementOptions()(.batesPlacement).Checked = True
300:    End With
310:    tbTemplateName.Focus()
320:    Exit Sub
L0:
330:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBates.frmBates_Load")
    End Sub

    ''' <summary>
    ''' Checks the name and the font size, then stores the template and closes with OK. An error
    ''' goes to L0 before DialogResult is set, so the dialog stays open.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
10:     On Error GoTo L0
20:     If Trim(tbTemplateName.Text) = "" Then
30:         lblWarning.Text = "Enter a template name to continue!"
40:         Exit Sub
50:     End If
60:     If Val(cboSize.Text) <= 0 Then
70:         lblWarning.Text = "Font Size should be greater than zero!"
80:         Exit Sub
90:     End If
        If tbTemplateName.ReadOnly = False And objGlobalSettings.Bates.dicList.ContainsKey(Trim(tbTemplateName.Text)) Then
            lblWarning.Text = "A Profile with the same name already exists! Please try with another name"
            Exit Sub
        End If
100:    TemplateNameToEdit = Trim(tbTemplateName.Text)
110:    Call SaveBatesTemplate(TemplateNameToEdit)
120:    Me.DialogResult = DialogResult.OK
130:    Exit Sub
L0:
140:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBates.cmdSave_Click")
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Builds a new record from the controls, replaces or adds it under strTemplate and writes
    ''' the whole template store. With no placement checked, TopLeft (0) is stored.
    ''' </summary>
    Private Sub SaveBatesTemplate(ByVal strTemplate As String)
10:     On Error GoTo L0
20:     tmpPDFBates = New cBate
30:     With tmpPDFBates
40:         .BatesTemplateName = strTemplate
50:         .batesPrefix = tbPrefix.Text
60:         .batesSuffix = tbSuffix.Text
70:         .batesDigits = CInt(nudDigits.Value)
80:         .batesStartAt = CInt(nudStartAt.Value)
90:         .FontName = cboFonts.Text
100:        .batesFontSize = Val(cboSize.Text)
110:        .intFontColor = cboColor.SelectedIndex
120:        For i As Integer = 0 To 5
121:            If PlacementOptions()(i).Checked Then .batesPlacement = i
122:        Next
130:    End With
140:    If objGlobalSettings.Bates.dicList.ContainsKey(strTemplate) Then
150:        objGlobalSettings.Bates.dicList.Item(strTemplate) = tmpPDFBates
160:    Else
170:        objGlobalSettings.Bates.dicList.Add(strTemplate, tmpPDFBates)
180:    End If
190:    objGlobalSettings.SaveBatesTemplates()
200:    Exit Sub
L0:
210:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmBates.SaveBatesTemplate")
    End Sub
End Class
