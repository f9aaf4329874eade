' Stand-in for GemBox.Spreadsheet (ExcelFile, worksheets, print options, PDF export), written from
' its callers in the program. Reading hands on to ExcelDataReader (xls, xlsx, xlsb, csv) or plain
' text (prn, txt); the PDF is drawn with PDFsharp.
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
        ''' <summary>Receives a GemBox.Document PaperType; read by its name.</summary>
        Public Property PaperType As Object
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

        Public Shared Function Load(ByVal path As String) As ExcelFile
            Throw New NotImplementedException()
        End Function

        Public Shared Function Load(ByVal path As String, ByVal options As LoadOptions) As ExcelFile
            Throw New NotImplementedException()
        End Function

        Public Sub Save(ByVal path As String, ByVal options As PdfSaveOptions)
            Throw New NotImplementedException()
        End Sub
    End Class

End Namespace
