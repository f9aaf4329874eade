' Fills the settings dialog from the shared objGlobalSettings object when the form loads, so each
' check box, option button, combo box and list shows the stored value. Integer flags become check
' states through CBool, so any nonzero value means checked. Each combo box is first given a fixed
' item list, and then a stored index or text picks its entry. The stored index is therefore a
' position in the list order written here. Any runtime error outside the date format step jumps to
' one handler, which reports it and leaves the rest of the form unloaded.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Footprint.Pst2Pdf.mDeriveNameFromOutlookItem.ENUM_MAIL_FIELD
Imports Footprint.Pst2Pdf.mDeriveNameFromOutlookItem.ENUM_APPOINTMENT_FIELD
Imports Footprint.Pst2Pdf.mDeriveNameFromOutlookItem.ENUM_TASK_FIELD
Partial Public Class fSettings
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Order matters throughout. Items must be added before SelectedIndex or SelectedItem is set,
	''' and the name-field and separator lists must be loaded before their stored names are matched.
	''' For example, an intEmailsPerPage of 2 selects 300, and an intPaperSize of 4 selects A4. A
	''' stored index of -1 leaves a combo box with no selection. An index at or past the item count
	''' makes SelectedIndex throw, which sends control to L0 and skips every later control, so
	''' reordering or removing list items changes what the saved settings mean.
	''' </summary>
	Private Sub fSettings_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
10:		On Error GoTo L0
20:		If objGlobalSettings.intEmailsListingInFolderView = 0 Then
30:			optAscending.Checked = True
40:		Else
50:			optDescending.Checked = True
60:		End If
70:		chkAllowColumnSorting.Checked = CBool(objGlobalSettings.intAllowColumnSorting)
80:		chkAllowReorderingDragDrop.Checked = CBool(objGlobalSettings.intAllowReorderingDragDrop)

90:		With cboEmailsPerPage
100:			.Items.Add(100)
110:			.Items.Add(200)
120:			.Items.Add(300)
130:			.Items.Add(400)
140:			.Items.Add(500)
150:			.Items.Add(600)
160:			.Items.Add(700)
170:			.Items.Add(800)
180:			.Items.Add(900)
190:			.Items.Add(1000)
200:			.Items.Add(2000)
210:			.Items.Add(3000)
220:			.Items.Add(4000)
230:			.Items.Add(5000)
240:		End With
250:		cboEmailsPerPage.SelectedIndex = objGlobalSettings.intEmailsPerPage

260:		chkUseShortenPrefix.Checked = CBool(objGlobalSettings.intUseShortenPrefix)
270:		chkIncludeBCC.Checked = CBool(objGlobalSettings.IncludeBCC)
280:		chkIncludeCC.Checked = CBool(objGlobalSettings.IncludeCC)

290:		chkDiscardMessageHeaders.Checked = CBool(objGlobalSettings.intDiscardMessageHeaders)

300:		chkOutputSubFolder.Checked = CBool(objGlobalSettings.intOutputToSubFolder)
310:		chkAddBookmark.Checked = CBool(objGlobalSettings.intAddBookmark)
320:		chkAddPagesCountInBookmark.Checked = CBool(objGlobalSettings.intAddPagesCountInBookmark)
330:		chkFlattenFormFields.Checked = CBool(objGlobalSettings.FlattenFormFields)
340:		chkEmbedAttachmentsInOriginalFormat.Checked = CBool(objGlobalSettings.intEmbedUnsupportedAttachmentsInOriginalFormat)
350:		If objGlobalSettings.intOverwritePdfOutput = 0 Then
360:			optOverwritePdf.Checked = True
370:		Else
			' The overwrite policy has three states. A value of 0 overwrites, 1 renames the
			' existing file as .bak, and any other value, such as 2 or -1, keeps the existing PDF.
			' This nested If carries no line label, so Erl reports 370 for an error raised here.
			If objGlobalSettings.intOverwritePdfOutput = 1 Then
380:				optRenameExistingFileAsBak.Checked = True
390:			Else
400:				optKeepExistingPdf.Checked = True
410:			End If
		End If

420:		chkExcelPrintHeadings.Checked = CBool(objGlobalSettings.intExcelPrintHeadings)
430:		chkExcelPrintGridlines.Checked = CBool(objGlobalSettings.intExcelPrintGridlines)
440:		chkExcelCenterHorizontally.Checked = CBool(objGlobalSettings.intExcelCenterHorizontally)
450:		chkExcelCenterVertically.Checked = CBool(objGlobalSettings.intExcelCenterVertically)

