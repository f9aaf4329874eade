Partial Class fMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates and lays out every control of the advanced window. tvAccounts and lvBasket are
    ''' created here but not placed: row 1 of tlpAccounts and of tlpBasket holds the placeholder
    ''' panel until the code swaps the list in. The image lists get blank art under the keys the
    ''' code asks for, because this form has no resource file.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tb = New System.Windows.Forms.ToolStrip()
        Me.cmdOpenPst = New System.Windows.Forms.ToolStripButton()
        Me.cmdClosePst = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSettings = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdSimpleMode = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdHelp = New System.Windows.Forms.ToolStripDropDownButton()
        Me.HelpManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProductWebsiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.LicenseInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.sbBar = New System.Windows.Forms.StatusStrip()
        Me.lblPSTsOpened = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblActiveFolder = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblFolderStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblBasketStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblFilter = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblVersion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tblMain = New System.Windows.Forms.SplitContainer()
        Me.splitLeft = New System.Windows.Forms.SplitContainer()
        Me.tlpAccounts = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpPSTTop = New System.Windows.Forms.TableLayoutPanel()
        Me.lblAccountsList = New System.Windows.Forms.CheckBox()
        Me.cmdSaveAsPdfFolders = New System.Windows.Forms.Button()
        Me.pAccountsInfo = New System.Windows.Forms.Panel()
        Me.tlpAcountsInfo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblAddImapAccount = New System.Windows.Forms.LinkLabel()
        Me.tvAccounts = New System.Windows.Forms.TreeView()
        Me.cmsTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlpBasket = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpBasketToolbar = New System.Windows.Forms.TableLayoutPanel()
        Me.lblBasket = New System.Windows.Forms.Label()
        Me.PanelTB = New System.Windows.Forms.Panel()
        Me.cbAdd = New System.Windows.Forms.Button()
        Me.cbUp = New System.Windows.Forms.Button()
        Me.cbDown = New System.Windows.Forms.Button()
        Me.cbRemove = New System.Windows.Forms.Button()
        Me.cbReset = New System.Windows.Forms.Button()
        Me.cmdSaveAsPdfBasket = New System.Windows.Forms.Button()
        Me.pBasketInfo = New System.Windows.Forms.Panel()
        Me.tlpBasketInfo = New System.Windows.Forms.TableLayoutPanel()
        Me.lblBasketInfo = New System.Windows.Forms.Label()
        Me.lblAddFiles = New System.Windows.Forms.LinkLabel()
        Me.lvBasket = New System.Windows.Forms.ListView()
        Me.tlpFolder = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpFolderTop = New System.Windows.Forms.TableLayoutPanel()
        Me.lblFolderName = New System.Windows.Forms.CheckBox()
        Me.cbFilterPst = New System.Windows.Forms.Button()
        Me.cbRemoveFilter = New System.Windows.Forms.Button()
        Me.cmdSaveAsPdfEmails = New System.Windows.Forms.Button()
        Me.panelFolder = New System.Windows.Forms.Panel()
        Me.lvEmails = New System.Windows.Forms.ListView()
        Me.pFolderInfo = New System.Windows.Forms.Panel()
        Me.tlpFolderWait = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStatusInfo = New System.Windows.Forms.Label()
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.lblPercentage = New System.Windows.Forms.Label()
        Me.pb = New System.Windows.Forms.ProgressBar()
        Me.lblSearchInfo = New System.Windows.Forms.Label()
        Me.panelPages = New System.Windows.Forms.Panel()
        Me.tlpNavigations = New System.Windows.Forms.TableLayoutPanel()
        Me.lblNavigation = New System.Windows.Forms.Label()
        Me.cbFirst = New System.Windows.Forms.Button()
        Me.cbPrevious = New System.Windows.Forms.Button()
        Me.tbPages = New System.Windows.Forms.TextBox()
        Me.cbNext = New System.Windows.Forms.Button()
        Me.cbLast = New System.Windows.Forms.Button()
        Me.cmsEmails = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveAsPDFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveCheckedEmailasAsPDFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ResetColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmsHeader = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveCheckedEmailsAsPDFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.il16 = New System.Windows.Forms.ImageList(Me.components)
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OFD = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'il16, il: blank art under every key the code uses
        '
        Me.il16.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.il16.ImageSize = New System.Drawing.Size(16, 16)
        For Each strKey As String In New String() {"mail", "mail_attach", "appointment_attach", "task_attach", "contact_attach", "journal_attach", "filter_applied", "filter", "filter_remove", "print", "up", "down", "pdf", "attachment", "chat", "reset", "appointment-open", "contact-open", "journal-open", "folder-open", "pst-open", "task-open", "appointment", "contact", "folder", "journal", "pst", "task"}
            Me.il16.Images.Add(strKey, My.Resources.Resource1.blank)
        Next
        Me.il.ImageSize = New System.Drawing.Size(16, 16)
        '
        'tb
        '
        Me.tb.ImageList = Me.il
        Me.tb.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdOpenPst, Me.cmdClosePst, Me.ToolStripSeparator1, Me.cmdSettings, Me.ToolStripSeparator2, Me.cmdSimpleMode, Me.ToolStripSeparator3, Me.cmdHelp, Me.ToolStripSeparator4})
        Me.tb.Name = "tb"
        Me.cmdOpenPst.Name = "cmdOpenPst"
        Me.cmdOpenPst.Text = "Open PST"
        Me.cmdClosePst.Enabled = False
        Me.cmdClosePst.Name = "cmdClosePst"
        Me.cmdClosePst.Text = "Close PST"
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Text = "Settings"
        Me.cmdSimpleMode.Name = "cmdSimpleMode"
        Me.cmdSimpleMode.Text = "Simple Mode"
        Me.cmdHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpManualToolStripMenuItem, Me.ProductWebsiteToolStripMenuItem, Me.ToolStripMenuItem8, Me.LicenseInformationToolStripMenuItem, Me.ToolStripMenuItem7, Me.AboutToolStripMenuItem})
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Text = "Help"
        Me.HelpManualToolStripMenuItem.Name = "HelpManualToolStripMenuItem"
        Me.HelpManualToolStripMenuItem.Text = "Help Manual"
        Me.ProductWebsiteToolStripMenuItem.Name = "ProductWebsiteToolStripMenuItem"
        Me.ProductWebsiteToolStripMenuItem.Text = "Product Website"
        Me.LicenseInformationToolStripMenuItem.Name = "LicenseInformationToolStripMenuItem"
        Me.LicenseInformationToolStripMenuItem.Text = "License Information"
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'sbBar
        '
        Me.sbBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblPSTsOpened, Me.lblActiveFolder, Me.lblFolderStatus, Me.lblBasketStatus, Me.lblFilter, Me.lblVersion})
        Me.sbBar.Name = "sbBar"
        Me.lblPSTsOpened.Name = "lblPSTsOpened"
        Me.lblPSTsOpened.Text = "PSTs Opened: 0"
        Me.lblActiveFolder.Name = "lblActiveFolder"
        Me.lblFolderStatus.Name = "lblFolderStatus"
        Me.lblFolderStatus.Spring = True
        Me.lblBasketStatus.Name = "lblBasketStatus"
        Me.lblBasketStatus.Text = "Basket: 0 items"
        Me.lblFilter.Name = "lblFilter"
        Me.lblVersion.Name = "lblVersion"
        '
        'tblMain: accounts and basket on the left, the folder area on the right
        '
        Me.tblMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblMain.Name = "tblMain"
        Me.tblMain.Size = New System.Drawing.Size(1184, 666)
        Me.tblMain.SplitterDistance = 330
        Me.tblMain.Panel1.Controls.Add(Me.splitLeft)
        Me.tblMain.Panel2.Controls.Add(Me.tlpFolder)
        Me.splitLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitLeft.Name = "splitLeft"
        Me.splitLeft.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.splitLeft.Size = New System.Drawing.Size(330, 666)
        Me.splitLeft.SplitterDistance = 400
        Me.splitLeft.Panel1.Controls.Add(Me.tlpAccounts)
        Me.splitLeft.Panel2.Controls.Add(Me.tlpBasket)
        '
        'tlpAccounts: header row, then the placeholder (later the tree)
        '
        Me.tlpAccounts.ColumnCount = 1
        Me.tlpAccounts.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpAccounts.RowCount = 2
        Me.tlpAccounts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.tlpAccounts.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpAccounts.Controls.Add(Me.tlpPSTTop, 0, 0)
        Me.tlpAccounts.Controls.Add(Me.pAccountsInfo, 0, 1)
        Me.tlpAccounts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpAccounts.Name = "tlpAccounts"
        Me.tlpPSTTop.ColumnCount = 2
        Me.tlpPSTTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpPSTTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tlpPSTTop.Controls.Add(Me.lblAccountsList, 0, 0)
        Me.tlpPSTTop.Controls.Add(Me.cmdSaveAsPdfFolders, 1, 0)
        Me.tlpPSTTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpPSTTop.Name = "tlpPSTTop"
        Me.lblAccountsList.AutoSize = True
        Me.lblAccountsList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAccountsList.Name = "lblAccountsList"
        Me.lblAccountsList.Text = "PST Files (0)"
        Me.cmdSaveAsPdfFolders.AutoSize = True
        Me.cmdSaveAsPdfFolders.Enabled = False
        Me.cmdSaveAsPdfFolders.Name = "cmdSaveAsPdfFolders"
        Me.cmdSaveAsPdfFolders.Text = "Save As PDF"
        Me.pAccountsInfo.Controls.Add(Me.tlpAcountsInfo)
        Me.pAccountsInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pAccountsInfo.Name = "pAccountsInfo"
        Me.tlpAcountsInfo.ColumnCount = 1
        Me.tlpAcountsInfo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpAcountsInfo.Controls.Add(Me.Label1, 0, 0)
        Me.tlpAcountsInfo.Controls.Add(Me.lblAddImapAccount, 0, 1)
        Me.tlpAcountsInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpAcountsInfo.Name = "tlpAcountsInfo"
        Me.Label1.AutoSize = True
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "No PST file is open."
        Me.lblAddImapAccount.AutoSize = True
        Me.lblAddImapAccount.Name = "lblAddImapAccount"
        Me.lblAddImapAccount.Text = "Open PST file(s)"
        Me.tvAccounts.CheckBoxes = True
        Me.tvAccounts.ContextMenuStrip = Me.cmsTree
        Me.tvAccounts.HideSelection = False
        Me.tvAccounts.ImageList = Me.il16
        Me.tvAccounts.Name = "tvAccounts"
        Me.tvAccounts.Visible = False
        Me.cmsTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1})
        Me.cmsTree.Name = "cmsTree"
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Text = "Save Folder As PDF"
        '
        'tlpBasket: toolbar row, then the placeholder (later the basket list)
        '
        Me.tlpBasket.ColumnCount = 1
        Me.tlpBasket.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBasket.RowCount = 2
        Me.tlpBasket.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.tlpBasket.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBasket.Controls.Add(Me.tlpBasketToolbar, 0, 0)
        Me.tlpBasket.Controls.Add(Me.pBasketInfo, 0, 1)
        Me.tlpBasket.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpBasket.Name = "tlpBasket"
        Me.tlpBasketToolbar.ColumnCount = 3
        Me.tlpBasketToolbar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBasketToolbar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.tlpBasketToolbar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tlpBasketToolbar.Controls.Add(Me.lblBasket, 0, 0)
        Me.tlpBasketToolbar.Controls.Add(Me.PanelTB, 1, 0)
        Me.tlpBasketToolbar.Controls.Add(Me.cmdSaveAsPdfBasket, 2, 0)
        Me.tlpBasketToolbar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpBasketToolbar.Name = "tlpBasketToolbar"
        Me.lblBasket.AutoSize = True
        Me.lblBasket.Name = "lblBasket"
        Me.lblBasket.Text = "Basket (0)"
        Me.PanelTB.Controls.AddRange(New System.Windows.Forms.Control() {Me.cbAdd, Me.cbUp, Me.cbDown, Me.cbRemove, Me.cbReset})
        Me.PanelTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelTB.Name = "PanelTB"
        Dim intButton As Integer = 0
        For Each objButton As System.Windows.Forms.Button In New System.Windows.Forms.Button() {Me.cbAdd, Me.cbUp, Me.cbDown, Me.cbRemove, Me.cbReset}
            objButton.Location = New System.Drawing.Point(intButton * 25, 0)
            objButton.Size = New System.Drawing.Size(24, 24)
            intButton += 1
        Next
        Me.cbAdd.Name = "cbAdd"
        Me.cbAdd.Text = "+"
        Me.cbUp.Name = "cbUp"
        Me.cbUp.Image = Me.il16.Images("up")
        Me.cbUp.Text = "^"
        Me.cbDown.Name = "cbDown"
        Me.cbDown.Image = Me.il16.Images("down")
        Me.cbDown.Text = "v"
        Me.cbRemove.Name = "cbRemove"
        Me.cbRemove.Text = "-"
        Me.cbReset.Name = "cbReset"
        Me.cbReset.Image = Me.il16.Images("reset")
        Me.cbReset.Text = "x"
        Me.cmdSaveAsPdfBasket.AutoSize = True
        Me.cmdSaveAsPdfBasket.Name = "cmdSaveAsPdfBasket"
        Me.cmdSaveAsPdfBasket.Text = "Save As PDF"
        Me.pBasketInfo.Controls.Add(Me.tlpBasketInfo)
        Me.pBasketInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pBasketInfo.Name = "pBasketInfo"
        Me.tlpBasketInfo.ColumnCount = 1
        Me.tlpBasketInfo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBasketInfo.Controls.Add(Me.lblBasketInfo, 0, 0)
        Me.tlpBasketInfo.Controls.Add(Me.lblAddFiles, 0, 1)
        Me.tlpBasketInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpBasketInfo.Name = "tlpBasketInfo"
        Me.lblBasketInfo.AllowDrop = True
        Me.lblBasketInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBasketInfo.Name = "lblBasketInfo"
        Me.lblBasketInfo.Size = New System.Drawing.Size(300, 120)
        Me.lblBasketInfo.Text = "Drag emails or files here to merge them into one PDF"
        Me.lblBasketInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblAddFiles.AutoSize = True
        Me.lblAddFiles.Name = "lblAddFiles"
        Me.lblAddFiles.Text = "Add files"
        Me.lvBasket.AllowDrop = True
        Me.lvBasket.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {New System.Windows.Forms.ColumnHeader() With {.Text = "Name", .Width = 150}, New System.Windows.Forms.ColumnHeader() With {.Text = "Subject", .Width = 150}, New System.Windows.Forms.ColumnHeader() With {.Text = "Folder / Date", .Width = 120}, New System.Windows.Forms.ColumnHeader() With {.Text = "Size"}, New System.Windows.Forms.ColumnHeader() With {.Text = "Attachments"}, New System.Windows.Forms.ColumnHeader() With {.Text = "PST"}})
        Me.lvBasket.FullRowSelect = True
        Me.lvBasket.HideSelection = False
        Me.lvBasket.Name = "lvBasket"
        Me.lvBasket.SmallImageList = Me.il16
        Me.lvBasket.View = System.Windows.Forms.View.Details
        Me.lvBasket.Visible = False
        '
        'tlpFolder: folder header, the email list (or the loading panel), the tip, the paging row
        '
        Me.tlpFolder.ColumnCount = 1
        Me.tlpFolder.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFolder.RowCount = 4
        Me.tlpFolder.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.tlpFolder.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFolder.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.tlpFolder.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.tlpFolder.Controls.Add(Me.tlpFolderTop, 0, 0)
        Me.tlpFolder.Controls.Add(Me.panelFolder, 0, 1)
        Me.tlpFolder.Controls.Add(Me.lblSearchInfo, 0, 2)
        Me.tlpFolder.Controls.Add(Me.panelPages, 0, 3)
        Me.tlpFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpFolder.Name = "tlpFolder"
        Me.tlpFolderTop.ColumnCount = 4
        Me.tlpFolderTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFolderTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tlpFolderTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tlpFolderTop.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tlpFolderTop.Controls.Add(Me.lblFolderName, 0, 0)
        Me.tlpFolderTop.Controls.Add(Me.cbFilterPst, 1, 0)
        Me.tlpFolderTop.Controls.Add(Me.cbRemoveFilter, 2, 0)
        Me.tlpFolderTop.Controls.Add(Me.cmdSaveAsPdfEmails, 3, 0)
        Me.tlpFolderTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpFolderTop.Name = "tlpFolderTop"
        Me.lblFolderName.AutoSize = True
        Me.lblFolderName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFolderName.Name = "lblFolderName"
        Me.cbFilterPst.AutoSize = True
        Me.cbFilterPst.Image = Me.il16.Images("filter")
        Me.cbFilterPst.Name = "cbFilterPst"
        Me.cbFilterPst.Text = "Filter"
        Me.cbFilterPst.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cbRemoveFilter.AutoSize = True
        Me.cbRemoveFilter.Image = Me.il16.Images("filter_remove")
        Me.cbRemoveFilter.Name = "cbRemoveFilter"
        Me.cbRemoveFilter.Text = "Remove Filter"
        Me.cbRemoveFilter.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdSaveAsPdfEmails.AutoSize = True
        Me.cmdSaveAsPdfEmails.Name = "cmdSaveAsPdfEmails"
        Me.cmdSaveAsPdfEmails.Text = "Save Folder As PDF"
        Me.panelFolder.Controls.Add(Me.lvEmails)
        Me.panelFolder.Controls.Add(Me.pFolderInfo)
        Me.panelFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelFolder.Name = "panelFolder"
        Me.lvEmails.AllowDrop = True
        Me.lvEmails.CheckBoxes = True
        Me.lvEmails.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {New System.Windows.Forms.ColumnHeader() With {.Text = "From", .Width = 180}, New System.Windows.Forms.ColumnHeader() With {.Text = "Subject", .Width = 300}, New System.Windows.Forms.ColumnHeader() With {.Text = "Received", .Width = 140}, New System.Windows.Forms.ColumnHeader() With {.Text = "Size (KB)", .Width = 70}, New System.Windows.Forms.ColumnHeader() With {.Text = "Attachments", .Width = 80}})
        Me.lvEmails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvEmails.FullRowSelect = True
        Me.lvEmails.HideSelection = False
        Me.lvEmails.Name = "lvEmails"
        Me.lvEmails.SmallImageList = Me.il16
        Me.lvEmails.View = System.Windows.Forms.View.Details
        Me.pFolderInfo.Controls.Add(Me.tlpFolderWait)
        Me.pFolderInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pFolderInfo.Name = "pFolderInfo"
        Me.pFolderInfo.Visible = False
        Me.tlpFolderWait.ColumnCount = 1
        Me.tlpFolderWait.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFolderWait.Controls.Add(Me.lblStatusInfo, 0, 0)
        Me.tlpFolderWait.Controls.Add(Me.lblLoading, 0, 1)
        Me.tlpFolderWait.Controls.Add(Me.lblPercentage, 0, 2)
        Me.tlpFolderWait.Controls.Add(Me.pb, 0, 3)
        Me.tlpFolderWait.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpFolderWait.Name = "tlpFolderWait"
        Me.lblStatusInfo.AutoSize = True
        Me.lblStatusInfo.Name = "lblStatusInfo"
        Me.lblStatusInfo.Text = "Please wait..."
        Me.lblLoading.AutoSize = True
        Me.lblLoading.Name = "lblLoading"
        Me.lblPercentage.AutoSize = True
        Me.lblPercentage.Name = "lblPercentage"
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(300, 18)
        Me.lblSearchInfo.AutoSize = True
        Me.lblSearchInfo.Name = "lblSearchInfo"
        Me.lblSearchInfo.Text = "Tip: Click a folder to list its emails"
        Me.panelPages.Controls.Add(Me.tlpNavigations)
        Me.panelPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelPages.Name = "panelPages"
        Me.tlpNavigations.ColumnCount = 6
        Me.tlpNavigations.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        For intButton = 1 To 5
            Me.tlpNavigations.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Next
        Me.tlpNavigations.Controls.Add(Me.lblNavigation, 0, 0)
        Me.tlpNavigations.Controls.Add(Me.cbFirst, 1, 0)
        Me.tlpNavigations.Controls.Add(Me.cbPrevious, 2, 0)
        Me.tlpNavigations.Controls.Add(Me.tbPages, 3, 0)
        Me.tlpNavigations.Controls.Add(Me.cbNext, 4, 0)
        Me.tlpNavigations.Controls.Add(Me.cbLast, 5, 0)
        Me.tlpNavigations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpNavigations.Name = "tlpNavigations"
        Me.lblNavigation.AutoSize = True
        Me.lblNavigation.Name = "lblNavigation"
        Me.lblNavigation.Text = "Pages:"
        Me.cbFirst.Name = "cbFirst"
        Me.cbFirst.Text = "|<"
        Me.cbPrevious.Name = "cbPrevious"
        Me.cbPrevious.Text = "<"
        Me.tbPages.Name = "tbPages"
        Me.tbPages.ReadOnly = True
        Me.tbPages.Size = New System.Drawing.Size(160, 20)
        Me.tbPages.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.cbNext.Name = "cbNext"
        Me.cbNext.Text = ">"
        Me.cbLast.Name = "cbLast"
        Me.cbLast.Text = ">|"
        '
        'cmsEmails (on an email) and cmsHeader (on empty space)
        '
        Me.cmsEmails.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SaveAsPDFToolStripMenuItem, Me.SaveCheckedEmailasAsPDFToolStripMenuItem, Me.ToolStripMenuItem4, Me.ResetColumnToolStripMenuItem})
        Me.cmsEmails.Name = "cmsEmails"
        Me.SaveAsPDFToolStripMenuItem.Name = "SaveAsPDFToolStripMenuItem"
        Me.SaveAsPDFToolStripMenuItem.Text = "Save Selected Email(s) As PDF"
        Me.SaveCheckedEmailasAsPDFToolStripMenuItem.Name = "SaveCheckedEmailasAsPDFToolStripMenuItem"
        Me.SaveCheckedEmailasAsPDFToolStripMenuItem.Text = "Save Checked Emails As PDF"
        Me.ResetColumnToolStripMenuItem.Name = "ResetColumnToolStripMenuItem"
        Me.ResetColumnToolStripMenuItem.Text = "Reset Sorting"
        Me.cmsHeader.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.SaveCheckedEmailsAsPDFToolStripMenuItem})
        Me.cmsHeader.Name = "cmsHeader"
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Text = "Reset Sorting"
        Me.SaveCheckedEmailsAsPDFToolStripMenuItem.Name = "SaveCheckedEmailsAsPDFToolStripMenuItem"
        Me.SaveCheckedEmailsAsPDFToolStripMenuItem.Text = "Save Checked Emails As PDF"
        '
        'SaveFileDialog1, OFD
        '
        Me.SaveFileDialog1.Filter = "PDF File (*.pdf)|*.pdf"
        Me.OFD.Multiselect = True
        '
        'fMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1184, 712)
        Me.Controls.Add(Me.tblMain)
        Me.Controls.Add(Me.sbBar)
        Me.Controls.Add(Me.tb)
        Me.Name = "fMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PST 2 PDF Converter - Advanced Mode"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
