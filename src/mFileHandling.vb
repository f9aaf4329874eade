Imports System.Text
Imports System.Globalization

''' <summary>
''' Being a Module, every member is implicitly Shared and can be called unqualified from anywhere in
''' the project.
''' </summary>
Public Module mFileHandling
    ''' <summary>
    ''' Alias of the hive enum kept under the Win32-style name so the registry reads in
    ''' IsOutlook64Bit can pass it directly.
    ''' </summary>
    Public Const HKEY_LOCAL_MACHINE As Microsoft.Win32.RegistryHive = Microsoft.Win32.RegistryHive.LocalMachine
    ''' <summary>
    ''' Carries one progress-bar update: a caption, a maximum, which of the three bars it targets,
    ''' and optional mailbox and message names. As a Structure it is copied on assignment, and its
    ''' Dim fields are Public by default.
    ''' </summary>
    Structure ControlWithText
        ''' <summary>
        ''' The values are 0, 1 and 2 in the order declared, because only the first member is given
        ''' a value.
        ''' </summary>
        Enum eStatusBar As Integer
            eAttachment = 0
            eEmail
            eFolder
        End Enum
        Dim Text As String
        Dim Maximum As Integer
        Dim InnerProgressBar As eStatusBar
        Dim PstName As String
        Dim EmailName As String
        ''' <summary>
        ''' VB names are case-insensitive, so the parameters text and PstName hide the fields of the
        ''' same name, and Me. is what sends each value to the field. The optional names default to
        ''' "" so callers that report only a count can leave them out.
        ''' </summary>
        Public Sub New(text As String, max As Integer, eBarType As eStatusBar, Optional PstName As String = "", Optional emailName As String = "")
            Me.Text = text
            Me.Maximum = max
            Me.InnerProgressBar = eBarType
            Me.PstName = PstName
            Me.EmailName = emailName
        End Sub
    End Structure

    ''' <summary>
    ''' Returns the DNS host name of the local machine.
    ''' </summary>
    Public Function ComputerName() As String
        Return System.Net.Dns.GetHostName
    End Function

    ''' <summary>
    ''' Resolves the host name through Dns.GetHostByName and returns the first entry of AddressList
    ''' as text. An empty list makes AddressList(0) throw, which sends control to LocalError. The
    ''' result is Nothing if the error handler returns, because IPAddress is never assigned on that
    ''' path. GetIPAddress does the same work.
    ''' </summary>
    Public Function IPAddress() As String
        On Error GoTo LocalError
10:     Dim strComputerName As String = System.Net.Dns.GetHostName
20:     Dim strIPAddress As String = System.Net.Dns.GetHostByName(strComputerName).AddressList(0).ToString
40:     IPAddress = strIPAddress
' Success falls through to here, and the Exit Function below keeps LocalError from running after a
' normal result.
EndSub:
50:     Exit Function

' Err.Description, Err.Number and the Erl() location go to subGlobalErrorHandler, and the function
' then ends with whatever IPAddress holds.
LocalError:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.IPAddress")
    End Function

    ''' <summary>
    ''' Environment.UserName, the user name associated with the current thread.
    ''' </summary>
    Public Function ComputerUserName() As String
        Return System.Environment.UserName
    End Function

    ''' <summary>
    ''' Returns iLength characters drawn from the literal below. A length of 0 or less gives an
    ''' empty string. A new Random is made on every call, seeded from a new Guid, so calls within
    ''' the same tick return different strings.
    ''' </summary>
    Public Function GenerateRandomString(ByRef iLength As Integer) As String
10:     On Error GoTo LocalError
        'Instantiate random number generator.  
20:     Dim r As New Random(Guid.NewGuid().GetHashCode())
        'Possible characters  
30:     Dim strLegalCharacters As Char() = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLOMNOPQRSTUVWXYZ0123456789".ToCharArray
        'String to hold the generated password 
40:     Dim strPassword As String = ""
50:     For i As Integer = 0 To iLength - 1
60:         strPassword += strLegalCharacters.GetValue(r.Next(0, strLegalCharacters.Length))
70:     Next
80:     Return strPassword
' Each character is picked on its own with r.Next(0, Length), whose upper bound is exclusive, so
' any position in the literal can be drawn. iLength is ByRef but is only read.
EndSub:
90:     Exit Function

' An error here yields Nothing rather than a partly built string, because the Return is never
' reached.
LocalError:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GenerateRandomString")
    End Function

    ''' <summary>
    ''' Builds a path for the given name inside the PTPC temp folder without creating the file.
    ''' fncClearEndSlash plus "\" gives exactly one separator. For example, "a.pdf" becomes
    ''' "%TEMP%\PTPC\a.pdf". GetTruncatedFullFilePath then shortens the result if it is longer than
    ''' 240 characters, and the final path is added to dicTempfolders before it is returned.
    ''' </summary>
    Public Function GetTempFile(ByVal strTempFileName As String) As String
10:     On Error GoTo LocalError
20:     Dim strTempPath As String = ""
30:     strTempPath = fncClearEndSlash(GetWindowsTempPTPCFolder()) & "\" & strTempFileName
40:     strTempPath = GetTruncatedFullFilePath(strTempPath)
50:     dicTempfolders.Add(strTempPath, Nothing, Nothing, Nothing)
60:     Return strTempPath
EndSub:
70:     Exit Function
' Any failure, including the Add to dicTempfolders, ends here, and the caller gets Nothing instead
' of a path.
LocalError:
80:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetTempFile")
    End Function

    ''' <summary>
    ''' Returns the user's temp folder plus "PTPC\" with the trailing backslash, creating the folder
    ''' when DirectoryExists is False; the empty Then branch means an existing folder is left alone.
    ''' If creation fails, the Return is skipped and the function yields Nothing after the handler
    ''' call.
    ''' </summary>
    Public Function GetWindowsTempPTPCFolder() As String
10:     Dim strTempPath As String = ""
20:     On Error GoTo LocalError
30:     strTempPath = fncClearEndSlash(My.Computer.FileSystem.SpecialDirectories.Temp) & "\PTPC\"

40:     If My.Computer.FileSystem.DirectoryExists(strTempPath) Then
50:     Else
60:         My.Computer.FileSystem.CreateDirectory(strTempPath)
70:     End If
80:     Return strTempPath
EndSub:
90:     Exit Function

LocalError:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetWindowsTempEpoFolder")
    End Function

    ''' <summary>
    ''' Creates a folder with a random six-character name under the PTPC folder, such as
    ''' "%TEMP%\PTPC\aB3xZ9\", and returns it with a trailing backslash. If the parent lookup
    ''' failed, Nothing compares equal to "" in VB, so the random step is skipped. A random name
    ''' that already exists is reused rather than drawn again. The returned path is always added to
    ''' dicTempfolders.
    ''' </summary>
    Public Function GetWindowsTempPTPCSubFolder() As String
10:     On Error GoTo LocalError
20:     Dim strTempPath As String = ""
30:     strTempPath = GetWindowsTempPTPCFolder()

40:     If strTempPath <> "" Then
50:         strTempPath = fncClearEndSlash(strTempPath) & "\" & GenerateRandomString(6) & "\"

60:         If My.Computer.FileSystem.DirectoryExists(strTempPath) Then
70:         Else
80:             My.Computer.FileSystem.CreateDirectory(strTempPath)
90:         End If
100:    End If
110:    dicTempfolders.Add(strTempPath, Nothing, Nothing, Nothing)
120:    Return strTempPath
EndSub:
130:    Exit Function
LocalError:
140:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetWindowsTempEpoSubFolder")
    End Function

    ''' <summary>
    ''' GetProcessesByName matches the process name without its ".exe". Each match is killed and
    ''' then waited on before the next, so the call blocks until each process is gone. The first
    ''' failure, such as a process that exits on its own or cannot be opened, jumps to LocalError
    ''' and leaves the remaining processes untouched. An empty array skips the loop.
    ''' </summary>
    Public Sub KillAllProcesses(AppName As String)
        ' Declare the variables.
10:     On Error GoTo LocalError
        ' The array is a snapshot, so a process started after GetProcessesByName returns is not
        ' killed.
        Dim procs() As Process
20:     procs = System.Diagnostics.Process.GetProcessesByName(AppName)


        ' We now have an array of all the processes
        ' running with the appname passed to the method.

        ' Enumerate the array and kill each occurrence.

30:     For i As Integer = 0 To procs.Count - 1

40:         procs(i).Kill()

50:         procs(i).WaitForExit()
60:     Next
EndSub:
70:     Exit Sub

LocalError:
80:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "KillAllProcesses")
    End Sub

    ''' <summary>
    ''' Cuts to the first 25 characters. Shorter input, and Nothing, come back unchanged, since
    ''' Len(Nothing) is 0.
    ''' </summary>
    Public Function GetFileName25characters(strFileName As String) As String
10:     On Error GoTo LocalError
20:     Dim strFileName25Char As String = ""
30:     If Len(strFileName) > 25 Then
40:         strFileName25Char = Left(strFileName, 25)
50:     Else
60:         strFileName25Char = strFileName
70:     End If

