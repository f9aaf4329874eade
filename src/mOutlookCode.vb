' Translates numeric field values from Outlook items into readable labels and builds a local
' directory tree that mirrors a MAPI folder path. GetEnumString takes a field name and dispatches
' to one small lookup function per field; every lookup maps known integers to labels and sends
' anything else to a default label. CreateFileFolderBasedOnMapiFolderPath turns each path segment
' into a subdirectory under a given parent, creating the directories that are missing. Option
' Strict Off lets the lookups compare Object values with integer Case labels, and lets
' GetEnumString return a raw value as a String.
Option Strict Off
Option Explicit On
Public Module mOutlookCode

    ''' <summary>
    ''' Picks a lookup by field name and returns its label. For example, ("FlagIcon", 3) matches
    ''' "flagicon" and returns "Green".
    ''' </summary>
    Public Function GetEnumString(ByVal strField As String, ByVal intValue As Object) As String
        Dim strReturnValue As String = ""

        ' LCase makes the field match case-insensitive, so "Importance", "IMPORTANCE" and
        ' "importance" all reach GetImportance.
        Select Case LCase(strField)
            Case "importance"
                strReturnValue = GetImportance(intValue)
            Case "flagstatus"
                strReturnValue = GetFlagStatus(intValue)
            Case "flagicon"
                strReturnValue = GetFlagIcon(intValue)
            Case "sensitivity"
                strReturnValue = GetSensitivity(intValue)
            Case "bodyformat"
                strReturnValue = GetBodyFormat(intValue)
            Case "busystatus"
                strReturnValue = GetBusyStatus(intValue)
            Case "downloadstate"
                strReturnValue = GetDownloadState(intValue)
            Case "status"
                strReturnValue = GetTaskStatus(intValue)
            Case "meetingstatus"
                strReturnValue = GetMeetingStatus(intValue)
            Case "netmeetingtype"
                strReturnValue = GetNetMeetingType(intValue)
            '-------------------------------------------------------------------------------------
            'Contact specific
            '-------------------------------------------------------------------------------------
            Case "gender"
                strReturnValue = GetContactGender(intValue)
            Case "selectedmailingaddress"
                strReturnValue = GetContactSelectedMailingAddress(intValue)
            Case "delegationstate"
                strReturnValue = GetDelegationState(intValue)
            Case "ownership"
                strReturnValue = GetOwnership(intValue)
            Case "responsestatus"
                strReturnValue = GetResponseStatus(intValue)
            Case "recurrencestate"
                strReturnValue = GetRecurrenceState(intValue)
            Case Else
                ' An unlisted field name returns the value itself, converted to String by late
                ' binding; ("Subject", 12) returns "12".
                strReturnValue = intValue
        End Select

        GetEnumString = strReturnValue

    End Function

    ''' <summary>
    ''' Returns "Normal" for 1 and "High" for 2. Every other value falls to "Low", so 0 and an
    ''' out-of-range 9 both give "Low".
    ''' </summary>
    Public Function GetImportance(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Normal"
            Case 2
                strReturnValue = "High"
            Case Else
                strReturnValue = "Low"
        End Select

        GetImportance = strReturnValue

    End Function

    ''' <summary>
    ''' Case Else is the default for every lookup in this module, so any unmapped input gets a label
    ''' instead of an error. Here 1 gives "Complete", 2 gives "Marked", and 0 or anything else gives
    ''' "None".
    ''' </summary>
    Public Function GetFlagStatus(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Complete"
            Case 2
                strReturnValue = "Marked"
            Case Else
                strReturnValue = "None"
        End Select

        GetFlagStatus = strReturnValue

    End Function

    ''' <summary>
    ''' Maps 1 to 6 onto six colours; 0, 7 or any other value gives "None".
    ''' </summary>
    Public Function GetFlagIcon(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Purple"
            Case 2
                strReturnValue = "Orange"
            Case 3
                strReturnValue = "Green"
            Case 4
                strReturnValue = "Yellow"
            Case 5
                strReturnValue = "Blue"
            Case 6
                strReturnValue = "Red"
            Case Else
                strReturnValue = "None"
        End Select

        GetFlagIcon = strReturnValue
    End Function

    ''' <summary>
    ''' 0 is not listed, so it reaches Case Else and returns "Normal", as every other unlisted value
    ''' does.
    ''' </summary>
    Public Function GetSensitivity(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Personal"
            Case 2
                strReturnValue = "Private"
            Case 3
                strReturnValue = "Confidential"
            Case Else
                strReturnValue = "Normal"
        End Select

        GetSensitivity = strReturnValue

    End Function

    ''' <summary>
    ''' Maps 1 to 3 onto Plain, HTML and Rich Text; any other value, 0 included, returns
    ''' "Unspecified".
    ''' </summary>
    Public Function GetBodyFormat(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Plain"
            Case 2
                strReturnValue = "HTML"
            Case 3
                strReturnValue = "Rich Text"
            Case Else
                strReturnValue = "Unspecified"
        End Select

        GetBodyFormat = strReturnValue

    End Function

    ''' <summary>
    ''' Unlisted values, 0 among them, return "Free".
    ''' </summary>
    Public Function GetBusyStatus(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Tentative"
            Case 2
                strReturnValue = "Busy"
            Case 3
                strReturnValue = "Out of Office"
            Case Else
                strReturnValue = "Free"
        End Select

        GetBusyStatus = strReturnValue

    End Function

    ''' <summary>
    ''' Only 1 is a distinct state, so any value other than 1 reads as "Header Only".
    ''' </summary>
    Public Function GetDownloadState(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Full Item"
            Case Else
                strReturnValue = "Header Only"
        End Select

        GetDownloadState = strReturnValue

    End Function

    ''' <summary>
    ''' Any value outside 1 to 4 returns "Not Started".
    ''' </summary>
    Public Function GetTaskStatus(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "In Progress"
            Case 2
                strReturnValue = "Completed"
            Case 3
                strReturnValue = "Waiting"
            Case 4
                strReturnValue = "Deferred"
            Case Else
                strReturnValue = "Not Started"
        End Select

        GetTaskStatus = strReturnValue

    End Function

    ''' <summary>
    ''' Only the odd values 1, 3 and 5 have labels. A 2 or a 4 falls through to "Non-Meeting", like
    ''' 0 does.
    ''' </summary>
    Public Function GetMeetingStatus(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Meeting"
            Case 3
                strReturnValue = "Received"
            Case 5
                strReturnValue = "Canceled"
            Case Else
                strReturnValue = "Non-Meeting"
        End Select

        GetMeetingStatus = strReturnValue

    End Function

    ''' <summary>
    ''' Any value other than 1 or 2, 0 included, returns "Net Meeting".
    ''' </summary>
    Public Function GetNetMeetingType(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Net Show"
            Case 2
                strReturnValue = "Exchange Conferencing"
            Case Else
                strReturnValue = "Net Meeting"
        End Select

        GetNetMeetingType = strReturnValue

    End Function

    ''' <summary>
    ''' 1 returns "Female" and 2 returns "Male"; every other value returns "Unspecified".
    ''' </summary>
    Public Function GetContactGender(ByVal intValue As Object) As String

        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Female"
            Case 2
                strReturnValue = "Male"
            Case Else
                strReturnValue = "Unspecified"
        End Select

        GetContactGender = strReturnValue

    End Function

    ''' <summary>
    ''' Any value outside 1 to 3 returns "None".
    ''' </summary>
    Public Function GetContactSelectedMailingAddress(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Home"
            Case 2
                strReturnValue = "Business"
            Case 3
                strReturnValue = "Other"
            Case Else
                strReturnValue = "None"
        End Select

        GetContactSelectedMailingAddress = strReturnValue

    End Function

    ''' <summary>
    ''' Any value outside 1 to 3, 0 included, returns "Not Delegated".
    ''' </summary>
    Function GetDelegationState(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Delegation Unknown"
            Case 2
                strReturnValue = "Delegation Accepted"
            Case 3
                strReturnValue = "Delegation Declined"
            Case Else
                strReturnValue = "Not Delegated"
        End Select

        GetDelegationState = strReturnValue

    End Function

    ''' <summary>
    ''' 1 and 2 are distinct; every other value reads as "New Task".
    ''' </summary>
    Function GetOwnership(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Delegated Task"
            Case 2
                strReturnValue = "Own Task"
            Case Else
                strReturnValue = "New Task"
        End Select

        GetOwnership = strReturnValue

    End Function

    ''' <summary>
    ''' Any value outside 1 to 5 returns "None".
    ''' </summary>
    Public Function GetResponseStatus(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 1
                strReturnValue = "Organized"
            Case 2
                strReturnValue = "Tentative"
            Case 3
                strReturnValue = "Accepted"
            Case 4
                strReturnValue = "Declined"
            Case 5
                strReturnValue = "Not Responded"
            Case Else
                strReturnValue = "None"
        End Select

        GetResponseStatus = strReturnValue

    End Function

    ''' <summary>
    ''' This is the only lookup that lists 0 as its own case. The cases are distinct, so their order
    ''' does not change the result; a 4 or a -1 returns "None".
    ''' </summary>
    Public Function GetRecurrenceState(ByVal intValue As Object) As String
        Dim strReturnValue As String

        Select Case intValue
            Case 2
                strReturnValue = "Appointment Occurrence"
            Case 1
                strReturnValue = "Appointment Master "
            Case 3
                strReturnValue = "Appointment Exception"
            Case 0
                strReturnValue = "Appointment Not Recurring"
            Case Else
                strReturnValue = "None"
        End Select

        GetRecurrenceState = strReturnValue

    End Function

    ''' <summary>
    ''' Every "\\" pair in the MAPI path is removed, and the rest is split on "\". Each segment is
    ''' passed through GetValidWindowsFileName and appended below the folder built so far. For
    ''' example, "\\Mailbox\Inbox\Sub" under "C:\Export" becomes the segments Mailbox, Inbox and
    ''' Sub. That yields C:\Export\Mailbox, then C:\Export\Mailbox\Inbox, then
    ''' C:\Export\Mailbox\Inbox\Sub, and the last of these is returned. Before each append, the
    ''' running path goes through fncClearEndSlash.
    ''' </summary>
    Function CreateFileFolderBasedOnMapiFolderPath(ByVal strMapiFolderPath As String, ByVal strParentFileFolder As String) As String

        ' The numbered labels give Erl a value, so the handler at L1 can report which step failed.
        ' Inside the loop, CreateDirectory runs under On Error Resume Next before L1 is restored.
        ' A failed create therefore skips the handler, and the returned path may not exist.
        On Error GoTo L1

100:        Dim strSubFolders() As String

102:        Dim strSubFolderName As String

104:        Dim strSubFolderPath As String

106:        Dim strItemsFolderPath As String

108:        Dim strMapiFolderNoSlashStart As String

110:        strMapiFolderNoSlashStart = ""

130:        strMapiFolderNoSlashStart = Replace(strMapiFolderPath, "\\", "")

150:        strItemsFolderPath = strParentFileFolder

190:        strSubFolders = Split(strMapiFolderNoSlashStart, "\")

200:        For Each strSubFolderName In strSubFolders

210:            strSubFolderPath = fncClearEndSlash(strItemsFolderPath) & "\" & GetValidWindowsFileName(strSubFolderName)

220:            strItemsFolderPath = strSubFolderPath

230:            If Not My.Computer.FileSystem.DirectoryExists(strSubFolderPath) Then
240:                On Error Resume Next

250:                My.Computer.FileSystem.CreateDirectory(strSubFolderPath)

260:                On Error GoTo L1

270:            End If

280:        Next

290:        CreateFileFolderBasedOnMapiFolderPath = strSubFolderPath

        ' Keeps the success path from falling into the error handler below.
        Exit Function

L1:

        ' The error is reported with the line that Erl gives and this routine's name.
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "OutlookCode.CreateFileFolderBasedOnMapiFolderPath")

        ' An error returns an empty string rather than a partial path, so callers can test for ""
        ' to detect failure.
        CreateFileFolderBasedOnMapiFolderPath = ""

    End Function

End Module
