' Stand-in for: Redemption RDOSession (COM object over Outlook's MAPI, ProgId Redemption.RDOSession).
' Hands on to: RDOPstStore, which reads a stand-in store (see there) with System.IO.Compression
' and MsgReader. One session holds at most one store, as the program logs one PST per session.
Imports System.Runtime.InteropServices

Namespace Redemption
    ''' <summary>
    ''' The session the program creates late-bound, one per opened store.
    ''' </summary>
    <ComVisible(True), ProgId("Redemption.RDOSession")>
    Public Class RDOSession
        Private objStore As RDOPstStore

        ''' <summary>
        ''' Accepted and kept; no key is checked.
        ''' </summary>
        Public Property AuthKey As String = ""

        ''' <summary>
        ''' Opens the store at Path read-only. A missing or unreadable file raises an error.
        ''' </summary>
        Public Function LogonPstStore(Path As String) As Object
            objStore = New RDOPstStore(Path)
            Return objStore
        End Function

        ''' <summary>
        ''' Folder by its FolderPath (\\Store\A\B, case-insensitive); Nothing when unknown.
        ''' </summary>
        Public Function GetFolderFromPath(FolderPath As String) As Object
            If objStore Is Nothing Then Return Nothing
            Return objStore.FindFolder(Function(f) String.Equals(f.FolderPath, FolderPath, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' Folder by EntryID (and StoreID when given); Nothing when unknown.
        ''' </summary>
        Public Function GetFolderFromID(EntryID As String, Optional StoreID As Object = Nothing) As Object
            If Not IsOwnStore(StoreID) Then Return Nothing
            Return objStore.FindFolder(Function(f) f.EntryID = CStr(EntryID))
        End Function

        ''' <summary>
        ''' Message by EntryID (and StoreID when given); Nothing when unknown.
        ''' </summary>
        Public Function GetMessageFromID(EntryID As String, Optional StoreID As Object = Nothing) As Object
            If Not IsOwnStore(StoreID) Then Return Nothing
            Return objStore.FindMessage(CStr(EntryID))
        End Function

        Private Function IsOwnStore(StoreID As Object) As Boolean
            If objStore Is Nothing Then Return False
            If StoreID Is Nothing OrElse CStr(StoreID) = "" Then Return True
            Return CStr(StoreID) = objStore.StoreID
        End Function
    End Class
End Namespace
