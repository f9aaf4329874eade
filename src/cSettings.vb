' Holds user options as public fields and persists them to the registry through
' WriteSettingToRegistry and ReadSettingFromRegistry, with ReadSettings loading the fields and
' WriteSettings storing them back. The two methods must use the same value name for each field,
' including the names that differ from their fields, such as "OutputToSubFolder", "PaperSize",
' "Orientation", "intAddFooterCaption" and "AttachmentExtensions". The watermark, security and
' Bates template collections are turned into text with ToText and rebuilt with FromText, and each
' can also be saved on its own by its Save method. License XML is kept decrypted in memory and
' written encrypted under "linfo" by WriteRegLicense. Every method carries numbered labels so the
' global error handler gets the last label passed, through Erl, together with the method name.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32

Public Class cSettings
    Public intEmailsListingInFolderView As Integer

    Public intAllowColumnSorting As Integer
    Public intAllowReorderingDragDrop As Integer
    Public intEmailsPerPage As Integer

    Public intUseShortenPrefix As Integer
    Public intDiscardMessageHeaders As Integer

    Public IncludeCC As Integer
    Public IncludeBCC As Integer

    Public intOutputToSubFolder As Integer
    ''' <summary>
    ''' Field initializers like this one only hold until ReadSettings runs, which replaces the value
    ''' with the stored text or with the fallback "1".
    ''' </summary>
    Public intAddBookmark As Integer = 1
    Public intAddPagesCountInBookmark As Integer
    Public FlattenFormFields As Integer

    Public intEmbedUnsupportedAttachmentsInOriginalFormat As Integer

    ''' <summary>
    ''' Starts at 1, but ReadSettings falls back to "2" when nothing is stored, so after a read
    ''' against an empty registry this field holds 2, not 1.
    ''' </summary>
    Public intOverwritePdfOutput As Integer = 1

    Public intExcelPrintHeadings As Integer
    Public intExcelPrintGridlines As Integer
    Public intExcelCenterHorizontally As Integer
    Public intExcelCenterVertically As Integer
    Public intOverwritePageSetup As Integer
    Public intPaperSize As Integer
    Public intPaperOrientation As Integer

    Public intAddPageNumber As Integer = 0
    Public intPageNumberLocation As Integer = 0

    ''' <summary>
    ''' The flag persists under the value name "intAddFooterCaption", not under its own field name;
    ''' strTitleCaption and the location use their field names.
    ''' </summary>
    Public intAddTitleCaption As Integer = 0
    Public strTitleCaption As String
    Public intTitleCaptionLocation As Integer = 0

    Public intPrintFileNameInHeader As Integer = 0
    Public intPrintFileNameLocation As Integer = 0

    Public intPdfConformanceLevel As Integer

    'Default Filename Settings
    Public strDefaultNameMail1 As String
    ''' <summary>
    ''' Mail, appointment and task each get five name-part fields and four separator fields, all
    ''' persisted under value names identical to the field names.
    ''' </summary>
    Public strDefaultNameMail2 As String
    Public strDefaultNameMail3 As String
    Public strDefaultNameMail4 As String
    Public strDefaultNameMail5 As String
    Public strDefaultNameSeparatorMail As String
    Public strDefaultNameSeparatorMail2 As String
    Public strDefaultNameSeparatorMail3 As String
    Public strDefaultNameSeparatorMail4 As String
    Public strDefaultNameAppointment1 As String
    Public strDefaultNameAppointment2 As String
    Public strDefaultNameAppointment3 As String
    Public strDefaultNameAppointment4 As String
    Public strDefaultNameAppointment5 As String
    Public strDefaultNameSeparatorAppointment As String
    Public strDefaultNameSeparatorAppointment2 As String
    Public strDefaultNameSeparatorAppointment3 As String
    Public strDefaultNameSeparatorAppointment4 As String
    Public strDefaultNameTask1 As String
    Public strDefaultNameTask2 As String
    Public strDefaultNameTask3 As String
    Public strDefaultNameTask4 As String
    Public strDefaultNameTask5 As String
    Public strDefaultNameSeparatorTask As String
    Public strDefaultNameSeparatorTask2 As String
    Public strDefaultNameSeparatorTask3 As String
    Public strDefaultNameSeparatorTask4 As String
    ''' <summary>
    ''' Trimmed both when written and when read, so leading or trailing spaces never survive a round
    ''' trip.
    ''' </summary>
    Public DateFormatToUse As String

    Public intEncryptedPdfPolicy As Integer
    ''' <summary>
    ''' Created once with the instance; ReadSettings feeds the existing object comma-split text
    ''' rather than replacing it, and WriteSettings joins it with commas under
    ''' "AttachmentExtensions".
    ''' </summary>
    Public Extensions As cSingleList = New cSingleList

    Public intEmbedExemptedAttachmentsToPdf As Integer

    Public DefaultTemplateWatermark As String
    Public DefaultTemplateSecurity As String

    Public intApplyAdvancedEncryptionSettings As Integer
    Public intEncryptionAlgorithm As Integer
    Public intEncryptAll As Integer
    Public intEncryptContent As Integer
    Public intEncryptMetadata As Integer
    Public intEncryptEmbeddedFiles As Integer

    Public DefaultTemplateBates As String

    Public intEnableImageDpi As Integer
    Public intImageDPI As Integer

    ''' <summary>
    ''' Holds the decrypted text; only the encrypted form produced by fncEncrypt goes to the
    ''' registry.
    ''' </summary>
    Public strLicenseXML As String
    ''' <summary>
    ''' ReadSettings replaces these three objects with fresh instances, so a reference another
    ''' object took before a read keeps pointing to the old collection.
    ''' </summary>
    Public Watermarks As New cWatermarks
    Public Securitys As New cSecuritys
    Public Bates As New cBates

    ''' <summary>
    ''' Sets the in-memory license first and then writes fncEncrypt's result under the root value
    ''' "linfo"; ReadSettings reverses this with fncDecrypt.
    ''' </summary>
    Public Sub WriteRegLicense(strXML As String)
10:
        ' Under Resume Next a failure in encryption or in the write is skipped and then cleared,
        ' so the caller sees no error and strLicenseXML still holds the new text even if nothing
        ' was stored.
        On Error Resume Next
20:
        strLicenseXML = strXML
        WriteSettingToRegistry("", "linfo", fncEncrypt(strXML))
40:
        Err.Clear()
50:
        Return
60:
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "WriteRegLicense")

    End Sub
    ''' <summary>
    ''' Writes only the watermark templates, to the "Watermark" section under the name "Watermarks",
    ''' the same section and name ReadSettings loads them from.
    ''' </summary>
    Public Sub SaveWatermarkTemplates()

        On Error GoTo ErrorHandler

        WriteSettingToRegistry("Watermark", "Watermarks", Watermarks.ToText)
50:
        ' Return keeps the success path from running into the handler code below it.
        Return
ErrorHandler:
60:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSettings.SaveWatermarkTemplates")
    End Sub
    ''' <summary>
    ''' Same pattern as the watermark save, using the "Security" section and the name "Securitys"
    ''' that ReadSettings reads back.
    ''' </summary>
    Public Sub SaveSecurityTemplates()

        On Error GoTo ErrorHandler

        WriteSettingToRegistry("Security", "Securitys", Securitys.ToText)
50:
        Return
ErrorHandler:
60:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSettings.SaveSecurityTemplates")
    End Sub
    ''' <summary>
    ''' Same pattern again, with "Bates" as both section and value name, matching ReadSettings.
    ''' </summary>
    Public Sub SaveBatesTemplates()

        On Error GoTo ErrorHandler

        WriteSettingToRegistry("Bates", "Bates", Bates.ToText)
