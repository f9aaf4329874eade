<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBates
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblBates = New Label With {.Name = "lblBates", .Location = New Point(12, 9), .Size = New Size(400, 22), .Font = New Font("Microsoft Sans Serif", 11.0!, FontStyle.Bold)}
        Me.lblTemplateName = New Label With {.Name = "lblTemplateName", .Text = "Template name:", .Location = New Point(12, 42), .Size = New Size(110, 18)}
        Me.tbTemplateName = New TextBox With {.Name = "tbTemplateName", .Location = New Point(128, 39), .Size = New Size(284, 20), .TabIndex = 0}
        Me.lblPrefix = New Label With {.Name = "lblPrefix", .Text = "Prefix:", .Location = New Point(12, 72), .Size = New Size(110, 18)}
        Me.tbPrefix = New TextBox With {.Name = "tbPrefix", .Location = New Point(128, 69), .Size = New Size(284, 20), .TabIndex = 1}
        Me.lblDigits = New Label With {.Name = "lblDigits", .Text = "Digits:", .Location = New Point(12, 102), .Size = New Size(110, 18)}
        Me.nudDigits = New NumericUpDown With {.Name = "nudDigits", .Location = New Point(128, 99), .Size = New Size(80, 20), .Minimum = 1, .Maximum = 15, .Value = 4, .TabIndex = 2}
        Me.lblStartAt = New Label With {.Name = "lblStartAt", .Text = "Start at:", .Location = New Point(220, 102), .Size = New Size(60, 18)}
        Me.nudStartAt = New NumericUpDown With {.Name = "nudStartAt", .Location = New Point(286, 99), .Size = New Size(126, 20), .Minimum = 0, .Maximum = 999999999, .Value = 1, .TabIndex = 3}
        Me.lblSuffix = New Label With {.Name = "lblSuffix", .Text = "Suffix:", .Location = New Point(12, 132), .Size = New Size(110, 18)}
        Me.tbSuffix = New TextBox With {.Name = "tbSuffix", .Location = New Point(128, 129), .Size = New Size(284, 20), .TabIndex = 4}
        Me.lblFont = New Label With {.Name = "lblFont", .Text = "Font:", .Location = New Point(12, 162), .Size = New Size(110, 18)}
        Me.cboFonts = New ComboBox With {.Name = "cboFonts", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(128, 159), .Size = New Size(150, 21), .TabIndex = 5}
        Me.lblSize = New Label With {.Name = "lblSize", .Text = "Size:", .Location = New Point(290, 162), .Size = New Size(40, 18)}
        Me.cboSize = New ComboBox With {.Name = "cboSize", .Location = New Point(336, 159), .Size = New Size(76, 21), .TabIndex = 6}
        Me.lblColor = New Label With {.Name = "lblColor", .Text = "Colour:", .Location = New Point(12, 192), .Size = New Size(110, 18)}
        Me.cboColor = New ComboBox With {.Name = "cboColor", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(128, 189), .Size = New Size(150, 21), .TabIndex = 7}
        Me.gbPlacement = New GroupBox With {.Name = "gbPlacement", .Text = "Placement", .Location = New Point(12, 220), .Size = New Size(400, 76), .TabIndex = 8}
        Me.optTopLeft = New RadioButton With {.Name = "optTopLeft", .Text = "Top left", .Location = New Point(12, 20), .Size = New Size(120, 20)}
        Me.optTopCenter = New RadioButton With {.Name = "optTopCenter", .Text = "Top center", .Location = New Point(140, 20), .Size = New Size(120, 20)}
        Me.optTopRight = New RadioButton With {.Name = "optTopRight", .Text = "Top right", .Location = New Point(268, 20), .Size = New Size(120, 20)}
        Me.optBottomLeft = New RadioButton With {.Name = "optBottomLeft", .Text = "Bottom left", .Location = New Point(12, 46), .Size = New Size(120, 20)}
        Me.optBottomCenter = New RadioButton With {.Name = "optBottomCenter", .Text = "Bottom center", .Location = New Point(140, 46), .Size = New Size(120, 20)}
        Me.optBottomRight = New RadioButton With {.Name = "optBottomRight", .Text = "Bottom right", .Location = New Point(268, 46), .Size = New Size(120, 20)}
        Me.lblWarning = New Label With {.Name = "lblWarning", .ForeColor = Color.Red, .Location = New Point(12, 304), .Size = New Size(400, 18)}
        Me.cmdSave = New Button With {.Name = "cmdSave", .Text = "Save", .Location = New Point(256, 328), .Size = New Size(75, 25), .TabIndex = 9}
        Me.cmdExit = New Button With {.Name = "cmdExit", .Text = "Exit", .Location = New Point(337, 328), .Size = New Size(75, 25), .TabIndex = 10}
        Me.gbPlacement.SuspendLayout()
        Me.SuspendLayout()
        Me.gbPlacement.Controls.AddRange(New Control() {Me.optTopLeft, Me.optTopCenter, Me.optTopRight, Me.optBottomLeft, Me.optBottomCenter, Me.optBottomRight})
        '
        'frmBates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 365)
        Me.Controls.AddRange(New Control() {Me.lblBates, Me.lblTemplateName, Me.tbTemplateName, Me.lblPrefix, Me.tbPrefix, Me.lblDigits, Me.nudDigits, Me.lblStartAt, Me.nudStartAt, Me.lblSuffix, Me.tbSuffix, Me.lblFont, Me.cboFonts, Me.lblSize, Me.cboSize, Me.lblColor, Me.cboColor, Me.gbPlacement, Me.lblWarning, Me.cmdSave, Me.cmdExit})
        Me.CancelButton = Me.cmdExit
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBates"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Bates Numbering"
        Me.gbPlacement.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblBates As Label
    Friend WithEvents lblTemplateName As Label
    Friend WithEvents tbTemplateName As TextBox
    Friend WithEvents lblPrefix As Label
    Friend WithEvents tbPrefix As TextBox
    Friend WithEvents lblDigits As Label
    Friend WithEvents nudDigits As NumericUpDown
    Friend WithEvents lblStartAt As Label
    Friend WithEvents nudStartAt As NumericUpDown
    Friend WithEvents lblSuffix As Label
    Friend WithEvents tbSuffix As TextBox
    Friend WithEvents lblFont As Label
    Friend WithEvents cboFonts As ComboBox
    Friend WithEvents lblSize As Label
    Friend WithEvents cboSize As ComboBox
    Friend WithEvents lblColor As Label
    Friend WithEvents cboColor As ComboBox
    Friend WithEvents gbPlacement As GroupBox
    Friend WithEvents optTopLeft As RadioButton
    Friend WithEvents optTopCenter As RadioButton
    Friend WithEvents optTopRight As RadioButton
    Friend WithEvents optBottomLeft As RadioButton
    Friend WithEvents optBottomCenter As RadioButton
    Friend WithEvents optBottomRight As RadioButton
    Friend WithEvents lblWarning As Label
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdExit As Button
End Class
