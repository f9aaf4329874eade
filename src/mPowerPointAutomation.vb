Public Module mPowerPointAutomation

    ''' <summary>
    ''' Shared PowerPoint instance reused across conversions; ShutdownPowerPoint quits it and
    ''' releases it.
    ''' </summary>
    Public objPowerPointApp = Nothing

    ''' <summary>
    ''' Errors are ignored so the reference is always cleared.
    ''' </summary>
    Public Sub ShutdownPowerPoint()
        Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Opens the presentation in PowerPoint and saves it as PDF. Returns the written path, or
    ''' Nothing when PowerPoint cannot be started, the input is missing or nothing was written.
    ''' </summary>
    Public Function PowerPointAppToPdf(strPptPath As String, strOutputFile As String) As String
        Throw New NotImplementedException()
    End Function

End Module
