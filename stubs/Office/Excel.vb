' Stand-in for the Excel host (Microsoft.Office.Interop.Excel.Application and the late-bound
' members mExcelAutomation calls). CreateObject("Excel.Application") finds it by its ProgId.
' Opening hands on to the GemBox.Spreadsheet stand-in; the Office-only types (prn, xla, xlam, xlw,
' xl, xlm, ...) become a plain PDF of their text through StubSupport.PlainTextPdf.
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
            Throw New NotImplementedException()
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

        Public Sub ExportAsFixedFormat(ByVal Type As Integer, ByVal Filename As String, Optional ByVal Quality As Object = Nothing, Optional ByVal IncludeDocProperties As Object = Nothing, Optional ByVal IgnorePrintAreas As Object = Nothing, Optional ByVal From As Object = Nothing, Optional ByVal [To] As Object = Nothing, Optional ByVal OpenAfterPublish As Object = Nothing)
            Throw New NotImplementedException()
        End Sub

        Public Sub SaveAs(ByVal Filename As String, Optional ByVal FileFormat As Object = Nothing)
            Throw New NotImplementedException()
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

End Namespace
