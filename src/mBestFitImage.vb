''' <summary>
''' Loads image files through FreeImage and saves them as new PNG files, returning the new path.
''' ProcessImageToPNG keeps the loaded size, while GetBestFitSize first shrinks the image with
''' ScaleImage into a 604 by 907 box. Both hand the bitmap to ConvertToPNG and then dispose it.
''' ReadImageWidth measures files through System.Drawing instead. GetPdfPageSize_GemBoxLib maps a
''' stored paper choice to a GemBox paper type.
''' </summary>
Public Module mBestFitImage
    ''' <summary>
    ''' Bounding box in pixels that GetBestFitSize passes to ScaleImage, height first. The Single
    ''' values are converted to the Integer parameters at that call.
    ''' </summary>
    Private Const FIXED_WIDTH As Single = 604
    Private Const FIXED_HEIGHT As Single = 907

    ''' <summary>
    ''' Decodes the file and saves it unresized as PNG, returning that path, or an empty string when
    ''' no bitmap loaded. RAW camera files take their own branch; every other file uses the format
    ''' that mFreeImage.getFreeImageFormat reports.
    ''' </summary>
    Public Function ProcessImageToPNG(strImagePath As String) As String
10:     On Error GoTo L1

30:     Dim strFinalPath As String : strFinalPath = ""
40:     Dim m_bmp As Bitmap = Nothing

50:     On Error Resume Next
60:     If mFileFormats.IsFreeImageRAW(strImagePath) = True Then
70:         m_bmp = FreeImageAPI.FreeImage.LoadBitmap(strImagePath, FreeImageAPI.FREE_IMAGE_LOAD_FLAGS.RAW_DISPLAY, FreeImageAPI.FREE_IMAGE_FORMAT.FIF_RAW)
80:         If Err.Number <> 0 Then
                ' The full RAW decode failed, so a second attempt loads the preview image stored
                ' in the file.
                On Error Resume Next
110:            m_bmp = FreeImageAPI.FreeImage.LoadBitmap(strImagePath, FreeImageAPI.FREE_IMAGE_LOAD_FLAGS.RAW_PREVIEW, FreeImageAPI.FREE_IMAGE_FORMAT.FIF_RAW)
120:        End If
130:    Else
140:        Dim loadFlags As FreeImageAPI.FREE_IMAGE_LOAD_FLAGS = FreeImageAPI.FREE_IMAGE_LOAD_FLAGS.DEFAULT
150:        Dim fileFormat As FreeImageAPI.FREE_IMAGE_FORMAT
160:        fileFormat = mFreeImage.getFreeImageFormat(strImagePath, loadFlags)
170:        m_bmp = FreeImageAPI.FreeImage.LoadBitmap(strImagePath, FreeImageAPI.FREE_IMAGE_LOAD_FLAGS.DEFAULT, fileFormat)
180:    End If

190:    If m_bmp IsNot Nothing Then
390:        strFinalPath = ConvertToPNG(m_bmp)
410:        On Error Resume Next
420:        m_bmp.Dispose()
430:        m_bmp = Nothing
440:        Err.Clear()
450:    End If

460:    Err.Clear()
470:    Return strFinalPath

