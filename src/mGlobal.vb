Public Module mGlobal
    Public Const APP_CODE As String = "PTPC"
    ''' <summary>
    ''' Page number position; same stored codes as enumPageNumberingPosition.
    ''' </summary>
    Public Enum enPageNumberLocation
        TopLeft = 0
        TopCenter = 1
        TopRight = 2
        BottomLeft = 3
        BottomCenter = 4
        BottomRight = 5
    End Enum
    ''' <summary>
    ''' The numeric values are the stored mode codes; None = 0 is the starting value of
    ''' intAttachmentType.
    ''' </summary>
    Public Enum enPDFExportMode
        None = 0
        AttachmentToPdf = 1
        ExtractAttachmentSeparately = 2
        EmbedAttachmentToPdf = 3
        CombineAttachmentsToOnePdf = 4
        CombineEmailAndAttachmentsToOnePdf = 5
    End Enum

    'Application Constants Starts
    Public Const LANG_FREE_EDITION As String = "TRIAL EDITION"
    Public Const LANG_REGISTERED_EDITION As String = "REGISTERED EDITION"
    Public Const TOOLBARNAME As String = "PST 2 PDF Converter"
    Public intOutlookVersion As Integer  'version of the outlook found in the system (9, 10, 11, 12, 14, 15, 16)
    Public Const RECURRINGINST As String = "IPM.OLE.CLASS.{00061055-0000-0000-C000-000000000046}"
    Public objGlobalSettings As cSettings   'object of cSettings class to handle overall application settings
    Public Const EXPORT_WORD_PDF As String = " Adobe Portable (*.pdf)"
    Public CONST_FILTER_APPLIED As String = "FILTER APPLIED : Folder caption will show as (Found items/Total items) i.e., (5/10)"
    Public CONST_NO_FILTER As String = "NO FILTER"
    'Export Settings Constants Ends
    Public Const APP_TITLE = "PST 2 PDF Converter"

    Public Const HELPCHM As String = "PstToPdfManual.pdf"

    Public Const InnerAttachmentSpace As String = "---"
    'Feature Constants Starts
    Public Const intTrialLimit As Integer = 100
    ''' <summary>
    ''' This is a field, not a constant, so the limit can be changed at run time.
    ''' </summary>
    Public PACKET_BATCH_SIZE As Integer = 200       'during batch conversion if batch size crosses this limit, deletes all the saved files of this folder. this is to minimize disk space usage
    'Application Constants Ends

    Public intTotalPages As Integer = 0             'total pages of ONE output pdf. there may be multiple output pdf files in a batch of files. during batch conversion, the vlue is reset to 0 at the begining of a new output pdf file to keep track of total pages
    Public intCurrentPage As Integer = 1            'current page of ONE output pdf. there may be multiple output pdf files in a batch of files. during batch conversion, the vlue is reset to 1 at the begining of a new output pdf file to keep track of total pages
    Public objFilteredItems As Object = Nothing     'initialy it keeps the filtered outlook items to process. set by dependent modules and used by application modules
    Public TotalEmails As Integer

    ''' <summary>
    ''' WorkMode is never initialised here, so it starts as eBatchFolderToPDF, the member with value
    ''' 0.
    ''' </summary>
    Public Enum eBatchMode
        eBatchFolderToPDF = 0
        eBatchEmailsToPDF = 1
        eSingleEmailToPDF = 2
        eBatchPstToPDF = 3
        eBasketToPdf = 4
    End Enum
    Public WorkMode As eBatchMode
    Public blnPasswordOrWatermarkAction As Boolean
    Public blnMergeEmailsToOnePdf As Boolean
    Public blnMergeFolderToOnePdf As Boolean
    Public blnMergeMailboxToOnePdf As Boolean
    Public strOutputEmailPdfFile As String = ""     'when single email ie., eml file or only this pdf option is chosen to convert, this variable is being used to 
    'pass the name 
    Public intAttachmentType As enPDFExportMode = enPDFExportMode.None
    Public strAttachmentsTempFolder As String = ""
    ''' <summary>
    ''' These objects are created when the module's fields are first initialised, so they are never
    ''' Nothing unless reassigned.
    ''' </summary>
    Public PDFWatermark As New cWatermark
    Public PDFSecurity As New cSecurity
    Public PDFBates As New cBate
    Public blnDebugMode As Boolean = False
    Public strAttachmentPrefix As String = ""
    Public PstFolderPrefix As String = ""
    Public strPdfDestinationFolder As String = ""   'this is to keep the final destination of output pdf file, either to a folder or to an email or Attach as file
    Public strOnePdfName As String = ""

    Public objUISettings As New cUISettings
    Public ChosenPstFilePath As String = ""
    Public ChosenPstFolderPath As String = ""
    Public ChosenPstFolderStoreID As String = ""
    Public ChosenPstFolderEntryID As String = ""

End Module
