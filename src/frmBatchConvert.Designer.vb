<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBatchConvert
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBatchConvert))
        Me.tvAccounts = New System.Windows.Forms.TreeView()
        Me.cmsTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdOpenPst = New System.Windows.Forms.Button()
        Me.il32 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdStartBatchConversionToPdf = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblAccountsList = New System.Windows.Forms.CheckBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmsHelp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.HelpManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProductWebsiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.LicenseInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdAdvancedMode = New System.Windows.Forms.Button()
        Me.tlpFolderTop = New System.Windows.Forms.TableLayoutPanel()
        Me.cbRemoveFilter = New System.Windows.Forms.Button()
        Me.cbFilterPst = New System.Windows.Forms.Button()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.cmdClosePst = New System.Windows.Forms.Button()
        Me.il16 = New System.Windows.Forms.ImageList(Me.components)
        Me.pAccountsInfo = New System.Windows.Forms.Panel()
        Me.tlpAcountsInfo = New System.Windows.Forms.TableLayoutPanel()
        Me.lblAddImapAccount = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblTrialMode = New System.Windows.Forms.Label()
        Me.cmsTree.SuspendLayout()
        Me.cmsHelp.SuspendLayout()
        Me.tlpFolderTop.SuspendLayout()
        Me.pAccountsInfo.SuspendLayout()
        Me.tlpAcountsInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvAccounts
        '
        Me.tvAccounts.BackColor = System.Drawing.SystemColors.Window
        Me.tvAccounts.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvAccounts.CheckBoxes = True
        Me.tvAccounts.ContextMenuStrip = Me.cmsTree
        Me.tvAccounts.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvAccounts.HideSelection = False
        Me.tvAccounts.Location = New System.Drawing.Point(12, 152)
        Me.tvAccounts.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
        Me.tvAccounts.Name = "tvAccounts"
        Me.tvAccounts.Size = New System.Drawing.Size(606, 600)
        Me.tvAccounts.TabIndex = 7
        '
        'cmsTree
        '
        Me.cmsTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3})
        Me.cmsTree.Name = "cmsEmails"
        Me.cmsTree.Size = New System.Drawing.Size(175, 26)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Image = CType(resources.GetObject("ToolStripMenuItem3.Image"), System.Drawing.Image)
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(174, 22)
        Me.ToolStripMenuItem3.Text = "Save Folder As PDF"
        '
        'cmdOpenPst
        '
        Me.cmdOpenPst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpenPst.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdOpenPst.ImageKey = "Pst_add"
        Me.cmdOpenPst.ImageList = Me.il32
        Me.cmdOpenPst.Location = New System.Drawing.Point(12, 52)
        Me.cmdOpenPst.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.cmdOpenPst.Name = "cmdOpenPst"
        Me.cmdOpenPst.Size = New System.Drawing.Size(146, 51)
        Me.cmdOpenPst.TabIndex = 1
        Me.cmdOpenPst.Text = "Open PST"
        Me.cmdOpenPst.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdOpenPst.UseVisualStyleBackColor = True
        '
        'il32
        '
        Me.il32.ImageStream = CType(resources.GetObject("il32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il32.TransparentColor = System.Drawing.Color.Transparent
        Me.il32.Images.SetKeyName(0, "settings")
        Me.il32.Images.SetKeyName(1, "help")
        Me.il32.Images.SetKeyName(2, "simple")
        Me.il32.Images.SetKeyName(3, "advanced")
        Me.il32.Images.SetKeyName(4, "pdf")
        Me.il32.Images.SetKeyName(5, "Pst_add")
        Me.il32.Images.SetKeyName(6, "Pst_Close")
        '
        'cmdSettings
        '
        Me.cmdSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSettings.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSettings.ImageKey = "settings"
        Me.cmdSettings.ImageList = Me.il32
        Me.cmdSettings.Location = New System.Drawing.Point(468, 52)
        Me.cmdSettings.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(146, 51)
        Me.cmdSettings.TabIndex = 4
        Me.cmdSettings.Text = "Settings..."
        Me.cmdSettings.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdSettings.UseVisualStyleBackColor = True
        '
        'cmdStartBatchConversionToPdf
        '
        Me.cmdStartBatchConversionToPdf.Enabled = False
        Me.cmdStartBatchConversionToPdf.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStartBatchConversionToPdf.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdStartBatchConversionToPdf.ImageKey = "pdf"
        Me.cmdStartBatchConversionToPdf.ImageList = Me.il32
        Me.cmdStartBatchConversionToPdf.Location = New System.Drawing.Point(661, 320)
        Me.cmdStartBatchConversionToPdf.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.cmdStartBatchConversionToPdf.Name = "cmdStartBatchConversionToPdf"
        Me.cmdStartBatchConversionToPdf.Size = New System.Drawing.Size(180, 51)
        Me.cmdStartBatchConversionToPdf.TabIndex = 10
        Me.cmdStartBatchConversionToPdf.Text = "Save All as PDF >>"
        Me.cmdStartBatchConversionToPdf.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdStartBatchConversionToPdf.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.Label4.Location = New System.Drawing.Point(658, 259)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(195, 52)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Perform batch conversion of PST emails to PDFs"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAccountsList
        '
        Me.lblAccountsList.AutoSize = True
        Me.lblAccountsList.Checked = True
        Me.lblAccountsList.CheckState = System.Windows.Forms.CheckState.Checked
        Me.lblAccountsList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAccountsList.Location = New System.Drawing.Point(3, 3)
        Me.lblAccountsList.Name = "lblAccountsList"
        Me.lblAccountsList.Size = New System.Drawing.Size(536, 22)
        Me.lblAccountsList.TabIndex = 0
        Me.lblAccountsList.Text = "Check All"
        Me.lblAccountsList.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdHelp.ImageKey = "help"
        Me.cmdHelp.ImageList = Me.il32
        Me.cmdHelp.Location = New System.Drawing.Point(661, 52)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(180, 51)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(252, 29)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "PST to PDF Converter"
        '
        'cmsHelp
        '
        Me.cmsHelp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpManualToolStripMenuItem, Me.ProductWebsiteToolStripMenuItem, Me.ToolStripMenuItem1, Me.LicenseInformationToolStripMenuItem, Me.ToolStripMenuItem2, Me.AboutToolStripMenuItem})
        Me.cmsHelp.Name = "cmsHelp"
        Me.cmsHelp.Size = New System.Drawing.Size(181, 126)
        '
        'HelpManualToolStripMenuItem
        '
        Me.HelpManualToolStripMenuItem.Name = "HelpManualToolStripMenuItem"
        Me.HelpManualToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.HelpManualToolStripMenuItem.Text = "Help Manual"
        '
        'ProductWebsiteToolStripMenuItem
        '
        Me.ProductWebsiteToolStripMenuItem.Name = "ProductWebsiteToolStripMenuItem"
        Me.ProductWebsiteToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ProductWebsiteToolStripMenuItem.Text = "Product Website"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(177, 6)
        '
        'LicenseInformationToolStripMenuItem
        '
        Me.LicenseInformationToolStripMenuItem.Name = "LicenseInformationToolStripMenuItem"
        Me.LicenseInformationToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.LicenseInformationToolStripMenuItem.Text = "License Information"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(177, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'cmdAdvancedMode
        '
        Me.cmdAdvancedMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdvancedMode.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAdvancedMode.ImageKey = "advanced"
        Me.cmdAdvancedMode.ImageList = Me.il32
        Me.cmdAdvancedMode.Location = New System.Drawing.Point(316, 52)
        Me.cmdAdvancedMode.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.cmdAdvancedMode.Name = "cmdAdvancedMode"
        Me.cmdAdvancedMode.Size = New System.Drawing.Size(146, 51)
        Me.cmdAdvancedMode.TabIndex = 3
        Me.cmdAdvancedMode.Text = "Advanced Mode"
        Me.cmdAdvancedMode.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdAdvancedMode.UseVisualStyleBackColor = True
        '
        'tlpFolderTop
        '
        Me.tlpFolderTop.ColumnCount = 4
        Me.tlpFolderTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFolderTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.tlpFolderTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.tlpFolderTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpFolderTop.Controls.Add(Me.cbRemoveFilter, 2, 0)
        Me.tlpFolderTop.Controls.Add(Me.cbFilterPst, 1, 0)
        Me.tlpFolderTop.Controls.Add(Me.lblAccountsList, 0, 0)
        Me.tlpFolderTop.Location = New System.Drawing.Point(12, 120)
        Me.tlpFolderTop.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.tlpFolderTop.Name = "tlpFolderTop"
        Me.tlpFolderTop.RowCount = 1
        Me.tlpFolderTop.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFolderTop.Size = New System.Drawing.Size(606, 28)
        Me.tlpFolderTop.TabIndex = 6
        '
        'cbRemoveFilter
        '
        Me.cbRemoveFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbRemoveFilter.Image = CType(resources.GetObject("cbRemoveFilter.Image"), System.Drawing.Image)
        Me.cbRemoveFilter.Location = New System.Drawing.Point(574, 0)
        Me.cbRemoveFilter.Margin = New System.Windows.Forms.Padding(0)
        Me.cbRemoveFilter.Name = "cbRemoveFilter"
        Me.cbRemoveFilter.Size = New System.Drawing.Size(32, 28)
        Me.cbRemoveFilter.TabIndex = 2
        Me.cbRemoveFilter.UseVisualStyleBackColor = True
        '
        'cbFilterPst
        '
        Me.cbFilterPst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbFilterPst.Image = CType(resources.GetObject("cbFilterPst.Image"), System.Drawing.Image)
        Me.cbFilterPst.Location = New System.Drawing.Point(542, 0)
        Me.cbFilterPst.Margin = New System.Windows.Forms.Padding(0)
        Me.cbFilterPst.Name = "cbFilterPst"
        Me.cbFilterPst.Size = New System.Drawing.Size(32, 28)
        Me.cbFilterPst.TabIndex = 1
        Me.cbFilterPst.UseVisualStyleBackColor = True
        '
        'lblWarning
        '
        Me.lblWarning.ForeColor = System.Drawing.Color.Green
        Me.lblWarning.Location = New System.Drawing.Point(636, 152)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(228, 81)
        Me.lblWarning.TabIndex = 8
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.Multiselect = True
        '
        'cmdClosePst
        '
        Me.cmdClosePst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClosePst.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdClosePst.ImageKey = "Pst_Close"
        Me.cmdClosePst.ImageList = Me.il32
        Me.cmdClosePst.Location = New System.Drawing.Point(164, 52)
        Me.cmdClosePst.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.cmdClosePst.Name = "cmdClosePst"
        Me.cmdClosePst.Size = New System.Drawing.Size(146, 51)
        Me.cmdClosePst.TabIndex = 2
        Me.cmdClosePst.Text = "Close PST"
        Me.cmdClosePst.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdClosePst.UseVisualStyleBackColor = True
        '
        'il16
        '
        Me.il16.ImageStream = CType(resources.GetObject("il16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il16.TransparentColor = System.Drawing.Color.Transparent
        Me.il16.Images.SetKeyName(0, "mail")
        Me.il16.Images.SetKeyName(1, "mail_attach")
        Me.il16.Images.SetKeyName(2, "appointment_attach")
        Me.il16.Images.SetKeyName(3, "task_attach")
        Me.il16.Images.SetKeyName(4, "contact_attach")
        Me.il16.Images.SetKeyName(5, "journal_attach")
        Me.il16.Images.SetKeyName(6, "filter_applied")
        Me.il16.Images.SetKeyName(7, "filter")
        Me.il16.Images.SetKeyName(8, "filter_remove")
        Me.il16.Images.SetKeyName(9, "print")
        Me.il16.Images.SetKeyName(10, "up")
        Me.il16.Images.SetKeyName(11, "down")
        Me.il16.Images.SetKeyName(12, "pdf")
        Me.il16.Images.SetKeyName(13, "attachment")
        Me.il16.Images.SetKeyName(14, "chat")
        Me.il16.Images.SetKeyName(15, "reset")
        Me.il16.Images.SetKeyName(16, "appointment-open")
        Me.il16.Images.SetKeyName(17, "contact-open")
        Me.il16.Images.SetKeyName(18, "journal-open")
        Me.il16.Images.SetKeyName(19, "folder-open")
        Me.il16.Images.SetKeyName(20, "pst-open")
        Me.il16.Images.SetKeyName(21, "task-open")
        Me.il16.Images.SetKeyName(22, "appointment")
        Me.il16.Images.SetKeyName(23, "contact")
        Me.il16.Images.SetKeyName(24, "folder")
        Me.il16.Images.SetKeyName(25, "journal")
        Me.il16.Images.SetKeyName(26, "pst")
        Me.il16.Images.SetKeyName(27, "task")
        '
        'pAccountsInfo
        '
        Me.pAccountsInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pAccountsInfo.Controls.Add(Me.tlpAcountsInfo)
        Me.pAccountsInfo.Location = New System.Drawing.Point(12, 784)
        Me.pAccountsInfo.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.pAccountsInfo.Name = "pAccountsInfo"
        Me.pAccountsInfo.Size = New System.Drawing.Size(215, 162)
        Me.pAccountsInfo.TabIndex = 13
        '
        'tlpAcountsInfo
        '
        Me.tlpAcountsInfo.ColumnCount = 1
        Me.tlpAcountsInfo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpAcountsInfo.Controls.Add(Me.lblAddImapAccount, 0, 0)
        Me.tlpAcountsInfo.Controls.Add(Me.Label2, 0, 1)
        Me.tlpAcountsInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpAcountsInfo.Location = New System.Drawing.Point(0, 0)
        Me.tlpAcountsInfo.Name = "tlpAcountsInfo"
        Me.tlpAcountsInfo.RowCount = 2
        Me.tlpAcountsInfo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlpAcountsInfo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpAcountsInfo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpAcountsInfo.Size = New System.Drawing.Size(213, 160)
        Me.tlpAcountsInfo.TabIndex = 0
        '
        'lblAddImapAccount
        '
        Me.lblAddImapAccount.AutoSize = True
        Me.lblAddImapAccount.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAddImapAccount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddImapAccount.Location = New System.Drawing.Point(3, 0)
        Me.lblAddImapAccount.Name = "lblAddImapAccount"
        Me.lblAddImapAccount.Size = New System.Drawing.Size(207, 40)
        Me.lblAddImapAccount.TabIndex = 0
        Me.lblAddImapAccount.TabStop = True
        Me.lblAddImapAccount.Text = "Open PST"
        Me.lblAddImapAccount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(207, 120)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "To start, open your PST to display all the folders. You can open multiple PST fil" & _
    "es."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(639, 667)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(225, 85)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Tip: Right-click a folder from the tree view to convert only emails of that folde" & _
    "r to PDF documents"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblTrialMode
        '
        Me.lblTrialMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblTrialMode.ForeColor = System.Drawing.Color.Green
        Me.lblTrialMode.Location = New System.Drawing.Point(639, 541)
        Me.lblTrialMode.Name = "lblTrialMode"
        Me.lblTrialMode.Size = New System.Drawing.Size(225, 102)
        Me.lblTrialMode.TabIndex = 11
        Me.lblTrialMode.Text = "Trial Mode: Only 50 emails per folder are supported for PDF export. Once register" & _
    "ed, this limit is removed."
        Me.lblTrialMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmBatchConvert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(884, 767)
        Me.Controls.Add(Me.lblTrialMode)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.pAccountsInfo)
        Me.Controls.Add(Me.cmdClosePst)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.tlpFolderTop)
        Me.Controls.Add(Me.cmdAdvancedMode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdStartBatchConversionToPdf)
        Me.Controls.Add(Me.cmdSettings)
        Me.Controls.Add(Me.cmdOpenPst)
        Me.Controls.Add(Me.tvAccounts)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBatchConvert"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PST 2 PDF Converter"
        Me.cmsTree.ResumeLayout(False)
        Me.cmsHelp.ResumeLayout(False)
        Me.tlpFolderTop.ResumeLayout(False)
        Me.tlpFolderTop.PerformLayout()
        Me.pAccountsInfo.ResumeLayout(False)
        Me.tlpAcountsInfo.ResumeLayout(False)
        Me.tlpAcountsInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tvAccounts As TreeView
    Friend WithEvents cmdOpenPst As Button
    Friend WithEvents cmdSettings As Button
    Friend WithEvents cmdStartBatchConversionToPdf As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents il32 As ImageList
    Friend WithEvents lblAccountsList As CheckBox
    Friend WithEvents cmdHelp As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents cmsHelp As ContextMenuStrip
    Friend WithEvents HelpManualToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ProductWebsiteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As ToolStripSeparator
    Friend WithEvents LicenseInformationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents cmdAdvancedMode As Button
    Friend WithEvents tlpFolderTop As TableLayoutPanel
    Friend WithEvents lblWarning As Label
    Friend WithEvents cbRemoveFilter As Button
    Friend WithEvents cbFilterPst As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents cmdClosePst As Button
    Friend WithEvents il16 As ImageList
    Friend WithEvents cmsTree As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents pAccountsInfo As Panel
    Friend WithEvents tlpAcountsInfo As TableLayoutPanel
    Friend WithEvents lblAddImapAccount As LinkLabel
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblTrialMode As Label
End Class
