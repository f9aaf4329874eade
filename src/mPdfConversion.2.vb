Imports GemBox.Document

Partial Module mPdfConversion

    ''' <summary>
    ''' Puts one image on a page laid out like the email PDF (page setup, 60-point margins, file
    ''' name title). True when the PDF was written.
    ''' </summary>
    Public Function ImageToPDF(strImagePath As String, strOutputFile As String, strImageName As String, intPaperSize As Integer, intPaperOrientation As Integer) As Boolean
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Puts each frame of a TIFF on its own page, laid out as in ImageToPDF. False on a bad TIFF.
    ''' </summary>
    Public Function ConvertMultipageTifftoPdf(strTiffPath As String, strOutputFile As String, intPaperSize As Integer, intPaperOrientation As Integer, strImageName As String) As Boolean
        Throw New NotImplementedException()
    End Function

End Module