50:
        Return
ErrorHandler:
60:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSettings.SaveBatesTemplates")
    End Sub
    ''' <summary>
    ''' Writes each field under the root section (""); it does not write strLicenseXML, which only
    ''' WriteRegLicense stores.
    ''' </summary>
    Public Sub WriteSettings()

10:
        ' The first failing write jumps to the handler and skips every later write, so the
        ' registry can end up holding new values for earlier fields and old values for the rest.
        On Error GoTo ErrorHandler

        WriteSettingToRegistry("", "intAllowColumnSorting", intAllowColumnSorting)
        WriteSettingToRegistry("", "intAllowReorderingDragDrop", intAllowReorderingDragDrop)
        WriteSettingToRegistry("", "intEmailsPerPage", intEmailsPerPage)

        WriteSettingToRegistry("", "intEmailsListingInFolderView", intEmailsListingInFolderView)

        WriteSettingToRegistry("", "intUseShortenPrefix", intUseShortenPrefix)
60:
        WriteSettingToRegistry("", "intDiscardMessageHeaders", intDiscardMessageHeaders)

70:
        WriteSettingToRegistry("", "IncludeCC", IncludeCC)
80:
        WriteSettingToRegistry("", "IncludeBCC", IncludeBCC)

90:
        WriteSettingToRegistry("", "Watermarks", Watermarks.ToText)