480:    Exit Function
' On Error Resume Next replaces this handler before loading starts, so load, conversion and
' dispose errors continue in place. If the handler does run, the function returns Nothing.
L1:
490:    Call subGlobalErrorHandler(Err.Description & vbCrLf & "file=" & strImagePath, Err.Number, Erl, "mBestFitImage.ProcessImageToPNG")
    End Function
    ''' <summary>
    ''' The fitted width and height go to the ByRef arguments, which stay untouched when nothing
    ''' loads; a 1200x800 file reports 604 and 403. Files that IsWebImages accepts keep their
    ''' original path, while others are saved as a PNG of the scaled size.
    ''' </summary>
    Public Function GetBestFitSize(strImagePath As String, ByRef bestFitWidth As Integer, ByRef bestFitHeight As Integer) As String
10:     On Error GoTo L1
30:     Dim strFinalPath As String : strFinalPath = ""
40:     Dim m_bmp As System.Drawing.Bitmap
50:     Dim fileFormat As FreeImageAPI.FREE_IMAGE_FORMAT
60:     Dim loadFlags As FreeImageAPI.FREE_IMAGE_LOAD_FLAGS = FreeImageAPI.FREE_IMAGE_LOAD_FLAGS.DEFAULT
70:     fileFormat = mFreeImage.getFreeImageFormat(strImagePath, loadFlags)
80:     m_bmp = FreeImageAPI.FreeImage.LoadBitmap(strImagePath, FreeImageAPI.FREE_IMAGE_LOAD_FLAGS.DEFAULT, fileFormat)
90:     If m_bmp IsNot Nothing Then
            ' ScaleImage returns a new Bitmap drawn from its argument, so the loaded one is kept
            ' and freed only after the copy exists.
            Dim m_bmpLoaded As System.Drawing.Bitmap = m_bmp
100:        m_bmp = ScaleImage(m_bmp, FIXED_HEIGHT, FIXED_WIDTH)
            m_bmpLoaded.Dispose()

110:        bestFitWidth = m_bmp.Width
120:        bestFitHeight = m_bmp.Height
130:        If mFileFormats.IsWebImages(strImagePath) = True Then
140:            strFinalPath = strImagePath
150:        Else
160:            strFinalPath = ConvertToPNG(m_bmp)
170:        End If

180:        On Error Resume Next
190:        m_bmp.Dispose()
200:        m_bmp = Nothing
210:        Err.Clear()
220:    End If

230:    Return strFinalPath

240:    Exit Function
L1:
250:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentProcess.GetBestFitSize")
    End Function

    ''' <summary>
    ''' Saves under a temporary file named by a random seven-character string plus .png. The path
    ''' becomes the result only after the save succeeds, so a failed save returns Nothing. The
    ''' bitmap stays with the caller to dispose.
    ''' </summary>
    Public Function ConvertToPNG(ByVal m_bmp As Drawing.Bitmap) As String
10:     On Error GoTo L0
        Dim strPathTarga As String

20:     Dim intLength As Integer = 7
        strPathTarga = mFileHandling.GetTempFile(mFileHandling.GenerateRandomString(intLength) & ".png")
        strPathTarga = mFileHandling.GetTruncatedFullFilePath(strPathTarga)
30:     Call FreeImageAPI.FreeImage.SaveBitmap(m_bmp, strPathTarga, FreeImageAPI.FREE_IMAGE_SAVE_FLAGS.PNG_Z_DEFAULT_COMPRESSION)

40:     ConvertToPNG = strPathTarga

        Exit Function
L0:

60:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mBestFitImage.ConvertToPNG")
    End Function
    ''' <summary>
    ''' Same as the Bitmap overload, but for a native FreeImage handle, which is not unloaded here.
    ''' Reading Value on an empty Nullable throws and goes to the handler, so a missing handle
    ''' returns Nothing.
    ''' </summary>
    Public Function ConvertToPNG(ByVal m_bmp As Nullable(Of FreeImageAPI.FIBITMAP)) As String
10:     On Error GoTo L0
        Dim strPathTarga As String

20:     Dim intLength As Integer = 7
        strPathTarga = mFileHandling.GetTempFile(mFileHandling.GenerateRandomString(intLength) & ".png")
30:     strPathTarga = mFileHandling.GetTruncatedFullFilePath(strPathTarga)
40:     Call FreeImageAPI.FreeImage.Save(FreeImageAPI.FREE_IMAGE_FORMAT.FIF_PNG, m_bmp.Value, strPathTarga, FreeImageAPI.FREE_IMAGE_SAVE_FLAGS.PNG_Z_DEFAULT_COMPRESSION)

50:     ConvertToPNG = strPathTarga

        Exit Function
L0:

70:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mBestFitImage.ConvertToPNG_Stream")
    End Function
    ''' <summary>
    ''' Height is fitted first, and only an image wider than TargetWidth or higher than TargetHeight
    ''' is resized. With 907 by 604, an 1200x800 image becomes 604x403. A 700x2000 image becomes
    ''' 317x907, and a 500x3000 image becomes 151x907.
    ''' </summary>
    Public Function ScaleImage(OldImage As Image, TargetHeight As Integer, TargetWidth As Integer) As Image
