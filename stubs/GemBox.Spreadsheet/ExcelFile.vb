' Stand-in for GemBox.Spreadsheet (ExcelFile, worksheets, print options, PDF export), written from
' its callers in the program. Reading hands on to ExcelDataReader (xls, xlsx, xlsb, csv) or plain
' text (prn, txt); the PDF is drawn with PDFsharp.
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Namespace GemBox.Spreadsheet

    Public NotInheritable Class SpreadsheetInfo
        ''' <summary>Accepts the key and does nothing else.</summary>
        Public Shared Sub SetLicense(ByVal key As String)
        End Sub
    End Class

    ''' <summary>Which reader Load uses: "book" (ExcelDataReader), "csv" or "txt".</summary>
    Public Class LoadOptions
        Friend ReadOnly Kind As String
        Private Sub New(ByVal kind As String)
            Me.Kind = kind
        End Sub
        Public Shared ReadOnly Property XlsDefault As LoadOptions = New LoadOptions("book")
        Public Shared ReadOnly Property XlsxDefault As LoadOptions = New LoadOptions("book")
        Public Shared ReadOnly Property XlsbDefault As LoadOptions = New LoadOptions("book")
        ''' <summary>
        ''' In this stub, Load throws NotSupportedException for this option and for XmlDefault.
        ''' GemBox.Spreadsheet reads ODS files with it.
        ''' </summary>
        Public Shared ReadOnly Property OdsDefault As LoadOptions = New LoadOptions("ods")
        Public Shared ReadOnly Property XmlDefault As LoadOptions = New LoadOptions("xml")
        Public Shared ReadOnly Property CsvDefault As LoadOptions = New LoadOptions("csv")
        Public Shared ReadOnly Property TxtDefault As LoadOptions = New LoadOptions("txt")
    End Class

    Public Enum SelectionType
        EntireFile = 1
    End Enum

    Public Class PdfSaveOptions
        Public Property SelectionType As SelectionType = SelectionType.EntireFile
        ''' <summary>Receives a GemBox.Document conformance level; PDFsharp cannot write PDF/A, so it is kept only.</summary>
        Public Property ConformanceLevel As Object
        Public Property ImageDpi As Integer
    End Class

    Public Class WorksheetPrintOptions
        Public Property HorizontalCentered As Boolean
        Public Property VerticalCentered As Boolean
        Public Property PrintHeadings As Boolean
        Public Property PrintGridlines As Boolean
        ''' <summary>Receives a GemBox.Document PaperType.</summary>
        Public Property PaperType As GemBox.Document.PaperType = GemBox.Document.PaperType.A4
        Public Property Portrait As Boolean = True
        Public Property FitToPage As Boolean
        Public Property FitWorksheetWidthToPages As Integer
        Public Property FitWorksheetHeightToPages As Integer
    End Class

    Public Class SheetHeaderFooterSection
        Public Property Content As String = ""
    End Class

    Public Class SheetHeaderFooterSections
        Public ReadOnly Property LeftSection As New SheetHeaderFooterSection
    End Class

    Public Class SheetHeaderFooterPage
        Public ReadOnly Property Header As New SheetHeaderFooterSections
        Public ReadOnly Property Footer As New SheetHeaderFooterSections
    End Class

    Public Class SheetHeadersFooters
        Public ReadOnly Property DefaultPage As New SheetHeaderFooterPage
    End Class

    Public Class ExcelWorksheet
        Public Property Name As String
        Public ReadOnly Property PrintOptions As New WorksheetPrintOptions
        Public ReadOnly Property HeadersFooters As New SheetHeadersFooters
        ''' <summary>Cell texts, row by row.</summary>
        Friend ReadOnly Rows As New List(Of String())
    End Class

    Public Class ExcelFile
        Public ReadOnly Property Worksheets As New List(Of ExcelWorksheet)

        ''' <summary>Chooses the reader by extension: csv, prn/txt as text, anything else as a workbook.</summary>
        Public Shared Function Load(ByVal path As String) As ExcelFile
            Select Case System.IO.Path.GetExtension(path).ToLowerInvariant()
                Case ".csv" : Return Load(path, LoadOptions.CsvDefault)
                Case ".prn", ".txt" : Return Load(path, LoadOptions.TxtDefault)
                Case Else : Return Load(path, LoadOptions.XlsxDefault)
            End Select
        End Function

        ''' <summary>Raises when the file cannot be read with the chosen reader.</summary>
        Public Shared Function Load(ByVal path As String, ByVal options As LoadOptions) As ExcelFile
            Dim book As New ExcelFile
            If options.Kind = "txt" Then
                Dim ws As New ExcelWorksheet With {.Name = System.IO.Path.GetFileNameWithoutExtension(path)}
                For Each line In System.IO.File.ReadAllLines(path)
                    ws.Rows.Add(line.Split(ControlChars.Tab))
                Next
                book.Worksheets.Add(ws)
                Return book
            End If
            If options.Kind <> "book" AndAlso options.Kind <> "csv" Then Throw New NotSupportedException("No served reader for " & options.Kind)
            Using stream = System.IO.File.OpenRead(path),
                  reader = If(options.Kind = "csv", ExcelDataReader.ExcelReaderFactory.CreateCsvReader(stream), ExcelDataReader.ExcelReaderFactory.CreateReader(stream))
                Do
                    Dim ws As New ExcelWorksheet With {.Name = reader.Name}
                    While reader.Read()
                        Dim cells(reader.FieldCount - 1) As String
                        For i = 0 To reader.FieldCount - 1
                            Dim v = reader.GetValue(i)
                            cells(i) = If(TypeOf v Is Date, CDate(v).ToString("d"), Convert.ToString(v))
                        Next
                        ws.Rows.Add(cells)
                    End While
                    book.Worksheets.Add(ws)
                Loop While reader.NextResult()
            End Using
            Return book
        End Function

        ''' <summary>
        ''' Every worksheet as a table drawn with PDFsharp, honouring the print options (paper,
        ''' orientation, centring, headings, gridlines, fit to page width) and the left header or
        ''' footer text. Empty sheets give no page; an empty workbook one blank page.
        ''' </summary>
        Public Sub Save(ByVal path As String, ByVal options As PdfSaveOptions)
            ' The options argument is never read here, so SelectionType and ConformanceLevel have
            ' no effect in this stub. GemBox.Spreadsheet applies them to the PDF export.
            StubSupport.DejaVuFontResolver.Install()
            Dim doc As New PdfDocument
            For Each ws In Worksheets
                SheetToPages(doc, ws)
            Next
            If doc.PageCount = 0 Then doc.AddPage()
            doc.Save(path)
        End Sub

        Private Shared Function ColumnName(ByVal i As Integer) As String
            Dim s = ""
            i += 1
            While i > 0
                s = ChrW(65 + (i - 1) Mod 26) & s
                i = (i - 1) \ 26
            End While
            Return s
        End Function

        Private Shared Sub SheetToPages(ByVal doc As PdfDocument, ByVal ws As ExcelWorksheet)
            Dim rows = ws.Rows.Select(Function(r) r.Reverse().SkipWhile(Function(c) String.IsNullOrEmpty(c)).Reverse().ToArray()).ToList()
            While rows.Count > 0 AndAlso rows(rows.Count - 1).Length = 0
                rows.RemoveAt(rows.Count - 1)
            End While
            If rows.Count = 0 Then Return
            Dim po = ws.PrintOptions
            Dim font As New XFont("Helvetica", 9)
            Dim pad = 3.0, rowH = font.GetHeight() + 2 * pad, margin = 50.0
            Dim cols = rows.Max(Function(r) r.Length)
            Dim widths(cols - 1) As Double
            Dim headW = 0.0
            Using measure = XGraphics.CreateMeasureContext(New XSize(2000, 2000), XGraphicsUnit.Point, XPageDirection.Downwards)
                For Each r In rows
                    For c = 0 To r.Length - 1
                        widths(c) = Math.Max(widths(c), Math.Min(250, measure.MeasureString(If(r(c), ""), font).Width + 2 * pad))
                    Next
                Next
                If po.PrintHeadings Then headW = measure.MeasureString(CStr(rows.Count), font).Width + 2 * pad
            End Using
            For c = 0 To cols - 1
                widths(c) = Math.Max(widths(c), 20)
            Next
            Dim size = GemBox.Document.PageSetup.GetPaperSize(po.PaperType)
            If Not po.Portrait Then size = New XSize(size.Height, size.Width)
            Dim availW = size.Width - 2 * margin, availH = size.Height - 2 * margin
            Dim tableW = headW + widths.Sum()
            ' Only the width is fitted here, and any FitWorksheetWidthToPages above zero means a
            ' single page wide. FitWorksheetHeightToPages is ignored, so rows run onto as many
            ' pages as they need. GemBox.Spreadsheet instead scales the sheet to the requested
            ' page counts in both directions.
            Dim scale = If(po.FitToPage AndAlso po.FitWorksheetWidthToPages > 0 AndAlso tableW > availW, availW / tableW, 1.0)
            Dim headRows = If(po.PrintHeadings, 1, 0)
            Dim perPage = Math.Max(1, CInt(Math.Floor(availH / scale / rowH)) - headRows)
            For first = 0 To rows.Count - 1 Step perPage
                Dim count = Math.Min(perPage, rows.Count - first)
                Dim page = doc.AddPage()
                page.Width = XUnit.FromPoint(size.Width)
                page.Height = XUnit.FromPoint(size.Height)
                Using gfx = XGraphics.FromPdfPage(page)
                    Dim hf = ws.HeadersFooters.DefaultPage
                    If hf.Header.LeftSection.Content <> "" Then gfx.DrawString(hf.Header.LeftSection.Content, font, XBrushes.Black, margin, margin / 2, XStringFormats.TopLeft)
                    If hf.Footer.LeftSection.Content <> "" Then gfx.DrawString(hf.Footer.LeftSection.Content, font, XBrushes.Black, margin, size.Height - margin / 2, XStringFormats.BottomLeft)
                    Dim x0 = margin + If(po.HorizontalCentered, (availW - tableW * scale) / 2, 0)
                    Dim y0 = margin + If(po.VerticalCentered, (availH - (count + headRows) * rowH * scale) / 2, 0)
                    gfx.TranslateTransform(Math.Max(margin, x0), Math.Max(margin, y0))
                    gfx.ScaleTransform(scale)
                    For i = -headRows To count - 1
                        Dim y = (i + headRows) * rowH, x = 0.0
                        Dim cells = If(i < 0, Enumerable.Range(0, cols).Select(AddressOf ColumnName).ToArray(), rows(first + i))
                        If headW > 0 Then DrawCell(gfx, font, If(i < 0, "", CStr(first + i + 1)), New XRect(x, y, headW, rowH), True, po.PrintGridlines)
                        x += headW
                        For c = 0 To cols - 1
                            DrawCell(gfx, font, If(c < cells.Length, cells(c), ""), New XRect(x, y, widths(c), rowH), i < 0, po.PrintGridlines)
                            x += widths(c)
                        Next
                    Next
                End Using
            Next
        End Sub

        Private Shared Sub DrawCell(ByVal gfx As XGraphics, ByVal font As XFont, ByVal text As String, ByVal box As XRect, ByVal heading As Boolean, ByVal grid As Boolean)
            If heading Then gfx.DrawRectangle(XBrushes.Gainsboro, box)
            If grid OrElse heading Then gfx.DrawRectangle(New XPen(XColors.Silver, 0.5), box)
            If String.IsNullOrEmpty(text) Then Return
            gfx.Save()
            gfx.IntersectClip(box)
            gfx.DrawString(text, font, XBrushes.Black, New XRect(box.X + 3, box.Y, box.Width - 6, box.Height), If(heading, XStringFormats.Center, XStringFormats.CenterLeft))
            gfx.Restore()
        End Sub
    End Class

End Namespace