100:
        WriteSettingToRegistry("", "Securitys", Securitys.ToText)
110:
        WriteSettingToRegistry("", "Bates", Bates.ToText)

120:
        ' Stored without the int prefix; ReadSettings must read the same name "OutputToSubFolder"
        ' or the value is lost on reload.
        WriteSettingToRegistry("", "OutputToSubFolder", intOutputToSubFolder)
140:
        WriteSettingToRegistry("", "intAddBookmark", intAddBookmark)
150:
        WriteSettingToRegistry("", "intAddPagesCountInBookmark", intAddPagesCountInBookmark)
160:
        WriteSettingToRegistry("", "FlattenFormFields", FlattenFormFields)
170:
        WriteSettingToRegistry("", "intEmbedUnsupportedAttachmentsInOriginalFormat", intEmbedUnsupportedAttachmentsInOriginalFormat)

180:
        WriteSettingToRegistry("", "intOverwritePdfOutput", intOverwritePdfOutput)

190:
        WriteSettingToRegistry("", "intExcelPrintHeadings", intExcelPrintHeadings)
200:
        WriteSettingToRegistry("", "intExcelPrintGridlines", intExcelPrintGridlines)
210:
        WriteSettingToRegistry("", "intExcelCenterHorizontally", intExcelCenterHorizontally)
220:
        WriteSettingToRegistry("", "intExcelCenterVertically", intExcelCenterVertically)
230:
        WriteSettingToRegistry("", "intOverwritePageSetup", intOverwritePageSetup)
240:
        ' Paper size and orientation use the short names "PaperSize" and "Orientation", which
        ' ReadSettings reads back the same way.
        WriteSettingToRegistry("", "PaperSize", intPaperSize)
250:
        WriteSettingToRegistry("", "Orientation", intPaperOrientation)
260:
        WriteSettingToRegistry("", "intAddPageNumber", intAddPageNumber)
270:
        WriteSettingToRegistry("", "intPageNumberLocation", intPageNumberLocation)
280:
        ' The field intAddTitleCaption is written under "intAddFooterCaption", and ReadSettings
        ' reads that same name.
        WriteSettingToRegistry("", "intAddFooterCaption", intAddTitleCaption)
290:
        WriteSettingToRegistry("", "strTitleCaption", strTitleCaption)
300:
        WriteSettingToRegistry("", "intTitleCaptionLocation", intTitleCaptionLocation)

310:
        WriteSettingToRegistry("", "intPrintFileNameInHeader", intPrintFileNameInHeader)
320:
        WriteSettingToRegistry("", "intPrintFileNameLocation", intPrintFileNameLocation)
330:
        WriteSettingToRegistry("", "intPdfConformanceLevel", intPdfConformanceLevel)
340:
        WriteSettingToRegistry("", "strDefaultNameMail1", strDefaultNameMail1)
350:
        WriteSettingToRegistry("", "strDefaultNameMail2", strDefaultNameMail2)
360:
        WriteSettingToRegistry("", "strDefaultNameMail3", strDefaultNameMail3)
370:
        WriteSettingToRegistry("", "strDefaultNameMail4", strDefaultNameMail4)
380:
        WriteSettingToRegistry("", "strDefaultNameMail5", strDefaultNameMail5)

