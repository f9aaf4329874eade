''' <summary>
''' Collects PDF conversion choices for email documents: whether to override page setup, paper size
''' and orientation, watermark, security and Bates template names, and how email attachments are
''' handled. On load the controls are filled from objGlobalSettings and objUISettings. On Convert
''' the control values are copied into the selected* variables and objUISettings, the UI settings
''' are saved, and the form is hidden with DialogResult OK rather than closed. The Customize buttons
''' open a settings screen and then reload the options. Each error-handled routine passes failures,
''' with Erl, to subGlobalErrorHandler.
''' </summary>
Public Class fSaveAsPdfEmail

    Private Sub cmdConvert_Click(sender As Object, e As EventArgs) Handles cmdConvert.Click
        '10:
        On Error GoTo Err_Desc
        ' The selected* variables are not declared in this class. When the override box is
        ' unchecked, paper size and orientation keep whatever values they already held.
        selectedOverwritePageSetup = chkOverwritePageSetup.Checked

        '70:
        If selectedOverwritePageSetup Then
            ' The raw index is stored, so it follows the order in which subloadOtherOptions adds
            ' items: for example A4 gives 4. It is -1 when nothing is selected.
            selectedPaperSize = cboPaperSize.SelectedIndex
            '80:
            If optOrientationPortrait.Checked Then
                ' Orientation is encoded as 0 for portrait and 1 for landscape, the same encoding
                ' that subloadOtherOptions reads from intPaperOrientation.
                selectedPaperOrientation = 0
            '90:
            Else
                selectedPaperOrientation = 1
            '100:
            End If
        '110:
        End If
        ' Template names come from the combo text, so they may be typed text or empty.
        selectedWatermark = cboTemplatesWatermark1.Text
        selectedSecurity = cboTemplatesSecurity1.Text
        selectedBates = cboTemplatesBates1.Text


        '150:
        Dim intEmailAttachmentOptions As Integer = 0
        '160:
        If optNone.Checked = True Then
            '170:
            intEmailAttachmentOptions = 0
        '180:
        Else
            ' The radio buttons map to codes 1 to 5 in this order. If none is checked, the code
            ' stays 0. LoadTemplatesToComboBox uses the same codes to restore the selection.
            If optAttachmentToPdf.Checked = True Then
                '190:
                intEmailAttachmentOptions = 1
            '200:
            Else
                If optExtractAttachment.Checked = True Then
                    '210:
                    intEmailAttachmentOptions = 2
                '220:
                Else
                    If optEmbedAttachment.Checked = True Then
                        '230:
                        intEmailAttachmentOptions = 3
                    '240:
                    Else
                        If optCombineAttachmentsToOnePdf.Checked = True Then
                            '250:
                            intEmailAttachmentOptions = 4
                        '260:
                        Else
                            If optCombineEmailAndAttachmentsToOnePdf.Checked = True Then
                                '270:
                                intEmailAttachmentOptions = 5
                            '280:
                            End If
                        End If
                    End If
                End If
            End If
        End If

        '290:
        objUISettings.EmailAttachmentOptions = intEmailAttachmentOptions
        '300:
        objUISettings.SaveUICommon()

        '310:
        DialogResult = DialogResult.OK
        '320:
        Hide()
        '330:
        Exit Sub
' After the error is reported the dialog stays open and DialogResult is unchanged. Any selected*
' values assigned before the failure remain set.
Err_Desc:
        '340:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentProcess.cmdBrowse_Click")

    End Sub

    Private Sub fSaveAsPdf_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadTemplatesToComboBox()
    End Sub

    ''' <summary>
    ''' Loads page setup and templates first, then checks the radio button matching the saved
    ''' attachment code. A code outside 0 to 5 checks none of them here.
    ''' </summary>
    Private Sub LoadTemplatesToComboBox()
        '10:
        On Error GoTo Err_Desc

        '20:
        subloadOtherOptions()


        '150:
        gbWatermarkPanel.Enabled = True

        '290:
        Select Case objUISettings.EmailAttachmentOptions
            Case 0
                '300:
                optNone.Checked = True
                '310:
            Case 1
                '320:
                optAttachmentToPdf.Checked = True
                '330:
            Case 2
                '340:
                optExtractAttachment.Checked = True
                '350:
            Case 3
                '360:
                optEmbedAttachment.Checked = True
                '370:
            Case 4
                '380:
                optCombineAttachmentsToOnePdf.Checked = True
                '390:
            Case 5
                '400:
                optCombineEmailAndAttachmentsToOnePdf.Checked = True
                '410:
        End Select

        '420:
        Exit Sub
Err_Desc:
        '430:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmSettings.LoadTemplatesToComboBox")

    End Sub

    ''' <summary>
    ''' Rebuilds the paper-size list as ten names plus a blank entry and selects intPaperSize. It
    ''' sets orientation and enables the page-setup controls only when override is on. It then
    ''' refills the three template combos through ToComboBox. Each template keeps its earlier text;
    ''' if that text was blank, the global default is used when the default is non-blank. An
    ''' intPaperSize outside the list raises an error, and the remaining steps are skipped.
    ''' </summary>
    Private Sub subloadOtherOptions()
        '10:
        On Error GoTo Err_Desc
        ' The current combo texts are read before the combos are refilled, so a reload after
        ' Customize keeps the user's template choices.
        Dim strDefaultWatermark, strDefaultSecurity, strDefaultBates As String


        '20:
        chkOverwritePageSetup.Checked = objGlobalSettings.intOverwritePageSetup

        '30:
        strDefaultWatermark = Trim(cboTemplatesWatermark1.Text)
        '40:
        strDefaultSecurity = Trim(cboTemplatesSecurity1.Text)
        '50:
        strDefaultBates = Trim(cboTemplatesBates1.Text)

        '60:
        cboPaperSize.Items.Clear()

        '70:
        With cboPaperSize
            '80:
            .Items.Clear()
            '90:
            .Items.Add("Letter")
            '100:
            .Items.Add("Legal")
            '110:
            .Items.Add("A2")
            '120:
            .Items.Add("A3")
            '130:
            .Items.Add("A4")
            '140:
            .Items.Add("A5")
            '150:
            .Items.Add("A6")
            '160:
            .Items.Add("B4")
            '170:
            .Items.Add("B5")
            '180:
            .Items.Add("Tabloid - 11x17")
            '190:
            .Items.Add("")
        '200:
        End With

        '210:
        cboPaperSize.SelectedIndex = objGlobalSettings.intPaperSize

        '220:
        If objGlobalSettings.intPaperOrientation = 0 Then
            '230:
            optOrientationPortrait.Checked = True
        '240:
        Else
            '250:
            optOrientationLandscape.Checked = True
        '260:
        End If

        '270:
        cboPaperSize.Enabled = chkOverwritePageSetup.Checked
        '280:
        optOrientationPortrait.Enabled = chkOverwritePageSetup.Checked
        '290:
        optOrientationLandscape.Enabled = chkOverwritePageSetup.Checked


        '300:
        objGlobalSettings.Watermarks.ToComboBox(cboTemplatesWatermark1, True)

        '310:
        objGlobalSettings.Securitys.ToComboBox(cboTemplatesSecurity1, True)

        '320:
        objGlobalSettings.Bates.ToComboBox(cboTemplatesBates1, True)

        '330:
        If strDefaultWatermark = "" Then
            '340:
            If Trim(objGlobalSettings.DefaultTemplateWatermark) <> "" Then
                '350:
                cboTemplatesWatermark1.Text = objGlobalSettings.DefaultTemplateWatermark
            '360:
            End If
        '370:
        Else
            '380:
            cboTemplatesWatermark1.Text = strDefaultWatermark
        '390:
        End If

        '400:
        If strDefaultSecurity = "" Then
            '410:
            If Trim(objGlobalSettings.DefaultTemplateSecurity) <> "" Then
                '420:
                cboTemplatesSecurity1.Text = objGlobalSettings.DefaultTemplateSecurity
            '430:
            End If
        '440:
        Else
            '450:
            cboTemplatesSecurity1.Text = strDefaultSecurity
        '460:
        End If


        '470:
        If strDefaultBates = "" Then
            '480:
            If Trim(objGlobalSettings.DefaultTemplateBates) <> "" Then
                '490:
                cboTemplatesBates1.Text = objGlobalSettings.DefaultTemplateBates
            '500:
            End If
        '510:
        Else
            '520:
            cboTemplatesBates1.Text = strDefaultBates
        '530:
        End If

        '540:
        Exit Sub

