' A dialog that collects options for converting emails, or basket items when blnBasketMode is set,
' to PDF: destination folder, one PDF per item or one combined PDF, attachment handling,
' page-setup override, and watermark, security and Bates templates. On Load it fills its controls
' from the shared objUISettings and objGlobalSettings objects. On Convert it checks the folder,
' writes the choices into shared selected* variables and objUISettings, saves them, then hides
' with DialogResult OK for the caller to act on. The Customize buttons open the settings screen
' and then rebuild the template lists without losing the current choices.
Imports AssistMyTeamFIWrapper64

Public Class fSaveAsPdfEmails
    ''' <summary>
    ''' Must be set before the form loads, because Load reads it once to pick the item wording, the
    ''' trial text and whether the PDF mode is locked to combine.
    ''' </summary>
    Public blnBasketMode As Boolean = False

    ''' <summary>
    ''' Opens the folder picker at the current text when that folder exists; on Cancel the text box
    ''' is left unchanged.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
10:     On Error GoTo L0
20:     If My.Computer.FileSystem.DirectoryExists(tbDestinationFolder.Text) = True Then
30:         FBD.SelectedPath = tbDestinationFolder.Text
40:     End If

50:     FBD.ShowNewFolderButton = True
        FBD.Description = "Choose a destination folder from your disk where the PDF files would be saved."

60:     If FBD.ShowDialog() = Windows.Forms.DialogResult.OK Then

70:         tbDestinationFolder.Text = FBD.SelectedPath
80:     End If
90:     Exit Sub
' Any runtime error in the numbered lines above jumps here, and Erl() passes the label number of
' the failing line to the shared handler.
L0:
100:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "DocumentProcess.cmdBrowse_Click")
    End Sub

    ''' <summary>
    ''' Validates the destination and then copies every choice out of the form; nothing is saved if
    ''' a check fails.
    ''' </summary>
    Private Sub cmdConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConvert.Click


10:     On Error GoTo L0
20:     If tbDestinationFolder.Text = "" Then
            ' A failed check only sets the warning label and returns, so the dialog stays open and
            ' DialogResult is not set.
            lblWarning.Text = "Destination folder is required"
            Exit Sub
        End If

30:     If My.Computer.FileSystem.DirectoryExists(tbDestinationFolder.Text) = False Then
40:         lblWarning.Text = "Destination folder does not exists!"
50:         Exit Sub
        End If

        ' CInt of a Boolean gives -1 for checked and 0 for unchecked, so the If below treats any
        ' nonzero value as true.
        selectedOverwritePageSetup = CInt(chkOverwritePageSetup.Checked)  'chkOverwritePageSetup is for PDF print group on fSaveAsPdf
70:     If selectedOverwritePageSetup Then
            ' The index follows the list order built in subloadOtherOptions, so "A4" is stored as
            ' 4.
            selectedPaperSize = cboPaperSize.SelectedIndex
80:         If optOrientationPortrait.Checked Then
                ' The 0/1 values match the test in subloadOtherOptions, where 0 selects Portrait
                ' and any other value selects Landscape.
                selectedPaperOrientation = 0 'cPAPER_PORTRAIT
90:         Else
                selectedPaperOrientation = 1 'cPAPER_LANDSCAPE
100:        End If
110:    End If

        ' These read the combo text rather than an index, so a typed name is passed on as it is.
        selectedWatermark = cboTemplatesWatermark1.Text
        selectedSecurity = cboTemplatesSecurity1.Text
        selectedBates = cboTemplatesBates1.Text
120:    Dim lngTemp As Integer
130:    objUISettings.FolderPdfType = cmbPDF.SelectedIndex
140:    If optNone.Checked = True Then
150:        lngTemp = 0
160:    ElseIf optAttachmentToPdf.Checked = True Then
170:        lngTemp = 1
180:    ElseIf optExtractAttachment.Checked = True Then
190:        lngTemp = 2
200:    ElseIf optEmbedAttachment.Checked = True Then
210:        lngTemp = 3
220:    ElseIf optCombineAttachmentsToOnePdf.Checked = True Then
230:        lngTemp = 4
240:    ElseIf optCombineEmailAndAttachmentsToOnePdf.Checked = True Then
250:        lngTemp = 5
260:    End If
270:    objUISettings.FolderAttachmentOptionsEach = lngTemp

280:    If optCombineNone.Checked = True Then
290:        lngTemp = 0
300:    ElseIf optCombineAttachmentToPdf.Checked = True Then
310:        lngTemp = 1
320:    ElseIf optCombineExtractAttachment.Checked = True Then
330:        lngTemp = 2
340:    ElseIf optCombineEmbedAttachment.Checked = True Then
350:        lngTemp = 3
360:    End If
370:    objUISettings.FolderAttachmentOptionsCombine = lngTemp

380:    objUISettings.FolderDestinationFolder = tbDestinationFolder.Text
390:    objUISettings.SaveUICommon()

400:    Me.DialogResult = Windows.Forms.DialogResult.OK
410:    Me.Hide()
420:    Exit Sub
' The numeric codes written above are the same ones that LoadTemplatesToComboBox reads back to
' restore the radio buttons. If no option is checked, lngTemp keeps its previous value, which is 0
' for the first group.
L0:
430:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "DocumentProcess.cmdBrowse_Click")
    End Sub

    ''' <summary>
    ''' Everything the form shows is filled here, before it first appears.
    ''' </summary>
    Private Sub fSaveAsPdf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadTemplatesToComboBox()
    End Sub

    ''' <summary>
    ''' Apart from the templates, it sets the trial notice, the destination folder, the PDF mode
    ''' list and the attachment options. Adding the mode items before setting SelectedIndex matters,
    ''' because setting the index raises cmbPDF_SelectedIndexChanged, which then shows the matching
    ''' panel.
    ''' </summary>
    Private Sub LoadTemplatesToComboBox()
