<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFilters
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblKeywords = New System.Windows.Forms.Label()
        Me.tbKeywords = New System.Windows.Forms.TextBox()
        Me.lblIn = New System.Windows.Forms.Label()
        Me.cmbIn = New System.Windows.Forms.ComboBox()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.tbFrom = New System.Windows.Forms.TextBox()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.tbTo = New System.Windows.Forms.TextBox()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.cmbTime = New System.Windows.Forms.ComboBox()
        Me.cmbTimeValue = New System.Windows.Forms.ComboBox()
        Me.dtStart = New System.Windows.Forms.DateTimePicker()
        Me.dtEnd = New System.Windows.Forms.DateTimePicker()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdRemoveFilter = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblKeywords
        '
        Me.lblKeywords.AutoSize = True
        Me.lblKeywords.Location = New System.Drawing.Point(12, 15)
        Me.lblKeywords.Name = "lblKeywords"
        Me.lblKeywords.Size = New System.Drawing.Size(90, 13)
        Me.lblKeywords.Text = "Keywords:"
        '
        'tbKeywords
        '
        Me.tbKeywords.Location = New System.Drawing.Point(108, 12)
        Me.tbKeywords.Name = "tbKeywords"
        Me.tbKeywords.Size = New System.Drawing.Size(300, 20)
        Me.tbKeywords.TabIndex = 0
        '
        'lblIn
        '
        Me.lblIn.AutoSize = True
        Me.lblIn.Location = New System.Drawing.Point(12, 42)
        Me.lblIn.Name = "lblIn"
        Me.lblIn.Size = New System.Drawing.Size(90, 13)
        Me.lblIn.Text = "In:"
        '
        'cmbIn
        '
        Me.cmbIn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIn.Location = New System.Drawing.Point(108, 39)
        Me.cmbIn.Name = "cmbIn"
        Me.cmbIn.Size = New System.Drawing.Size(300, 21)
        Me.cmbIn.TabIndex = 1
        '
        'lblFrom
        '
        Me.lblFrom.AutoSize = True
        Me.lblFrom.Location = New System.Drawing.Point(12, 70)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(90, 13)
        Me.lblFrom.Text = "From:"
        '
        'tbFrom
        '
        Me.tbFrom.Location = New System.Drawing.Point(108, 67)
        Me.tbFrom.Name = "tbFrom"
        Me.tbFrom.Size = New System.Drawing.Size(300, 20)
        Me.tbFrom.TabIndex = 2
        '
        'lblTo
        '
        Me.lblTo.AutoSize = True
        Me.lblTo.Location = New System.Drawing.Point(12, 97)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(90, 13)
        Me.lblTo.Text = "Sent To:"
        '
        'tbTo
        '
        Me.tbTo.Location = New System.Drawing.Point(108, 94)
        Me.tbTo.Name = "tbTo"
        Me.tbTo.Size = New System.Drawing.Size(300, 20)
        Me.tbTo.TabIndex = 3
        '
        'lblTime
        '
        Me.lblTime.AutoSize = True
        Me.lblTime.Location = New System.Drawing.Point(12, 124)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(90, 13)
        Me.lblTime.Text = "Time:"
        '
        'cmbTime
        '
        Me.cmbTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTime.Location = New System.Drawing.Point(108, 121)
        Me.cmbTime.Name = "cmbTime"
        Me.cmbTime.Size = New System.Drawing.Size(145, 21)
        Me.cmbTime.TabIndex = 4
        '
        'cmbTimeValue
        '
        Me.cmbTimeValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTimeValue.Location = New System.Drawing.Point(263, 121)
        Me.cmbTimeValue.Name = "cmbTimeValue"
        Me.cmbTimeValue.Size = New System.Drawing.Size(145, 21)
        Me.cmbTimeValue.TabIndex = 5
        '
        'dtStart
        '
        Me.dtStart.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtStart.Location = New System.Drawing.Point(108, 148)
        Me.dtStart.Name = "dtStart"
        Me.dtStart.Size = New System.Drawing.Size(145, 20)
        Me.dtStart.TabIndex = 6
        '
        'dtEnd
        '
        Me.dtEnd.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtEnd.Location = New System.Drawing.Point(263, 148)
        Me.dtEnd.Name = "dtEnd"
        Me.dtEnd.Size = New System.Drawing.Size(145, 20)
        Me.dtEnd.TabIndex = 7
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(108, 184)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(95, 25)
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "Apply Filter"
        '
        'cmdRemoveFilter
        '
        Me.cmdRemoveFilter.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.cmdRemoveFilter.Location = New System.Drawing.Point(210, 184)
        Me.cmdRemoveFilter.Name = "cmdRemoveFilter"
        Me.cmdRemoveFilter.Size = New System.Drawing.Size(95, 25)
        Me.cmdRemoveFilter.TabIndex = 9
        Me.cmdRemoveFilter.Text = "Remove Filter"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(313, 184)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(95, 25)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "Cancel"
        '
        'frmFilters
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(424, 222)
        Me.Controls.Add(Me.lblKeywords)
        Me.Controls.Add(Me.tbKeywords)
        Me.Controls.Add(Me.lblIn)
        Me.Controls.Add(Me.cmbIn)
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.tbFrom)
        Me.Controls.Add(Me.lblTo)
        Me.Controls.Add(Me.tbTo)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.cmbTime)
        Me.Controls.Add(Me.cmbTimeValue)
        Me.Controls.Add(Me.dtStart)
        Me.Controls.Add(Me.dtEnd)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdRemoveFilter)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFilters"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Filter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblKeywords As Label
    Friend WithEvents tbKeywords As TextBox
    Friend WithEvents lblIn As Label
    Friend WithEvents cmbIn As ComboBox
    Friend WithEvents lblFrom As Label
    Friend WithEvents tbFrom As TextBox
    Friend WithEvents lblTo As Label
    Friend WithEvents tbTo As TextBox
    Friend WithEvents lblTime As Label
    Friend WithEvents cmbTime As ComboBox
    Friend WithEvents cmbTimeValue As ComboBox
    Friend WithEvents dtStart As DateTimePicker
    Friend WithEvents dtEnd As DateTimePicker
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdRemoveFilter As Button
    Friend WithEvents cmdCancel As Button
End Class
