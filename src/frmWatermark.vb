' Edits one PDF watermark: text or image, font, colour, size, opacity and rotation, either as a
' named profile or as the watermark the caller gets back. On load the form fills its lists, picks
' a cWatermark into localPDFWatermark and copies it into the controls. SetChosenColor turns the
' stored colour index into a checked colour button, and GetColorIndex turns it back. Saving checks
' the input, then SaveTemplateWatermark writes a profile into objGlobalSettings.Watermarks.dicList
' and saves all profiles; outside settings mode it also builds a new localPDFWatermark and returns
' OK. The New, Save and Remove profile buttons work on the same dicList and refill cboTemplates,
' and Load reads blnSettingsMode and TemplateNameToEdit, so both must be set before the form is
' shown.
Imports System.Windows.Forms
''' <summary>
''' The caller reads the result through DialogResult and, outside settings mode after OK, through
''' localPDFWatermark.
''' </summary>
Public Class frmWatermark
    ''' <summary>
    ''' Colour index 0 to 12, in the order of the colour buttons from optBLACK (0) to optYELLOW
    ''' (12); any other value shows as black in SetChosenColor.
    ''' </summary>
    Public intFontColor As Integer = 0
    ''' <summary>
    ''' True shows the profile-name panel and saves only a profile; False shows the profile picker
    ''' and also builds localPDFWatermark on save. Load reads it, so it must be set before the form
    ''' loads.
    ''' </summary>
    Public blnSettingsMode As Boolean = False
    ''' <summary>
    ''' In settings mode a non-empty name opens that profile with a read-only name box, and an empty
    ''' one starts a new profile; cmdSave_Click replaces it with the trimmed name that was actually
    ''' saved.
    ''' </summary>
    Public TemplateNameToEdit As String = ""
    ''' <summary>
    ''' Load fills the controls from this value; it may be given an entry taken from dicList, or the
    ''' global watermark, rather than a new object.
    ''' </summary>
    Public localPDFWatermark As New cWatermark
