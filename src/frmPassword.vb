''' <summary>
''' Modal prompt for the password of a protected PDF. The caller sets lblEnterPassword.Text and,
''' when ShowDialog returns OK, reads tbPassword.Text; OK and Cancel close it through their
''' DialogResult.
''' </summary>
Public Class frmPassword

End Class
