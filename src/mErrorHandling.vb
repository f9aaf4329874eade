''' <summary>
''' Reports runtime errors to the user. subGlobalErrorHandler gets the error details from its
''' caller, builds a text report with the application version, calling routine, source and OS, and
''' shows it modally in one report form shared by all calls. subOpenEmail starts an RDO session if
''' none exists and creates a mail item addressed to a fixed recipient, with the given text as its
''' body. It then saves and displays the item without sending it.
''' </summary>
Public Module mErrorHandling

    Private fErrorReport As New frmErrorReport

    Public strErrorMessage As String


    Public Sub subGlobalErrorHandler(strErrorDescription As String, intErrorNumber As Long, intErrorLine As Integer, strSubRoutine As String)
        ' Err.Source is captured before Err.Clear wipes it; the other error details arrive as
        ' arguments.
        Dim strErrorSource As String = Err.Source
20:     On Error GoTo L1

30:     Err.Clear()
        Dim strErrorReport As String

40:     strErrorReport = "PST 2 PDF Converter: " & fncAppVersion() & vbCrLf
50:     strErrorReport = strErrorReport & "At Line: " & intErrorLine & vbCrLf
60:     strErrorReport = strErrorReport & "In Function: " & strSubRoutine & vbCrLf
70:     strErrorReport = strErrorReport & "Source: " & strErrorSource & vbCrLf
80:     strErrorReport = strErrorReport & "Exception Number: " & intErrorNumber & vbCrLf
90:     strErrorReport = strErrorReport & "Exception Description: " & strErrorDescription & vbCrLf
100:    strErrorReport = strErrorReport & "OS:" & My.Computer.Info.OSVersion & " (" & My.Computer.Info.OSPlatform & ")" & vbCrLf
110:    strErrorReport = strErrorReport & "Module Version: " & fncAppVersion() & vbCrLf & vbCrLf

120:    With fErrorReport
130:        .lblBuild.Text = "Build " & fncAppVersion()
140:        .lblTitle.Text = "PST 2 PDF Converter"
150:        .txtReport.Text = strErrorReport
160:        .ShowDialog()
170:    End With

L0:
180:    Exit Sub
' Failures inside the handler are cleared and discarded, so reporting never raises a second error.
L1:
190:    Err.Clear()
200:    Resume L0
    End Sub

    Public Sub subOpenEmail(strToSend As String)
10:     On Error GoTo L0

        Dim ofEmail
170:    ofEmail = Nothing

180:    If objRdoSession Is Nothing Then
190:        StartRdoSession()
200:    End If

210:    If Not objRdoSession Is Nothing Then
            'Late Binding
220:        ofEmail = objRdoSession.GetDefaultFolder(4).Items.Add("IPM.Note")

            With ofEmail
230:            .Recipients.Add("errors@pdfconverter.example")
240:            .Subject = "Exception: PST 2 PDF Converter " & fncAppVersion()
250:            .Body = strToSend

260:            .Save
                ' Display only shows the saved item; sending it is left to the user.
                .Display
300:        End With
320:    End If

330:    ofEmail = Nothing

350:    Exit Sub
L0:
360:    MsgBox("Failed to send error email!" & vbCrLf & "Error Number:" & Err.Number & vbCrLf & "Line:" & Erl() & vbCrLf & "Description=" & Err.Description, MsgBoxStyle.Critical, "PST 2 PDF Converter")
    End Sub

End Module