' Reaching this label skips any steps after the failing one, so some combos may remain unfilled.
Err_Desc:
        '550:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmSettings.subloadOtherOptions")

    End Sub

    ''' <summary>
    ''' After the settings screen returns, the options are reloaded so edited template lists appear.
    ''' The reload also resets page setup to the global values, discarding unsaved page-setup
    ''' changes made in this dialog.
    ''' </summary>
    Private Sub cbWatermarkCustomize_Click(sender As Object, e As EventArgs) Handles cbWatermarkCustomize.Click
        subShowSettings(3)
        subloadOtherOptions()
    End Sub


    Private Sub cbSecurityCustomize_Click(sender As Object, e As EventArgs) Handles cbSecurityCustomize.Click
        subShowSettings(4)
        subloadOtherOptions()
    End Sub

    Private Sub cbBatesCustomize_Click(sender As Object, e As EventArgs) Handles cbBatesCustomize.Click
        subShowSettings(5)
        subloadOtherOptions()
    End Sub

    ''' <summary>
    ''' Keeps paper size and both orientation buttons usable only while override is checked, the
    ''' same rule subloadOtherOptions applies on load.
    ''' </summary>
    Private Sub chkOverwritePageSetup_CheckedChanged(sender As Object, e As EventArgs) Handles chkOverwritePageSetup.CheckedChanged
        On Error GoTo Err_Desc

        '1150:
        optOrientationPortrait.Enabled = chkOverwritePageSetup.Checked
        '1160:
        optOrientationLandscape.Enabled = chkOverwritePageSetup.Checked
        '1170:
        cboPaperSize.Enabled = chkOverwritePageSetup.Checked

        '130:
        Exit Sub

Err_Desc:
        '140:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "fSettings.chkOverwritePageSetup_CheckedChanged")

    End Sub


End Class
