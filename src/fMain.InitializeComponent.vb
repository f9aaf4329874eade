Partial Class fMain
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Throw New NotImplementedException()
    End Sub

End Class