390:
        WriteSettingToRegistry("", "strDefaultNameSeparatorMail", strDefaultNameSeparatorMail)
400:
        WriteSettingToRegistry("", "strDefaultNameSeparatorMail2", strDefaultNameSeparatorMail2)
410:
        WriteSettingToRegistry("", "strDefaultNameSeparatorMail3", strDefaultNameSeparatorMail3)
420:
        WriteSettingToRegistry("", "strDefaultNameSeparatorMail4", strDefaultNameSeparatorMail4)

        'Appointments
430:
        WriteSettingToRegistry("", "strDefaultNameAppointment1", strDefaultNameAppointment1)
440:
        WriteSettingToRegistry("", "strDefaultNameAppointment2", strDefaultNameAppointment2)
450:
        WriteSettingToRegistry("", "strDefaultNameAppointment3", strDefaultNameAppointment3)
460:
        WriteSettingToRegistry("", "strDefaultNameAppointment4", strDefaultNameAppointment4)
470:
        WriteSettingToRegistry("", "strDefaultNameAppointment5", strDefaultNameAppointment5)

480:
        WriteSettingToRegistry("", "strDefaultNameSeparatorAppointment", strDefaultNameSeparatorAppointment)
490:
        WriteSettingToRegistry("", "strDefaultNameSeparatorAppointment2", strDefaultNameSeparatorAppointment2)
500:
        WriteSettingToRegistry("", "strDefaultNameSeparatorAppointment3", strDefaultNameSeparatorAppointment3)
510:
        WriteSettingToRegistry("", "strDefaultNameSeparatorAppointment4", strDefaultNameSeparatorAppointment4)

520:
        WriteSettingToRegistry("", "strDefaultNameTask1", strDefaultNameTask1)
530:
        WriteSettingToRegistry("", "strDefaultNameTask2", strDefaultNameTask2)
540:
        WriteSettingToRegistry("", "strDefaultNameTask3", strDefaultNameTask3)
550:
        WriteSettingToRegistry("", "strDefaultNameTask4", strDefaultNameTask4)
560:
        WriteSettingToRegistry("", "strDefaultNameTask5", strDefaultNameTask5)

570:
        WriteSettingToRegistry("", "strDefaultNameSeparatorTask", strDefaultNameSeparatorTask)
580:
        WriteSettingToRegistry("", "strDefaultNameSeparatorTask2", strDefaultNameSeparatorTask2)
590:
        WriteSettingToRegistry("", "strDefaultNameSeparatorTask3", strDefaultNameSeparatorTask3)
600:
        WriteSettingToRegistry("", "strDefaultNameSeparatorTask4", strDefaultNameSeparatorTask4)


610:
        ' Trim here and in ReadSettings means a format entered with spaces around it is stored and
        ' reloaded without them.
        WriteSettingToRegistry("", "DateFormatToUse", Trim(DateFormatToUse))
620:
        WriteSettingToRegistry("", "intEncryptedPdfPolicy", intEncryptedPdfPolicy)

630:
        ' Extensions are joined with commas and split on commas when read, so an entry containing
        ' a comma would come back as two entries.
        WriteSettingToRegistry("", "AttachmentExtensions", Extensions.ToStringValues(","))
640:
        WriteSettingToRegistry("", "intEmbedExemptedAttachmentsToPdf", intEmbedExemptedAttachmentsToPdf)

650:

660:

670:
        WriteSettingToRegistry("", "DefaultTemplateWatermark", DefaultTemplateWatermark)
680:
        WriteSettingToRegistry("", "DefaultTemplateSecurity", DefaultTemplateSecurity)
690:
        WriteSettingToRegistry("", "intApplyAdvancedEncryptionSettings", intApplyAdvancedEncryptionSettings)
700:
        WriteSettingToRegistry("", "intEncryptionAlgorithm", intEncryptionAlgorithm)
710:
        WriteSettingToRegistry("", "intEncryptAll", intEncryptAll)
720:
        WriteSettingToRegistry("", "intEncryptContent", intEncryptContent)
730:
        WriteSettingToRegistry("", "intEncryptMetadata", intEncryptMetadata)
