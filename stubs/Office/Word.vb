' Stand-in for the Word host (Microsoft.Office.Interop.Word.Application and the late-bound members
' mWordAutomation calls). CreateObject("Word.Application") finds it by its ProgId. Files the
' GemBox.Document stand-in reads are handed on to it; the others (wpd, wps, ini, vb, css, ...)
' become a plain PDF of their text through StubSupport.PlainTextPdf.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Word

    <ProgId("Word.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Version As String = "16.0"
        Public Property ScreenUpdating As Boolean = True
        Public Property DisplayAlerts As Integer
        Public ReadOnly Property Documents As New Documents

        ''' <summary>
        ''' Quit does nothing in this stub, unlike Word, which closes the application.
        ''' </summary>
        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Documents
        Public Function Open(ByVal FileName As String, Optional ByVal ConfirmConversions As Object = Nothing) As Document
            If Not System.IO.File.Exists(FileName) Then Throw New System.IO.FileNotFoundException(FileName)
            ' Open only keeps the path, and the file is read first at export, so a file that
            ' cannot be read raises no error on opening, unlike Word.
            Return New Document(FileName)
        End Function
    End Class

    Public Class PageSetup
        Public Property PaperSize As Integer = 7
        ''' <summary>0 portrait, 1 landscape.</summary>
        Public Property Orientation As Integer
        Public Property LeftMargin As Single = 72
        Public Property RightMargin As Single = 72
        Public Property TopMargin As Single = 72
        Public Property BottomMargin As Single = 72
        Public Property Gutter As Single
        Public Property PageWidth As Single = 595
        Public Property PageHeight As Single = 842
    End Class

    Public Class Range
        ''' <summary>The stand-in keeps no pictures, so there is nothing to reshape.</summary>
        Public ReadOnly Property InlineShapes As New List(Of Object)
    End Class

    Public Class Section
        Public ReadOnly Property PageSetup As New PageSetup
        Public ReadOnly Property Range As New Range
    End Class

    Public Class Document
        ''' <summary>
        ''' There is always exactly one section, whatever the file holds, unlike Word, which has one
        ''' per section of the document.
        ''' </summary>
        Public ReadOnly Property Sections As New List(Of Section) From {New Section}
        Public Property Saved As Boolean
        Private ReadOnly Path As String

        Private Shared ReadOnly DocumentTypes As String() = {".docx", ".docm", ".dotx", ".dotm", ".doc", ".dot", ".odt", ".rtf", ".htm", ".html", ".mht", ".mhtml", ".txt", ".log", ".xml"}

        Friend Sub New(ByVal path As String)
            Me.Path = path
        End Sub

        ''' <summary>
        ''' Format 17 is PDF, the only one written. Landscape is kept from the first section.
        ''' </summary>
        Public Sub ExportAsFixedFormat(ByVal OutputFileName As String, ByVal ExportFormat As Integer, Optional ByVal OpenAfterExport As Object = Nothing, Optional ByVal OptimizeFor As Object = Nothing, Optional ByVal Range As Object = Nothing, Optional ByVal From As Object = Nothing, Optional ByVal [To] As Object = Nothing, Optional ByVal Item As Object = Nothing, Optional ByVal IncludeDocProps As Object = Nothing, Optional ByVal KeepIRM As Object = Nothing, Optional ByVal CreateBookmarks As Object = Nothing, Optional ByVal DocStructureTags As Object = Nothing, Optional ByVal BitmapMissingFonts As Object = Nothing, Optional ByVal UseISO19005_1 As Object = Nothing)
            If ExportFormat <> 17 Then Throw New NotSupportedException("Only PDF is written")
            ' Margins, paper size and page size set on PageSetup never reach the PDF, unlike Word.
            Dim landscape = Sections(0).PageSetup.Orientation = 1
            If DocumentTypes.Contains(System.IO.Path.GetExtension(Path).ToLowerInvariant()) Then
                Try
                    Dim doc = GemBox.Document.DocumentModel.Load(Path)
                    If landscape Then
                        For Each sec As GemBox.Document.Section In doc.Sections
                            sec.PageSetup.Orientation = GemBox.Document.Orientation.Landscape
                        Next
                    End If
                    doc.Save(OutputFileName, New GemBox.Document.PdfSaveOptions)
                    Return
                Catch ex As Exception
                End Try
            End If
            StubSupport.PlainTextPdf.Write(OutputFileName, System.IO.Path.GetFileName(Path), StubSupport.PlainTextPdf.ReadText(Path), landscape)
        End Sub

        Public Sub SaveAs(ByVal FileName As String, Optional ByVal FileFormat As Object = Nothing)
            ExportAsFixedFormat(FileName, CInt(FileFormat))
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

End Namespace