10:     On Error GoTo L0
20:     If blnEval And Not blnRegistered Then
30:         lblTrialMode.Visible = True
40:         If Not blnBasketMode Then
50:             lblTrialMode.Text = "Trial Mode: Only " & 100 & " emails per folder are supported for conversion to PDF. Once registered, this limit is removed."
60:         Else
70:             lblTrialMode.Text = "Trial Mode: Only " & 100 & " items in the basket are supported for conversion to PDF. Once registered, this limit is removed."
80:         End If
90:     Else
100:        lblTrialMode.Visible = False
110:    End If
120:    subloadOtherOptions()
130:    tbDestinationFolder.Text = objUISettings.FolderDestinationFolder
140:    If Not blnBasketMode Then
150:        With cmbPDF
160:            .Items.Add("Convert each email to own PDF file")
170:            .Items.Add("Combine all emails into one PDF file")
180:        End With
190:        cmbPDF.SelectedIndex = objUISettings.FolderPdfType
200:    Else
210:        With cmbPDF
220:            .Items.Add("Convert each basket item to own PDF file")
230:            .Items.Add("Combine all basket items into one PDF file")
240:        End With
            ' In basket mode the saved mode is ignored: index 1 (combine) is forced and the list
            ' is disabled, so the per-item panel cannot be reached.
            lblHeading.Text = "Basket Items to PDF"

250:        Text = "Basket to PDF"
260:        cmbPDF.SelectedIndex = 1
270:        cmbPDF.Enabled = False
280:    End If
290:    gbWatermarkPanel.Enabled = True
300:    Select Case objUISettings.FolderAttachmentOptionsEach
            ' Each case restores the button that cmdConvert_Click maps to the same number, for
            ' example 4 goes to optCombineAttachmentsToOnePdf. A stored value outside 0–5 leaves
            ' no button checked.
            Case 0
310:            optNone.Checked = True
320:        Case 1
330:            optAttachmentToPdf.Checked = True
340:        Case 2
350:            optExtractAttachment.Checked = True
360:        Case 3
370:            optEmbedAttachment.Checked = True
380:        Case 4
390:            optCombineAttachmentsToOnePdf.Checked = True
400:        Case 5
410:            optCombineEmailAndAttachmentsToOnePdf.Checked = True
420:    End Select

430:    Select Case objUISettings.FolderAttachmentOptionsCombine
            ' This maps codes 0–3 back to the combine-mode buttons, mirroring the second block in
            ' cmdConvert_Click.
            Case 0
440:            optCombineNone.Checked = True
450:        Case 1
460:            optCombineAttachmentToPdf.Checked = True
470:        Case 2
480:            optCombineExtractAttachment.Checked = True
490:        Case 3
500:            optCombineEmbedAttachment.Checked = True
510:    End Select

520:    Exit Sub
L0:
530:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSettings.LoadTemplatesToComboBox")
    End Sub


    ''' <summary>
    ''' It saves the trimmed combo texts first, because ToComboBox refills the lists. Afterwards it
    ''' puts back each saved text, or uses the global default when the text was empty, as it is on
    ''' first load. The paper list has eleven entries, indexes 0–10. An out-of-range intPaperSize
    ''' makes SelectedIndex throw, which jumps to the handler and skips the remaining setup.
    ''' </summary>
    Private Sub subloadOtherOptions()
10:     On Error GoTo L0

20:     If blnEval And Not blnRegistered Then
30:         lblTrialMode.Visible = True
40:         If Not blnBasketMode Then
50:             lblTrialMode.Text = "Trial Mode: Only " & 100 & " emails per folder are supported for conversion to PDF. Once registered, this limit is removed."
60:         Else
70:             lblTrialMode.Text = "Trial Mode: Only " & 100 & " items in the basket are supported for conversion to PDF. Once registered, this limit is removed."
80:         End If
90:     Else
100:        lblTrialMode.Visible = False
110:    End If
120:    chkOverwritePageSetup.Checked = objGlobalSettings.intOverwritePageSetup <> 0  'this is for PDF print group on fSaveAsPdf
130:    Dim txt As String = Trim(cboTemplatesWatermark1.Text)
140:    Dim txt2 As String = Trim(cboTemplatesSecurity1.Text)
150:    Dim txt3 As String = Trim(cboTemplatesBates1.Text)