10:     On Error GoTo L0
20:     Dim NewHeight As Integer = TargetHeight
30:     Dim NewWidth As Integer = CInt((NewHeight / OldImage.Height) * OldImage.Width)
40:     If OldImage.Width > TargetWidth Then
50:         If NewWidth > TargetWidth Then
60:             NewWidth = CInt(TargetWidth)
70:             NewHeight = CInt((NewWidth / OldImage.Width) * OldImage.Height)
80:         End If
90:     ElseIf OldImage.Height <= TargetHeight Then
100:        NewWidth = CInt(OldImage.Width)
110:        NewHeight = CInt(OldImage.Height)
120:    End If

130:    Return New Bitmap(OldImage, NewWidth, NewHeight)
' If the handler runs, for example when OldImage is Nothing, the function returns Nothing.
L0:
140:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "DocumentProcess.ScaleImage")
    End Function
    ''' <summary>
    ''' Opens the file read-only and loads it without full image data validation, so only the size
    ''' is read. It returns True once both ByRef Single arguments are set.
    ''' </summary>
    Public Function ReadImageWidth(strImageFile As String, ByRef TiffWidth As Single, ByRef TiffHeight As Single) As Boolean
10:     On Error GoTo L0
20:     Using localFileStream As New System.IO.FileStream(strImageFile, IO.FileMode.Open, IO.FileAccess.Read)
30:         Using curimage As System.Drawing.Image = System.Drawing.Image.FromStream(localFileStream, False, False)
40:             TiffWidth = curimage.Size.Width
50:             TiffHeight = curimage.Size.Height
60:         End Using
70:     End Using
80:     Return True

' Any failure, such as a missing file or a format GDI+ cannot read, is cleared and shows only as
' False.
L0:
100:    Err.Clear()
110:    Return False
    End Function
    ''' <summary>
    ''' Maps the stored choice 0 to 9, the position in the paper lists of the save dialogs and
    ''' Settings (Letter, Legal, A2, A3, A4, A5, A6, B4, B5, Tabloid - 11x17), to a paper type.
    ''' Any other value, including negatives, gives Royal.
    ''' </summary>
    Public Function GetPdfPageSize_GemBoxLib(ByVal intPaperSize As Integer) As GemBox.Document.PaperType
10:     On Error GoTo L0

20:     Dim lSize As GemBox.Document.PaperType
30:     Select Case intPaperSize
            Case 0 ' Letter
40:             lSize = GemBox.Document.PaperType.Letter
50:         Case 1 ' Legal
60:             lSize = GemBox.Document.PaperType.Legal
70:         Case 2 ' A2
80:             lSize = GemBox.Document.PaperType.A2
90:         Case 3 ' A3
100:            lSize = GemBox.Document.PaperType.A3
110:        Case 4 ' A4
120:            lSize = GemBox.Document.PaperType.A4
130:        Case 5 ' A5
140:            lSize = GemBox.Document.PaperType.A5
150:        Case 6 ' A6
160:            lSize = GemBox.Document.PaperType.A6
170:        Case 7 ' B4
180:            lSize = GemBox.Document.PaperType.B4
190:        Case 8 ' B5
200:            lSize = GemBox.Document.PaperType.B5
210:        Case 9 ' Tabloid - 11x17
220:            lSize = GemBox.Document.PaperType.Paper11x17
230:        Case Else
240:            lSize = GemBox.Document.PaperType.Royal
250:    End Select

260:    Return lSize

' If the handler runs, the function returns the default PaperType value instead of lSize.
L0:
280:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "mSupportingFunctions.GetPdfPageSize_GemBoxLib")
    End Function

End Module
