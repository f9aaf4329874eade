' Stand-in for: Redemption RDOFolder and RDOFolders (MAPI folders of a store).
' Hands on to: the folder tree and message lists that RDOPstStore read from the stand-in store.
Namespace Redemption
    ''' <summary>
    ''' A mail folder. FolderPath is "\\Store\A\B"; EntryID is unique across opened stores.
    ''' </summary>
    Public Class RDOFolder
        Friend ReadOnly lstChildren As New List(Of RDOFolder)
        Friend ReadOnly lstMessages As New List(Of RDOMail)

        Public ReadOnly Property Name As String
        Public ReadOnly Property FolderPath As String
        Public ReadOnly Property EntryID As String
        Public ReadOnly Property StoreID As String

        Friend Sub New(strName As String, strFolderPath As String, strEntryID As String, strStoreID As String)
            Name = strName
            FolderPath = strFolderPath
            EntryID = strEntryID
            StoreID = strStoreID
        End Sub

        ''' <summary>
        ''' Outlook item type of the first message: 0 mail, 1 appointment, 2 contact, 3 task,
        ''' 4 journal. An empty folder is a mail folder.
        ''' </summary>
        Public ReadOnly Property DefaultItemType As Integer
            Get
                If lstMessages.Count = 0 Then Return 0
                Dim strClass = UCase(lstMessages(0).MessageClass)
                If strClass.StartsWith("IPM.APPOINTMENT") Then Return 1
                If strClass.StartsWith("IPM.CONTACT") Then Return 2
                If strClass.StartsWith("IPM.TASK") Then Return 3
                If strClass.StartsWith("IPM.ACTIVITY") Then Return 4
                Return 0
            End Get
        End Property

        Public ReadOnly Property Folders As RDOFolders
            Get
                Return New RDOFolders(lstChildren)
            End Get
        End Property

        ''' <summary>
        ''' A new list of the folder's messages on each read, so a Sort changes only that list.
        ''' </summary>
        Public ReadOnly Property Items As RDOItems
            Get
                Return New RDOItems(lstMessages)
            End Get
        End Property

        Friend Function FindChild(strName As String) As RDOFolder
            Return lstChildren.FirstOrDefault(Function(f) String.Equals(f.Name, strName, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ''' <summary>
    ''' The subfolders of a folder, in store order.
    ''' </summary>
    Public Class RDOFolders
        Implements IEnumerable
        Private ReadOnly lstFolders As List(Of RDOFolder)

        Friend Sub New(lst As List(Of RDOFolder))
            lstFolders = lst
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return lstFolders.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return lstFolders.GetEnumerator()
        End Function
    End Class
End Namespace
