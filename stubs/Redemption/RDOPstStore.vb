' Stand-in for: Redemption RDOPstStore (a PST store opened through Outlook's MAPI).
' Hands on to: System.IO.Compression.ZipFile, reading a stand-in store:
'   A stand-in .pst is a zip archive. Its root is the store's IPMRootFolder, named after the file
'   (without extension). Each directory in it is a mail folder: "Inbox/Sub/a.eml" gives the
'   folders Inbox and Inbox\Sub. Entries ending in .eml (MIME) or .msg (Outlook) are the messages
'   of their folder; other entries are ignored. Folders and messages keep the archive's order. An
'   entry's last-write time is the message's LastModificationTime. A .msg keeps its own class
'   (RDOMail.Create: RDOAppointmentItem, RDOTaskItem or RDOMail); an .eml is a mail. A folder's
'   DefaultItemType follows the class of its first message (mail when empty).
' The whole archive is read once at logon; nothing keeps the file open or writes to it.
Imports System.IO
Imports System.IO.Compression

Namespace Redemption
    ''' <summary>
    ''' One opened store: its folders and messages, with IDs unique across all stores opened in
    ''' this process.
    ''' </summary>
    Public Class RDOPstStore
        Private Shared intStoreCounter As Integer = 0
        Private ReadOnly lstFolders As New List(Of RDOFolder)
        Private ReadOnly dicMessages As New Dictionary(Of String, RDOMail)

        Public ReadOnly Property StoreID As String
        Public ReadOnly Property Name As String
        Public ReadOnly Property IPMRootFolder As RDOFolder

        Friend Sub New(strPath As String)
            If Not File.Exists(strPath) Then Throw New FileNotFoundException("The store was not found.", strPath)
            StoreID = "RDOSTORE" & Threading.Interlocked.Increment(intStoreCounter).ToString("X8")
            Name = Path.GetFileNameWithoutExtension(strPath)
            IPMRootFolder = AddFolder(Nothing, Name)
            Using objZip = ZipFile.OpenRead(strPath)
                For Each objEntry In objZip.Entries
                    Dim arrParts = objEntry.FullName.Replace("\", "/").Split("/"c).Where(Function(s) s <> "").ToArray()
                    Dim blnIsDir = objEntry.FullName.EndsWith("/") OrElse objEntry.FullName.EndsWith("\")
                    Dim intDirs = If(blnIsDir, arrParts.Length, arrParts.Length - 1)
                    Dim objFolder = IPMRootFolder
                    For i = 0 To intDirs - 1
                        objFolder = If(objFolder.FindChild(arrParts(i)), AddFolder(objFolder, arrParts(i)))
                    Next
                    Dim strExt = LCase(Path.GetExtension(objEntry.Name))
                    If Not blnIsDir AndAlso (strExt = ".eml" OrElse strExt = ".msg") Then
                        Dim arrBytes As Byte()
                        Using objIn = objEntry.Open(), objMem As New MemoryStream()
                            objIn.CopyTo(objMem)
                            arrBytes = objMem.ToArray()
                        End Using
                        Dim objMail = RDOMail.Create(StoreID & "M" & (dicMessages.Count + 1).ToString("X6"), StoreID, arrBytes, strExt = ".msg", objEntry.LastWriteTime.LocalDateTime)
                        dicMessages.Add(objMail.EntryID, objMail)
                        objFolder.lstMessages.Add(objMail)
                    End If
                Next
            End Using
        End Sub

        Private Function AddFolder(objParent As RDOFolder, strName As String) As RDOFolder
            Dim strFolderPath = If(objParent Is Nothing, "\\" & strName, objParent.FolderPath & "\" & strName)
            Dim objFolder As New RDOFolder(strName, strFolderPath, StoreID & "F" & (lstFolders.Count + 1).ToString("X4"), StoreID)
            lstFolders.Add(objFolder)
            If objParent IsNot Nothing Then objParent.lstChildren.Add(objFolder)
            Return objFolder
        End Function

        Friend Function FindFolder(fnMatch As Func(Of RDOFolder, Boolean)) As RDOFolder
            Return lstFolders.FirstOrDefault(fnMatch)
        End Function

        Friend Function FindMessage(strEntryID As String) As RDOMail
            Dim objMail As RDOMail = Nothing
            dicMessages.TryGetValue(strEntryID, objMail)
            Return objMail
        End Function
    End Class
End Namespace