80:     Return strFileName25Char
EndSub:
90:     Exit Function

LocalError:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetFileName25characters")
    End Function

    ''' <summary>
    ''' The cap used here is 95 characters; shorter input is returned as is.
    ''' </summary>
    Public Function GetFileName50characters(strFileName As String) As String
10:     On Error GoTo LocalError
20:     Dim strFileName50Char As String = ""
30:     If Len(strFileName) > 95 Then
40:         strFileName50Char = Left(strFileName, 95)
50:     Else
60:         strFileName50Char = strFileName
70:     End If
80:     Return strFileName50Char
EndSub:
90:     Exit Function
LocalError:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetFileName50characters")
    End Function

    ''' <summary>
    ''' Parses in three tries. First it uses VB's implicit String-to-Date conversion under the
    ''' current culture. Next it uses ParseExact with the culture's short date pattern plus a space
    ''' plus its long time pattern, read through InvariantInfo. Last it uses the short date pattern
    ''' alone. Each try re-arms On Error Resume Next before it and On Error GoTo after, so only the
    ''' last failure reaches the handler. Empty patterns fall back to "M/d/yyyy" and "h:mm:ss tt".
    ''' Empty input returns the default Date, 01/01/0001 00:00:00.
    ''' </summary>
    Public Function GetCuluturedDate(strDateString As String) As Date
10:     On Error GoTo LocalError

20:     If strDateString = "" Then
30:         Exit Function
40:     End If

50:     On Error Resume Next
60:     Dim dteValue As Date = strDateString

70:     If Err.Number <> 0 Then
80:         Err.Clear()

90:         On Error GoTo LocalError
110:        Dim culture As CultureInfo = CultureInfo.CurrentCulture
120:        Dim shortDatePattern As String = culture.DateTimeFormat.ShortDatePattern
130:        If shortDatePattern = "" Then
140:            shortDatePattern = "M/d/yyyy"
150:        End If
160:        Dim longTimePattern As String = culture.DateTimeFormat.LongTimePattern
170:        If longTimePattern = "" Then
180:            longTimePattern = "h:mm:ss tt"
190:        End If
200:        Dim dateTimeFormat As String = shortDatePattern & " " & longTimePattern
210:        On Error Resume Next
220:        dteValue = Date.ParseExact(strDateString, dateTimeFormat, DateTimeFormatInfo.InvariantInfo)

230:        If Err.Number <> 0 Then
240:            Err.Clear()
250:            On Error GoTo LocalError
260:            dteValue = Date.ParseExact(strDateString, shortDatePattern, DateTimeFormatInfo.InvariantInfo)
270:        End If
280:    End If

290:    Return dteValue
EndSub:
300:    Exit Function
LocalError:
310:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileHandling.GetCuluturedDate")
    End Function

    ''' <summary>
    ''' Drops exactly one trailing "/" or "\", so "C:\a\\" becomes "C:\a\". Most callers use it
    ''' before appending "\" so that separators are never doubled. Empty input comes back unchanged,
    ''' because Right returns "".
    ''' </summary>
    Public Function fncClearEndSlash(ByVal strPath As String) As String
10:     On Error Resume Next
20:     If (Right(strPath, 1) = "/") Or (Right(strPath, 1) = "\") Then
30:         fncClearEndSlash = Left(strPath, Len(strPath) - 1)
40:     Else
50:         fncClearEndSlash = strPath
60:     End If
70:     Err.Clear()
    End Function

    Public Function GetAppFolderPath() As String
10:     On Error GoTo LocalError
20:     Dim strCodeBase As String = System.Reflection.Assembly.GetExecutingAssembly.CodeBase
        '''Turn the "file:///" URI into the local path of the exe
30:     strCodeBase = New Uri(strCodeBase).LocalPath
        '''Get Folder path, with its trailing separator
50:     strCodeBase = IO.Path.GetDirectoryName(strCodeBase) & IO.Path.DirectorySeparatorChar
60:     Return strCodeBase
EndSub:
70:     Exit Function

LocalError:
80:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetAppFolderPath")

    End Function

    ''' <summary>
    ''' Runs "&lt;folder&gt;\&lt;strApp&gt;.exe" with strCommand as its argument string, so strApp
    ''' must not already end in ".exe". A given strPath is used only when the exe exists there;
    ''' otherwise the application folder is used. For example, "tool" with "D:\bin\" runs
    ''' "D:\bin\tool.exe" if present, else "&lt;app folder&gt;\tool.exe". A missing exe or a failed
    ''' start is swallowed, and the caller gets no signal.
    ''' </summary>
    Public Sub subExecute(strApp As String, strCommand As String, Optional ByVal strPath As String = "")
10:     On Error Resume Next
20:     Dim strAppPath As String = ""
30:     Dim strCurrentAppPath As String = GetAppFolderPath()

40:     If strPath <> "" Then
50:         strAppPath = fncClearEndSlash(strPath) & "\" & strApp & ".exe"
60:         If Not My.Computer.FileSystem.FileExists(strAppPath) Then
70:             strAppPath = fncClearEndSlash(strCurrentAppPath) & "\" & strApp & ".exe"
80:         End If
90:     Else
100:        strAppPath = fncClearEndSlash(strCurrentAppPath) & "\" & strApp & ".exe"
110:    End If

120:    System.Diagnostics.Process.Start(strAppPath, strCommand)

130:    Err.Clear()
    End Sub

    ''' <summary>
    ''' Hands the file path or URL straight to Process.Start and discards any error, so the caller
    ''' cannot tell whether anything opened.
    ''' </summary>
    Public Sub ExecuteShell(strFileorURL As String)
10:     On Error Resume Next
20:     System.Diagnostics.Process.Start(strFileorURL)
30:     Err.Clear()
    End Sub

    ''' <summary>
    ''' The last backslash is located in the path with its trailing separator removed, but the name
    ''' is taken from the original string. "C:\a\b" gives "b", while "C:\a\b\" gives "b\", keeping
    ''' the separator; GetTruncatedFullFolderPath relies on this. A path with no backslash comes
    ''' back whole.
    ''' </summary>
    Public Function GetFolderNameFromPath(strFolderPathTemp As String) As String
10:     On Error Resume Next
20:     Dim strFolderName As String
30:     strFolderName = fncClearEndSlash(strFolderPathTemp)
40:     Dim lngSlashPos As Integer = InStrRev(strFolderName, "\")
50:     strFolderName = Right(strFolderPathTemp, Len(strFolderPathTemp) - lngSlashPos)
60:     Err.Clear()
70:     Return strFolderName
    End Function

    ''' <summary>
    ''' ReplaceNameWithValidSymbols runs first, so every "\", "/" and ":" is already "-" before the
    ''' removal steps. Those steps then delete ?, *, &lt;, &gt;, |, double quotes, apostrophes, tabs
    ''' and &amp;. For example, "a/b:c?.pdf" becomes "a-b-c.pdf". Unlike the underscore variant, the
    ''' result can be empty.
    ''' </summary>
    Public Function GetValidWindowsFileName(ByVal strRawFileName As String) As String
20:     On Error Resume Next
30:     Dim strValidFileName As String = ReplaceNameWithValidSymbols(strRawFileName)
40:     strValidFileName = Replace(strValidFileName, "?", "")
50:     strValidFileName = Replace(strValidFileName, "/", "")
60:     strValidFileName = Replace(strValidFileName, "\", "")
70:     strValidFileName = Replace(strValidFileName, "*", "")
80:     strValidFileName = Replace(strValidFileName, "<", "")
90:     strValidFileName = Replace(strValidFileName, ">", "")
100:    strValidFileName = Replace(strValidFileName, "|", "")
110:    strValidFileName = Replace(strValidFileName, """", "")
120:    strValidFileName = Replace(strValidFileName, "'", "")
130:    strValidFileName = Replace(strValidFileName, vbTab, "")
140:    strValidFileName = Replace(strValidFileName, "&", "")
150:    strValidFileName = Replace(strValidFileName, """", "")

160:    Err.Clear()
170:    Return strValidFileName
    End Function

    ''' <summary>
    ''' Cuts to the first 29 characters; shorter input is returned unchanged.
    ''' </summary>
    Public Function GetFileName29characters(strFileName As String) As String
10:     On Error GoTo LocalError
20:     Dim strFileName25Char As String = ""
30:     If Len(strFileName) > 29 Then
40:         strFileName25Char = Left(strFileName, 29)
50:     Else
60:         strFileName25Char = strFileName
70:     End If

80:     Return strFileName25Char
EndSub:
90:     Exit Function

LocalError:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "mFileHandling.GetFileName29characters")
    End Function

    ''' <summary>
    ''' Does the same cleaning as GetValidWindowsFileName, but each removed character becomes "_",
    ''' apart from tabs, which are dropped. The later double-quote removal finds none, because
    ''' quotes were already turned into "_". For example, "Q&amp;A: *draft*" becomes "Q_A- _draft_".
    ''' An empty result is replaced by GetRandom(100000, 999999), converted to a string.
    ''' </summary>
    Public Function GetValidWindowsFileNameReplaceWithUnderscore(strRawFileName As String) As String
