<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class fSettings
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' This is a public field with no validation, so callers can store any Integer, including a
    ''' negative one. It reads 0 until a caller assigns it.
    ''' </summary>
    Public intTab As Integer

End Class
