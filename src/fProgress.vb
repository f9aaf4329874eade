' Runs one PDF conversion job on a BackgroundWorker while showing its progress in a small window.
' Load places the window at the bottom-right corner of the screen's working area and starts the
' worker. DoWork picks a processing routine by WorkMode and hands it the worker and its event args
' so it can report progress. ProgressChanged turns each report into updates of the overall, email
' or attachment bar. When the worker finishes, the window closes with OK.
Imports System.ComponentModel
Imports Footprint.Pst2Pdf.mFileHandling

Public Class fProgress

    ''' <summary>
    ''' Passed on only in the mailbox and folder modes; it must be set before the form is shown,
    ''' since Load starts the worker.
    ''' </summary>
    Public SQL As String = ""

    ''' <summary>
    ''' Runs off the UI thread; the two shared dictionaries are cleared first so entries from an
    ''' earlier run do not carry into this one.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Const lcstrSource As String = "fOutlookAlert.BackgroundWorker1_DoWork"
10:     On Error GoTo L0

20:     InitializeWatermarkSecurity()

30:     dicFilesToBeEmbeddedToPdf.Clear()

40:     dicPdfsList.Clear()

50:     Select Case WorkMode
            Case eBatchMode.eBatchPstToPDF


60:             ProcessMailboxToPdf(Me.BackgroundWorker1, e, SQL)

70:
            Case eBatchMode.eBatchFolderToPDF
80:             ProcessFolderToPdfs(Me.BackgroundWorker1, e, SQL)

90:
            Case eBatchMode.eBatchEmailsToPDF


100:            ProcesEmailsToPdfs(Me.BackgroundWorker1, e)

110:
            Case eBatchMode.eSingleEmailToPDF

120:            ProcessEmailToPdf(Me.BackgroundWorker1, e)

130:
            Case eBatchMode.eBasketToPdf
140:            ProcesBasketToPdf(Me.BackgroundWorker1, e)

150:
            ' Any other WorkMode does no work, so the worker completes at once and the form
            ' closes.
            Case Else
160:
        End Select
170:

        Exit Sub
' Erl returns the numeric label of the last statement reached, which is why the statements carry
' numbers.
L0:
180:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, lcstrSource)
    End Sub
    ''' <summary>
    ''' CancelAsync only sets CancellationPending; the running routine stops only if it checks that
    ''' flag.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        BackgroundWorker1.CancelAsync()
        BackgroundWorker1.Dispose()
        Me.Close()
    End Sub
    Private Sub fOutlookAlert_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Const lcstrSource As String = "fOutlookAlert.fOutlookAlert_Load"
10:     On Error GoTo L0

20:     Me.SetDesktopLocation(My.Computer.Screen.WorkingArea.Right - Me.Width, My.Computer.Screen.WorkingArea.Bottom - Me.Height)


40:     BackgroundWorker1.RunWorkerAsync()

50:     Exit Sub

L0:
60:     Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, lcstrSource)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread; a report whose UserState is not a ControlWithText changes nothing.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Const lcstrSource As String = "fOutlookAlert.BackgroundWorker1_ProgressChanged"

10:     On Error GoTo L0

20:     If TypeOf e.UserState Is ControlWithText Then


30:         With CType(e.UserState, ControlWithText)


40:             Select Case .InnerProgressBar

                    ' Maximum is set before Value, because a ProgressBar rejects a Value above its
                    ' Maximum; at 3 of 8 the label shows 3/8*100 = 37.5, which CInt rounds to "38
                    ' %".
                    Case ControlWithText.eStatusBar.eFolder

50:                     pbOverall.Maximum = .Maximum

60:                     pbOverall.Value = e.ProgressPercentage

70:                     lblStatusOverall.Text = .Text

80:                     lblPST.Text = .PstName

90:                     Me.lblOverallCount.Text = (CInt(pbOverall.Value / pbOverall.Maximum * 100) & " %")

100:
                    ' Hides the attachment bar; in the emails mode, empty names leave the PST
                    ' label unchanged and hide the email label.
                    Case ControlWithText.eStatusBar.eEmail

110:                    pb.Maximum = .Maximum

120:                    pb.Value = e.ProgressPercentage

130:                    pb2.Visible = False

140:                    lblStatusInner.Visible = False

150:                    lblStatusParent.Text = .Text

160:                    lblCount.Text = (CInt(pb.Value / pb.Maximum * 100) & " %")

170:                    If WorkMode = eBatchMode.eBatchEmailsToPDF Then


180:                        If Not .PstName = "" Then
190:                            lblPST.Text = .PstName
200:
                            End If

210:                        If Not .EmailName = "" Then
220:                            lblStatusOverall.Text = .EmailName
                                lblStatusOverall.Visible = True
230:
                            Else

240:                            lblStatusOverall.Visible = False
250:
                            End If

260:                        pbOverall.Visible = False

270:
                        End If

280:
                    Case ControlWithText.eStatusBar.eAttachment

290:                    pb2.Maximum = .Maximum

300:                    pb2.Visible = True

310:                    pb2.Value = e.ProgressPercentage

320:                    lblStatusInner.Text = .Text

330:                    lblStatusInner.Visible = True

340:
                End Select

            End With
        End If

350:

        Exit Sub
L0:
360:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, lcstrSource)
    End Sub
    ''' <summary>
    ''' Raised after DoWork ends, whether it finished, failed or was cancelled, and the form reports
    ''' OK in each case.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        cmdCancel.Visible = False

        BackgroundWorker1.Dispose()

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