740:
        WriteSettingToRegistry("", "intEncryptEmbeddedFiles", intEncryptEmbeddedFiles)

750:
        WriteSettingToRegistry("", "DefaultTemplateBates", DefaultTemplateBates)

760:
        WriteSettingToRegistry("", "intImageDPI", intImageDPI)
770:
        WriteSettingToRegistry("", "intEnableImageDpi", intEnableImageDpi)
780:
        ' Return keeps the success path from running into the handler.
        Return
ErrorHandler:
790:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "WriteSettings")

    End Sub
    ''' <summary>
    ''' Loads each field from the registry, the third argument giving the fallback text; until this
    ''' runs, fields hold only their initializers or default values.
    ''' </summary>
    Public Sub ReadSettings()

10:
        ' An error, such as stored text that cannot convert to Integer, jumps to the handler and
        ' leaves every later field with the value it had before the call.
        On Error GoTo ErrorHandler

20:
        ' A new collection is created before FromText so a repeated read does not add to templates
        ' loaded earlier.
        Watermarks = New cWatermarks
30:
        ' The pipe-delimited fallback text gives a single starting template when the "Watermark"
        ' section holds nothing.
        Watermarks.FromText(ReadSettingFromRegistry("Watermark", "Watermarks", "Sample|2||SAMPLE|Helvetica|-1|0|80|0|-45|20"))


40:
        Securitys = New cSecuritys
50:
        ' Same rebuild pattern for the security templates, read from the "Security" section with
        ' their own pipe-delimited fallback.
        Securitys.FromText(ReadSettingFromRegistry("Security", "Securitys", "Sample|-1|123|0||-1|-1|-1|-1|-1|-1|-1|-1"))

60:
        Bates = New cBates
70:
        ' Same rebuild pattern for the Bates templates, read from the "Bates" section.
        Bates.FromText(ReadSettingFromRegistry("Bates", "Bates", "Sample|4|1|COMPANY_|_FILE|Helvetica|10|0|1"))

        ' With Option Strict Off the read value converts implicitly to Integer, so stored "1"
        ' gives 1; a failure on these unlabelled lines reports label 70 through Erl.
        intAllowColumnSorting = ReadSettingFromRegistry("", "intAllowColumnSorting", "1")
        intAllowReorderingDragDrop = ReadSettingFromRegistry("", "intAllowReorderingDragDrop", "1")

        ' Falls back to 2 when nothing is stored.
        intEmailsPerPage = ReadSettingFromRegistry("", "intEmailsPerPage", "2")

        intEmailsListingInFolderView = ReadSettingFromRegistry("", "intEmailsListingInFolderView", "1")

        intUseShortenPrefix = ReadSettingFromRegistry("", "intUseShortenPrefix", "1")

120:
        intDiscardMessageHeaders = ReadSettingFromRegistry("", "intDiscardMessageHeaders", "0")

130:
        IncludeCC = ReadSettingFromRegistry("", "IncludeCC", "1")
140:
        IncludeBCC = ReadSettingFromRegistry("", "IncludeBCC", "1")

        intOutputToSubFolder = ReadSettingFromRegistry("", "OutputToSubFolder", "0")

160:
        ' Reading "1" as the fallback keeps the same value as the field initializer when nothing
        ' is stored.
        intAddBookmark = ReadSettingFromRegistry("", "intAddBookmark", "1")
170:

        intAddPagesCountInBookmark = ReadSettingFromRegistry("", "intAddPagesCountInBookmark", "1")
180:
        FlattenFormFields = ReadSettingFromRegistry("", "FlattenFormFields", "1")
190:
        intEmbedUnsupportedAttachmentsInOriginalFormat = ReadSettingFromRegistry("", "intEmbedUnsupportedAttachmentsInOriginalFormat", "1")
        ' Fallback "2" overrides the field initializer of 1 whenever the value has never been
        ' written.
        intOverwritePdfOutput = ReadSettingFromRegistry("", "intOverwritePdfOutput", "2")
200:
        intExcelPrintHeadings = ReadSettingFromRegistry("", "intExcelPrintHeadings", "1")