#Region "Functions"
#Region "Get/Set Colours"
    ''' <summary>
    ''' Acts only while the text type is checked; for image or none the colour buttons are left as
    ''' they are. Example: intFontColor 7 checks optMAGENTA, and that button's CheckedChanged
    ''' handler then paints tlpColor, so callers set intFontColor and the type button before calling
    ''' this.
    ''' </summary>
    Private Sub SetChosenColor()
        '10
        If optText.Checked Then
            '20
            If intFontColor = 0 Then
                '30
                optBLACK.Checked = True
                '40
            ElseIf intFontColor = 1 Then
                '50
                optBLUE.Checked = True
                '60
            ElseIf intFontColor = 2 Then
                '70
                optCYAN.Checked = True
                '80
            ElseIf intFontColor = 3 Then
                '90
                optDARK_GRAY.Checked = True
                '100
            ElseIf intFontColor = 4 Then
                '110
                optGRAY.Checked = True
                '120
            ElseIf intFontColor = 5 Then
                '130
                optGREEN.Checked = True
                '140
            ElseIf intFontColor = 6 Then
                '150
                optLIGHT_GRAY.Checked = True
                '160
            ElseIf intFontColor = 7 Then
                '170
                optMAGENTA.Checked = True
                '180
            ElseIf intFontColor = 8 Then
                '190
                optORANGE.Checked = True
                '200
            ElseIf intFontColor = 9 Then
                '210
                optPINK.Checked = True
                '220
            ElseIf intFontColor = 10 Then
                '230
                optRED.Checked = True
                '240
            ElseIf intFontColor = 11 Then
                '250
                optWHITE.Checked = True
                '260
            ElseIf intFontColor = 12 Then
                '270
                optYELLOW.Checked = True
                '280
            Else
                '290
                optBLACK.Checked = True
            End If
            '300
        End If
    End Sub
    ''' <summary>
    ''' Reverse of SetChosenColor: the first checked colour button in the If chain gives the index,
    ''' and 0 is used when none is checked. When the text type isn't checked intFontColor keeps its
    ''' earlier value, so an image profile saves the colour that was loaded with it.
    ''' </summary>
    Private Sub GetColorIndex()
        '10
        On Error GoTo L0
        '20
        If optText.Checked Then
            '30
            If optBLACK.Checked Then
                '40
                '50
                intFontColor = 0
                '60
            ElseIf optBLUE.Checked Then
                '70
                '80
                intFontColor = 1
                '90
            ElseIf optCYAN.Checked Then
                '100
                '110
                intFontColor = 2
                '120
            ElseIf optDARK_GRAY.Checked Then
                '130
                '140
                intFontColor = 3
                '150
            ElseIf optGRAY.Checked Then
                '160
                '170
                intFontColor = 4
                '180
            ElseIf optGREEN.Checked Then
                '190
                '200
                intFontColor = 5
                '210
            ElseIf optLIGHT_GRAY.Checked Then
                '220
                '230
                intFontColor = 6
                '240
            ElseIf optMAGENTA.Checked Then
                '250
                '260
                intFontColor = 7
                '270
            ElseIf optORANGE.Checked Then
                '280
                '290
                intFontColor = 8
                '300
            ElseIf optPINK.Checked Then
                '310
                '320
                intFontColor = 9
                '330
            ElseIf optRED.Checked Then
                '340
                '350
                intFontColor = 10
                '360
            ElseIf optWHITE.Checked Then
                '370
                '380
                intFontColor = 11
                '390
            ElseIf optYELLOW.Checked Then
                '400
                '410
                intFontColor = 12
                '420
            Else
                '430
                intFontColor = 0
                '440
            End If
            '450
        End If
        '460
        Exit Sub
' Errors are reported to the shared handler with the line label from Erl and a location name, and
' the sub then returns.
L0:
        '490
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmWatermark.GetColorIndex")
        '500
    End Sub
#End Region
    ''' <summary>
    ''' Checks run in order: font size, then text or image path for the chosen type, then opacity
    ''' for that type, then the profile name. The first failure writes lblWarning and returns
    ''' without setting DialogResult, so the dialog stays open. Only the exact text "0" or "" counts
    ''' as zero; "00" passes. With optNone checked only the size check applies.
    ''' </summary>
    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        '10
        On Error GoTo L0
        '20
        If cboSize.Text = "0" Or cboSize.Text = "" Then
            '501
            lblWarning.Text = "Font Size should be greater than zero!"
            '601
            Exit Sub
        End If
        '70
        If optText.Checked And Trim(tbTexts.Text) = "" Then
            '80
            lblWarning.Text = "Watermark Text cannot be empty!"
            '90
            Exit Sub
        End If
        '110
        If optImage.Checked And Trim(tbImagePath.Text) = "" Then
            '120
            lblWarning.Text = "Watermark image file cannot be empty!"
            '130
            Exit Sub
        End If
        ' Opacity is checked only for the active type, so an image watermark may be saved with an
        ' empty text-opacity box.
        If optText.Checked Then
            ' Example: a text watermark with opacity "" stops here; the same value in
            ' cboOpacityImage is not checked for it.
            If cboOpacity.Text = "0" Or cboOpacity.Text = "" Then
                '5011
                lblWarning.Text = "Text Opacity should be greater than zero!"
                '6011
                Exit Sub
            End If
        ElseIf optImage.Checked Then
            If cboOpacityImage.Text = "0" Or cboOpacityImage.Text = "" Then
                '50111
                lblWarning.Text = "Image Opacity should be greater than zero!"
                '60111
                Exit Sub
            End If

        End If
        '20
        GetColorIndex()
        '30
        If blnSettingsMode Then
            '40
            If Trim(tbTemplateName.Text) = "" Then
                '50
                lblWarning.Text = "Enter a profile name to continue!"
                '60
                Exit Sub
            End If
            '801
            Dim strAns As String = ""
            ' Duplicate names are refused only when the name box is editable, which is a new
            ' profile. When editing, the box is read-only, so saving under the same name replaces
            ' the stored profile.
            If tbTemplateName.ReadOnly = False And objGlobalSettings.Watermarks.dicList.ContainsKey(Trim(tbTemplateName.Text)) Then
                lblWarning.Text = "A Profile with the same name already exists! Please try with another name"
                Exit Sub
            End If
            '901
            TemplateNameToEdit = Trim(tbTemplateName.Text)
            '150
            SaveTemplateWatermark(TemplateNameToEdit)
            '170
        Else
            '180
            If Trim(cboTemplates.Text) <> "" Then
                '190
                objUISettings.SelectedTemplate_Watermark = Trim(cboTemplates.Text)
                '200
                objUISettings.SaveUITemplates()
                '220
                TemplateNameToEdit = Trim(cboTemplates.Text)
                '290
                SaveTemplateWatermark(TemplateNameToEdit)
                '300
            Else
                '310
                lblWarning.Text = "Choose an existing profile or type in a new name to continue"
                '320
                Exit Sub
            End If
            '340
            localPDFWatermark = New cWatermark
            '350
            With localPDFWatermark
                '360
                .TemplateName = TemplateNameToEdit
                '370
                .intFontColor = intFontColor
                '380
                .FontName = cboFonts.Text
                '390
                .blnBold = chkBold.Checked
                '400
                .blnItalics = chkItalics.Checked
                '410
                If optText.Checked Then
                    '420
                    .WatermarkType = enWatermarkType.Text
                    '430
                    .watermarkFontOpacity = cboOpacity.Text
                    '440
                ElseIf optImage.Checked Then
                    '450
                    .WatermarkType = enWatermarkType.Image
                    '450
                    .watermarkFontOpacity = cboOpacityImage.Text
                    '460
                Else
                    '470
                    .WatermarkType = enWatermarkType.None
                    '480
                End If
                '490
                .watermarkRotation = cboAngle.Text
                '500
                .watermarkText = Split(tbTexts.Text, vbCrLf)
                '510
                .watermarkFontSize = cboSize.Text
                '520
                .WatermarkImagePath = tbImagePath.Text

                '530
            End With
            '540
        End If
        '550
        Me.DialogResult = Windows.Forms.DialogResult.OK
        '560
        Exit Sub
' An error before the DialogResult line ends up here, so the dialog stays open; a profile already
' written by SaveTemplateWatermark stays saved.
L0:
        '570
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmWatermark.cmdSave_Click")
    End Sub
    ''' <summary>
    ''' Builds a new cWatermark from the controls under strTemplate, puts it into dicList (replacing
    ''' any entry with that name) and saves all profiles. An empty opacity box for the active type
    ''' is first filled with "20", on screen as well as in the record. cmdSave_Click, cbNew_Click
    ''' and cbSaveTemplate_Click all call it; the text is split on CrLf, so each line of tbTexts
    ''' becomes one array element.
    ''' </summary>
    Public Sub SaveTemplateWatermark(ByVal strTemplate As String)
        '10
        On Error GoTo L0
        '20
        Dim objWatermark As New cWatermark
        '50
        With objWatermark
            '60
            .TemplateName = strTemplate
            '70
            GetColorIndex()
            '80
            .intFontColor = intFontColor
            '90
            .FontName = cboFonts.Text
            '100
            .blnBold = chkBold.Checked
            '110
            .blnItalics = chkItalics.Checked
            '120
            If optText.Checked Then
                '130
                .WatermarkType = enWatermarkType.Text
                '140
                If Trim(cboOpacity.Text) = "" Then
                    '150
                    cboOpacity.Text = "20"
                    '160
                End If
                '170
                .watermarkFontOpacity = cboOpacity.Text
                '180
            ElseIf optImage.Checked Then
                '190
                .WatermarkType = enWatermarkType.Image
                '200
                If Trim(cboOpacityImage.Text) = "" Then
                    '210
                    cboOpacityImage.Text = "20"
                    '220
                End If
                '230
                .watermarkFontOpacity = cboOpacityImage.Text
                '240
            Else
                '250
                .WatermarkType = enWatermarkType.None
                '260
            End If
            '270
            .watermarkText = Split(tbTexts.Text, vbCrLf)
            '280
            .watermarkFontSize = cboSize.Text
            '300
            .watermarkRotation = cboAngle.Text
            '310
            .WatermarkImagePath = tbImagePath.Text
            '320
        End With
        '660
        If objGlobalSettings.Watermarks.dicList.ContainsKey(objWatermark.TemplateName) Then
            ' Index assignment replaces the object stored under an existing name; the Add branch
            ' is used only for a name not yet in the list.
            objGlobalSettings.Watermarks.dicList(objWatermark.TemplateName) = objWatermark
        Else
            objGlobalSettings.Watermarks.dicList.Add(objWatermark.TemplateName, objWatermark)
        End If
        ' Saves the whole profile collection; if this fails, dicList in memory already holds the
        ' change.
        objGlobalSettings.SaveWatermarkTemplates()
        '670
        Exit Sub