460:		chkOverwritePageSetup.Checked = CBool(objGlobalSettings.intOverwritePageSetup)
470:		With cboPaperSize
480:			.Items.Add("Letter")
490:			.Items.Add("Legal")
500:			.Items.Add("A2")
510:			.Items.Add("A3")
520:			.Items.Add("A4")
530:			.Items.Add("A5")
540:			.Items.Add("A6")
550:			.Items.Add("B4")
560:			.Items.Add("B5")
570:			.Items.Add("Tabloid - 11x17")
580:			.Items.Add("")
590:		End With
600:		cboPaperSize.SelectedIndex = objGlobalSettings.intPaperSize
610:		If objGlobalSettings.intPaperOrientation = 0 Then
620:			optOrientationPortrait.Checked = True
630:		Else
640:			optOrientationLandscape.Checked = True
650:		End If
660:		cboPaperSize.Enabled = chkOverwritePageSetup.Checked
670:		optOrientationPortrait.Enabled = chkOverwritePageSetup.Checked
680:		optOrientationLandscape.Enabled = chkOverwritePageSetup.Checked
690:		chkAddPageNumber.Checked = CBool(objGlobalSettings.intAddPageNumber)
700:		Select Case objGlobalSettings.intPageNumberLocation
			' The stored location maps 0 to 5 onto top left, top center, top right, bottom left,
			' bottom center and bottom right. A value outside that range checks none of these six
			' options and raises no error. The later direct call to
			' chkAddPageNumber_CheckedChanged passes Nothing for sender and e, so that handler
			' must not use its arguments. The call is needed because setting Checked to the value
			' it already has does not raise CheckedChanged, and without it the handler would not
			' run on load.
			Case 0
710:				optTopLeft.Checked = True
720:			Case 1
730:				optTopCenter.Checked = True
740:			Case 2
750:				optTopRight.Checked = True
760:			Case 3
770:				optBottomLeft.Checked = True
780:			Case 4
790:				optBottomCenter.Checked = True
800:			Case 5
810:				optBottomRight.Checked = True
820:		End Select
830:		chkAddTitleCaption.Checked = CBool(objGlobalSettings.intAddTitleCaption)
840:		tbTitleCaption.Text = objGlobalSettings.strTitleCaption
850:		If objGlobalSettings.intTitleCaptionLocation = 0 Then
860:			optTitleCaptionHeader.Checked = True
870:		Else
880:			optTitleCaptionFooter.Checked = True
890:		End If

900:		chkAddPageNumber_CheckedChanged(Nothing, Nothing)
910:		chkPrintFileNameInHeader.Checked = CBool(objGlobalSettings.intPrintFileNameInHeader)
920:		If objGlobalSettings.intPrintFileNameLocation = 0 Then
930:			optFileNameTop.Checked = True
940:		Else
950:			optFileNameBottom.Checked = True
960:		End If
970:		chkAddTitleCaption_CheckedChanged(Nothing, Nothing)
980:		chkPrintFileNameInHeader_CheckedChanged(Nothing, Nothing)
990:		With cboPDFA
1000:			.Items.Add("None")
1010:			.Items.Add("PDF/A-1a")
1020:			.Items.Add("PDF/A-2a")
1030:			.Items.Add("PDF/A-3a")
1040:			.Items.Add("PDF/A-1b")
1050:			.Items.Add("PDF/A-2b")
1060:			.Items.Add("PDF/A-3b")
1070:			.Items.Add("PDF/A-2u")
1080:			.Items.Add("PDF/A-3u")
1090:		End With
1100:		cboPDFA.SelectedIndex = objGlobalSettings.intPdfConformanceLevel

1110:		LoadComboMailFields(cboMail1)
1120:		LoadComboMailFields(cboMail2)
1130:		LoadComboMailFields(cboMail3)
1140:		LoadComboMailFields(cboMail4)
1150:		LoadComboMailFields(cboMail5)

1160:		LoadComboAppointmentFields(cboAppointment1)
1170:		LoadComboAppointmentFields(cboAppointment2)
1180:		LoadComboAppointmentFields(cboAppointment3)
1190:		LoadComboAppointmentFields(cboAppointment4)
1200:		LoadComboAppointmentFields(cboAppointment5)

1210:		LoadComboTaskFields(cboTask1)
1220:		LoadComboTaskFields(cboTask2)
1230:		LoadComboTaskFields(cboTask3)
1240:		LoadComboTaskFields(cboTask4)
1250:		LoadComboTaskFields(cboTask5)

