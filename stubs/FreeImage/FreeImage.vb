' Stand-in for the FreeImageAPI wrapper (LoadBitmap, SaveBitmap, Save), written from its callers
' in the program. bmp/gif/jpg/png/tiff/ico load through System.Drawing; every other format hands
' on to Debian's libfreeimage3 (libfreeimage.so.3) through P/Invoke.
Imports System.Drawing
Imports System.Runtime.InteropServices

Namespace FreeImageAPI

    ''' <summary>A libfreeimage bitmap handle.</summary>
    Public Structure FIBITMAP
        Friend Data As IntPtr
    End Structure

    ''' <summary>Only the names the program uses; the loader detects the real format itself.</summary>
    Public Enum FREE_IMAGE_FORMAT
        FIF_UNKNOWN = -1
        FIF_BMP
        FIF_ICO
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

        Private Const Lib3 As String = "libfreeimage.so.3"
        <DllImport(Lib3)> Private Shared Function FreeImage_GetFileType(ByVal filename As String, ByVal size As Integer) As Integer
        End Function
        <DllImport(Lib3)> Private Shared Function FreeImage_GetFIFFromFilename(ByVal filename As String) As Integer
        End Function
        <DllImport(Lib3)> Private Shared Function FreeImage_Load(ByVal fif As Integer, ByVal filename As String, ByVal flags As Integer) As IntPtr
        End Function
        <DllImport(Lib3)> Private Shared Function FreeImage_Save(ByVal fif As Integer, ByVal dib As IntPtr, ByVal filename As String, ByVal flags As Integer) As Boolean
        End Function
        <DllImport(Lib3)> Private Shared Function FreeImage_ConvertTo32Bits(ByVal dib As IntPtr) As IntPtr
        End Function
        <DllImport(Lib3)> Private Shared Function FreeImage_GetWidth(ByVal dib As IntPtr) As Integer
        End Function
        <DllImport(Lib3)> Private Shared Function FreeImage_GetHeight(ByVal dib As IntPtr) As Integer
        End Function
        <DllImport(Lib3)> Private Shared Function FreeImage_GetPitch(ByVal dib As IntPtr) As Integer
        End Function
        <DllImport(Lib3)> Private Shared Function FreeImage_GetBits(ByVal dib As IntPtr) As IntPtr
        End Function
        <DllImport(Lib3)> Private Shared Sub FreeImage_Unload(ByVal dib As IntPtr)
        End Sub

        Private Shared ReadOnly GdiTypes As String() = {".bmp", ".gif", ".jpg", ".jpeg", ".png", ".tif", ".tiff", ".ico"}

        ''' <summary>
        ''' The GDI+ types through System.Drawing, the rest through libfreeimage, which detects the
        ''' format from the content (then the name); the format argument is not needed. Raises when
        ''' nothing can read the file.
        ''' </summary>
        Public Shared Function LoadBitmap(ByVal filename As String, ByVal flags As FREE_IMAGE_LOAD_FLAGS, ByRef format As FREE_IMAGE_FORMAT) As Bitmap
            ' The format argument is neither read nor written back, so a caller that passes
            ' FIF_UNKNOWN still holds FIF_UNKNOWN afterwards, unlike the FreeImageAPI wrapper,
            ' which sets it to the format it detected.
            If Not IO.File.Exists(filename) Then Throw New IO.FileNotFoundException(filename)
            If GdiTypes.Contains(IO.Path.GetExtension(filename).ToLowerInvariant()) Then
                Try
                    Using img As New Bitmap(filename)
                        Return New Bitmap(img)
                    End Using
                Catch ex As Exception
                End Try
            End If
            Dim fif = FreeImage_GetFileType(filename, 0)
            If fif < 0 Then fif = FreeImage_GetFIFFromFilename(filename)
            If fif < 0 Then Throw New BadImageFormatException("Unknown image format: " & filename)
            ' Only RAW_PREVIEW and RAW_DISPLAY reach libfreeimage (as 1 and 2); every other flag,
            ' such as JPEG_ACCURATE or PNG_IGNOREGAMMA, is dropped here, whereas the wrapper
            ' passes its load flags on to the loader.
            Dim rawFlags = If(flags = FREE_IMAGE_LOAD_FLAGS.RAW_PREVIEW, 1, If(flags = FREE_IMAGE_LOAD_FLAGS.RAW_DISPLAY, 2, 0))
            Dim dib = FreeImage_Load(fif, filename, rawFlags)
            If dib = IntPtr.Zero Then Throw New BadImageFormatException("Cannot read image: " & filename)
            Dim dib32 = FreeImage_ConvertTo32Bits(dib)
            FreeImage_Unload(dib)
            If dib32 = IntPtr.Zero Then Throw New BadImageFormatException("Cannot convert image: " & filename)
            Try
                Dim w = FreeImage_GetWidth(dib32), h = FreeImage_GetHeight(dib32), pitch = FreeImage_GetPitch(dib32)
                Dim bits = FreeImage_GetBits(dib32)
                Dim bmp As New Bitmap(w, h, Imaging.PixelFormat.Format32bppArgb)
                Dim data = bmp.LockBits(New Rectangle(0, 0, w, h), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppArgb)
                Dim row(w * 4 - 1) As Byte
                ' libfreeimage stores the bottom row first.
                For y = 0 To h - 1
                    Marshal.Copy(IntPtr.Add(bits, (h - 1 - y) * pitch), row, 0, row.Length)
                    Marshal.Copy(row, 0, IntPtr.Add(data.Scan0, y * data.Stride), row.Length)
                Next
                bmp.UnlockBits(data)
                Return bmp
            Finally
                FreeImage_Unload(dib32)
            End Try
        End Function

        ''' <summary>Writes the bitmap as PNG, the only format the program asks for.</summary>
        Public Shared Function SaveBitmap(ByVal bitmap As Bitmap, ByVal filename As String, ByVal flags As FREE_IMAGE_SAVE_FLAGS) As Boolean
            ' PNG is written whatever the file's extension and flags, and True comes back whenever
            ' Save returns, since a failure throws instead of giving False.
            bitmap.Save(filename, Imaging.ImageFormat.Png)
            Return True
        End Function

        ''' <summary>Saves a libfreeimage bitmap in the format its file name names.</summary>
        Public Shared Function Save(ByVal format As FREE_IMAGE_FORMAT, ByVal dib As FIBITMAP, ByVal filename As String, ByVal flags As FREE_IMAGE_SAVE_FLAGS) As Boolean
            ' The format and flags arguments are ignored: the format comes from the file name's
            ' extension and the flags are always 0, unlike the wrapper, which saves in the format
            ' it is given.
            Return FreeImage_Save(FreeImage_GetFIFFromFilename(filename), dib.Data, filename, 0)
        End Function

    End Class

End Namespace