' Errors report under the name "SaveTemplate", not the method name.
L0:
        '680
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmWatermark.SaveTemplate")
        '690
    End Sub

    ''' <summary>
    ''' Fills the lists: three fonts, sizes 8 to 100, angles 0 to 180 then "-1" to "-180", and
    ''' opacities 1 to 99 for both types. It then puts the two panels in the same place and shows
    ''' one for each mode. In picker mode the source is chosen in this order: the remembered UI
    ''' selection if dicList has it, else the global default profile, else
    ''' objUISettings.PDFWatermark or PDFWatermark depending on blnInitializedPDFWatermark. In
    ''' settings mode the source is the profile named by TemplateNameToEdit. The chosen source is
    ''' copied into the controls, and defaults are applied when no profile name applies.
    ''' </summary>
    Private Sub frmWatermark_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '10
        On Error GoTo L0
        '30
        With cboFonts.Items
            '40
            .Add("Courier")
            '50
            .Add("Helvetica")
            '60
            .Add("Times Roman")
            '70
        End With
        '80
        With cboSize.Items
            '90
            For intX As Integer = 8 To 100
                '100
                .Add(intX)
                '110
            Next
            '120
        End With
        '130
        With cboAngle.Items
            '140
            For intX As Integer = 0 To 180
                '150
                .Add(intX)
                '160
            Next
            '170
            For intX As Integer = 1 To 180
                '180
                .Add("-" & intX)
                '190
            Next
            '200
        End With
        '210
        With cboOpacity.Items
            '220
            For intX As Integer = 1 To 99
                '230
                .Add(intX)
                '240
            Next
            '250
        End With
        '280
        With cboOpacityImage.Items
            '300
            For intX As Integer = 1 To 99
                '310
                .Add(intX)
                '320
            Next
            '330
        End With
        '400
        PanelCurrentTemplate.Left = PanelLoadTemplate.Left
        '410
        PanelCurrentTemplate.Top = PanelLoadTemplate.Top
        '420
        If blnSettingsMode = False Then
            '430
            PanelLoadTemplate.Visible = True
            '440
            PanelCurrentTemplate.Visible = False
            '450
            objGlobalSettings.Watermarks.ToComboBox(cboTemplates, True)
            '480
            objUISettings.ReadUITemplates()
            '490
            If Trim(objUISettings.SelectedTemplate_Watermark) <> "" Then
                '500
                On Error Resume Next
                '505
                cboTemplates.Text = Trim(objUISettings.SelectedTemplate_Watermark)
                '506
                Err.Clear()
                ' Only a name found in dicList replaces localPDFWatermark. The Resume Next set
                ' above stays the error mode for the rest of Load unless the default-profile
                ' branch below restores GoTo L0.
                If objGlobalSettings.Watermarks.dicList.ContainsKey(cboTemplates.Text) Then localPDFWatermark = objGlobalSettings.Watermarks.dicList(cboTemplates.Text)
                '510
            End If
            '520
            If Trim(cboTemplates.Text) = "" Then
                '530
                If Trim(objGlobalSettings.DefaultTemplateWatermark) <> "" Then
                    '540
                    On Error Resume Next
                    '550
                    cboTemplates.Text = Trim(objGlobalSettings.DefaultTemplateWatermark)
                    '551
                    Err.Clear()
                    '560
                    On Error GoTo L0
                    '570
                    If objGlobalSettings.Watermarks.dicList.ContainsKey(cboTemplates.Text) Then localPDFWatermark = objGlobalSettings.Watermarks.dicList(cboTemplates.Text) Else localPDFWatermark = PDFWatermark
                    '580
                Else
                    '590
                    If Not blnInitializedPDFWatermark Then
                        '600
                        localPDFWatermark = objUISettings.PDFWatermark
                        '610
                    Else
                        '620
                        localPDFWatermark = PDFWatermark
                        '630
                    End If
                    '640
                End If
                '650
            End If
            '680
        Else
            '690
            PanelLoadTemplate.Visible = False
            '700
            PanelCurrentTemplate.Visible = True
            '710
            tbTemplateName.Text = TemplateNameToEdit
            '720
            If TemplateNameToEdit <> "" Then
                '721
                tbTemplateName.ReadOnly = True
                '722
                tbTemplateName.BackColor = SystemColors.Info
                '723
                lblSecurity.Text = "Edit Watermark"
                '724
            Else
                '725
                lblSecurity.Text = "New Watermark"
                '726
            End If
            '750
            If objGlobalSettings.Watermarks.dicList.ContainsKey(TemplateNameToEdit) Then
                '760
                localPDFWatermark = objGlobalSettings.Watermarks.dicList(TemplateNameToEdit)
                '770
            End If
            '780
        End If
        '790
        cboFonts.Text = localPDFWatermark.FontName
        '800
        chkBold.Checked = localPDFWatermark.blnBold
        '810
        chkItalics.Checked = localPDFWatermark.blnItalics
        '820
        If localPDFWatermark.watermarkText IsNot Nothing Then
            '830
            tbTexts.Text = Join(localPDFWatermark.watermarkText, vbCrLf)
            '840
        End If
        '850
        cboSize.Text = localPDFWatermark.watermarkFontSize
        '860
        cboOpacity.Text = localPDFWatermark.watermarkFontOpacity
        '870
        cboAngle.Text = localPDFWatermark.watermarkRotation
        '880
        tbImagePath.Text = localPDFWatermark.WatermarkImagePath
        '890
        If tbImagePath.Text <> "" Then
            '892
            logo.ImageLocation = tbImagePath.Text
            '891
        End If
        '900
        intFontColor = localPDFWatermark.intFontColor
        '910
        If localPDFWatermark.WatermarkType = enWatermarkType.Text Then
            '920
            optText.Checked = True
            '930
            panelText.Enabled = True
            '940
            panelImage.Enabled = False
            '950
        ElseIf localPDFWatermark.WatermarkType = enWatermarkType.Image Then
            '960
            optImage.Checked = True
            '970
            panelText.Enabled = False
            '980
            panelImage.Enabled = True
            ' Both types share the one watermarkFontOpacity value. cboOpacity receives it for
            ' every type, but the image box receives it only for image profiles.
            cboOpacityImage.Text = localPDFWatermark.watermarkFontOpacity
            '990
        Else
            '1000
            optNone.Checked = True
            '1010
            panelText.Enabled = False
            '1020
            panelImage.Enabled = False
            '1030
        End If
        '1040
        SetChosenColor()
        '1050
        If cboAngle.Text = "45" Then
            '1060
            opt45.Checked = True
            '1070
        ElseIf cboAngle.Text = "-45" Then
            '1080
            opt45Minus.Checked = True
            '1090
        ElseIf cboAngle.Text = "" Or cboAngle.Text = "0" Then
            ' The rotation button is chosen after cboAngle holds the loaded angle: "45" and "-45"
            ' map to their presets, and "" or "0" map to no rotation. Any other value, such as
            ' "30", checks optCustom, which shows cboAngle. Each preset's CheckedChanged handler
            ' writes its own angle into cboAngle, so an empty angle becomes "0" when optNoRotation
            ' changes state.
            optNoRotation.Checked = True

        Else
            '1100
            optCustom.Checked = True
            '1110
        End If
        '1120
        If blnSettingsMode Then
            '1130
            If TemplateNameToEdit = "" Then
                '1140
                LoadDefaultparametersToControls()
                '1150
            End If
            '1160
            tbTemplateName.Focus()
            '1161
        Else
            '1162
            If Trim(cboTemplates.Text) = "" Then LoadDefaultparametersToControls()
            '1170
        End If
        '1180
        Exit Sub
' Errors anywhere in Load while GoTo L0 is the active error mode come here, and the form opens
' with whatever the controls hold by then.
L0:
        '1190
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmWatermark_Load")
        '1200
    End Sub
    ''' <summary>
    ''' Writes fixed starting values: Helvetica bold, the text "COMPANY NAME", size 80, opacity 20
    ''' for both types, angle -45, no image and the text type. intFontColor and the colour buttons
    ''' are not touched, so the colour loaded earlier stays. opt45Minus is checked last, and its
    ''' handler sets "-45" again and hides cboAngle.
    ''' </summary>
    Private Sub LoadDefaultparametersToControls()
        '10
        On Error GoTo L0
        '20
        cboFonts.Text = "Helvetica"
        '30
        chkBold.Checked = True
        '40
        chkItalics.Checked = False
        '50
        tbTexts.Text = "COMPANY NAME"
        '60
        cboSize.Text = "80"
        '80
        cboOpacity.Text = "20"
        ' Both opacity boxes get the same default, so switching the type after the defaults are
        ' applied still finds a value above zero.
        cboOpacityImage.Text = "20"
        '70
        cboAngle.Text = "-45"
        '100
        tbImagePath.Text = ""
        '120
        logo.ImageLocation = ""
        '110
        optText.Checked = True
        '130
        opt45.Checked = False
        '140
        opt45Minus.Checked = True
        '150
        optNoRotation.Checked = False
        '151
        optCustom.Checked = False
        '160
        Exit Sub
' Errors report under the name "frmWatermark_LoadDefaultparametersToControls".
L0:
        '180
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmWatermark_LoadDefaultparametersToControls")
    End Sub

    ''' <summary>
    ''' First resets every control to a baseline, then fills it from the given profile, so nothing
    ''' from the profile shown before is left over. The parameter hides the field of the same name;
    ''' the caller sets the field itself. The angle is written again after the rotation buttons are
    ''' set, because the preset handlers overwrite cboAngle when they change state.
    ''' </summary>
    Private Sub LoadSettingsFromParameters(ByVal localPDFWatermark As cWatermark)
        '10
        On Error GoTo L0
        '20
        cboFonts.Text = ""
        '30
        chkBold.Checked = False
        '40
        chkItalics.Checked = False
        '50
        tbTexts.Text = ""
        '60
        cboSize.Text = "20"
        '70
        cboOpacity.Text = "100"
        ' 100 is outside the 1 to 99 list filled in Load. The text box is always overwritten
        ' below, but the image box keeps 100 unless the profile is an image type.
        cboOpacityImage.Text = "100"
        '90
        tbImagePath.Text = ""
        '100
        cboAngle.Text = "-45"
        '103
        opt45.Checked = False
        '106
        opt45Minus.Checked = False
        '109
        optNoRotation.Checked = True
        '110
        optCustom.Checked = False

        '120
        cboFonts.Text = localPDFWatermark.FontName
        '130
        chkBold.Checked = localPDFWatermark.blnBold
        '140
        chkItalics.Checked = localPDFWatermark.blnItalics
        '150
        If localPDFWatermark.watermarkText IsNot Nothing Then
            '160
            tbTexts.Text = Join(localPDFWatermark.watermarkText, vbCrLf)
            '170
        End If
        '180
        cboSize.Text = localPDFWatermark.watermarkFontSize
        '190
        cboOpacity.Text = localPDFWatermark.watermarkFontOpacity
        ' Set before the rotation checks below, so they test the profile's angle and not the
        ' baseline "-45".
        cboAngle.Text = localPDFWatermark.watermarkRotation
        '250
        tbImagePath.Text = localPDFWatermark.WatermarkImagePath
        '260
        If tbImagePath.Text <> "" Then
            '262
            logo.ImageLocation = tbImagePath.Text
        Else
            ' Clears the preview so the image from the profile shown before doesn't stay visible.
            logo.ImageLocation = ""
            '261
        End If
        '270
        intFontColor = localPDFWatermark.intFontColor
        '280
        If localPDFWatermark.WatermarkType = enWatermarkType.Text Then
            '290
            optText.Checked = True
            '300
            panelText.Enabled = True
            '310
            panelImage.Enabled = False
            '320
        ElseIf localPDFWatermark.WatermarkType = enWatermarkType.Image Then
            '330
            optImage.Checked = True
            '340
            panelText.Enabled = False
            '350
            panelImage.Enabled = True
            '340
            cboOpacityImage.Text = localPDFWatermark.watermarkFontOpacity
            '370
        Else
            '380
            optNone.Checked = True
            '390
            panelText.Enabled = False
            '400
            panelImage.Enabled = False
            '410
        End If
        '420
        SetChosenColor()
        '430
        If cboAngle.Text = "45" Then
            '440
            opt45.Checked = True
            '450
        ElseIf cboAngle.Text = "-45" Then
            '460
            opt45Minus.Checked = True
            '470
        ElseIf cboAngle.Text = "" Or cboAngle.Text = "0" Then
            '480
            optNoRotation.Checked = True
            '490
        Else
            '500
            optCustom.Checked = True
            '510
        End If
        '515
        cboAngle.Text = localPDFWatermark.watermarkRotation
        '520
        Exit Sub
' Errors report with the line label, and the controls keep whatever was written before the
' failure.
L0:
        '540
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmWatermark.LoadSettingsFromParameters")
    End Sub

    ''' <summary>
    ''' Copies tbOpacity's number into the text box; cboOpacity_SelectedIndexChanged copies the
    ''' other way, so picking from either control keeps the two in step.
    ''' </summary>
    Private Sub tbOpacity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbOpacity.ValueChanged
        cboOpacity.Text = tbOpacity.Value
    End Sub

    ''' <summary>
    ''' Enables the image panel only while the image type is checked.
    ''' </summary>
    Private Sub optImage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optImage.CheckedChanged
        ' Runs for both checking and unchecking, so the panel is switched off again when another
        ' type is chosen.
        panelImage.Enabled = optImage.Checked
    End Sub

    ''' <summary>
    ''' Same pattern for the text panel, which holds the text, font and colour controls.
    ''' </summary>
    Private Sub optText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optText.CheckedChanged
        panelText.Enabled = optText.Checked
    End Sub

    ''' <summary>
    ''' FilterIndex counts from 1, so 3 selects the PNG entry. The path and preview change only when
    ''' the dialog returns OK and the file exists; cancelling keeps the current image.
    ''' </summary>
    Private Sub cbChooseImageFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbChooseImageFile.Click
        '10
        On Error GoTo L0
        '20
        OFD.Filter = "GIF Image (*.gif)|*.gif|JPEG Image (*.jpg)|*.jpg|PNG Image (*.png)|*.png|All Image Files|*.gif;*.jpg;*.png"
        '30
        OFD.FilterIndex = 3
        '40
        If OFD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            '50
            If My.Computer.FileSystem.FileExists(OFD.FileName) Then
                '60
                tbImagePath.Text = OFD.FileName
                ' ImageLocation makes the logo control load the preview from the chosen path.
                logo.ImageLocation = tbImagePath.Text
            End If
        End If
        '70
        Exit Sub
' Errors from the file dialog or from loading the preview are reported here.
L0:
        '80
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmWatermark.cbChooseImageFile_Click")
    End Sub

    ''' <summary>
    ''' Returns Cancel without building a new localPDFWatermark; profiles created, saved or removed
    ''' with the profile buttons were already written to disk.
    ''' </summary>
    Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub


    ''' <summary>
    ''' Typed keys for the size go through the shared numeric filter; cmdSave_Click still rejects ""
    ''' and "0".
    ''' </summary>
    Private Sub cboSize_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cboSize.KeyPress
        Call AllowOnlyNumericInTextBox(e.KeyChar)
    End Sub

    ''' <summary>
    ''' The same numeric filter applies to the text opacity box.
    ''' </summary>
    Private Sub cboOpacity_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cboOpacity.KeyPress
        Call AllowOnlyNumericInTextBox(e.KeyChar)
    End Sub

    ''' <summary>
    ''' Each colour button paints tlpColor with its own BackColor when it becomes checked.
    ''' Unchecking does nothing, so tlpColor shows the last checked colour; SetChosenColor relies on
    ''' this to preview the loaded colour.
    ''' </summary>
    Private Sub optBLACK_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optBLACK.CheckedChanged
        If optBLACK.Checked Then tlpColor.BackColor = optBLACK.BackColor
    End Sub

    Private Sub optBLUE_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optBLUE.CheckedChanged
        If optBLUE.Checked Then tlpColor.BackColor = optBLUE.BackColor
    End Sub

    Private Sub optCYAN_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optCYAN.CheckedChanged
        If optCYAN.Checked Then tlpColor.BackColor = optCYAN.BackColor
    End Sub

    Private Sub optDARK_GRAY_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optDARK_GRAY.CheckedChanged
        If optDARK_GRAY.Checked Then tlpColor.BackColor = optDARK_GRAY.BackColor
    End Sub

    Private Sub optGRAY_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optGRAY.CheckedChanged
        If optGRAY.Checked Then tlpColor.BackColor = optGRAY.BackColor
    End Sub

    Private Sub optGREEN_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optGREEN.CheckedChanged
        If optGREEN.Checked Then tlpColor.BackColor = optGREEN.BackColor
    End Sub

    Private Sub optLIGHT_GRAY_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optLIGHT_GRAY.CheckedChanged
        If optLIGHT_GRAY.Checked Then tlpColor.BackColor = optLIGHT_GRAY.BackColor
    End Sub

    Private Sub optMAGENTA_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optMAGENTA.CheckedChanged
        If optMAGENTA.Checked Then tlpColor.BackColor = optMAGENTA.BackColor
    End Sub

    Private Sub optORANGE_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optORANGE.CheckedChanged
        If optORANGE.Checked Then tlpColor.BackColor = optORANGE.BackColor
    End Sub

    Private Sub optPINK_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optPINK.CheckedChanged
        If optPINK.Checked Then tlpColor.BackColor = optPINK.BackColor
    End Sub

    Private Sub optRED_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optRED.CheckedChanged
        If optRED.Checked Then tlpColor.BackColor = optRED.BackColor
    End Sub

    Private Sub optWHITE_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optWHITE.CheckedChanged
        If optWHITE.Checked Then tlpColor.BackColor = optWHITE.BackColor
    End Sub

    Private Sub optYELLOW_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optYELLOW.CheckedChanged
        If optYELLOW.Checked Then tlpColor.BackColor = optYELLOW.BackColor
    End Sub

    ''' <summary>
    ''' Only a choice from the list raises this, and text typed into the box does not move
    ''' tbOpacity.
    ''' </summary>
    Private Sub cboOpacity_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboOpacity.SelectedIndexChanged
        ' Errors from the assignment below, such as a value the control refuses or text that is
        ' not a number, are skipped.
        On Error Resume Next
        tbOpacity.Value = cboOpacity.Text
        ' Clears the skipped error so no error number is left over after the handler.
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Disables both panels whenever optNone changes state, whether it was checked or unchecked.
    ''' </summary>
    Private Sub optNone_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optNone.CheckedChanged
        panelText.Enabled = False
        panelImage.Enabled = False
    End Sub

    ''' <summary>
    ''' Loads the chosen profile into localPDFWatermark and the controls. An empty name resets the
    ''' controls to the defaults and disables Save and Remove, since both act on the name in
    ''' cboTemplates. A non-empty name that dicList lacks changes no controls but still enables both
    ''' buttons. cbNew_Click and cbRemove_Click set cboTemplates.Text and may also end up here.
    ''' </summary>
    Private Sub cboTemplates_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboTemplates.SelectedIndexChanged
        '10
        On Error GoTo L0
        '20
        Dim strSetting As String = ""
        '30
        strSetting = cboTemplates.Text
        '51
        If objGlobalSettings.Watermarks.dicList.ContainsKey(strSetting) Then
            '80
            localPDFWatermark = objGlobalSettings.Watermarks.dicList(strSetting)
            ' localPDFWatermark now holds the stored entry, and the controls are refilled from it.
            LoadSettingsFromParameters(localPDFWatermark)
            '90
            lblWarning.Text = "'" & strSetting & "' loaded!"
            '125
        End If
        '140
        If Trim(strSetting) <> "" Then
            '150
            cbSaveTemplate.Enabled = True
            '160
            cbRemove.Enabled = True
            '170
        Else
            '180
            LoadDefaultparametersToControls()
            '190
            cbSaveTemplate.Enabled = False
            '200
            cbRemove.Enabled = False
            '210
        End If
        '220
        Exit Sub