20:     On Error Resume Next
30:     Dim strValidFileName As String = ReplaceNameWithValidSymbols(strRawFileName)
40:     strValidFileName = Replace(strValidFileName, "?", "_")
50:     strValidFileName = Replace(strValidFileName, "/", "_")
60:     strValidFileName = Replace(strValidFileName, "\", "_")
70:     strValidFileName = Replace(strValidFileName, "*", "_")
80:     strValidFileName = Replace(strValidFileName, "<", "_")
90:     strValidFileName = Replace(strValidFileName, ">", "_")
100:    strValidFileName = Replace(strValidFileName, "|", "_")
110:    strValidFileName = Replace(strValidFileName, """", "_")
120:    strValidFileName = Replace(strValidFileName, "'", "_")
130:    strValidFileName = Replace(strValidFileName, vbTab, "")
140:    strValidFileName = Replace(strValidFileName, "&", "_")
150:    strValidFileName = Replace(strValidFileName, """", "")

160:    If strValidFileName = "" Then
170:        strValidFileName = GetRandom(100000, 999999)
180:    End If
190:    Err.Clear()
200:    Return strValidFileName
    End Function

    ''' <summary>
    ''' Cuts to the first 248 characters; shorter input is returned unchanged.
    ''' </summary>
    Public Function GetFileName250characters(strFileName As String) As String
10:     On Error GoTo LocalError
20:     Dim strFileName250Char As String = ""
30:     If Len(strFileName) > 248 Then
40:         strFileName250Char = Left(strFileName, 248)
50:     Else
60:         strFileName250Char = strFileName
70:     End If

80:     Return strFileName250Char
EndSub:
90:     Exit Function

LocalError:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOffice.GetFileName250characters")
    End Function

    ''' <summary>
    ''' Maps "\", "/" and ":" to "-" so that parts of a name such as a subject keep their spacing
    ''' instead of merging. For example, "10/12 Report: Q1" becomes "10-12 Report- Q1". Both
    ''' Windows-name cleaners start from this result.
    ''' </summary>
    Public Function ReplaceNameWithValidSymbols(strRawName As String) As String
        'http://office.microsoft.com/en-us/outlook-help/remove-invalid-characters-from-the-file-name-when-you-save-attachments-HP003031524.aspx
20:     On Error Resume Next
30:     Dim strValidFileName As String = strRawName
40:     strValidFileName = Replace(strValidFileName, "\", "-")
50:     strValidFileName = Replace(strValidFileName, "/", "-")
60:     strValidFileName = Replace(strValidFileName, ":", "-")
70:     Err.Clear()
80:     Return strValidFileName
    End Function

    ''' <summary>
    ''' Returns the text up to and including the last backslash, so "C:\a\b.txt" gives "C:\a\". Only
    ''' "\" counts as a separator here, whereas fncGetFileName also accepts "/".
    ''' </summary>
    Public Function fncGetFolderPath(ByVal strFilePath As String) As String
10:     On Error Resume Next
        ' Declared outside the loop so that after Exit For it still holds the separator's
        ' position, which Left then uses as the length.
        Dim CCount As Integer

20:     For CCount = Len(strFilePath) To 0 Step -1
30:         If Mid(strFilePath, CCount, 1) = "\" Then
40:             Exit For
50:         End If
60:     Next

70:     Err.Clear()
80:     fncGetFolderPath = Left(strFilePath, CCount)
    End Function


    ''' <summary>
    ''' Scans from the end for "\" or "/" and returns what follows it. "C:\a/b.pdf" gives "b.pdf",
    ''' input with no separator comes back whole, and a path ending in a separator gives "".
    ''' GetFileNameWithoutExtension checks for that empty case.
    ''' </summary>
    Public Function fncGetFileName(ByVal strFullPath As String) As String
10:     On Error GoTo LocalError
20:     Dim CCount As Integer
30:     Dim STemp As String
40:     STemp = strFullPath
50:     For CCount = Len(strFullPath) To 1 Step -1
60:         If (Mid(strFullPath, CCount, 1) = "\") Or (Mid(strFullPath, CCount, 1) = "/") Then
70:             STemp = Mid(strFullPath, CCount + 1)
80:             Exit For
90:         End If
100:    Next
120:    Return STemp
EndSub:
130:    Exit Function
LocalError:
140:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.fncGetFileName")
    End Function

    ''' <summary>
    ''' Returns the part after the last dot with its dot and original case, so "a.tar.GZ" gives
    ''' ".GZ". A name ending in "." or with no dot at all gives "".
    ''' </summary>
    Public Function GetExtensionNameFromFileName(strFileName As String) As String
10:     On Error GoTo LocalError
20:     Dim strExtensionName As String = ""
30:     Dim lngDotPos As Long = 0
40:     lngDotPos = InStrRev(strFileName, ".")
50:     If lngDotPos > 0 Then
60:         strExtensionName = Right$(strFileName, Len(strFileName) - lngDotPos)
70:         If strExtensionName <> "" And lngDotPos <> 0 Then
80:             strExtensionName = "." & strExtensionName
90:         End If
100:    End If
110:    Return strExtensionName
EndSub:
120:    Exit Function
LocalError:
130:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetExtensionNameFromFileName")
    End Function

    ''' <summary>
    ''' Only the lowercased extensions jpg, png and gif count, so "photo.JPG" is an image and
    ''' "photo.jpeg" is not.
    ''' </summary>
    Public Function IsImageFile(filename As String) As Boolean
10:     On Error GoTo LocalError
20:     Dim valid As String = ""
30:     Dim ext As String = LCase(GetExtensionNameWithoutDotFromFileName(filename))
40:     If ext = "jpg" OrElse ext = "png" OrElse ext = "gif" Then
50:         valid = True
60:     Else
70:         valid = False
80:     End If
90:     Return valid
EndSub:
100:    Exit Function
LocalError:
110:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.IsImageFile")
    End Function

    ''' <summary>
    ''' Same last-dot rule as GetExtensionNameFromFileName but without the dot and always
    ''' lowercased, so "Report.PDF" gives "pdf".
    ''' </summary>
    Public Function GetExtensionNameWithoutDotFromFileName(strFileName As String) As String
10:     On Error GoTo LocalError
20:     Dim strExtensionName As String = ""
30:     Dim lngDotPos As Long = 0
        'Try with last dot
50:     lngDotPos = InStrRev(strFileName, ".")
60:     If lngDotPos > 0 Then
70:         strExtensionName = Right$(strFileName, Len(strFileName) - lngDotPos)
80:     End If
90:     Return LCase(strExtensionName)
EndSub:
100:    Exit Function
LocalError:
110:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetExtensionNameWithoutDotFromFileName")
    End Function

    ''' <summary>
    ''' Keeps only the text after the last "---", lowercased. Adding Len("---") - 1 moves to the
    ''' separator's final character, so Right takes exactly what follows. For "Mail---Sub---Att.PDF"
    ''' the last "---" starts at 11, the cut is at 13, and Right(20 - 13) gives "Att.PDF", returned
    ''' as "att.pdf". With no "---", the whole name is lowercased.
    ''' </summary>
    Public Function getFileNameWithoutInnerAttachmentSpace(strFileName As String) As String
10:     On Error GoTo LocalError
20:     Dim strComposedFileName As String = strFileName
30:     Dim lngDotPos As Integer = 0
40:     lngDotPos = InStrRev(strFileName, "---")

50:     If lngDotPos > 0 Then
60:         lngDotPos = lngDotPos + Len("---") - 1
70:         strComposedFileName = Right$(strFileName, Len(strFileName) - lngDotPos)
80:     End If
90:     Return LCase(strComposedFileName)
EndSub:
100:    Exit Function
LocalError:
110:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.getFileNameWithoutInnerAttachmentSpace")
    End Function

    ''' <summary>
    ''' The folder part is removed first through fncGetFileName, and a path ending in a separator,
    ''' which leaves "", falls back to the whole input. "C:\x\Report.final.pdf" gives
    ''' "Report.final", and ".gitignore" gives "".
    ''' </summary>
    Public Function GetFileNameWithoutExtension(strFileName As String) As String
        '''''''''''Warning: only the part after the last dot is removed
        ''''''''''' "Name.zip" = Name
        ''''''''''' "Name.json.vcard" = Name.json
        ''''''''''' "name.asiant.bak" = name.asiant
10:     On Error GoTo LocalError
20:     Dim strFileNameRaw As String = fncGetFileName(strFileName)
30:     If strFileNameRaw = "" Then
40:         strFileNameRaw = strFileName
50:     End If

60:     Dim lngDotPos As Integer = InStrRev(strFileNameRaw, ".")
70:     If lngDotPos > 0 Then
80:         strFileNameRaw = Left(strFileNameRaw, lngDotPos - 1)
90:     End If

100:    Return strFileNameRaw
EndSub:
120:    Exit Function
LocalError:
130:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetFileNameWithoutExtension")
    End Function

    ''' <summary>
    ''' Keeps the folder and cuts at the last dot anywhere in the string, so "C:\a\b.pdf" gives
    ''' "C:\a\b". Input with no dot is returned as is.
    ''' </summary>
    Public Function GetFilePathWithoutExtensionGeneric(strFileName As String) As String
        On Error GoTo LocalError
10:     Dim strPath As String = strFileName
20:     Dim lngDotPos As Integer = InStrRev(strPath, ".")
30:     If lngDotPos > 0 Then
40:         strPath = Left$(strPath, lngDotPos - 1)
50:     End If
        Return strPath
EndSub:
70:     Exit Function

LocalError:
80:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetFilePathWithoutExtensionGeneric")
    End Function

    ''' <summary>
    ''' Leaves paths of 240 characters or fewer untouched. A longer path is split into folder, base
    ''' name and lowercased extension, with ".pdf.tmp" counted as one seven-character extension. The
    ''' base name may use 240 minus the folder length (with one trailing "\") minus the extension
    ''' length minus 1 for the dot. A longer base name is cut to that budget and "~" is appended. If
    ''' the budget is zero or less, only the first five characters of the base name are kept. The
    ''' steps are the same as in GetTruncatedFullFilePath.
    ''' </summary>
    Public Function GetTruncatedFullFilePath200(ByVal strRawFileName As String) As String
10:     On Error GoTo LocalError
20:     Dim strFileExt As String = ""
30:     Dim strExt As String = ""
40:     Dim strFileName As String = ""
50:     Dim strFileNamePart As String = ""
60:     Dim strFilePath As String = ""
70:     Dim strFolderPath As String = ""
80:     Dim strFilePathTruncated As String = ""
90:     Dim lngFilePathLen As Integer = 0
100:    Dim lngLenghtToTruncate As Integer = 0
110:    Dim lngFolderLen As Integer = 0

120:    lngFilePathLen = Len(strRawFileName)
130:    If lngFilePathLen > 240 Then
140:        strFileName = fncGetFileName(strRawFileName)
150:        strFileExt = LCase(GetExtensionNameWithoutDotFromFileName(strFileName))
            'check for .pdf.tmp
160:        If strFileExt = "tmp" Then
170:            Dim strTemp As String = ""
180:            strTemp = Right(strFileName, Len(".pdf.tmp"))
190:            If strTemp = ".pdf.tmp" Then
200:                strFileExt = "pdf.tmp"
210:            End If
220:        End If
230:        strFileNamePart = GetFileNameWithoutExtension(strFileName)
240:        strFolderPath = fncGetFolderPath(strRawFileName)

250:        lngFolderLen = Len(fncClearEndSlash(strFolderPath) & "\")
260:        lngLenghtToTruncate = 240 - lngFolderLen - Len(strFileExt) - 1
270:        If lngLenghtToTruncate > 0 Then
280:            If Len(strFileNamePart) > lngLenghtToTruncate Then
290:                strFilePathTruncated = Left(strFileNamePart, lngLenghtToTruncate) & "~"
300:            Else
310:                strFilePathTruncated = strFileNamePart
320:            End If
330:        Else
340:            strFilePathTruncated = Left(strFileNamePart, 5)
350:        End If

360:        If strFileExt <> "" Then
370:            strExt = "." & strFileExt
380:        End If

390:        strFilePath = fncClearEndSlash(strFolderPath) & "\" & strFilePathTruncated & strExt
400:    Else
410:        strFilePath = strRawFileName
420:    End If
430:    Return strFilePath
EndSub:
440:    Exit Function
LocalError:
450:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetTruncatedFullFilePath")
    End Function

    ''' <summary>
    ''' Same truncation as GetTruncatedFullFilePath200. Worked example: a 200-character folder
    ''' including its "\" with extension "pdf" gives a budget of 240 - 200 - 3 - 1 = 36. A
    ''' 60-character base name becomes its first 36 characters plus "~.pdf", for a total of 241
    ''' characters. The extension comes back lowercased even when only the base name needed cutting.
    ''' </summary>
    Public Function GetTruncatedFullFilePath(ByVal strRawFileName As String) As String
10:     On Error GoTo LocalError
20:     Dim strFileExt As String = ""
30:     Dim strExt As String = ""
40:     Dim strFileName As String = ""
50:     Dim strFileNamePart As String = ""
60:     Dim strFilePath As String = ""
70:     Dim strFolderPath As String = ""
80:     Dim strFilePathTruncated As String = ""
90:     Dim lngFilePathLen As Integer = 0
100:    Dim lngLenghtToTruncate As Integer = 0
110:    Dim lngFolderLen As Integer = 0

120:    lngFilePathLen = Len(strRawFileName)
130:    If lngFilePathLen > 240 Then
140:        strFileName = fncGetFileName(strRawFileName)
150:        strFileExt = LCase(GetExtensionNameWithoutDotFromFileName(strFileName))
            'check for .pdf.tmp
160:        If strFileExt = "tmp" Then
170:            Dim strTemp As String = ""
180:            strTemp = Right(strFileName, Len(".pdf.tmp"))
190:            If strTemp = ".pdf.tmp" Then
200:                strFileExt = "pdf.tmp"
210:            End If
220:        End If
230:        strFileNamePart = GetFileNameWithoutExtension(strFileName)
240:        strFolderPath = fncGetFolderPath(strRawFileName)

250:        lngFolderLen = Len(fncClearEndSlash(strFolderPath) & "\")
260:        lngLenghtToTruncate = 240 - lngFolderLen - Len(strFileExt) - 1
270:        If lngLenghtToTruncate > 0 Then
280:            If Len(strFileNamePart) > lngLenghtToTruncate Then
290:                strFilePathTruncated = Left(strFileNamePart, lngLenghtToTruncate) & "~"
300:            Else
310:                strFilePathTruncated = strFileNamePart
320:            End If
330:        Else
340:            strFilePathTruncated = Left(strFileNamePart, 5)
350:        End If

360:        If strFileExt <> "" Then
370:            strExt = "." & strFileExt
380:        End If

390:        strFilePath = fncClearEndSlash(strFolderPath) & "\" & strFilePathTruncated & strExt
400:    Else
410:        strFilePath = strRawFileName
420:    End If
430:    Return strFilePath
EndSub:
440:    Exit Function
LocalError:
450:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetTruncatedFullFilePath")
    End Function

    ''' <summary>
    ''' The limit is 245 minus intMinusLength, which lets a caller reserve room for a name to be
    ''' added later. A longer path keeps its parent and cuts only the last folder name, without
    ''' adding "~". For a 240-character parent with its "\", the name "Attachments" gets a budget of
    ''' 5 and becomes "Attac". GetFolderNameFromPath keeps the input's trailing "\" on the name,
    ''' which is why the name passes through fncClearEndSlash before a single "\" is restored.
    ''' </summary>
    Public Function GetTruncatedFullFolderPath(ByVal strRawFolderPath As String, Optional intMinusLength As Integer = 0) As String
10:     On Error GoTo LocalError
20:     Dim strFile As String = ""
30:     Dim strFilePath As String = ""
40:     Dim strTruncatedFilePath As String = ""
50:     Dim strFilePathTruncated As String = ""
60:     Dim lngFilePathLen As Integer = 0
70:     Dim lngLenghtToTruncate As Integer = 0
80:     Dim lngFolderLen As Integer = 0
90:     Dim bolSlashAtEnd As Boolean = False
100:    Dim intMaxLenghtFilePath As Integer = 245 - intMinusLength
110:    lngFilePathLen = Len(strRawFolderPath)
120:    If lngFilePathLen > intMaxLenghtFilePath Then

130:        strFile = GetFolderNameFromPath(strRawFolderPath)
140:        strFilePath = fncGetFolderPath(fncClearEndSlash(strRawFolderPath))
150:        lngFolderLen = Len(fncClearEndSlash(strFilePath) & "\")
160:        lngLenghtToTruncate = intMaxLenghtFilePath - lngFolderLen
170:        If lngLenghtToTruncate > 0 Then
180:            If Len(strFile) > lngLenghtToTruncate Then
190:                strFilePathTruncated = Left(strFile, lngLenghtToTruncate)
200:            Else
210:                strFilePathTruncated = strFile
220:            End If
230:        Else
240:            strFilePathTruncated = Left(strFile, 5)
250:        End If

260:        If Right(strRawFolderPath, 1) = "\" Then
270:            bolSlashAtEnd = True
280:        End If
290:        If Not bolSlashAtEnd Then
300:            strTruncatedFilePath = fncClearEndSlash(strFilePath) & "\" & strFilePathTruncated
310:        Else
320:            strTruncatedFilePath = fncClearEndSlash(strFilePath) & "\" & fncClearEndSlash(strFilePathTruncated) & "\"
330:        End If
340:    Else
350:        strTruncatedFilePath = strRawFolderPath
360:    End If

370:    Return strTruncatedFilePath
EndSub:
380:    Exit Function
LocalError:
390:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetTruncatedFullFolderPath")
    End Function

    ''' <summary>
    ''' Makes up to five attempts, one second apart, so a file briefly held by another process can
    ''' still be removed. The result is FileExists after the attempts, so True means the file is
    ''' still there and False means it is gone or never existed.
    ''' </summary>
    Public Function SafeFileDelete(ByVal FileName As String) As Boolean
        Dim lngErlErrorLine As Integer = 10

        If My.Computer.FileSystem.FileExists(FileName) Then

            lngErlErrorLine = 20
            ' A successful try reaches Exit For. A failed one runs Continue For from the Catch,
            ' which skips Exit For and starts the next attempt.
            For i As Integer = 1 To 5

                lngErlErrorLine = 30

                Try
                    lngErlErrorLine = 40
                    ' DeleteFileIOWithoutConfirmation reports failure only through its Boolean, so
                    ' this raises an IOException to reach the retry path. A False result for a
                    ' file that has since disappeared counts as success.
                    If Not DeleteFileIOWithoutConfirmation(FileName) AndAlso My.Computer.FileSystem.FileExists(FileName) Then Throw New System.IO.IOException()
                    lngErlErrorLine = 50
                Catch ex As Exception
                    lngErlErrorLine = 70
                    ' No pause after the fifth failure, since no attempt follows it.
                    If i = 5 Then
                        lngErlErrorLine = 80

                        lngErlErrorLine = 90

                    Else
                        lngErlErrorLine = 100

                        ' Waits one second before the next attempt, giving at most four pauses
                        ' over the whole call.
                        System.Threading.Thread.Sleep(1000)
                        lngErlErrorLine = 110
                    End If
                    lngErlErrorLine = 120
                    lngErlErrorLine = 130
                    Continue For

                End Try

                ' Reached only when the try block finished without an exception.
                Exit For

            Next
            lngErlErrorLine = 140

        End If
        lngErlErrorLine = 150

        Return My.Computer.FileSystem.FileExists(FileName)
    End Function

    ''' <summary>
    ''' Does nothing when the two path strings are equal or the source is missing. Otherwise it
    ''' copies with overwrite, retrying up to five times with one-second pauses. The result is only
    ''' whether the destination exists afterwards, so a destination that was already there reports
    ''' True even if every copy failed.
    ''' </summary>
    Public Function SafeFileCopy(ByVal SourceFileName As String, ByVal destinationFileName As String) As Boolean
        Dim lngErlErrorLine As Integer
        If SourceFileName <> destinationFileName Then

            lngErlErrorLine = 10
            If My.Computer.FileSystem.FileExists(SourceFileName) Then

                lngErlErrorLine = 20
                For i As Integer = 1 To 5

                    lngErlErrorLine = 30

                    Try
                        ' The True argument replaces an existing destination instead of failing on
                        ' it.
                        My.Computer.FileSystem.CopyFile(SourceFileName, destinationFileName, True)
                        lngErlErrorLine = 40
                        lngErlErrorLine = 50

                    Catch ex As Exception

                        lngErlErrorLine = 70
                        If i = 5 Then
                            lngErlErrorLine = 80

                            lngErlErrorLine = 90

                        Else
                            lngErlErrorLine = 100

                            System.Threading.Thread.Sleep(1000)
                            lngErlErrorLine = 110
                        End If
                        lngErlErrorLine = 120
                        lngErlErrorLine = 130
                        Continue For
                    End Try

                    ' Reached only after a copy that did not throw.
                    Exit For
                Next
                lngErlErrorLine = 140

            End If
        End If
        lngErlErrorLine = 150

        Return My.Computer.FileSystem.FileExists(destinationFileName)
    End Function

    ''' <summary>
    ''' The second argument goes to RenameFile, which accepts a bare name and rejects one containing
    ''' a path, and the file stays in its folder. The equality check compares that name with the
    ''' full FileName. Up to five attempts are made, one second apart. The result is FileExists on
    ''' the old path, so True means the file still carries its old name.
    ''' </summary>
    Public Function SafeFileRename(ByVal FileName As String, ByVal strFinalPDFName As String) As Boolean
        Dim lngErlErrorLine As Integer
        If FileName <> strFinalPDFName Then

            lngErlErrorLine = 10
            If My.Computer.FileSystem.FileExists(FileName) Then

                lngErlErrorLine = 20
                For i As Integer = 1 To 5

                    lngErlErrorLine = 30

                    Try
                        ' Any exception here, such as the new name already being taken, leads to
                        ' another attempt.
                        My.Computer.FileSystem.RenameFile(FileName, strFinalPDFName)
                        lngErlErrorLine = 50

                    Catch ex As Exception

                        lngErlErrorLine = 70
                        If i = 5 Then
                            lngErlErrorLine = 80

                            lngErlErrorLine = 90

                        Else
                            lngErlErrorLine = 100

                            System.Threading.Thread.Sleep(1000)
                            lngErlErrorLine = 110
                        End If
                        lngErlErrorLine = 120
                        lngErlErrorLine = 130
                        Continue For
                    End Try

                    Exit For
                Next
                lngErlErrorLine = 140

            End If
        End If
        lngErlErrorLine = 150

        Return My.Computer.FileSystem.FileExists(FileName)
    End Function

    ''' <summary>
    ''' Meant for a KeyPress character passed ByRef. It keeps the digits 0 to 9 (codes 48 to 57) and
    ''' Backspace (8), and replaces anything else with Chr(0) in the caller's variable.
    ''' </summary>
    Public Sub AllowOnlyNumericInTextBox(ByRef KeyChar As Char)
10:     On Error Resume Next
20:     Dim intCode As Long = Asc(KeyChar)
30:     If ((intCode >= 48 And intCode <= 57) Or intCode = 8) = False Then
40:         KeyChar = Chr(0)
50:     End If
60:     Err.Clear()
    End Sub

    ''' <summary>
    ''' Also allows "-" (code 45) at any position, because each key is checked alone and not against
    ''' the text already in the box.
    ''' </summary>
    Public Sub AllowOnlyNumericAndMinusInTextBox(ByRef KeyChar As Char)
10:     On Error Resume Next
20:     Dim intCode As Long = Asc(KeyChar)
30:     If ((intCode >= 48 And intCode <= 57) Or intCode = 8 Or intCode = 45) = False Then
40:         KeyChar = Chr(0)
50:     End If
60:     Err.Clear()
    End Sub

    ''' <summary>
    ''' Same last-dot cut as GetFilePathWithoutExtensionGeneric, holding the position in a Long.
    ''' </summary>
    Public Function GetFilePathWithoutExtension2(strFileName As String) As String
        On Error GoTo LocalError
10:     Dim strPath As String = strFileName
20:     Dim lngDotPos As Long = InStrRev(strPath, ".")
30:     If lngDotPos > 0 Then
40:         strPath = Left$(strPath, lngDotPos - 1)
50:     End If

        Return strPath
EndSub:
70:     Exit Function

LocalError:
80:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetFilePathWithoutExtension")
    End Function

    ''' <summary>
    ''' Divides by 1024 while the value is at least 1024 and a larger unit remains, so 1536 gives
    ''' "1.5 KB", 1024 gives "1 KB" because "0.##" drops trailing zeros, and anything past TB stays
    ''' in TB. String.Format uses the current culture's decimal separator. Negative sizes never
    ''' enter the loop and stay in B.
    ''' </summary>
    Public Function GetSizeReadable(intSize As Long) As String
        On Error GoTo LocalError
10:     Dim sizes() As String = {"B", "KB", "MB", "GB", "TB"}
20:     Dim order As Integer = 0
25:     Dim dblSize As Double = intSize

30:     Dim strComposedSize As String = ""

40:     While dblSize >= 1024 AndAlso order < sizes.Length - 1
50:         order += 1
60:         dblSize = dblSize / 1024
70:     End While
        ' Adjust the format string to your preferences. For example "{0:0.#}{1}" would show a single decimal place, and no space.
80:     strComposedSize = String.Format("{0:0.##} {1}", dblSize, sizes(order))
90:     Return strComposedSize
EndSub:
100:    Exit Function

LocalError:
110:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetSizeReadable")
    End Function

    ''' <summary>
    ''' Same lookup as IPAddress: the first address listed for the host name, or Nothing after the
    ''' handler if the lookup or indexing fails.
    ''' </summary>
    Public Function GetIPAddress() As String
10:     On Error GoTo LocalError
20:     Dim strComputerName As String = System.Net.Dns.GetHostName
30:     Dim strIPAddress As String = System.Net.Dns.GetHostByName(strComputerName).AddressList(0).ToString
40:     Return strIPAddress
EndSub:
50:     Exit Function

LocalError:
60:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetIPAddress")
    End Function

    ''' <summary>
    ''' Tries to open the file for read and write with FileShare.None and closes it at once. Any
    ''' exception, whether a lock held elsewhere, a read-only file or denied access, reports True. A
    ''' missing file reports False.
    ''' </summary>
    Public Function IsFileInUse(ByVal sFile As String) As Boolean
        Try
            If My.Computer.FileSystem.FileExists(sFile) Then
                Using f As New System.IO.FileStream(sFile, System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None)
                End Using
            End If
        Catch ex As Exception
            Return True
        End Try
        Return False
    End Function

    ''' <summary>
    ''' FormD splits an accented letter into its base letter plus a combining mark, and the marks,
    ''' category NonSpacingMark, are dropped. "Café" becomes "Cafe", while letters with no
    ''' decomposition are kept as they are.
    ''' </summary>
    Public Function RemoveDiacritics(s As String) As String
10:     On Error GoTo LocalError
20:     Dim normalized As String = s.Normalize(NormalizationForm.FormD)

30:     Dim sb As New StringBuilder

40:     For i As Integer = 0 To normalized.Length - 1

50:         Dim c As Char = normalized(i)

60:         If CharUnicodeInfo.GetUnicodeCategory(c) <> UnicodeCategory.NonSpacingMark Then
70:             sb.Append(c)
80:         End If
90:     Next

        ' Return the text without the non-spacing marks.
100:    Return sb.ToString
EndSub:
110:    Exit Function

' Any failure, including Nothing input on Normalize, returns the input unchanged instead of
' reporting an error.
LocalError:
        Err.Clear()
120:    Return s
    End Function

    ''' <summary>
    ''' Unlike GetValidWindowsFileName, this deletes ":" instead of turning it into "-" and leaves
    ''' quotes, apostrophes and tabs in place. For example, "a:b/c&amp;d" becomes "abcd".
    ''' </summary>
    Public Function GetValidFileName(ByVal strFileName As String) As String
        'Remove "\ / : * ? > <  | " " (in quot.) "/" and " "
20:     On Error Resume Next

30:     Dim strValidFileName As String = strFileName
40:     strValidFileName = Replace(strValidFileName, "\", "")
50:     strValidFileName = Replace(strValidFileName, "/", "")
60:     strValidFileName = Replace(strValidFileName, "?", "")
70:     strValidFileName = Replace(strValidFileName, ":", "")
80:     strValidFileName = Replace(strValidFileName, "|", "")
90:     strValidFileName = Replace(strValidFileName, "*", "")
100:    strValidFileName = Replace(strValidFileName, "<", "")
110:    strValidFileName = Replace(strValidFileName, ">", "")
120:    strValidFileName = Replace(strValidFileName, "&", "")
130:    Err.Clear()

140:    Return strValidFileName
    End Function

    ''' <summary>
    ''' Only acts when the target exists, choosing by objGlobalSettings.intOverwritePdfOutput.
    ''' Overwrite deletes the existing file and returns the same path, ignoring a failed delete.
    ''' BackUp renames the existing file to "&lt;name&gt;_BAK.&lt;ext&gt;", numbered if that is
    ''' taken, for example "report_BAK001.pdf", and returns the original path, or the next free
    ''' numbered path if the rename fails. Count returns the next free numbered path. Any other
    ''' value leaves the path unchanged.
    ''' </summary>
    Public Function GetFileNamePathAfterOverwritePolicy(strSavedFilePath As String) As String
10:     On Error GoTo LocalError
20:     Dim strTargetFilePath As String = strSavedFilePath
30:     Dim strExtension As String = ""

40:     If My.Computer.FileSystem.FileExists(strTargetFilePath) Then
50:         Select Case objGlobalSettings.intOverwritePdfOutput
            ''Overwrite
                Case PDFSolutions.Engine.enOverwritePdfOutput.Overwrite
70:                 On Error Resume Next
80:                 DeleteFileIOWithoutConfirmation(strTargetFilePath)
90:                 Err.Clear()
                ''BAck up
                Case PDFSolutions.Engine.enOverwritePdfOutput.BackUp
110:                Dim strBackUpFilePath As String = ""
120:                strExtension = GetExtensionNameWithoutDotFromFileName(strSavedFilePath)
130:                Dim strBackUpName As String = String.Format("{0}_{1}.{2}", System.IO.Path.GetFileNameWithoutExtension(strTargetFilePath), "BAK", strExtension)
140:                strBackUpFilePath = fncClearEndSlash(fncGetFolderPath(strTargetFilePath)) & "\" & strBackUpName
150:                strBackUpFilePath = GetFileNamePathWithoutOverwriting(strBackUpFilePath)
160:                strBackUpName = fncGetFileName(strBackUpFilePath)
170:                On Error Resume Next
180:                My.Computer.FileSystem.RenameFile(strTargetFilePath, strBackUpName)
190:                If Err.Number <> 0 Then
200:                    Err.Clear()
210:                    strTargetFilePath = GetFileNamePathWithoutOverwriting(strTargetFilePath)
220:                End If
                ''Count
                Case PDFSolutions.Engine.enOverwritePdfOutput.Count
240:                strTargetFilePath = GetFileNamePathWithoutOverwriting(strTargetFilePath)
250:        End Select
260:    End If
270:    Return strTargetFilePath
EndSub:
280:    Exit Function
LocalError:
290:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetFileNamePathAfterOverwritePolicy")
    End Function

    ''' <summary>
    ''' Appends a counter padded to three digits straight to the base name until no file exists, so
    ''' "C:\out\report.pdf" tries "report001.pdf", then "report002.pdf", and from 1000 on adds no
    ''' padding. The extension comes back lowercased, and a path that does not yet exist is returned
    ''' as given.
    ''' </summary>
    Public Function GetFileNamePathWithoutOverwriting(strSavedFilePath As String) As String
10:     On Error GoTo LocalError
20:     Dim strTargetFilePath As String = strSavedFilePath
30:     Dim strExtension As String = GetExtensionNameWithoutDotFromFileName(strSavedFilePath)
40:     If strExtension <> "" Then
50:         strExtension = "." & strExtension
60:     End If
70:     Dim lngCounter As Integer = 0
80:     Dim strFileNameNoExtension As String = ""
90:     Dim strFolder As String = ""

100:    strFolder = fncGetFolderPath(strSavedFilePath)

110:    strFileNameNoExtension = GetFileNameWithoutExtension(strSavedFilePath)

120:    While My.Computer.FileSystem.FileExists(strTargetFilePath)

130:        lngCounter = lngCounter + 1
140:        Dim strCounter As String = lngCounter

150:        If Len(strCounter) = 1 Then
160:            strCounter = "00" & strCounter
170:        ElseIf Len(strCounter) = 2 Then
180:            strCounter = "0" & strCounter
190:        End If

200:        strTargetFilePath = fncClearEndSlash(strFolder) & "\" & strFileNameNoExtension & strCounter & strExtension
210:    End While

220:    Return strTargetFilePath
EndSub:
230:    Exit Function
LocalError:
240:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetFileNamePathWithoutOverwriting")
    End Function

    ''' <summary>
    ''' Cuts to 30 characters and appends "..", so the result can be 32 characters long.
    ''' </summary>
    Public Function GetFileName30characters(strFileName As String) As String
10:     On Error GoTo LocalError
20:     Dim strFileName25Char As String = ""
30:     If Len(strFileName) > 30 Then
40:         strFileName25Char = Left(strFileName, 30) & ".."
50:     Else
60:         strFileName25Char = strFileName
70:     End If

80:     Return strFileName25Char
EndSub:
90:     Exit Function
LocalError:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetFileName30characters")
    End Function

    ''' <summary>
    ''' A pointer size of 8 bytes means a 64-bit process and 4 bytes a 32-bit one; any other size
    ''' gives False.
    ''' </summary>
    Public Function IsCurrentAppRunningIn64Bit() As Boolean
10:     On Error GoTo LocalError
        '''''''''Tests whether the current application runs as a 64-bit process
20:     Dim sta As Boolean = False
30:     If IntPtr.Size = 4 Then
40:         sta = False
50:     ElseIf IntPtr.Size = 8 Then
60:         sta = True
70:     End If

80:     Return sta
EndSub:
90:     Exit Function
LocalError:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Outlook.IsCurrentAppRunningIn64Bit")
    End Function

    ''' <summary>
    ''' Reads "Bitness" under Outlook keys for four Office version numbers, first in the native HKLM
    ''' view and then under Wow6432Node in the opposite order, stopping at the first non-empty
    ''' trimmed value. Only an empty value or "x86" gives False, and any other text gives True. An
    ''' error before the final assignment ends with False once the handler returns.
    ''' </summary>
    Public Function IsOutlook64Bit() As Boolean
10:     On Error GoTo LocalError
20:     Dim bitness As String = ""
30:     bitness = Trim$( _
            ReadFromRegistry( _
                 HKEY_LOCAL_MACHINE, _
                 "SOFTWARE\Microsoft\Office\14.0\Outlook", _
                 "Bitness", ""))
40:     If bitness = "" Then
50:         bitness = Trim$( _
                    ReadFromRegistry( _
                        HKEY_LOCAL_MACHINE, _
                        "SOFTWARE\Microsoft\Office\15.0\Outlook", _
                        "Bitness", ""))
60:     End If
70:     If bitness = "" Then
80:         bitness = Trim$( _
                    ReadFromRegistry( _
                        HKEY_LOCAL_MACHINE, _
                        "SOFTWARE\Microsoft\Office\16.0\Outlook", _
                        "Bitness", ""))
90:     End If
100:    If bitness = "" Then
110:        bitness = Trim$( _
                    ReadFromRegistry( _
                        HKEY_LOCAL_MACHINE, _
                        "SOFTWARE\Microsoft\Office\17.0\Outlook", _
                        "Bitness", ""))
120:    End If
130:    If bitness = "" Then
140:        bitness = Trim$( _
                    ReadFromRegistry( _
                        HKEY_LOCAL_MACHINE, _
                        "SOFTWARE\Wow6432Node\Microsoft\Office\17.0\Outlook", _
                        "Bitness", ""))
150:    End If
160:    If bitness = "" Then
170:        bitness = Trim$( _
                    ReadFromRegistry( _
                        HKEY_LOCAL_MACHINE, _
                        "SOFTWARE\Wow6432Node\Microsoft\Office\16.0\Outlook", _
                        "Bitness", ""))
180:    End If
190:    If bitness = "" Then
200:        bitness = Trim$( _
                    ReadFromRegistry( _
                        HKEY_LOCAL_MACHINE, _
                        "SOFTWARE\Wow6432Node\Microsoft\Office\15.0\Outlook", _
                        "Bitness", ""))
210:    End If
220:    If bitness = "" Then
230:        bitness = Trim$( _
                    ReadFromRegistry( _
                        HKEY_LOCAL_MACHINE, _
                        "SOFTWARE\Wow6432Node\Microsoft\Office\14.0\Outlook", _
                        "Bitness", ""))
240:    End If
250:    If bitness = "" Or bitness = "x86" Then
260:        IsOutlook64Bit = False
270:    Else
280:        IsOutlook64Bit = True
290:    End If
300:    Exit Function

LocalError:
310:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "Outlook.IsOutlook64Bit")
    End Function

    ''' <summary>
    ''' Finds the last case-insensitive match of the trimmed phrase and returns everything before
    ''' it, so ("a.b.c", ".") gives "a.b". If the phrase is not found, the content is returned
    ''' whole.
    ''' </summary>
    Public Function GetContentBeforePhraseRev(sContent As String, sPhrase As String) As String
10:     On Error GoTo LocalError
20:     Dim lngPhrasePos As Integer
30:     Dim sContentTrimmed As String = sContent
40:     lngPhrasePos = InStrRev(LCase(sContent), LCase(Trim(sPhrase)))
50:     If lngPhrasePos > 0 Then
60:         sContentTrimmed = Left(sContent, lngPhrasePos - 1)
70:     End If
80:     Return sContentTrimmed
EndSub:
90:     Exit Function

LocalError:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "ShellInfo.GetContentBeforePhraseRev")
    End Function

    ''' <summary>
    ''' Uses the last case-insensitive match of the untrimmed phrase and returns what follows it.
    ''' For ("Fw: Re: Hello", "re: ") the match is at 5, and Right(13 - 5 - 4 + 1) gives "Hello".
    ''' With no match, the content is returned whole.
    ''' </summary>
    Public Function GetContentAfterPhrase(sContent As String, sPhrase As String) As String
10:     On Error GoTo LocalError
20:     Dim intPhrasePos As Integer
30:     Dim sContentTrimmed As String = sContent
40:     intPhrasePos = InStrRev(LCase(sContent), LCase(sPhrase))

50:     If intPhrasePos > 0 Then
60:         sContentTrimmed = Right(sContent, Len(sContent) - intPhrasePos - Len(sPhrase) + 1)
70:     End If

80:     Return sContentTrimmed
EndSub:
90:     Exit Function

LocalError:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "ShellInfo.GetContentAfterPhrase")
    End Function

    ''' <summary>
    ''' The start is just after the last match of phrase1, but the end is the first match of phrase2
    ''' anywhere in the content. For "Invoice (2)" with " (" and ")", the start is 8 + 2 = 10 and
    ''' the end is 11, giving "2". If phrase2 is missing or its first match lies before the start,
    ''' the count is negative and the whole content is returned.
    ''' </summary>
    Public Function GetContentBetweenTwoPhrasesRev(sContent As String, sPhrase1 As String, sPhrase2 As String) As String
10:     On Error GoTo LocalError
20:     Dim sPart As String = sContent
30:     Dim intStartPos As Integer
        'finds the last position of phrase1
40:     intStartPos = InStrRev(LCase(sContent), LCase(sPhrase1))
50:     If intStartPos > 0 Then
            'increase startpos to the correct startpos
60:         intStartPos = intStartPos + Len(sPhrase1)

70:         Dim intEndPos As Integer
80:         intEndPos = InStr(LCase(sContent), LCase(sPhrase2))

90:         Dim intNrChars As Integer
100:        intNrChars = intEndPos - intStartPos

110:        If intNrChars >= 0 Then
120:            sPart = Mid(sContent, intStartPos, intNrChars)
130:        End If
140:    End If
150:    Return sPart
EndSub:
160:    Exit Function

LocalError:
170:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "ShellInfo.GetContentBetweenTwoPhrasesRev")
    End Function

    ''' <summary>
    ''' Returns Left(content, position), which includes the first character of the match, so
    ''' ("abc:def", ":") gives "abc:". With no match, the whole content is returned.
    ''' </summary>
    Public Function GetContentBeforePhrase(sContent As String, sPhrase As String) As String
10:     On Error GoTo LocalError
20:     Dim intPhrasePos As Integer
30:     Dim sContentTrimmed As String = sContent
40:     intPhrasePos = InStr(LCase(sContent), LCase(sPhrase))
50:     If intPhrasePos > 0 Then
60:         sContentTrimmed = Left(sContent, intPhrasePos)

70:     End If
80:     Return sContentTrimmed
EndSub:
90:     Exit Function

LocalError:
100:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "ShellInfo.GetContentBeforePhrase")
    End Function

    ''' <summary>
    ''' Both phrases are searched from the start of the content, and phrase2's first match may come
    ''' before phrase1. For ("&lt;a&gt;x&lt;/a&gt;", "&lt;a&gt;", "&lt;/a&gt;") the start is 1 + 3 =
    ''' 4 and the end is 5, giving "x". A negative count returns the content unchanged.
    ''' </summary>
    Public Function GetContentBetweenTwoPhrases(sContent As String, sPhrase1 As String, sPhrase2 As String) As String
        On Error GoTo LocalError

10:     Dim sPart As String = sContent
20:     Dim intStartPos As Integer

        'finds the first position of phrase1
30:     intStartPos = InStr(LCase(sContent), LCase(sPhrase1))

40:     If intStartPos > 0 Then
            'increase startpos to the correct startpos
50:         intStartPos = intStartPos + Len(sPhrase1)

60:         Dim intEndPos As Integer
70:         intEndPos = InStr(LCase(sContent), LCase(sPhrase2))

80:         Dim intNrChars As Integer
90:         intNrChars = intEndPos - intStartPos

100:        If intNrChars >= 0 Then
110:            sPart = Mid(sContent, intStartPos, intNrChars)
120:        End If
130:    End If
140:    Return sPart
EndSub:
150:    Exit Function

' The error description also carries all three inputs, so the reported failure shows exactly what
' was being parsed.
LocalError:
160:    Call subGlobalErrorHandler(Err.Description & vbNewLine & "sContent = " & sContent & vbNewLine & vbNewLine & "sPhrase1 = " & sPhrase1 & vbNewLine & vbNewLine & "sPhrase2=" & sPhrase2, Err.Number, Erl(), "ShellInfo.GetContentBetweenTwoPhrases")
    End Function

    ''' <summary>
    ''' Returns True only when the file existed and File.Delete did not throw. A missing file and
    ''' every exception give False without raising, which is the contract SafeFileDelete builds its
    ''' retries on.
    ''' </summary>
    Public Function DeleteFileIOWithoutConfirmation(filePath As String) As Boolean
        Dim blnDeleted As Boolean = False

        Try
            ' File.Delete does not complain about a missing file, so this check is what makes a
            ' missing file report False instead of True.
            If System.IO.File.Exists(filePath) Then
                System.IO.File.Delete(filePath)
                blnDeleted = True
            Else
                ' The file doesn't exist; nothing to delete
            End If
        Catch ex As System.IO.IOException
            ' Handle the exception here if necessary
        Catch ex As Exception
            ' Handle other exceptions if necessary
        End Try

        Return blnDeleted
    End Function

    ''' <summary>
    ''' Deletes the folder and everything inside it in a single attempt. Returns True only when the
    ''' folder existed and the recursive delete did not throw, and every exception is swallowed as
    ''' False.
    ''' </summary>
    Public Function DeleteFolderRobust(ByVal folderPath As String) As Boolean
        Dim blnDeleted As Boolean = False

        Try
            If System.IO.Directory.Exists(folderPath) Then
                System.IO.Directory.Delete(folderPath, True)
                ' Capture and return the folder deletion status
                blnDeleted = True
            End If
        Catch ex As System.IO.IOException
            ' Handle the exception here if necessary
        Catch ex As UnauthorizedAccessException
            ' Handle the exception here if necessary
        Catch ex As Exception
            ' Handle other exceptions if necessary
        End Try


        Return blnDeleted
    End Function

    ''' <summary>
    ''' Shortens only when intUseShortenPrefix is set, the export mode is attachment-to-PDF or
    ''' separate extraction, no merge flag is set, and the name contains "---". Each "---" part
    ''' longer than intPartSize is cut to that length plus "~", keeping an extension in its original
    ''' case after the "~". The parts are trimmed and rejoined, and every path ends in
    ''' GetValidWindowsFileName. With intPartSize 6, "AnnualSummary---BudgetOverview.XLSX" gives
    ''' "Annual~---Budget~.XLSX".
    ''' </summary>
    Public Function TruncateFileNamesWithInnerAttachmentSpace(strFileName As String, Optional intPartSize As Integer = 50) As String
10:     On Error GoTo LocalError
20:     Dim strComposedFileName As String = ""
30:     If objGlobalSettings.intUseShortenPrefix Then

40:         If (intAttachmentType = enPDFExportMode.AttachmentToPdf OrElse intAttachmentType = enPDFExportMode.ExtractAttachmentSeparately) AndAlso Not blnMergeEmailsToOnePdf AndAlso Not blnMergeFolderToOnePdf AndAlso Not blnMergeMailboxToOnePdf Then

50:             If InStr(strFileName, "---") > 0 Then
60:                 Dim strExt As String = ""
70:                 Dim arParts As Object = Split(strFileName, "---")
80:                 Dim strIndividualFileName As String = ""
90:                 For Each part As String In arParts
100:                    strExt = ""
110:                    If Len(part) > intPartSize Then
120:                        strExt = GetExtensionNameWithoutDotFromFileName(part)
130:                        If strExt <> "" And strExt = LCase(Right(part, Len(strExt))) Then
140:                            strExt = "." & Right(part, Len(strExt))
150:                            strIndividualFileName = GetFileNameWithoutExtension(part)
160:                            strIndividualFileName = Left(strIndividualFileName, intPartSize) & "~" & strExt
170:                        Else
180:                            If Len(part) = intPartSize Then
190:                                strIndividualFileName = part
200:                            Else
210:                                strIndividualFileName = Left(part, intPartSize) & "~"
220:                            End If
230:                        End If

240:                    Else
250:                        strIndividualFileName = part
260:                    End If
270:                    If strComposedFileName = "" Then
280:                        strComposedFileName = Trim(strIndividualFileName)
290:                    Else
300:                        strComposedFileName = strComposedFileName & "---" & Trim(strIndividualFileName)
310:                    End If
320:                Next
330:            Else
340:                strComposedFileName = strFileName
350:            End If
360:        Else
370:            strComposedFileName = strFileName
380:        End If
390:    Else
400:        strComposedFileName = strFileName
410:    End If

420:    Return GetValidWindowsFileName(strComposedFileName)
EndSub:
430:    Exit Function

LocalError:
440:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.TruncateFileNamesWithInnerAttachmentSpace")
    End Function

    ''' <summary>
    ''' Keeps everything after the first "---", lowercased, whereas
    ''' getFileNameWithoutInnerAttachmentSpace uses the last one. "Mail---Sub---Att.PDF" gives
    ''' "sub---att.pdf", because Mid starts at 5 + 3 = 8 and takes 20 - 8 + 1 = 13 characters.
    ''' </summary>
    Public Function getFileNameWithoutParentInnerAttachmentSpace(strFileName As String) As String
10:     On Error GoTo LocalError
20:     Dim strComposedFileName As String = strFileName
30:     Dim lngDotPos As Integer = 0
40:     lngDotPos = InStr(strFileName, "---")

50:     If lngDotPos > 0 Then
60:         lngDotPos = lngDotPos + Len("---")
70:         strComposedFileName = Mid(strFileName, lngDotPos, Len(strFileName) - lngDotPos + 1)
80:     End If
90:     Return LCase(strComposedFileName)
EndSub:
100:    Exit Function
LocalError:
110:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.getFileNameWithoutParentInnerAttachmentSpace")
    End Function

    ''' <summary>
    ''' With a prefix, the prefix and attachment name are joined with "---" and shortened with a
    ''' part size of 50, though only under the conditions TruncateFileNamesWithInnerAttachmentSpace
    ''' checks. Without a prefix the name is only cleaned. The final GetValidWindowsFileName pass
    ''' changes nothing that is already clean, so running it twice gives the same result.
    ''' </summary>
    Public Function GetAttachmentNameFormat(strPrefix As String, strAttachmentName As String) As String
10:     On Error GoTo LocalError
20:     Dim strComposedFileName As String = strAttachmentName

30:     If strPrefix <> "" Then
            'if use short prefix is on -> both parts are trimmed to 50
40:         strComposedFileName = TruncateFileNamesWithInnerAttachmentSpace(strPrefix & "---" & strAttachmentName, 50)
50:     End If
        'Remove any character that is not valid in a file name
60:     Return GetValidWindowsFileName(strComposedFileName)
EndSub:
70:     Exit Function
LocalError:
80:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "EmailToPDFManipulation.GetAttachmentNameFormat")
    End Function

    ''' <summary>
    ''' Picks the largest power-of-1024 unit that fits and formats with exactly two decimals in the
    ''' current culture, so 1536 gives "1.50 KB" and 500 gives "500.00 bytes". Any exception gives
    ''' "".
    ''' </summary>
    Public Function GetFileSizeFromBytes(BytesCaller As ULong) As String
        Try
            Dim Value As Double

            Select Case BytesCaller
                ' 1099511627776 is 1024 to the fourth power. The case ranges below meet end to
                ' end, so each ULong value falls into exactly one of them.
                Case Is >= 1099511627776UL ' Get terabytes
                    Value = BytesCaller / 1099511627776
                    Return FormatNumber(Value, 2) & " TB"
                Case 1073741824UL To 1099511627775UL ' Get gigabytes
                    Value = BytesCaller / 1073741824
                    Return FormatNumber(Value, 2) & " GB"
                Case 1048576UL To 1073741823UL ' Get megabytes
                    Value = BytesCaller / 1048576
                    Return FormatNumber(Value, 2) & " MB"
                Case 1024UL To 1048575UL ' Get kilobytes
                    Value = BytesCaller / 1024
                    Return FormatNumber(Value, 2) & " KB"
                Case 0UL To 1023UL ' Get bytes
                    Value = BytesCaller
                    Return FormatNumber(Value, 2) & " bytes"
                Case Else
                    Return ""
            End Select
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Removes only double and single quotes. Angle brackets and the address itself remain in the
    ''' returned text.
    ''' </summary>
    Public Function trimSenderFrom(strAddress As String) As String
        'Normally sent as "name" <name@domain.com
        trimSenderFrom = strAddress
        ' Starts again from strAddress, so only these two replacements decide the result.
        trimSenderFrom = Replace(strAddress, """", "")
        trimSenderFrom = Replace(trimSenderFrom, "'", "")
    End Function

    ''' <summary>
    ''' Takes the text between the last " (" and the first ")", removes every occurrence of "
    ''' (text)", and trims. "Invoice (2)" gives "Invoice". With no brackets, the helper returns the
    ''' whole name, the pattern " (&lt;name&gt;)" is not found, and only the trim applies.
    ''' </summary>
    Public Function RemoveBracketsFromName(strBookmarkName As String) As String
10:     On Error GoTo LocalError
20:     Dim strPartBetweenBrackets As String = ""
30:     Dim strCleanName As String = ""
40:     strPartBetweenBrackets = GetContentBetweenTwoPhrasesRev(strBookmarkName, " (", ")")
50:     strCleanName = Trim(Replace(strBookmarkName, " (" & strPartBetweenBrackets & ")", ""))
60:     Return strCleanName
EndSub:
70:     Exit Function
LocalError:
80:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "DocumentProcess.RemoveBracketsFromName")
    End Function

    ''' <summary>
    ''' Returns the length in bytes. A missing file, a directory path or an empty path gives 0,
    ''' because File.Exists is False for each of them.
    ''' </summary>
    Public Function GetFileSize(filePath As String) As Long
10:     On Error GoTo LocalError

20:     Dim lngSize As Long = 0

30:     If System.IO.File.Exists(filePath) Then
40:         Dim fileInfo As New System.IO.FileInfo(filePath)
50:         lngSize = fileInfo.Length
60:     End If
70:     Return lngSize
EndSub:
80:     Exit Function

LocalError:
90:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "FileModule.GetFileSize")
    End Function


End Module
