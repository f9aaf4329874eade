''' <summary>
''' Dialog that collects the options for converting PST mail to PDF and hands them back to its
''' caller. On load, the combo boxes and option buttons are filled from objUISettings and
''' objGlobalSettings. The PDF-type combo decides which of three stacked attachment panels is
''' visible. The Convert button checks the destination folder, writes the choices back to
''' objUISettings and to shared variables, saves the common UI settings, and closes the dialog with
''' OK. The Customize buttons reopen the settings screen and then refill the template lists.
''' </summary>
Public Class fSaveAsPdfPst

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The current text is used as the dialog's starting folder only when that folder exists. If
    ''' the user cancels, the text box is left as it was.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        '10
        On Error GoTo L0

        '20
        If My.Computer.FileSystem.DirectoryExists(tbDestinationFolder.Text) Then
            '30
            FBD.SelectedPath = tbDestinationFolder.Text
            '40
        End If
        '50
        FBD.ShowNewFolderButton = True
        FBD.Description = "Choose a destination folder from your disk where the PDF files would be saved."
        '60
        If FBD.ShowDialog = Windows.Forms.DialogResult.OK Then
            '70
            tbDestinationFolder.Text = FBD.SelectedPath
            '80
        End If

        '90
        Exit Sub
' Any error in the routine jumps here and is passed to the global handler together with a location
' string. The routine then ends without retrying.
L0:
        '100
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "DocumentProcess.cmdBrowse_Click")
    End Sub

    ''' <summary>
    ''' The combo boxes and option buttons must be filled from saved settings before the form is
    ''' shown, so the form opens showing the last saved choices.
    ''' </summary>
    Private Sub fSaveAsPdf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadTemplatesToComboBox()
    End Sub

    ''' <summary>
    ''' The form stays open on every validation failure or error. DialogResult is set to OK only
    ''' after all settings are written and saved.
    ''' </summary>
    Private Sub cmdConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConvert.Click
        '10
        On Error GoTo L0

        '20
        If tbDestinationFolder.Text = "" Then
            ' This check catches only a truly empty box. Text made only of spaces gets past it and
            ' is then rejected by the DirectoryExists test below.
            lblWarning.Text = "Destination folder is required"
            Exit Sub
        End If

        '30
        If Not My.Computer.FileSystem.DirectoryExists(tbDestinationFolder.Text) Then
            '40
            lblWarning.Text = "Destination folder does not exists!"
            '50
            Exit Sub
        End If

        ' Paper size and orientation are copied only when the overwrite box is ticked. Otherwise
        ' selectedPaperSize and selectedPaperOrientation keep whatever values they held before.
        selectedOverwritePageSetup = chkOverwritePageSetup.Checked
        '70
        If selectedOverwritePageSetup Then
            ' The stored value is the list position, not the text. For example, 4 means "A4" in
            ' the list built by subloadOtherOptions.
            selectedPaperSize = cboPaperSize.SelectedIndex
            '80
            If optOrientationPortrait.Checked Then
                ' The orientation code matches what subloadOtherOptions reads back: 0 means
                ' portrait and any other value means landscape.
                selectedPaperOrientation = 0
                '90
            Else
                selectedPaperOrientation = 1
                '100
            End If
            '110
        End If

        ' The template names are taken as typed or selected, without trimming. They go into shared
        ' variables rather than objUISettings.
        selectedWatermark = cboTemplatesWatermark1.Text
        selectedSecurity = cboTemplatesSecurity1.Text
        selectedBates = cboTemplatesBates1.Text

        '120
        Dim intAttachmentOption As Integer = 0

        '130
        objUISettings.PstPdfType = cmbPDF.SelectedIndex

        '140
        If optNone.Checked Then
            '150
            intAttachmentOption = 0
            '160
        ElseIf optAttachmentToPdf.Checked Then
            '170
            intAttachmentOption = 1
            '180
        ElseIf optExtractAttachment.Checked Then
            '190
            intAttachmentOption = 2
            '200
        ElseIf optEmbedAttachment.Checked Then
            '210
            intAttachmentOption = 3
            '220
        ElseIf optCombineAttachmentsToOnePdf.Checked Then
            '230
            intAttachmentOption = 4
            '240
        ElseIf optCombineEmailAndAttachmentsToOnePdf.Checked Then
            '250
            intAttachmentOption = 5
            '260
        End If

        '270
        objUISettings.PstAttachmentOptionsEmail = intAttachmentOption

        '280
        If optCombineFolderNone.Checked Then
            '290
            intAttachmentOption = 0
            '300
        ElseIf optCombineFolderAttachmentToPdf.Checked Then
            '310
            intAttachmentOption = 1
            '320
        ElseIf optCombineFolderExtractAttachment.Checked Then
            '330
            intAttachmentOption = 2
            '340
        ElseIf optCombineFolderEmbedAttachment.Checked Then
            '350
            intAttachmentOption = 3
            '360
        End If

        '370
        objUISettings.PstAttachmentOptionsFolder = intAttachmentOption

        '380
        If optCombinePstNone.Checked Then
            '390
            intAttachmentOption = 0
            '400
        ElseIf optCombinePstAttachmentToPdf.Checked Then
            '410
            intAttachmentOption = 1
            '420
        ElseIf optCombinePstExtractAttachment.Checked Then
            '430
            intAttachmentOption = 2
            '440
        ElseIf optCombinePstEmbedAttachment.Checked Then
            '450
            intAttachmentOption = 3
            '460
        End If

        '470
        objUISettings.PstAttachmentOptionsPST = intAttachmentOption

        '480
        objUISettings.PstDestinationFolder = tbDestinationFolder.Text

        '490
        objUISettings.SaveUICommon()


        '500
        Me.DialogResult = Windows.Forms.DialogResult.OK

        '510
        Me.Hide()

        '520
        Exit Sub
' A failure partway through can leave objUISettings partly updated and not saved. The dialog does
' not return OK in that case.
L0:
        '530
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "DocumentProcess.cmdBrowse_Click")
    End Sub

    ''' <summary>
    ''' The trial notice appears only when the evaluation flag is set and the registration flag is
    ''' not. Page setup and templates are loaded before the PDF type is chosen. Setting
    ''' cmbPDF.SelectedIndex triggers cmbPDF_SelectedIndexChanged, which shows the matching
    ''' attachment panel.
    ''' </summary>
    Private Sub LoadTemplatesToComboBox()
        '10
        On Error GoTo L0

        '20
        If (blnEval And Not blnRegistered) Then
            '30
            lblTrialMode.Visible = True
            '40
            lblTrialMode.Text = "Trial Mode: Only " & 100 & " emails per folder are supported for conversion to PDF. Once registered, this limit is removed."
            '50
        Else
            '60
            lblTrialMode.Visible = False
            '70
        End If


        '80
        subloadOtherOptions()


        '90
        tbDestinationFolder.Text = objUISettings.PstDestinationFolder

        '100
        With cmbPDF
            '110
            .Items.Add("Convert each email to own PDF file")
            '120
            .Items.Add("Combine emails of each folder to one PDF")
            '130
            .Items.Add("Combine emails of each PST to one PDF")
            '140
            .SelectedIndex = objUISettings.PstPdfType
            '150
        End With

        '160
        gbWatermarkPanel.Enabled = True

        '170
        Select Case objUISettings.PstAttachmentOptionsEmail
            ' Email option codes 0 to 5 follow the same order as the If chain in cmdConvert_Click.
            ' A stored value outside that range leaves every option button in the group as the
            ' designer set it.
            Case 0
                '180
                optNone.Checked = True
                '190
            Case 1
                '200
                optAttachmentToPdf.Checked = True
                '210
            Case 2
                '220
                optExtractAttachment.Checked = True
                '230
            Case 3
                '240
                optEmbedAttachment.Checked = True
                '250
            Case 4
                '260
                optCombineAttachmentsToOnePdf.Checked = True
                '270
            Case 5
                '280
                optCombineEmailAndAttachmentsToOnePdf.Checked = True
                '290
        End Select

        '300
        Select Case objUISettings.PstAttachmentOptionsFolder
            ' Folder-combine codes 0 to 3 use the same button order as the per-email group, but
            ' that group has no two combine-to-one-PDF choices.
            Case 0
                '310
                optCombineFolderNone.Checked = True
                '320
            Case 1
                '330
                optCombineFolderAttachmentToPdf.Checked = True
                '340
            Case 2
                '350
                optCombineFolderExtractAttachment.Checked = True
                '360
            Case 3
                '370
                optCombineFolderEmbedAttachment.Checked = True
                '380
        End Select

        '390
        Select Case objUISettings.PstAttachmentOptionsPST
            ' PST-combine codes 0 to 3 map the same way as the folder codes, so one saved number
            ' means the same choice in both groups.
            Case 0
                '400
                optCombinePstNone.Checked = True
                '410
            Case 1
                '420
                optCombinePstAttachmentToPdf.Checked = True
                '430
            Case 2
                '440
                optCombinePstExtractAttachment.Checked = True
                '450
            Case 3
                '460
                optCombinePstEmbedAttachment.Checked = True
                '470
        End Select
        '480
        Exit Sub
' If an error happens here, for example a stored PdfType outside 0 to 2, the steps after it are
' skipped, so later option groups may not be restored.
L0:
        '490
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSettings.LoadTemplatesToComboBox")
    End Sub

    ''' <summary>
    ''' Refills the page-setup and template controls from global settings, and can be called again
    ''' after the settings screen closes. Template text already on screen is saved first, because
    ''' ToComboBox replaces the list contents. The saved text is then put back, and the global
    ''' default is used only when nothing was selected.
    ''' </summary>
    Private Sub subloadOtherOptions()
        '10
        On Error GoTo L0

        '20
        chkOverwritePageSetup.Checked = objGlobalSettings.intOverwritePageSetup

        '30
        Dim saveWatermark As String = Trim(Me.cboTemplatesWatermark1.Text)
        '40
        Dim saveSecurity As String = Trim(Me.cboTemplatesSecurity1.Text)
        '50
        Dim saveBates As String = Trim(Me.cboTemplatesBates1.Text)

        '60
        Me.cboPaperSize.Items.Clear()
        '70
        With Me.cboPaperSize
            '80
            .Items.Clear()
            '90
            .Items.Add("Letter")
            '100
            .Items.Add("Legal")
            '110
            .Items.Add("A2")
            '120
            .Items.Add("A3")
            '130
            .Items.Add("A4")
            '140
            .Items.Add("A5")
            '150
            .Items.Add("A6")
            '160
            .Items.Add("B4")
            '170
            .Items.Add("B5")
            '180
            .Items.Add("Tabloid - 11x17")
            '190
            .Items.Add("")
            '200
        End With


        '210
        Me.cboPaperSize.SelectedIndex = objGlobalSettings.intPaperSize

        '220
        If objGlobalSettings.intPaperOrientation = 0 Then
            '230
            Me.optOrientationPortrait.Checked = True
            '240
        Else
            '250
            Me.optOrientationLandscape.Checked = True
            '260
        End If

        '270
        Me.cboPaperSize.Enabled = Me.chkOverwritePageSetup.Checked
        '280
        Me.optOrientationPortrait.Enabled = Me.chkOverwritePageSetup.Checked
        '290
        Me.optOrientationLandscape.Enabled = Me.chkOverwritePageSetup.Checked

        '300
        objGlobalSettings.Watermarks.ToComboBox(Me.cboTemplatesWatermark1, True)
        '310
        objGlobalSettings.Securitys.ToComboBox(Me.cboTemplatesSecurity1, True)
        '320
        objGlobalSettings.Bates.ToComboBox(Me.cboTemplatesBates1, True)

        '330
        If saveWatermark = "" Then
            '340
            If Trim(objGlobalSettings.DefaultTemplateWatermark) <> "" Then
                '350
                Me.cboTemplatesWatermark1.Text = objGlobalSettings.DefaultTemplateWatermark
                '360
            End If
            '370
        Else
            '380
            Me.cboTemplatesWatermark1.Text = saveWatermark
            '390
        End If

        '400
        If saveSecurity = "" Then
            '410
            If Trim(objGlobalSettings.DefaultTemplateSecurity) <> "" Then
                '420
                Me.cboTemplatesSecurity1.Text = objGlobalSettings.DefaultTemplateSecurity
                '430
            End If
            '440
        Else
            '450
            Me.cboTemplatesSecurity1.Text = saveSecurity
            '460
        End If

        '470
        If saveBates = "" Then
            '480
            If Trim(objGlobalSettings.DefaultTemplateBates) <> "" Then
                '490
                Me.cboTemplatesBates1.Text = objGlobalSettings.DefaultTemplateBates
                '500
            End If
            '510
        Else
            '520
            Me.cboTemplatesBates1.Text = saveBates
            '530
        End If

        '540
        Exit Sub
' An out-of-range intPaperSize stops the routine at SelectedIndex. The orientation and template
' lists are then not loaded.
L0:
        '550
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSettings.subloadOtherOptions")
    End Sub

    ''' <summary>
    ''' Once the settings screen returns, the template lists are rebuilt so new or renamed watermark
    ''' templates appear. The current selection is kept.
    ''' </summary>
    Private Sub cbWatermarkCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbWatermarkCustomize.Click
        subShowSettings(3)

        subloadOtherOptions()
    End Sub

    ''' <summary>
    ''' Works the same as the watermark button, but for security templates, and passes 4 to
    ''' subShowSettings.
    ''' </summary>
    Private Sub cbSecurityCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSecurityCustomize.Click
        subShowSettings(4)

        subloadOtherOptions()
    End Sub
    ''' <summary>
    ''' Works the same as the watermark button, but for Bates templates, and passes 5 to
    ''' subShowSettings.
    ''' </summary>
    Private Sub cbBatesCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbBatesCustomize.Click
        subShowSettings(5)

        subloadOtherOptions()
    End Sub

    ''' <summary>
    ''' The two combine panels are moved onto gbEach's position, so all three panels share one place
    ''' and only the one matching the PDF type is shown. Index 0 shows per-email options, 1 shows
    ''' folder options and 2 shows PST options. Index -1 or any other value leaves all three hidden.
    ''' </summary>
    Private Sub cmbPDF_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPDF.SelectedIndexChanged
        '10
        On Error GoTo L0

        '20
        gbEach.Visible = False
        '30
        gbFolderCombine.Visible = False
        '40
        gbPstCombine.Visible = False

        '50
        gbFolderCombine.Left = gbEach.Left
        '60
        gbFolderCombine.Top = gbEach.Top

        '70
        gbPstCombine.Left = gbEach.Left
        '80
        gbPstCombine.Top = gbEach.Top

        '90
        Select Case cmbPDF.SelectedIndex
            ' Only this group has the two combine-attachments choices (codes 4 and 5). They are
            ' not available when emails are combined by folder or by PST.
            Case 0
                '100
                gbEach.Visible = True
                '110
            Case 1
                '120
                gbFolderCombine.Visible = True
                '130
            Case 2
                '140
                gbPstCombine.Visible = True
                '150
        End Select

        '160
        Exit Sub
' All three panels are hidden before the Select Case runs. An error after that point leaves no
' attachment panel visible.
L0:
        '170
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmSettings.cmbPDF_SelectedIndexChanged")
    End Sub

    ''' <summary>
    ''' Keeps paper size and orientation editable only while the overwrite box is ticked. This
    ''' matches the enabling done in subloadOtherOptions, which is still needed there because this
    ''' event fires only when the value actually changes.
    ''' </summary>
    Private Sub chkOverwritePageSetup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOverwritePageSetup.CheckedChanged
        On Error GoTo L0

        '1150
        Me.optOrientationPortrait.Enabled = Me.chkOverwritePageSetup.Checked
        '1160
        Me.optOrientationLandscape.Enabled = Me.chkOverwritePageSetup.Checked
        '1170
        Me.cboPaperSize.Enabled = Me.chkOverwritePageSetup.Checked

        '130
        Exit Sub
' The location string passed to the handler names a different form than this class, so error
' reports from this handler carry that name.
L0:
        '140
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fSettings.chkOverwritePageSetup_CheckedChanged")
    End Sub
#End Region

End Class
