Imports System.Text
Imports PdfSharp.Pdf.IO

''' <summary>
''' Reads back the text of PDFs that PDFsharp wrote with glyph ids (DejaVu fonts), for the tests.
''' </summary>
Public Module TestPdf
    ''' <summary>
    ''' The content streams of all pages as 8-bit text, each glyph-id string read back through the
    ''' fonts' ToUnicode maps as "(text)".
    ''' </summary>
    Public Function PdfText(strPdf As String) As String
        Dim objPdf = PdfReader.Open(strPdf, PdfDocumentOpenMode.Import)
        Dim objEnc = Encoding.GetEncoding(1252), dicMap As New Dictionary(Of String, String)
        For Each objDict In objPdf.Internals.GetAllObjects().OfType(Of PdfSharp.Pdf.PdfDictionary)().Where(Function(d) d.Stream IsNot Nothing)
            For Each m As RegularExpressions.Match In RegularExpressions.Regex.Matches(objEnc.GetString(objDict.Stream.UnfilteredValue), "<(\w{4})><\w{4}><(\w{4})>")
                dicMap(m.Groups(1).Value) = ChrW(Convert.ToInt32(m.Groups(2).Value, 16))
            Next
        Next
        Dim strContent = String.Join("", objPdf.Pages.Cast(Of PdfSharp.Pdf.PdfPage).Select(Function(p) objEnc.GetString(p.Contents.CreateSingleContent().Stream.UnfilteredValue)))
        Return RegularExpressions.Regex.Replace(strContent, "<((?:\w{4})+)>", Function(m) "(" & String.Concat(RegularExpressions.Regex.Matches(m.Groups(1).Value, "\w{4}").Cast(Of RegularExpressions.Match).Select(Function(g) If(dicMap.ContainsKey(g.Value), dicMap(g.Value), "?"))) & ")")
    End Function
End Module
