' Edits application-wide settings held in the shared objGlobalSettings object. Save copies every
' control's state into that object and then calls WriteSettings, while Exit just closes the form.
' Watermark, security and Bates templates are handled by three matching sets of handlers: edit
' opens an editor dialog, new opens the same dialog with an empty name, and remove deletes the
' entry from the collection's dicList and saves it at once. New and remove then rebuild the list
' boxes and combo boxes through LoadTemplatesToComboBox(True), which first stores the current
' combo choices so they survive the rebuild. CheckedChanged handlers enable or disable the
' controls that depend on a checkbox, and errors go to subGlobalErrorHandler with Erl and a
' routine name.
Partial Public Class fSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads every control in a fixed order and writes it into objGlobalSettings, then persists
    ''' with WriteSettings and closes. Combo boxes are stored in two ways: some as SelectedIndex, so
    ''' the item order in the combo must match what readers of the setting expect, and a combo with
    ''' no selection gives -1; others as SelectedItem or Text. In the radio groups, if no
    ''' page-number option is checked the location saved is 0. If no overwrite or encryption
    ''' algorithm option is checked, the old value in objGlobalSettings is left as it was.
    ''' </summary>
    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
10:     On Error GoTo Err_
20:     If optAscending.Checked Then
30:         objGlobalSettings.intEmailsListingInFolderView = enumEmailsOrder.Ascending
40:     Else
50:         objGlobalSettings.intEmailsListingInFolderView = enumEmailsOrder.Descending
60:     End If
70:     objGlobalSettings.intEmailsPerPage = cboEmailsPerPage.SelectedIndex
80:     objGlobalSettings.intAllowColumnSorting = chkAllowColumnSorting.Checked
90:     objGlobalSettings.intAllowReorderingDragDrop = chkAllowReorderingDragDrop.Checked
100:    objGlobalSettings.intUseShortenPrefix = chkUseShortenPrefix.Checked
110:    objGlobalSettings.intDiscardMessageHeaders = chkDiscardMessageHeaders.Checked
120:    objGlobalSettings.IncludeCC = chkIncludeCC.Checked
130:    objGlobalSettings.IncludeBCC = chkIncludeBCC.Checked
140:    objGlobalSettings.intOutputToSubFolder = chkOutputSubFolder.Checked
150:    objGlobalSettings.intAddBookmark = chkAddBookmark.Checked
160:    objGlobalSettings.intAddPagesCountInBookmark = chkAddPagesCountInBookmark.Checked
170:    objGlobalSettings.FlattenFormFields = chkFlattenFormFields.Checked
180:    objGlobalSettings.intEmbedUnsupportedAttachmentsInOriginalFormat = chkEmbedAttachmentsInOriginalFormat.Checked
190:    If optEncryptedPdfPromptPassword.Checked Then
200:        objGlobalSettings.intEncryptedPdfPolicy = enumEncryptedPdfPolicy.PromptPassword
210:    ElseIf optEncryptedPdfEmbedAsAttachments.Checked Then
220:        objGlobalSettings.intEncryptedPdfPolicy = enumEncryptedPdfPolicy.EmbedAsAttachment
230:    Else
240:        objGlobalSettings.intEncryptedPdfPolicy = enumEncryptedPdfPolicy.DiscardEncryptedContent
250:    End If
260:    objGlobalSettings.intExcelPrintHeadings = chkExcelPrintHeadings.Checked
270:    objGlobalSettings.intExcelPrintGridlines = chkExcelPrintGridlines.Checked
280:    objGlobalSettings.intExcelCenterHorizontally = chkExcelCenterHorizontally.Checked
290:    objGlobalSettings.intExcelCenterVertically = chkExcelCenterVertically.Checked
300:    objGlobalSettings.intOverwritePageSetup = chkOverwritePageSetup.Checked
310:    objGlobalSettings.intPaperSize = cboPaperSize.SelectedIndex
320:    If optOrientationPortrait.Checked Then
330:        objGlobalSettings.intPaperOrientation = 0
340:    Else
350:        objGlobalSettings.intPaperOrientation = 1
360:    End If
        'Page Number Location:
