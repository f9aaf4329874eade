Imports GemBox.Document
Imports GemBox.Email
Imports System.IO

Partial Module mExportToWordApp

    ''' <summary>
    ''' Converts the saved MSG of an Outlook item to the email PDF and saves the item's attachments
    ''' into a new temp folder, returned through strAttachmentsTempFolder. Returns the PDF path.
    ''' </summary>
    Public Function ConvertParentMsgFileToPdf(strMsgFile As String, strPdfFile As String, ByRef strAttachmentsTempFolder As String, objRdoItem As Object, strHeaderTitle As String) As String
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Converts the saved HTML of an Outlook item (which already carries its header block) to the
    ''' email PDF and saves the item's attachments as ConvertParentMsgFileToPdf does.
    ''' </summary>
    Public Function ConvertParentHtmlFileToPdf(strHtmlFile As String, strPdfFile As String, ByRef strAttachmentsTempFolder As String, objRdoItem As Object, strHeaderTitle As String) As String
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Converts an attached or dropped .msg to PDF, adds it to the merge list, then its attachments
    ''' through FiletoPDF. Returns the PDF path, or "" on failure.
    ''' </summary>
    Public Function ConvertMsgFileToPdf(strMsgFile As String, strPdfFile As String, strFileName As String, ByRef strAttachmentFilesPDFs As String) As String
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Same as ConvertMsgFileToPdf for an .eml file.
    ''' </summary>
    Public Function ConvertEmlFileToPdf(strEmlFile As String, strPdfFile As String, strFileName As String, ByRef strAttachmentFilesPDFs As String) As String
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Extracts the archive into a temp folder and converts each entry through FiletoPDF.
    ''' </summary>
    Public Sub ConvertZipFileToPdf(strZipFile As String, strOutputFolder As String, strFileName As String, ByRef strAttachmentFilesPDFs As String)
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' The src values of the img tags of the HTML, in document order.
    ''' </summary>
    Public Function GetAllImagesUrlsFromHTML(strHtml As String) As List(Of String)
        Throw New NotImplementedException()
    End Function

End Module
