<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPreviewEmail
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tbHeaders = New System.Windows.Forms.TextBox()
        Me.tbBody = New System.Windows.Forms.TextBox()
        Me.lstAttachments = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'tbHeaders
        '
        Me.tbHeaders.Dock = System.Windows.Forms.DockStyle.Top
        Me.tbHeaders.Multiline = True
        Me.tbHeaders.Name = "tbHeaders"
        Me.tbHeaders.ReadOnly = True
        Me.tbHeaders.Size = New System.Drawing.Size(700, 90)
        '
        'tbBody
        '
        Me.tbBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbBody.Multiline = True
        Me.tbBody.Name = "tbBody"
        Me.tbBody.ReadOnly = True
        Me.tbBody.ScrollBars = System.Windows.Forms.ScrollBars.Both
        '
        'lstAttachments
        '
        Me.lstAttachments.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lstAttachments.Name = "lstAttachments"
        Me.lstAttachments.Size = New System.Drawing.Size(700, 60)
        '
        'frmPreviewEmail
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 550)
        Me.Controls.Add(Me.tbBody)
        Me.Controls.Add(Me.lstAttachments)
        Me.Controls.Add(Me.tbHeaders)
        Me.Name = "frmPreviewEmail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preview"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents tbHeaders As System.Windows.Forms.TextBox
    Friend WithEvents tbBody As System.Windows.Forms.TextBox
    Friend WithEvents lstAttachments As System.Windows.Forms.ListBox
End Class