210:
        intExcelPrintGridlines = ReadSettingFromRegistry("", "intExcelPrintGridlines", "1")
220:
        intExcelCenterHorizontally = ReadSettingFromRegistry("", "intExcelCenterHorizontally", "1")
230:
        intExcelCenterVertically = ReadSettingFromRegistry("", "intExcelCenterVertically", "1")
        intOverwritePageSetup = ReadSettingFromRegistry("", "intOverwritePageSetup", "0")
240:
        ' Reads the short names written by WriteSettings, "PaperSize" here and "Orientation"
        ' below.
        intPaperSize = ReadSettingFromRegistry("", "PaperSize", "0")
250:
        intPaperOrientation = ReadSettingFromRegistry("", "Orientation", "0")
260:
        intAddPageNumber = ReadSettingFromRegistry("", "intAddPageNumber", "0")
270:
        intPageNumberLocation = ReadSettingFromRegistry("", "intPageNumberLocation", "0")
280:
        ' Reads "intAddFooterCaption", the name WriteSettings uses for this field.
        intAddTitleCaption = ReadSettingFromRegistry("", "intAddFooterCaption", "0")
290:
        strTitleCaption = ReadSettingFromRegistry("", "strTitleCaption", "")
300:
        intTitleCaptionLocation = ReadSettingFromRegistry("", "intTitleCaptionLocation", "0")

310:
        intPrintFileNameInHeader = ReadSettingFromRegistry("", "intPrintFileNameInHeader", "1")
320:
        intPrintFileNameLocation = ReadSettingFromRegistry("", "intPrintFileNameLocation", "0")

330:
        intPdfConformanceLevel = ReadSettingFromRegistry("", "intPdfConformanceLevel", "0")
340:
        ' Mail names fall back to "ReceivedTime" and "Subject" for the first two parts and empty
        ' text for the other three.
        strDefaultNameMail1 = ReadSettingFromRegistry("", "strDefaultNameMail1", "ReceivedTime")
350:
        strDefaultNameMail2 = ReadSettingFromRegistry("", "strDefaultNameMail2", "Subject")
360:
        strDefaultNameMail3 = ReadSettingFromRegistry("", "strDefaultNameMail3", "")
370:
        strDefaultNameMail4 = ReadSettingFromRegistry("", "strDefaultNameMail4", "")
380:
        strDefaultNameMail5 = ReadSettingFromRegistry("", "strDefaultNameMail5", "")

390:
        ' The first mail separator falls back to the text "Hypen (-)" as written, while every
        ' other separator falls back to "None".
        strDefaultNameSeparatorMail = ReadSettingFromRegistry("", "strDefaultNameSeparatorMail", "Hypen (-)")
400:
        strDefaultNameSeparatorMail2 = ReadSettingFromRegistry("", "strDefaultNameSeparatorMail2", "None")
410:
        strDefaultNameSeparatorMail3 = ReadSettingFromRegistry("", "strDefaultNameSeparatorMail3", "None")
420:
        strDefaultNameSeparatorMail4 = ReadSettingFromRegistry("", "strDefaultNameSeparatorMail4", "None")

        'Appointments
430:
        ' Appointments and tasks fall back to "Subject" for the first part and empty text for the
        ' remaining four.
        strDefaultNameAppointment1 = ReadSettingFromRegistry("", "strDefaultNameAppointment1", "Subject")
440:
        strDefaultNameAppointment2 = ReadSettingFromRegistry("", "strDefaultNameAppointment2", "")
450:
        strDefaultNameAppointment3 = ReadSettingFromRegistry("", "strDefaultNameAppointment3", "")
460:
        strDefaultNameAppointment4 = ReadSettingFromRegistry("", "strDefaultNameAppointment4", "")
470:
        strDefaultNameAppointment5 = ReadSettingFromRegistry("", "strDefaultNameAppointment5", "")

480:
        strDefaultNameSeparatorAppointment = ReadSettingFromRegistry("", "strDefaultNameSeparatorAppointment", "None")
490:
        strDefaultNameSeparatorAppointment2 = ReadSettingFromRegistry("", "strDefaultNameSeparatorAppointment2", "None")