' Errors report with the line label; the controls may hold a mix of the old and new profiles.
L0:
        '230
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmWatermark.cboTemplates_SelectedIndexChanged")
    End Sub

    ''' <summary>
    ''' InputBox returns "" on Cancel, which ends here without saving. The name is trimmed before it
    ''' is compared. The new profile takes the current control values.
    ''' </summary>
    Private Sub cbNew_Click(sender As System.Object, e As System.EventArgs) Handles cbNew.Click
        '10
        On Error GoTo L0
        '20
        Dim strSetting As String = ""
        '40
        strSetting = Trim(InputBox("Enter a name for the Profile", "New Profile", "Profile1"))
        '50
        If strSetting <> "" Then
            '70
            If objGlobalSettings.Watermarks.dicList.ContainsKey(strSetting) Then
                '80
                MsgBox("A Profile with the same name already exists!" & vbNewLine _
                       & "Please try with another name")
                '90
                Exit Sub
                '105
            End If
            '110
            SaveTemplateWatermark(strSetting)
            ' Refills the list so the new name is among its items before it is selected on the
            ' next line.
            objGlobalSettings.Watermarks.ToComboBox(cboTemplates, True)
            '140
            cboTemplates.Text = strSetting
            '120
            lblWarning.Text = "Profile Created!"
            '160
        End If
        '170
        Exit Sub
