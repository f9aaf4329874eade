' Stand-in for the Excel host (Microsoft.Office.Interop.Excel.Application and the late-bound
' members mExcelAutomation calls). CreateObject("Excel.Application") finds it by its ProgId.
' Opening hands on to the GemBox.Spreadsheet stand-in; the Office-only types (xla, xlam, xlw, xl,
' xlm, ...) become a plain PDF of their text through StubSupport.PlainTextPdf.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Version As String = "16.0"
        Public ReadOnly Property Workbooks As New Workbooks

        Public Function InchesToPoints(ByVal inches As Double) As Double
            Return inches * 72
        End Function

        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        ''' <summary>Raises when the file cannot be read, as Excel does.</summary>
        Public Function Open(ByVal Filename As String) As Workbook
            Return New Workbook(Filename)
        End Function
    End Class

    Public Class PageSetup
        Public Property LeftMargin As Double
        Public Property RightMargin As Double
        Public Property TopMargin As Double
        Public Property BottomMargin As Double
        Public Property HeaderMargin As Double
        Public Property FooterMargin As Double
        ''' <summary>1 portrait, 2 landscape.</summary>
        Public Property Orientation As Integer = 1
        ''' <summary>1 Letter; every other size is drawn as A4.</summary>
        Public Property PaperSize As Integer = 9
        Public Property CenterHorizontally As Boolean
        Public Property CenterVertically As Boolean
        Public Property PrintHeadings As Boolean
        Public Property PrintGridlines As Boolean
        Public Property Zoom As Object
        Public Property FitToPagesWide As Object
        Public Property FitToPagesTall As Object
    End Class

    Public Class Worksheet
        Public ReadOnly Property PageSetup As New PageSetup
    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As New List(Of Worksheet)
        Public Property Saved As Boolean
        Private ReadOnly Path As String
        Private ReadOnly Book As GemBox.Spreadsheet.ExcelFile

        Private Shared ReadOnly BookTypes As String() = {".xls", ".xlsx", ".xlsm", ".xlsb", ".xlt", ".xltx", ".xltm", ".csv"}

        ''' <summary>
        ''' Reads the file with the GemBox.Spreadsheet stand-in; a workbook type it cannot read
        ''' raises, any other type is kept as text for a plain page.
        ''' </summary>
        Friend Sub New(ByVal path As String)
            If Not System.IO.File.Exists(path) Then Throw New System.IO.FileNotFoundException(path)
            Me.Path = path
            Try
                Book = GemBox.Spreadsheet.ExcelFile.Load(path)
            Catch ex As Exception
                If BookTypes.Contains(System.IO.Path.GetExtension(path).ToLowerInvariant()) Then Throw
            End Try
            For i = 1 To If(Book Is Nothing, 1, Math.Max(1, Book.Worksheets.Count))
                Worksheets.Add(New Worksheet)
            Next
        End Sub

        ''' <summary>Type 0 is PDF, the only one written; each sheet keeps its page setup.</summary>
        Public Sub ExportAsFixedFormat(ByVal Type As Integer, ByVal Filename As String, Optional ByVal Quality As Object = Nothing, Optional ByVal IncludeDocProperties As Object = Nothing, Optional ByVal IgnorePrintAreas As Object = Nothing, Optional ByVal From As Object = Nothing, Optional ByVal [To] As Object = Nothing, Optional ByVal OpenAfterPublish As Object = Nothing)
            If Type <> 0 Then Throw New NotSupportedException("Only PDF is written")
            If Book Is Nothing Then
                StubSupport.PlainTextPdf.Write(Filename, System.IO.Path.GetFileName(Path), StubSupport.PlainTextPdf.ReadText(Path), Worksheets(0).PageSetup.Orientation = 2)
                Return
            End If
            For i = 0 To Book.Worksheets.Count - 1
                Dim ps = Worksheets(i).PageSetup, po = Book.Worksheets(i).PrintOptions
                po.Portrait = ps.Orientation <> 2
                po.PaperType = If(ps.PaperSize = 1, GemBox.Document.PaperType.Letter, GemBox.Document.PaperType.A4)
                po.HorizontalCentered = ps.CenterHorizontally
                po.VerticalCentered = ps.CenterVertically
                po.PrintHeadings = ps.PrintHeadings
                po.PrintGridlines = ps.PrintGridlines
                po.FitToPage = IsNumeric(ps.FitToPagesWide) AndAlso CInt(ps.FitToPagesWide) > 0
                po.FitWorksheetWidthToPages = If(po.FitToPage, CInt(ps.FitToPagesWide), 0)
            Next
            Book.Save(Filename, New GemBox.Spreadsheet.PdfSaveOptions)
        End Sub

        Public Sub SaveAs(ByVal Filename As String, Optional ByVal FileFormat As Object = Nothing)
            ExportAsFixedFormat(0, Filename)
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

End Namespace