1260:		LoadComboSeparator(cboSeparatorMail)
1270:		LoadComboSeparator(cboSeparatorMail2)
1280:		LoadComboSeparator(cboSeparatorMail3)
1290:		LoadComboSeparator(cboSeparatorMail4)

1300:		LoadComboSeparator(cboSeparatorAppointment)
1310:		LoadComboSeparator(cboSeparatorAppointment2)
1320:		LoadComboSeparator(cboSeparatorAppointment3)
1330:		LoadComboSeparator(cboSeparatorAppointment4)

1340:		LoadComboSeparator(cboSeparatorTask)
1350:		LoadComboSeparator(cboSeparatorTask2)
1360:		LoadComboSeparator(cboSeparatorTask3)
1370:		LoadComboSeparator(cboSeparatorTask4)

1380:		cboMail1.SelectedItem = objGlobalSettings.strDefaultNameMail1
1390:		cboMail2.SelectedItem = objGlobalSettings.strDefaultNameMail2
1400:		cboMail3.SelectedItem = objGlobalSettings.strDefaultNameMail3
1410:		cboMail4.SelectedItem = objGlobalSettings.strDefaultNameMail4
1420:		cboMail5.SelectedItem = objGlobalSettings.strDefaultNameMail5

1430:		cboSeparatorMail.SelectedItem = objGlobalSettings.strDefaultNameSeparatorMail
1440:		cboSeparatorMail2.SelectedItem = objGlobalSettings.strDefaultNameSeparatorMail2
1450:		cboSeparatorMail3.SelectedItem = objGlobalSettings.strDefaultNameSeparatorMail3
1460:		cboSeparatorMail4.SelectedItem = objGlobalSettings.strDefaultNameSeparatorMail4

1470:		cboAppointment1.SelectedItem = objGlobalSettings.strDefaultNameAppointment1
1480:		cboAppointment2.SelectedItem = objGlobalSettings.strDefaultNameAppointment2
1490:		cboAppointment3.SelectedItem = objGlobalSettings.strDefaultNameAppointment3
1500:		cboAppointment4.SelectedItem = objGlobalSettings.strDefaultNameAppointment4
1510:		cboAppointment5.SelectedItem = objGlobalSettings.strDefaultNameAppointment5

1520:		cboSeparatorAppointment.SelectedItem = objGlobalSettings.strDefaultNameSeparatorAppointment
1530:		cboSeparatorAppointment2.SelectedItem = objGlobalSettings.strDefaultNameSeparatorAppointment2
1540:		cboSeparatorAppointment3.SelectedItem = objGlobalSettings.strDefaultNameSeparatorAppointment3
1550:		cboSeparatorAppointment4.SelectedItem = objGlobalSettings.strDefaultNameSeparatorAppointment4

1560:		cboTask1.SelectedItem = objGlobalSettings.strDefaultNameTask1
1570:		cboTask2.SelectedItem = objGlobalSettings.strDefaultNameTask2
1580:		cboTask3.SelectedItem = objGlobalSettings.strDefaultNameTask3
1590:		cboTask4.SelectedItem = objGlobalSettings.strDefaultNameTask4
1600:		cboTask5.SelectedItem = objGlobalSettings.strDefaultNameTask5

1610:		cboSeparatorTask.SelectedItem = objGlobalSettings.strDefaultNameSeparatorTask
1620:		cboSeparatorTask2.SelectedItem = objGlobalSettings.strDefaultNameSeparatorTask2
1630:		cboSeparatorTask3.SelectedItem = objGlobalSettings.strDefaultNameSeparatorTask3
1640:		cboSeparatorTask4.SelectedItem = objGlobalSettings.strDefaultNameSeparatorTask4
1650:		objGlobalSettings.Extensions.ToListBox(lbExtensions)
1660:		chkEmbedExemptedAttachmentsToPdf.Checked = CBool(objGlobalSettings.intEmbedExemptedAttachmentsToPdf)

