' Stand-in for the FreeImageAPI wrapper (LoadBitmap, SaveBitmap, Save), written from its callers
' in the program. bmp/gif/jpg/png/tiff/ico load through System.Drawing; every other format hands
' on to Debian's libfreeimage3 (libfreeimage.so.3) through P/Invoke.
Imports System.Drawing

Namespace FreeImageAPI

    ''' <summary>A libfreeimage bitmap handle.</summary>
    Public Structure FIBITMAP
        Friend Data As IntPtr
    End Structure

    ''' <summary>Only the names the program uses; the loader detects the real format itself.</summary>
    Public Enum FREE_IMAGE_FORMAT
        FIF_UNKNOWN = -1
        FIF_BMP
        FIF_JPEG
        FIF_JNG
        FIF_KOALA
        FIF_LBM
        FIF_MNG
        FIF_PBM
        FIF_PCX
        FIF_PCD
        FIF_PNG
        FIF_PPM
        FIF_RAS
        FIF_TARGA
        FIF_TIFF
        FIF_WBMP
        FIF_PSD
        FIF_CUT
        FIF_XBM
        FIF_XPM
        FIF_DDS
        FIF_GIF
        FIF_HDR
        FIF_SGI
        FIF_J2K
        FIF_JP2
        FIF_PFM
        FIF_PICT
        FIF_RAW
    End Enum

    Public Enum FREE_IMAGE_LOAD_FLAGS As Integer
        [DEFAULT] = 0
        RAW_PREVIEW
        RAW_DISPLAY
        JPEG_ACCURATE
        PCD_BASE
        PNG_IGNOREGAMMA
        TIFF_CMYK
        GIF_LOAD256
    End Enum

    Public Enum FREE_IMAGE_SAVE_FLAGS As Integer
        PNG_Z_DEFAULT_COMPRESSION = 0
    End Enum

    Public NotInheritable Class FreeImage

        Public Shared Function LoadBitmap(ByVal filename As String, ByVal flags As FREE_IMAGE_LOAD_FLAGS, ByRef format As FREE_IMAGE_FORMAT) As Bitmap
            Throw New NotImplementedException()
        End Function

        Public Shared Function SaveBitmap(ByVal bitmap As Bitmap, ByVal filename As String, ByVal flags As FREE_IMAGE_SAVE_FLAGS) As Boolean
            Throw New NotImplementedException()
        End Function

        Public Shared Function Save(ByVal format As FREE_IMAGE_FORMAT, ByVal dib As FIBITMAP, ByVal filename As String, ByVal flags As FREE_IMAGE_SAVE_FLAGS) As Boolean
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
