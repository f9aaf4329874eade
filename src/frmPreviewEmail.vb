Public Class frmPreviewEmail

    Public MessageEntryID As String = ""
    Public FolderStoreID As String = ""
    Public PstAccount As String = ""
    Public EmailFolderPath As String = ""

End Class