160:    cboPaperSize.Items.Clear()
170:    With cboPaperSize
180:        .Items.Clear()
190:        .Items.Add("Letter")
200:        .Items.Add("Legal")
210:        .Items.Add("A2")
220:        .Items.Add("A3")
230:        .Items.Add("A4")
240:        .Items.Add("A5")
250:        .Items.Add("A6")
260:        .Items.Add("B4")
270:        .Items.Add("B5")
280:        .Items.Add("Tabloid - 11x17")
290:        .Items.Add("")
300:    End With
310:    cboPaperSize.SelectedIndex = objGlobalSettings.intPaperSize
320:    If objGlobalSettings.intPaperOrientation = 0 Then
330:        optOrientationPortrait.Checked = True
340:    Else
350:        optOrientationLandscape.Checked = True
360:    End If
370:    cboPaperSize.Enabled = chkOverwritePageSetup.Checked
380:    optOrientationPortrait.Enabled = chkOverwritePageSetup.Checked
390:    optOrientationLandscape.Enabled = chkOverwritePageSetup.Checked

400:    objGlobalSettings.Watermarks.ToComboBox(cboTemplatesWatermark1, True)
410:    objGlobalSettings.Securitys.ToComboBox(cboTemplatesSecurity1, True)
420:    objGlobalSettings.Bates.ToComboBox(cboTemplatesBates1, True)

430:    If txt = "" Then
440:        If Trim(objGlobalSettings.DefaultTemplateWatermark) <> "" Then
450:            cboTemplatesWatermark1.Text = objGlobalSettings.DefaultTemplateWatermark
460:        End If
470:    Else
480:        cboTemplatesWatermark1.Text = txt
490:    End If
500:    If txt2 = "" Then
510:        If Trim(objGlobalSettings.DefaultTemplateSecurity) <> "" Then
520:            cboTemplatesSecurity1.Text = objGlobalSettings.DefaultTemplateSecurity
530:        End If
540:    Else
550:        cboTemplatesSecurity1.Text = txt2
560:    End If

570:    If txt3 = "" Then
580:        If Trim(objGlobalSettings.DefaultTemplateBates) <> "" Then
590:            cboTemplatesBates1.Text = objGlobalSettings.DefaultTemplateBates
600:        End If
610:    Else
620:        cboTemplatesBates1.Text = txt3
630:    End If

640:    Exit Sub
L0:
650:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSettings.subloadOtherOptions")
    End Sub

    ''' <summary>
    ''' Once the settings screen closes, the lists are rebuilt so that templates added or renamed
    ''' there appear, while subloadOtherOptions keeps the current selection.
    ''' </summary>
    Private Sub cbWatermarkCustomize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbWatermarkCustomize.Click
        subShowSettings(3)
        subloadOtherOptions()
    End Sub

    Private Sub cbSecurityCustomize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSecurityCustomize.Click
        subShowSettings(4)
        subloadOtherOptions()
    End Sub
    Private Sub cbBatesCustomize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbBatesCustomize.Click
        subShowSettings(5)
        subloadOtherOptions()
    End Sub
    ''' <summary>
    ''' Both panels are hidden, and the combine panel is moved onto the per-item panel's position,
    ''' so the two share one spot. Only the panel for the chosen index is then shown; index -1
    ''' leaves both hidden.
    ''' </summary>
    Private Sub cmbPDF_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPDF.SelectedIndexChanged
10:     On Error GoTo L0
20:     gbEach.Visible = False
30:     gbCombinePanel.Visible = False
50:     gbCombinePanel.Left = gbEach.Left
60:     gbCombinePanel.Top = gbEach.Top
90:     Select Case cmbPDF.SelectedIndex
            Case 0 'each
100:            gbEach.Visible = True
110:        Case 1 'combine
120:            gbCombinePanel.Visible = True
150:    End Select
160:    Exit Sub
L0:
170:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSettings.cmbPDF_SelectedIndexChanged")
    End Sub

    ''' <summary>
    ''' Applies the same enable rule as subloadOtherOptions: paper size and orientation can be
    ''' edited only while the override is checked.
    ''' </summary>
    Private Sub chkOverwritePageSetup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOverwritePageSetup.CheckedChanged
        On Error GoTo L0
1150:   optOrientationPortrait.Enabled = chkOverwritePageSetup.Checked
1160:   optOrientationLandscape.Enabled = chkOverwritePageSetup.Checked
1170:   cboPaperSize.Enabled = chkOverwritePageSetup.Checked
130:    Exit Sub
L0:
140:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fSettings.chkOverwritePageSetup_CheckedChanged")

    End Sub
End Class
