''' <summary>
''' Shows the report that subGlobalErrorHandler builds, modally, with the product and build above it.
''' </summary>
Public Class frmErrorReport

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
