Partial Public Class fMain
    Inherits System.Windows.Forms.Form

    Public Function OpenFileFromDisk(strFilter As String) As String()
        Throw New NotImplementedException()
    End Function

    Private Sub LoadPST(strPSTFilePath As String)
        Throw New NotImplementedException()
    End Sub

    Private Function FindRootNode(objTreeNode As TreeNode) As TreeNode
        Throw New NotImplementedException()
    End Function

    Private Sub ListEmailsInLV(objNode As TreeNode)
        Throw New NotImplementedException()
    End Sub

    Private Function ListEmailsFromFolderPage(intPage As Integer) As String
        Throw New NotImplementedException()
    End Function

    Private Sub subSaveEmailsToPdfs()
        Throw New NotImplementedException()
    End Sub

    Private Function AskForFilePathToSave(strDefaultName As String) As String
        Throw New NotImplementedException()
    End Function

End Class