1670:		With cboDateFormat
1680:			.Items.Add("")
1690:			.Items.Add("yyyyMMdd.HHmmss")
1700:			.Items.Add("yyyyMMdd_HHmmss")
1710:			.Items.Add("yyyyMMdd-HHmmss")
1720:			.Items.Add("yyyy.MM.dd.HH.mm.ss")
1730:			.Items.Add("yyyy_MM_dd_HH_mm_ss")
1740:			.Items.Add("yyyy-MM-dd-HH-mm-ss")
1750:			.Items.Add("MM.dd.yyyy.HH.mm.ss")
1760:			.Items.Add("MM_dd_yyyy_HH_mm_ss")
1770:			.Items.Add("MM-dd-yyyy-HH-mm-ss")
1780:			.Items.Add("dd.MM.yyyy.HH.mm.ss")
1790:			.Items.Add("dd_MM_yyyy_HH_mm_ss")
1800:			.Items.Add("dd-MM-yyyy-HH-mm-ss")
1810:			.Items.Add("yyyyMMdd")
1820:			.Items.Add("yyyy.MM.dd")
1830:			.Items.Add("yyyy_MM_dd")
1840:			.Items.Add("yyyy-MM-dd")
1850:			.Items.Add("MM.dd.yyyy")
1860:			.Items.Add("MM_dd_yyyy")
1870:			.Items.Add("MM-dd-yyyy")
1880:			.Items.Add("dd.MM.yyyy")
1890:			.Items.Add("dd_MM_yyyy")
1900:			.Items.Add("dd-MM-yyyy")
1910:			.Items.Add("yyyyMMddHHmm")            '23
1920:		End With

1930:		On Error Resume Next

1940:		cboDateFormat.SelectedItem = objGlobalSettings.DateFormatToUse
1950:		Err.Clear()

1960:		On Error GoTo L0

1970:		If objGlobalSettings.intEncryptedPdfPolicy = 0 Then
1980:			optEncryptedPdfPromptPassword.Checked = True
1990:		Else
			' The encrypted PDF policy follows the same three-way mapping as the overwrite policy.
			' A value of 0 prompts for a password, 1 embeds the file as an attachment, and any
			' other value ignores it. This unlabeled line is reported as 1990 by Erl.
			If objGlobalSettings.intEncryptedPdfPolicy = 1 Then
2000:				optEncryptedPdfEmbedAsAttachments.Checked = True
2010:			Else
2020:				optEncryptedPdfIgnore.Checked = True
2030:			End If
		End If
2040:		LoadTemplatesToComboBox(False)
2050:		chkAdvancedEncryptionSettings.Checked = CBool(objGlobalSettings.intApplyAdvancedEncryptionSettings)
2060:		Select Case objGlobalSettings.intEncryptionAlgorithm
			' Unlike the page number location, an unknown algorithm value never leaves the group
			' blank. Case Else falls back to AES 128, the same choice as value 2, so a stored
			' value of 7 shows AES 128. After the algorithm and the four encrypt-scope options are
			' set, chkAdvancedEncryptionSettings_CheckedChanged runs explicitly with Nothing
			' arguments, for the same reason as the other handler calls. The image DPI box is
			' enabled straight from its check box rather than through a handler, as the paper size
			' and orientation controls are.
			Case 0
2070:				optRC4_40.Checked = True
2080:			Case 1
2090:				optRC4_128.Checked = True
2100:			Case 2
2110:				optAES_128.Checked = True
2120:			Case 3
2130:				optAES_256.Checked = True
2140:			Case Else
2150:				optAES_128.Checked = True
2160:		End Select
2170:		optEncryptAll.Checked = CBool(objGlobalSettings.intEncryptAll)
2180:		optEncryptContent.Checked = CBool(objGlobalSettings.intEncryptContent)
2190:		optEncryptMetadata.Checked = CBool(objGlobalSettings.intEncryptMetadata)
2200:		optEncryptEmbeddedFiles.Checked = CBool(objGlobalSettings.intEncryptEmbeddedFiles)
2210:		chkAdvancedEncryptionSettings_CheckedChanged(Nothing, Nothing)

2220:		With cboImageDPI
2230:			.Items.Add("96 dpi (Good quality for smaller file sizes)")
2240:			.Items.Add("150 dpi (Good quality for web pages and projectors)")
2250:			.Items.Add("220 dpi (Good quality for most printers and displays)")
2260:			.Items.Add("330 dpi (Good quality for HD displays)")
2270:		End With
2280:		chkEnableImageDpi.Checked = CBool(objGlobalSettings.intEnableImageDpi)
2290:		cboImageDPI.SelectedIndex = objGlobalSettings.intImageDPI
2300:		cboImageDPI.Enabled = chkEnableImageDpi.Checked

2310:		tabMain.SelectedIndex = intTab
2320:		Exit Sub
' Control reaches this label from any error after On Error GoTo L0 is active. Errors in the date
' format assignment are excluded, because Resume Next is in force there and Err.Clear discards
' them. Erl passes the last numbered label executed, such as 250 for a bad emails-per-page index,
' together with the error text, the error number and a fixed location name. After reporting, the
' Sub ends, so controls after the failing step keep their designer defaults and the tab selection
' is not applied.
L0:
2330:		subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fSettings.Form_Load")

	End Sub

End Class
