''' <summary>
''' Available sizes of the shell icon.
''' </summary>
''' <remarks></remarks>
Public Enum ShellIconSize As UInteger
    '''<remarks>The flag to retrieve the small icon.</remarks>
    SmallIcon = &H101

    '''<remarks>The flag to retrieve the large icon.</remarks>
    LargeIcon = &H100
End Enum

''' <summary>
''' Module members are shared across the whole application and can be used without qualification.
''' The three Boolean flags below start as False until set.
''' </summary>
Public Module mSettings
'''<summary>
''' Column and row separator
''' </summary>
''' <remarks></remarks>
Public Const COLUMN_SEPARATOR As String = "|" 'Table column separator
Public Const ROW_SEPARATOR As String = ">" 'Row separator

''' <summary>
''' Watermark type
''' </summary>
''' <remarks></remarks>
Public Enum enWatermarkType
    ''' <summary>
    ''' None is 0, so an unset enWatermarkType field defaults to None.
    ''' </summary>
    None = 0
    Image = 1
    Text = 2
End Enum



''' <summary>
''' Stored values of the settings' option groups (cSettings); the numbers are the stored codes.
''' </summary>
Public Enum enumYesNo
    eNo = 0
    eYes = 1
End Enum

Public Enum enumEmailsOrder
    Ascending = 0
    Descending = 1
End Enum

Public Enum enumEncryptedPdfPolicy
    PromptPassword = 0
    EmbedAsAttachment = 1
    DiscardEncryptedContent = 2
End Enum

Public Enum enumEncryptionAlgorithm
    RC4_40bit = 0
    RC4_128bit = 1
    AES_128bit = 2
    AES_256bit = 3
End Enum

Public Enum enumOverwritePdfOutput
    OverwritePdf = 0
    RenameExistingFileAsBak = 1
    KeepExistingFileAsIs = 2
End Enum

Public Enum enumPageNumberingPosition
    TopLeft = 0
    TopCenter = 1
    TopRight = 2
    BottomLeft = 3
    BottomCenter = 4
    BottomRight = 5
End Enum

Public Enum enumTitleCaptionLocation
    Header = 0
    Footer = 1
End Enum

Public Enum enTitleCaptionLocation
    TopCenter = 0
    BottomCenter = 1
End Enum

'Bates placement coordinates
Public Enum enBatesPlacement
    ''' <summary>
    ''' Value \ 3 gives the row (0 top, 1 bottom) and Mod 3 the column. For example,
    ''' BottomCenter 4 gives 1 and 1.
    ''' </summary>
    TopLeft = 0
    TopCenter = 1
    TopRight = 2
    BottomLeft = 3
    BottomCenter = 4
    BottomRight = 5
End Enum

'''<summary>
''' Indicates that BW watermark object has been initialized
''' </summary>
''' <remarks></remarks>
Public blnInitializedPDFWatermark As Boolean

'''<summary>
''' Indicates that BW bates object has been initialized
''' </summary>
''' <remarks></remarks>
Public blnInitializedPDFBates As Boolean

'''<summary>
''' Indicates that BW Security object has been initialized
''' </summary>
''' <remarks></remarks>
Public blnInitializePDFSecurity As Boolean

End Module

Namespace PDFSolutions.Engine
    ''' <summary>
    ''' What to do when the output PDF exists; same stored codes as enumOverwritePdfOutput.
    ''' </summary>
    Public Enum enOverwritePdfOutput
        Overwrite = 0
        BackUp = 1
        Count = 2
    End Enum
End Namespace