370:    Dim iLocationPageNum As Integer = 0
380:    If optTopLeft.Checked Then
390:        iLocationPageNum = enumPageNumberingPosition.TopLeft
400:    ElseIf optTopCenter.Checked Then
410:        iLocationPageNum = enumPageNumberingPosition.TopCenter
420:    ElseIf optTopRight.Checked Then
430:        iLocationPageNum = enumPageNumberingPosition.TopRight
440:    ElseIf optBottomLeft.Checked Then
450:        iLocationPageNum = enumPageNumberingPosition.BottomLeft
460:    ElseIf optBottomCenter.Checked Then
470:        iLocationPageNum = enumPageNumberingPosition.BottomCenter
480:    ElseIf optBottomRight.Checked Then
490:        iLocationPageNum = enumPageNumberingPosition.BottomRight
500:    End If
510:    objGlobalSettings.intPageNumberLocation = iLocationPageNum
520:    objGlobalSettings.intAddPageNumber = chkAddPageNumber.Checked
530:    objGlobalSettings.intAddTitleCaption = chkAddTitleCaption.Checked
540:    If optTitleCaptionHeader.Checked Then
550:        objGlobalSettings.intTitleCaptionLocation = enumTitleCaptionLocation.Header
560:    Else
570:        objGlobalSettings.intTitleCaptionLocation = enumTitleCaptionLocation.Footer
580:    End If
590:    objGlobalSettings.strTitleCaption = tbTitleCaption.Text
600:    objGlobalSettings.intPrintFileNameInHeader = chkPrintFileNameInHeader.Checked
610:    If optFileNameTop.Checked Then
620:        objGlobalSettings.intPrintFileNameLocation = enumTitleCaptionLocation.Header
630:    Else
640:        objGlobalSettings.intPrintFileNameLocation = enumTitleCaptionLocation.Footer
650:    End If
660:    objGlobalSettings.intPdfConformanceLevel = cboPDFA.SelectedIndex
670:    objGlobalSettings.strDefaultNameMail1 = cboMail1.SelectedItem
680:    objGlobalSettings.strDefaultNameMail2 = cboMail2.SelectedItem
690:    objGlobalSettings.strDefaultNameMail3 = cboMail3.SelectedItem
700:    objGlobalSettings.strDefaultNameMail4 = cboMail4.SelectedItem
710:    objGlobalSettings.strDefaultNameMail5 = cboMail5.SelectedItem
720:    objGlobalSettings.strDefaultNameSeparatorMail = cboSeparatorMail.SelectedItem
730:    objGlobalSettings.strDefaultNameSeparatorMail2 = cboSeparatorMail2.SelectedItem
740:    objGlobalSettings.strDefaultNameSeparatorMail3 = cboSeparatorMail3.SelectedItem
750:    objGlobalSettings.strDefaultNameSeparatorMail4 = cboSeparatorMail4.SelectedItem
760:    objGlobalSettings.strDefaultNameAppointment1 = cboAppointment1.SelectedItem
770:    objGlobalSettings.strDefaultNameAppointment2 = cboAppointment2.SelectedItem
780:    objGlobalSettings.strDefaultNameAppointment3 = cboAppointment3.SelectedItem
790:    objGlobalSettings.strDefaultNameAppointment4 = cboAppointment4.SelectedItem
800:    objGlobalSettings.strDefaultNameAppointment5 = cboAppointment5.SelectedItem
810:    objGlobalSettings.strDefaultNameSeparatorAppointment = cboSeparatorAppointment.SelectedItem
820:    objGlobalSettings.strDefaultNameSeparatorAppointment2 = cboSeparatorAppointment2.SelectedItem
830:    objGlobalSettings.strDefaultNameSeparatorAppointment3 = cboSeparatorAppointment3.SelectedItem
840:    objGlobalSettings.strDefaultNameSeparatorAppointment4 = cboSeparatorAppointment4.SelectedItem
850:    objGlobalSettings.strDefaultNameTask1 = cboTask1.SelectedItem
860:    objGlobalSettings.strDefaultNameTask2 = cboTask2.SelectedItem
870:    objGlobalSettings.strDefaultNameTask3 = cboTask3.SelectedItem
880:    objGlobalSettings.strDefaultNameTask4 = cboTask4.SelectedItem
890:    objGlobalSettings.strDefaultNameTask5 = cboTask5.SelectedItem
900:    objGlobalSettings.strDefaultNameSeparatorTask = cboSeparatorTask.SelectedItem
910:    objGlobalSettings.strDefaultNameSeparatorTask2 = cboSeparatorTask2.SelectedItem
920:    objGlobalSettings.strDefaultNameSeparatorTask3 = cboSeparatorTask3.SelectedItem
930:    objGlobalSettings.strDefaultNameSeparatorTask4 = cboSeparatorTask4.SelectedItem
940:    objGlobalSettings.Extensions.FromListBox(lbExtensions)
950:    objGlobalSettings.intEmbedExemptedAttachmentsToPdf = chkEmbedExemptedAttachmentsToPdf.Checked
960:    objGlobalSettings.DateFormatToUse = cboDateFormat.SelectedItem
970:    If optOverwritePdf.Checked Then
980:        objGlobalSettings.intOverwritePdfOutput = enumOverwritePdfOutput.OverwritePdf
990:    ElseIf optRenameExistingFileAsBak.Checked Then
1000:       objGlobalSettings.intOverwritePdfOutput = enumOverwritePdfOutput.RenameExistingFileAsBak
1010:   ElseIf optKeepExistingPdf.Checked Then
1020:       objGlobalSettings.intOverwritePdfOutput = enumOverwritePdfOutput.KeepExistingFileAsIs
1030:   End If
1040:   objGlobalSettings.DefaultTemplateWatermark = cboTemplatesWatermark.Text
1050:   objGlobalSettings.DefaultTemplateSecurity = cboTemplatesSecurity.Text
1060:   objGlobalSettings.intApplyAdvancedEncryptionSettings = chkAdvancedEncryptionSettings.Checked
1070:   objGlobalSettings.intEncryptAll = optEncryptAll.Checked
1080:   objGlobalSettings.intEncryptContent = optEncryptContent.Checked
1090:   objGlobalSettings.intEncryptMetadata = optEncryptMetadata.Checked
1100:   objGlobalSettings.intEncryptEmbeddedFiles = optEncryptEmbeddedFiles.Checked
1110:   If optRC4_40.Checked Then
1120:       objGlobalSettings.intEncryptionAlgorithm = enumEncryptionAlgorithm.RC4_40bit
1130:   ElseIf optRC4_128.Checked Then
1140:       objGlobalSettings.intEncryptionAlgorithm = enumEncryptionAlgorithm.RC4_128bit
1150:   ElseIf optAES_128.Checked Then
1160:       objGlobalSettings.intEncryptionAlgorithm = enumEncryptionAlgorithm.AES_128bit
1170:   ElseIf optAES_256.Checked Then
1180:       objGlobalSettings.intEncryptionAlgorithm = enumEncryptionAlgorithm.AES_256bit
1190:   End If
1200:   objGlobalSettings.DefaultTemplateBates = cboTemplatesBates.Text
1210:   objGlobalSettings.intImageDPI = cboImageDPI.SelectedIndex
1220:   objGlobalSettings.intEnableImageDpi = chkEnableImageDpi.Checked
1230:   objGlobalSettings.WriteSettings()
1240:   Me.Close()
1250:   Exit Sub
' If any step fails, the assignments made before it stay in objGlobalSettings in memory, but
' WriteSettings and Close are skipped, so the form stays open. Erl reports the most recent numeric
' line label reached.
Err_:
1260:   subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.cmdSave_Click")
    End Sub

    ''' <summary>
    ''' Paper size and orientation can be edited only while page setup is being overwritten. cmdSave
    ''' still reads these controls even when they are disabled, so their last values are saved
    ''' either way.
    ''' </summary>
    Private Sub chkOverwritePageSetup_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkOverwritePageSetup.CheckedChanged
        On Error GoTo Err_
1150:   optOrientationPortrait.Enabled = chkOverwritePageSetup.Checked
1160:   optOrientationLandscape.Enabled = chkOverwritePageSetup.Checked
1170:   cboPaperSize.Enabled = chkOverwritePageSetup.Checked
130:    Exit Sub
Err_:
140:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.chkOverwritePageSetup_CheckedChanged")
    End Sub

    ''' <summary>
    ''' Closes without calling WriteSettings, so control changes are discarded. Template additions
    ''' and removals were already written by the Save*Templates calls and the editor dialogs, and
    ''' any default template names changed by a reload remain in objGlobalSettings in memory.
    ''' </summary>
    Private Sub cmdExit_Click(sender As System.Object, e As System.EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the list box and combo box for each of the three template collections from
    ''' objGlobalSettings. With blnReload True, the current combo text is first copied into the
    ''' DefaultTemplate properties, because the ToComboBox calls repopulate the combos and the
    ''' restore step below reads those properties. On the first load, blnReload is False, so the
    ''' stored defaults are used as they are.
    ''' </summary>
    Private Sub LoadTemplatesToComboBox(Optional blnReload As Boolean = False)
10:     On Error GoTo Err_
20:     If blnReload Then
30:         RememberChosenTemplateComboBoxesValues()
40:     End If
41:     Call objGlobalSettings.Watermarks.ToListBox(lbTemplatesWatermark)
42:     Call objGlobalSettings.Watermarks.ToComboBox(cboTemplatesWatermark, True)
43:     Call objGlobalSettings.Securitys.ToListBox(lbTemplatesSecurity)
44:     Call objGlobalSettings.Securitys.ToComboBox(cboTemplatesSecurity, True)
45:     Call objGlobalSettings.Bates.ToListBox(lbTemplatesBates)
46:     Call objGlobalSettings.Bates.ToComboBox(cboTemplatesBates, True)
        ' From here on, errors are skipped instead of being sent to Err_, so failing to restore a
        ' default name does not stop the load. A default that is empty or only spaces is not
        ' applied, so the combo keeps whatever the fill left in it. Err.Clear then discards any
        ' error that was skipped.
        On Error Resume Next
520:    If Trim(objGlobalSettings.DefaultTemplateWatermark) <> "" Then
530:        cboTemplatesWatermark.Text = objGlobalSettings.DefaultTemplateWatermark
540:    End If
550:    If Trim(objGlobalSettings.DefaultTemplateSecurity) <> "" Then
560:        cboTemplatesSecurity.Text = objGlobalSettings.DefaultTemplateSecurity
570:    End If
5501:   If Trim(objGlobalSettings.DefaultTemplateBates) <> "" Then
5601:       cboTemplatesBates.Text = objGlobalSettings.DefaultTemplateBates
5701:   End If
760:    Err().Clear()
770:    Exit Sub
Err_:
780:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "frmSettings.LoadTemplatesToComboBox")
    End Sub

    ''' <summary>
    ''' Copies the three template combo texts into the default template properties that
    ''' LoadTemplatesToComboBox restores after a rebuild. cmdSave writes the same three properties
    ''' from the same combos.
    ''' </summary>
    Private Sub RememberChosenTemplateComboBoxesValues()
10:     On Error GoTo Err_
30:     objGlobalSettings.DefaultTemplateWatermark = cboTemplatesWatermark.Text
40:     objGlobalSettings.DefaultTemplateSecurity = cboTemplatesSecurity.Text
        ' This line has no numeric label, so if it fails, Erl reports the previous label, 40.
        objGlobalSettings.DefaultTemplateBates = cboTemplatesBates.Text
140:    Exit Sub
Err_:
150:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.RememberChosenTemplateComboBoxesValues")
    End Sub

    ''' <summary>
    ''' Opens the watermark editor on the name selected in the list. With nothing selected,
    ''' SelectedItem is Nothing, and VB compares Nothing as equal to "", so the handler does
    ''' nothing. Unlike the New handler, no reload follows, whatever result the dialog returns.
    ''' </summary>
    Private Sub cbEditWatermark_Click(sender As System.Object, e As System.EventArgs) Handles cbEditWatermark.Click
10:     On Error GoTo Err_
20:     Dim vName As String = ""
30:     vName = lbTemplatesWatermark.SelectedItem
50:     If vName <> "" Then
60:         Dim frm As New frmWatermark
70:         frm.TemplateNameToEdit = vName
80:         frm.blnSettingsMode = True
90:         If frm.ShowDialog() = DialogResult.OK Then
100:        End If
110:        On Error Resume Next
120:        frm.Close()
130:        frm = Nothing
140:        Err.Clear()
150:    End If
160:    Exit Sub
Err_:
170:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.cbEditWatermark_Click")
    End Sub

    ''' <summary>
    ''' An empty TemplateNameToEdit puts frmWatermark in create mode. The lists are rebuilt only
    ''' when the dialog returns OK, and the reload keeps the current combo selections through
    ''' RememberChosenTemplateComboBoxesValues.
    ''' </summary>
    Private Sub cbNewWatermark_Click(sender As System.Object, e As System.EventArgs) Handles cbNewWatermark.Click
10:     On Error GoTo Err_
20:     Dim frm As New frmWatermark
30:     frm.TemplateNameToEdit = ""
40:     frm.blnSettingsMode = True
50:     If frm.ShowDialog() = DialogResult.OK Then
60:         Call LoadTemplatesToComboBox(True)
70:     End If
80:     On Error Resume Next
90:     frm.Close()
100:    frm = Nothing
110:    Err.Clear()
120:    Exit Sub
' Reached only for errors raised before the Resume Next switch, such as building or showing the
' dialog. Errors while closing and releasing the dialog are ignored and cleared.
Err_:
130:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.cbNewWatermark_Click")
    End Sub

    ''' <summary>
    ''' Removal goes straight to persistent storage through SaveWatermarkTemplates and does not wait
    ''' for cmdSave. The reload runs even when the key was not in dicList. For example, if the
    ''' removed template was also the current combo choice, the reload remembers that name and tries
    ''' to restore it under Resume Next, and any error there is skipped.
    ''' </summary>
    Private Sub cbRemoveWatermark_Click(sender As System.Object, e As System.EventArgs) Handles cbRemoveWatermark.Click
10:     On Error GoTo Err_
20:     Dim vName As String = ""
30:
40:     vName = lbTemplatesWatermark.SelectedItem
50:     If vName <> "" Then
60:         'Delete
70:         If objGlobalSettings.Watermarks.dicList.ContainsKey(vName) Then
80:             objGlobalSettings.Watermarks.dicList.Remove(vName)
81:             objGlobalSettings.SaveWatermarkTemplates()
90:         End If
100:        Call LoadTemplatesToComboBox(True)
110:    End If
120:    Exit Sub
Err_:
130:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.cbRemoveWatermark_Click")
    End Sub

    ''' <summary>
    ''' Follows the same flow as the watermark edit handler, but uses frmSecurity and the security
    ''' template list, with no reload after the dialog closes.
    ''' </summary>
    Private Sub cbEditSecurity_Click(sender As System.Object, e As System.EventArgs) Handles cbEditSecurity.Click
10:     On Error GoTo Err_
20:     Dim vName As String = ""
30:     vName = lbTemplatesSecurity.SelectedItem
50:     If vName <> "" Then
60:         Dim frm As New frmSecurity
70:         frm.TemplateNameToEdit = vName
80:         frm.blnSettingsMode = True
90:         If frm.ShowDialog() = DialogResult.OK Then
100:        End If
110:        On Error Resume Next
120:        frm.Close()
130:        frm = Nothing
140:        Err.Clear()
150:    End If
160:    Exit Sub
Err_:
170:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.cbEditSecurity_Click")
    End Sub

    ''' <summary>
    ''' Creates a new security template through frmSecurity and rebuilds all template lists only
    ''' when the dialog returns OK.
    ''' </summary>
    Private Sub cbNewSecurity_Click(sender As System.Object, e As System.EventArgs) Handles cbNewSecurity.Click
10:     On Error GoTo Err_
20:     Dim frm As New frmSecurity
30:     frm.TemplateNameToEdit = ""
40:     frm.blnSettingsMode = True
50:     If frm.ShowDialog() = DialogResult.OK Then
60:         Call LoadTemplatesToComboBox(True)
70:     End If
80:     On Error Resume Next
90:     frm.Close()
100:    frm = Nothing
110:    Err.Clear()
120:    Exit Sub
Err_:
130:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.cbNewSecurity_Click")
    End Sub

    ''' <summary>
    ''' Removes the selected security template from dicList and persists it at once with
    ''' SaveSecurityTemplates, then rebuilds the lists whether or not the key was found.
    ''' </summary>
    Private Sub cbRemoveSecurity_Click(sender As System.Object, e As System.EventArgs) Handles cbRemoveSecurity.Click
10:     On Error GoTo Err_
20:     Dim vName As String = ""
30:
40:     vName = lbTemplatesSecurity.SelectedItem
50:     If vName <> "" Then
60:         'Delete
70:         If objGlobalSettings.Securitys.dicList.ContainsKey(vName) Then
80:             objGlobalSettings.Securitys.dicList.Remove(vName)
81:             objGlobalSettings.SaveSecurityTemplates()
90:         End If
100:        Call LoadTemplatesToComboBox(True)
110:    End If
120:    Exit Sub
Err_:
130:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.cbRemoveSecurity_Click")
    End Sub

    ''' <summary>
    ''' Has no error handler, so any exception here propagates to the caller. The six position
    ''' options are editable only while page numbering is on. cmdSave still saves whichever position
    ''' is checked, or 0 if none is.
    ''' </summary>
    Private Sub chkAddPageNumber_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAddPageNumber.CheckedChanged
        optTopLeft.Enabled = chkAddPageNumber.Checked
        optTopCenter.Enabled = chkAddPageNumber.Checked
        optTopRight.Enabled = chkAddPageNumber.Checked
        optBottomLeft.Enabled = chkAddPageNumber.Checked
        optBottomCenter.Enabled = chkAddPageNumber.Checked
        optBottomRight.Enabled = chkAddPageNumber.Checked
    End Sub

    ''' <summary>
    ''' Opens frmBates on the selected Bates template. As with the other edit handlers, an empty
    ''' selection does nothing and no reload follows.
    ''' </summary>
    Private Sub cbEditBates_Click(sender As System.Object, e As System.EventArgs) Handles cbEditBates.Click
10:     On Error GoTo Err_
20:     Dim vName As String = ""
30:     vName = lbTemplatesBates.SelectedItem
50:     If vName <> "" Then
60:         Dim frm As New frmBates
70:         frm.TemplateNameToEdit = vName
80:         frm.blnSettingsMode = True
90:         If frm.ShowDialog() = DialogResult.OK Then
100:        End If
110:        On Error Resume Next
120:        frm.Close()
130:        frm = Nothing
140:        Err.Clear()
150:    End If
160:    Exit Sub
Err_:
170:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.cbEditBates_Click")
    End Sub

    ''' <summary>
    ''' Creates a new Bates template through frmBates and rebuilds the lists, keeping the current
    ''' choices, only when the dialog returns OK.
    ''' </summary>
    Private Sub cbNewBates_Click(sender As System.Object, e As System.EventArgs) Handles cbNewBates.Click
10:     On Error GoTo Err_
20:     Dim frm As New frmBates
30:     frm.TemplateNameToEdit = ""
40:     frm.blnSettingsMode = True
50:     If frm.ShowDialog() = DialogResult.OK Then
60:         Call LoadTemplatesToComboBox(True)
70:     End If
80:     On Error Resume Next
90:     frm.Close()
100:    frm = Nothing
110:    Err.Clear()
120:    Exit Sub
Err_:
130:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.cbNewBates_Click")
    End Sub

    ''' <summary>
    ''' Removes the selected Bates template and writes the change at once with SaveBatesTemplates,
    ''' then rebuilds the lists. This happens independently of cmdSave and is not undone by Exit.
    ''' </summary>
    Private Sub cbDeleteBates_Click(sender As System.Object, e As System.EventArgs) Handles cbDeleteBates.Click
10:     On Error GoTo Err_
20:     Dim vName As String = ""
30:
40:     vName = lbTemplatesBates.SelectedItem
50:     If vName <> "" Then
60:         'Delete
70:         If objGlobalSettings.Bates.dicList.ContainsKey(vName) Then
80:             objGlobalSettings.Bates.dicList.Remove(vName)
81:             objGlobalSettings.SaveBatesTemplates()
90:         End If
100:        Call LoadTemplatesToComboBox(True)
110:    End If
120:    Exit Sub
Err_:
130:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.cbDeleteBates_Click")
    End Sub

    ''' <summary>
    ''' Turns the algorithm options, their label and the encryption scope options on or off
    ''' together. cmdSave stores the Checked state of each scope option and the selected algorithm
    ''' even while they are disabled, alongside the state of this checkbox.
    ''' </summary>
    Private Sub chkAdvancedEncryptionSettings_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAdvancedEncryptionSettings.CheckedChanged
10:     On Error GoTo Err_
20:     optRC4_40.Enabled = chkAdvancedEncryptionSettings.Checked
30:     optRC4_128.Enabled = chkAdvancedEncryptionSettings.Checked
40:     optAES_128.Enabled = chkAdvancedEncryptionSettings.Checked
50:     optAES_256.Enabled = chkAdvancedEncryptionSettings.Checked
60:     lblEncryptionAlgorithm.Enabled = chkAdvancedEncryptionSettings.Checked
70:     optEncryptAll.Enabled = chkAdvancedEncryptionSettings.Checked
80:     optEncryptContent.Enabled = chkAdvancedEncryptionSettings.Checked
90:     optEncryptMetadata.Enabled = chkAdvancedEncryptionSettings.Checked
100:    optEncryptEmbeddedFiles.Enabled = chkAdvancedEncryptionSettings.Checked
110:    Exit Sub
Err_:
120:    subGlobalErrorHandler(Err().Description, Err().Number, Erl, "fSettings.chkApplyPdfCompression_CheckedChanged")
    End Sub

    ''' <summary>
    ''' The caption text and its header or footer options are editable only while a title caption is
    ''' being added. cmdSave saves tbTitleCaption.Text whether or not it is enabled.
    ''' </summary>
    Private Sub chkAddTitleCaption_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAddTitleCaption.CheckedChanged
        tbTitleCaption.Enabled = chkAddTitleCaption.Checked
        optTitleCaptionHeader.Enabled = chkAddTitleCaption.Checked
        optTitleCaptionFooter.Enabled = chkAddTitleCaption.Checked
    End Sub
End Class