500:
        strDefaultNameSeparatorAppointment3 = ReadSettingFromRegistry("", "strDefaultNameSeparatorAppointment3", "None")
510:
        strDefaultNameSeparatorAppointment4 = ReadSettingFromRegistry("", "strDefaultNameSeparatorAppointment4", "None")

520:
        strDefaultNameTask1 = ReadSettingFromRegistry("", "strDefaultNameTask1", "Subject")
530:
        strDefaultNameTask2 = ReadSettingFromRegistry("", "strDefaultNameTask2", "")
540:
        strDefaultNameTask3 = ReadSettingFromRegistry("", "strDefaultNameTask3", "")
550:
        strDefaultNameTask4 = ReadSettingFromRegistry("", "strDefaultNameTask4", "")
560:
        strDefaultNameTask5 = ReadSettingFromRegistry("", "strDefaultNameTask5", "")

570:
        strDefaultNameSeparatorTask = ReadSettingFromRegistry("", "strDefaultNameSeparatorTask", "None")
580:
        strDefaultNameSeparatorTask2 = ReadSettingFromRegistry("", "strDefaultNameSeparatorTask2", "None")
590:
        strDefaultNameSeparatorTask3 = ReadSettingFromRegistry("", "strDefaultNameSeparatorTask3", "None")
600:
        strDefaultNameSeparatorTask4 = ReadSettingFromRegistry("", "strDefaultNameSeparatorTask4", "None")

610:
        ' Trimmed again on read, matching the write; the fallback is a .NET custom date and time
        ' format string.
        DateFormatToUse = Trim(ReadSettingFromRegistry("", "DateFormatToUse", "yyyy-MM-dd-HH-mm-ss"))
620:
        intEncryptedPdfPolicy = ReadSettingFromRegistry("", "intEncryptedPdfPolicy", "0")

630:
        ' The fallback is empty text, split on commas into the existing Extensions object.
        Extensions.FromString(ReadSettingFromRegistry("", "AttachmentExtensions", ""), ",")
640:
        intEmbedExemptedAttachmentsToPdf = ReadSettingFromRegistry("", "intEmbedExemptedAttachmentsToPdf", "0")

670:
        DefaultTemplateWatermark = ReadSettingFromRegistry("", "DefaultTemplateWatermark", "")
680:
        DefaultTemplateSecurity = ReadSettingFromRegistry("", "DefaultTemplateSecurity", "")
690:
        intApplyAdvancedEncryptionSettings = ReadSettingFromRegistry("", "intApplyAdvancedEncryptionSettings", "0")
700:
        ' Encryption settings fall back to 2 for the algorithm, 1 for encrypting everything and 0
        ' for the individual parts.
        intEncryptionAlgorithm = ReadSettingFromRegistry("", "intEncryptionAlgorithm", "2")
710:
        intEncryptAll = ReadSettingFromRegistry("", "intEncryptAll", "1")
720:
        intEncryptContent = ReadSettingFromRegistry("", "intEncryptContent", "0")
730:
        intEncryptMetadata = ReadSettingFromRegistry("", "intEncryptMetadata", "0")
740:
        intEncryptEmbeddedFiles = ReadSettingFromRegistry("", "intEncryptEmbeddedFiles", "0")

750:
        DefaultTemplateBates = ReadSettingFromRegistry("", "DefaultTemplateBates", "")

760:
        intImageDPI = ReadSettingFromRegistry("", "intImageDPI", "0")
770:
        intEnableImageDpi = ReadSettingFromRegistry("", "intEnableImageDpi", "0")

780:
        ' The stored license text is read last, so any earlier failure leaves strLicenseXML
        ' unchanged.
        strLicenseXML = ReadSettingFromRegistry("", "linfo", "")
790:
        ' Decrypts only when something was stored, so the empty fallback stays empty without
        ' calling fncDecrypt.
        If strLicenseXML <> "" Then
800:
            strLicenseXML = fncDecrypt(strLicenseXML)
810:
        End If
820:
        ' Return keeps the success path from running into the handler.
        Return
ErrorHandler:
830:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "ReadSettings")

    End Sub

End Class