' Errors from the save or the refill land here after the profile may already be stored.
L0:
        '180
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmWatermark.cbNew_Click")
    End Sub

    ''' <summary>
    ''' Replaces the selected profile with the current control values. A name not in dicList,
    ''' including one typed into the box, is skipped without a message; new names are added through
    ''' cbNew_Click.
    ''' </summary>
    Private Sub cbSaveTemplate_Click(sender As System.Object, e As System.EventArgs) Handles cbSaveTemplate.Click
        '10
        On Error GoTo L0
        '20
        Dim strSetting As String = ""
        '40
        strSetting = cboTemplates.Text
        '60
        If objGlobalSettings.Watermarks.dicList.ContainsKey(strSetting) Then
            '80
            SaveTemplateWatermark(strSetting)
            '90
            lblWarning.Text = "Profile Saved!"
            '100
        End If
        '110
        Exit Sub
' Errors report under this handler's name.
L0:
        '120
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmWatermark.cbSaveTemplate_Click")
    End Sub

    ''' <summary>
    ''' Deletes the selected profile and saves the list, then clears any setting that still points
    ''' to that name: the global default profile and the remembered UI selection. Each of those is
    ''' written back only when it matched. The list is refilled and the box cleared even when the
    ''' name wasn't in dicList.
    ''' </summary>
    Private Sub cbRemove_Click(sender As System.Object, e As System.EventArgs) Handles cbRemove.Click
        '10
        On Error GoTo L0
        '20
        Dim strSetting As String = ""
        '40
        strSetting = cboTemplates.Text
        '60
        If objGlobalSettings.Watermarks.dicList.ContainsKey(strSetting) Then
            '70
            objGlobalSettings.Watermarks.dicList.Remove(strSetting)
            '80
            objGlobalSettings.SaveWatermarkTemplates()
            '90
        End If
        '100
        objGlobalSettings.Watermarks.ToComboBox(cboTemplates, True)
        '110
        cboTemplates.Text = ""
        '120
        If objGlobalSettings.DefaultTemplateWatermark = strSetting Then
            '130
            objGlobalSettings.DefaultTemplateWatermark = ""
            '140
            objGlobalSettings.WriteSettings()
            '150
        End If
        '160
        If objUISettings.SelectedTemplate_Watermark = strSetting Then
            '170
            objUISettings.SelectedTemplate_Watermark = ""
            '180
            objUISettings.SaveUITemplates()
            '190
        End If
        '200
        Exit Sub
' Errors here may leave dicList changed in memory or on disk while the default or UI selection
' still holds the old name.
L0:
        '210
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmWatermark.cbRemove_Click")
    End Sub

    ''' <summary>
    ''' Image-opacity copy of the tbOpacity handler: the number becomes the text of cboOpacityImage.
    ''' </summary>
    Private Sub tbOpacityImage_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbOpacityImage.ValueChanged
        cboOpacityImage.Text = tbOpacityImage.Value
    End Sub

    ''' <summary>
    ''' Mirrors cboOpacity_SelectedIndexChanged for the image controls, and the error handling below
    ''' works the same way.
    ''' </summary>
    Private Sub cboOpacityImage_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboOpacityImage.SelectedIndexChanged
        On Error Resume Next
        ' A value that can't be converted or that the control refuses is skipped by Resume Next.
        tbOpacityImage.Value = cboOpacityImage.Text
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Same numeric key filter as the other opacity and size boxes.
    ''' </summary>
    Private Sub cboOpacityImage_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cboOpacityImage.KeyPress
        Call AllowOnlyNumericInTextBox(e.KeyChar)
    End Sub

    ''' <summary>
    ''' Runs on both checking and unchecking, so cboAngle is set to "-45" in either case; the box is
    ''' hidden while this preset is checked.
    ''' </summary>
    Private Sub opt45Minus_CheckedChanged(sender As Object, e As EventArgs) Handles opt45Minus.CheckedChanged
        cboAngle.Text = "-45"
        cboAngle.Visible = Not opt45Minus.Checked
    End Sub

    ''' <summary>
    ''' Sets the angle to "0" whenever the button changes state, and hides cboAngle while no
    ''' rotation is chosen.
    ''' </summary>
    Private Sub optNoRotation_CheckedChanged(sender As Object, e As EventArgs) Handles optNoRotation.CheckedChanged
        cboAngle.Text = "0"
        cboAngle.Visible = Not optNoRotation.Checked
    End Sub


    ''' <summary>
    ''' Sets "45" whenever the button changes state, and hides cboAngle while this preset is
    ''' checked.
    ''' </summary>
    Private Sub opt45_CheckedChanged(sender As Object, e As EventArgs) Handles opt45.CheckedChanged
        cboAngle.Text = "45"
        cboAngle.Visible = Not opt45.Checked
    End Sub

    ''' <summary>
    ''' Only visibility changes here; the custom angle is whatever cboAngle holds, either typed or
    ''' picked from -180 to 180.
    ''' </summary>
    Private Sub optCustom_CheckedChanged(sender As Object, e As EventArgs) Handles optCustom.CheckedChanged
        cboAngle.Visible = optCustom.Checked
    End Sub

    ''' <summary>
    ''' This filter also lets the minus sign through, for negative angles such as "-30".
    ''' </summary>
    Private Sub cboAngle_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cboAngle.KeyPress
        Call AllowOnlyNumericAndMinusInTextBox(e.KeyChar)
    End Sub
#End Region
End Class
