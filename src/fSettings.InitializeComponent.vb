Partial Class fSettings

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Throw New NotImplementedException()
    End Sub
End Class
