' Stand-in support: pictures for PDFsharp 1.50, which under Mono cannot write an indexed bitmap
' (palette PNG, GIF: "ReadIndexedMemoryBitmap: unsupported format"). Used by the GemBox.Document
' renderer and the GemBox.Pdf image watermark: an indexed picture is redrawn as 32-bit ARGB with
' System.Drawing first, any other goes to PDFsharp as it is.
Imports System.Drawing
Imports PdfSharp.Drawing

Namespace StubSupport

    Friend Module PdfPictures

        ''' <summary>
        ''' The picture file's bytes as an XImage that PDFsharp draws: an indexed picture as a 32-bit ARGB PNG
        ''' of its size and resolution.
        ''' </summary>
        Friend Function ToXImage(bytes As Byte()) As XImage
            Using img = Image.FromStream(New IO.MemoryStream(bytes))
                If (img.PixelFormat And Imaging.PixelFormat.Indexed) <> 0 Then
                    Using bmp As New Bitmap(img), ms As New IO.MemoryStream
                        bmp.SetResolution(img.HorizontalResolution, img.VerticalResolution)
                        bmp.Save(ms, Imaging.ImageFormat.Png)
                        bytes = ms.ToArray()
                    End Using
                End If
            End Using
            Return XImage.FromStream(New IO.MemoryStream(bytes))
        End Function

    End Module

End Namespace
