Imports System.Windows.Forms

''' <summary>
''' Runs program code that opens modal windows, as a user would meet them: every 100 ms the test's
''' handler sees each visible window and may read, click or close it. Error reports are read and
''' closed here and returned, so a test can require that none appeared.
''' </summary>
Public Module UiDriver
    Public Function RunWithForms(action As Action, handler As Action(Of Form), Optional timeoutSeconds As Integer = 120) As List(Of String)
        Dim lstErrors As New List(Of String)
        Dim dteStart = DateTime.Now
        Dim objTimer As New Timer With {.Interval = 100}
        AddHandler objTimer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToList()
                    If TypeOf f Is Footprint.Pst2Pdf.frmErrorReport Then
                        lstErrors.Add(CType(f, Footprint.Pst2Pdf.frmErrorReport).txtReport.Text)
                        f.Close()
                    ElseIf (DateTime.Now - dteStart).TotalSeconds > timeoutSeconds Then
                        lstErrors.Add("Timed out with window open: " & f.Text)
                        f.Close()
                    Else
                        handler(f)
                    End If
                Next
            End Sub
        objTimer.Start()
        Try
            action()
        Finally
            objTimer.Stop()
            objTimer.Dispose()
        End Try
        Return lstErrors
    End Function
End Module
