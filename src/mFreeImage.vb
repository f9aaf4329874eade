Imports FreeImageAPI

Public Module mFreeImage
    ''' <summary>
    ''' Maps a file name's extension to a FreeImage format and returns the matching load flags
    ''' through intLoad. For example, "PHOTO.JPG" gives FIF_JPEG with JPEG_ACCURATE.
    ''' </summary>
    Function getFreeImageFormat(ByVal strFile As String, Optional ByRef intLoad As FREE_IMAGE_LOAD_FLAGS = CInt(0)) As FREE_IMAGE_FORMAT

        On Error GoTo Error_Handler

        'BMP - windows and OS/2 bitmap format
        'ICO - windows icon format
        'JPG - Joint Photographic Experts Group (JPEG) format
        '+ this format supports the EXIF metadata model
        'JNG - JPEG Network Graphics format
        'KOALA - commodore 64 koala format
        'LBM - deluxe paint bitmap format
        'IFF - an alias for the LBM format
        'MNG - multiple network graphics format (a movie format for the png images)
        'PBM - portable bitmap format (black and white)
        'PBMRAW - portable bitmap format (black and white)
        'PCD - kodak photocd format
        'PCX - zsoft paintbrush format
        'PGM - portable greymap format (grey scale)
        'PGMRAW - portable greymap format (grey scale)
        'PNG - portable network graphics format
        'PPM - portable pixelmap format (true color)
        'PPMRAW - portable pixelmap format (true color)
        'RAS - sun raster format
        'TARGA - truevision targa image format
        'TIFF - aldus tagged image file format
        '+ this format supports the EXIF metadata model as well as ICCProfiles
        'WBMP - wireless application protocol bitmap format
        'PSD - adobe photoshop 3 image format
        'CUT - dr. halo image format
        'XBM - an x11 bitmap format
        '+ this plugin is write-only and does not exist on fipMW
        'XPM - an x11 pixmap format
        'DDS - direct draw surface
        'GIF - graphics interchange format
        'HDR - high dynamic range image format
        'SGI - silicon graphics image format
        'J2K - JPEG-2000 codestream
        'JP2 - JPEG-2000 file format
        'PFM - portable floatmap format
        'PICT - macintosh PICT format
        'RAW - raw camera image format

        Dim mTmpFType As FREE_IMAGE_FORMAT
        Dim strTmpExt As String

        strTmpExt = GetExtensionNameWithoutDotFromFileName(strFile)
        ' Reset first so any extension without flags of its own leaves intLoad at DEFAULT, not at
        ' whatever value the caller passed in.
        intLoad = FREE_IMAGE_LOAD_FLAGS.DEFAULT

        ' LCase makes the match ignore case, so every Case label must stay lower-case.
        Select Case LCase(strTmpExt)
            Case "bmp"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_BMP
            Case "ico"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_ICO
            Case "jpg", "jpeg"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_JPEG
                ' Only some formats set their own load flags, and a new Case that needs flags has
                ' to assign intLoad as well.
                intLoad = FREE_IMAGE_LOAD_FLAGS.JPEG_ACCURATE
            Case "jng"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_JNG
            Case "koa"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_KOALA
            Case "lbm", "iff"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_LBM
            Case "mng"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_MNG
            Case "pbm"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_PBM
            Case "pcx"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_PCX
            Case "pcd"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_PCD
                intLoad = FREE_IMAGE_LOAD_FLAGS.PCD_BASE
            Case "png"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_PNG
                intLoad = FREE_IMAGE_LOAD_FLAGS.PNG_IGNOREGAMMA
            Case "ppm"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_PPM
            Case "ras"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_RAS
            Case "tga"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_TARGA
            Case "tif", "tiff"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_TIFF
                intLoad = FREE_IMAGE_LOAD_FLAGS.TIFF_CMYK
            Case "wbmp"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_WBMP
            Case "psd"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_PSD
            Case "cut"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_CUT
            Case "xbm"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_XBM
            Case "xpm"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_XPM
            Case "dds"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_DDS
            Case "gif"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_GIF
                intLoad = FREE_IMAGE_LOAD_FLAGS.GIF_LOAD256
            Case "hdr"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_HDR
            Case "sgi"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_SGI
            Case "j2k"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_J2K
            Case "jp2"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_JP2
            Case "pfm"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_PFM
            Case "pict", "pic"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_PICT
            Case "raw"
                mTmpFType = FREE_IMAGE_FORMAT.FIF_RAW
                intLoad = FREE_IMAGE_LOAD_FLAGS.RAW_DISPLAY
            ' Any extension not listed here gives FIF_UNKNOWN, so a caller has to check for that
            ' value before loading by format.
            Case Else
                'unknown
                mTmpFType = FREE_IMAGE_FORMAT.FIF_UNKNOWN
        End Select

        Return mTmpFType

        Exit Function
Error_Handler:
        ' Errors go to the shared handler along with the line from Erl() and a routine name for
        ' the log.
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileToPDFMain.getFreeImageFormat")
    End Function

End Module
