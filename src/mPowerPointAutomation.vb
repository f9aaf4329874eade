''' <summary>
''' PowerPoint automation, the last fallback for presentations, built like mExcelAutomation.
''' </summary>
Public Module mPowerPointAutomation

    ''' <summary>
    ''' Shared PowerPoint instance reused across conversions; ShutdownPowerPoint quits it and
    ''' releases it.
    ''' </summary>
    Public objPowerPointApp = Nothing

    ''' <summary>
    ''' Errors are ignored so the reference is always cleared, even when PowerPoint has already
    ''' exited.
    ''' </summary>
    Public Sub ShutdownPowerPoint()
10:     On Error Resume Next

20:     If Not objPowerPointApp Is Nothing Then
30:         objPowerPointApp.Quit()
40:         ReleaseCOM(objPowerPointApp, True)
50:         objPowerPointApp = Nothing
60:     End If

70:     Err.Clear()
    End Sub

    ''' <summary>
    ''' Tries the version-specific ProgIDs from the highest number down, then the
    ''' version-independent one. Returns Nothing when none can be created.
    ''' </summary>
    Public Function GetPowerPointObject()
10:     On Error Resume Next
20:     Dim objPowerPoint = Nothing
30:     For Each strVersion As String In {".17", ".16", ".15", ".14", ".12", ""}
40:         objPowerPoint = CreateObject("PowerPoint.Application" & strVersion)
50:         Err.Clear()
60:         If objPowerPoint IsNot Nothing Then Exit For
70:     Next
80:     Return objPowerPoint
    End Function

    ''' <summary>
    ''' Opens the presentation read-only without a window and saves it as PDF (ppSaveAsPDF = 32).
    ''' Returns the written path, or Nothing when PowerPoint cannot be started, the input is
    ''' missing or nothing was written. Unlike ExcelAppToPdf, the input is never deleted.
    ''' </summary>
    Public Function PowerPointAppToPdf(strPptPath As String, strOutputFile As String) As String
10:     On Error Resume Next
20:     Dim objPresentation = Nothing

30:     If Not My.Computer.FileSystem.FileExists(strPptPath) Then Return Nothing

40:     If objPowerPointApp Is Nothing Then objPowerPointApp = GetPowerPointObject()
50:     If objPowerPointApp Is Nothing Then Return Nothing

        ' ReadOnly = msoTrue, Untitled = msoFalse, WithWindow = msoFalse.
60:     objPresentation = objPowerPointApp.Presentations.Open(strPptPath, -1, 0, 0)
70:     If objPresentation IsNot Nothing Then
80:         objPresentation.SaveAs(strOutputFile, 32)
90:         objPresentation.Close()
100:        ReleaseCOM(objPresentation, True)
110:    End If
120:    Err.Clear()

130:    If My.Computer.FileSystem.FileExists(strOutputFile) Then Return strOutputFile
140:    Return Nothing
    End Function

End Module
