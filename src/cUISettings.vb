''' <summary>
''' Remembers the choices of the save dialogs and template windows between runs. The values are kept
''' like cSettings' under HKCU Software\PeldeNor\PTPC, in the subkey UI; a missing value reads as the
''' field's default, which every dialog accepts.
''' </summary>
Public Class cUISettings
    Private Const UI_SECTION As String = "UI"

    Public strPSTFolder As String = ""
    Public EmailAttachmentOptions As Integer
    Public FolderPdfType As Integer
    Public FolderAttachmentOptionsEach As Integer
    Public FolderAttachmentOptionsCombine As Integer
    Public FolderDestinationFolder As String = ""
    Public PstPdfType As Integer
    Public PstAttachmentOptionsEmail As Integer
    Public PstAttachmentOptionsFolder As Integer
    Public PstAttachmentOptionsPST As Integer
    Public PstDestinationFolder As String = ""
    Public SelectedTemplate_Watermark As String = ""
    Public SelectedTemplate_Security As String = ""
    ''' <summary>
    ''' The watermark and security the template windows start from when no template is chosen.
    ''' </summary>
    Public PDFWatermark As New cWatermark
    Public PDFSecurity As New cSecurity

    ''' <summary>
    ''' Loads the save dialogs' choices; a stored value that does not convert stops the reading
    ''' and leaves the remaining fields as they were.
    ''' </summary>
    Public Sub ReadUICommon()
10:     On Error GoTo ErrorHandler
20:     strPSTFolder = ReadSettingFromRegistry(UI_SECTION, "strPSTFolder", "")
30:     EmailAttachmentOptions = ReadSettingFromRegistry(UI_SECTION, "EmailAttachmentOptions", "0")
40:     FolderPdfType = ReadSettingFromRegistry(UI_SECTION, "FolderPdfType", "0")
50:     FolderAttachmentOptionsEach = ReadSettingFromRegistry(UI_SECTION, "FolderAttachmentOptionsEach", "0")
60:     FolderAttachmentOptionsCombine = ReadSettingFromRegistry(UI_SECTION, "FolderAttachmentOptionsCombine", "0")
70:     FolderDestinationFolder = ReadSettingFromRegistry(UI_SECTION, "FolderDestinationFolder", "")
80:     PstPdfType = ReadSettingFromRegistry(UI_SECTION, "PstPdfType", "0")
90:     PstAttachmentOptionsEmail = ReadSettingFromRegistry(UI_SECTION, "PstAttachmentOptionsEmail", "0")
100:    PstAttachmentOptionsFolder = ReadSettingFromRegistry(UI_SECTION, "PstAttachmentOptionsFolder", "0")
110:    PstAttachmentOptionsPST = ReadSettingFromRegistry(UI_SECTION, "PstAttachmentOptionsPST", "0")
120:    PstDestinationFolder = ReadSettingFromRegistry(UI_SECTION, "PstDestinationFolder", "")
130:    Exit Sub
ErrorHandler:
140:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cUISettings.ReadUICommon")
    End Sub

    Public Sub SaveUICommon()
10:     On Error GoTo ErrorHandler
20:     WriteSettingToRegistry(UI_SECTION, "strPSTFolder", strPSTFolder)
30:     WriteSettingToRegistry(UI_SECTION, "EmailAttachmentOptions", CStr(EmailAttachmentOptions))
40:     WriteSettingToRegistry(UI_SECTION, "FolderPdfType", CStr(FolderPdfType))
50:     WriteSettingToRegistry(UI_SECTION, "FolderAttachmentOptionsEach", CStr(FolderAttachmentOptionsEach))
60:     WriteSettingToRegistry(UI_SECTION, "FolderAttachmentOptionsCombine", CStr(FolderAttachmentOptionsCombine))
70:     WriteSettingToRegistry(UI_SECTION, "FolderDestinationFolder", FolderDestinationFolder)
80:     WriteSettingToRegistry(UI_SECTION, "PstPdfType", CStr(PstPdfType))
90:     WriteSettingToRegistry(UI_SECTION, "PstAttachmentOptionsEmail", CStr(PstAttachmentOptionsEmail))
100:    WriteSettingToRegistry(UI_SECTION, "PstAttachmentOptionsFolder", CStr(PstAttachmentOptionsFolder))
110:    WriteSettingToRegistry(UI_SECTION, "PstAttachmentOptionsPST", CStr(PstAttachmentOptionsPST))
120:    WriteSettingToRegistry(UI_SECTION, "PstDestinationFolder", PstDestinationFolder)
130:    Exit Sub
ErrorHandler:
140:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cUISettings.SaveUICommon")
    End Sub

    ''' <summary>
    ''' Loads the templates last picked in the watermark and security windows.
    ''' </summary>
    Public Sub ReadUITemplates()
10:     On Error GoTo ErrorHandler
20:     SelectedTemplate_Watermark = ReadSettingFromRegistry(UI_SECTION, "SelectedTemplate_Watermark", "")
30:     SelectedTemplate_Security = ReadSettingFromRegistry(UI_SECTION, "SelectedTemplate_Security", "")
40:     Exit Sub
ErrorHandler:
50:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cUISettings.ReadUITemplates")
    End Sub

    Public Sub SaveUITemplates()
10:     On Error GoTo ErrorHandler
20:     WriteSettingToRegistry(UI_SECTION, "SelectedTemplate_Watermark", SelectedTemplate_Watermark)
30:     WriteSettingToRegistry(UI_SECTION, "SelectedTemplate_Security", SelectedTemplate_Security)
40:     Exit Sub
ErrorHandler:
50:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cUISettings.SaveUITemplates")
    End Sub
End Class
