' Designer code for the settings window: it creates and lays out the controls declared in
' fSettings.designer.vb, fSettings.NamingAndPageSetupControls.Designer.vb and
' fSettings.PdfAndListOptionControls.Designer.vb. The tab pages are
' added in the order the callers rely on: subShowSettings(3/4/5) opens Watermark, Security and
' Bates. No resources are read here.
Partial Class fSettings

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form's Dispose still runs if disposing the
        ' components throws.
        Try
            ' Managed components are released only on an explicit Dispose, not from the finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.il16 = New ImageList(Me.components)
        Me.il17 = New ImageList(Me.components)
        Me.OpenFileDialog1 = New OpenFileDialog()
        Me.tabMain = New TabControl With {.Name = "tabMain", .Location = New Point(8, 8), .Size = New Size(748, 468), .TabIndex = 0}
        Me.tpOutput = New TabPage With {.Name = "tpOutput", .Text = "Output", .UseVisualStyleBackColor = True}
        Me.tpNaming = New TabPage With {.Name = "tpNaming", .Text = "Naming", .UseVisualStyleBackColor = True}
        Me.tpExemptedExtensions = New TabPage With {.Name = "tpExemptedExtensions", .Text = "Exempted Extensions", .UseVisualStyleBackColor = True}
        Me.tpWatermark = New TabPage With {.Name = "tpWatermark", .Text = "Watermark", .UseVisualStyleBackColor = True}
        Me.tpSecurity = New TabPage With {.Name = "tpSecurity", .Text = "Security", .UseVisualStyleBackColor = True}
        Me.tpBates = New TabPage With {.Name = "tpBates", .Text = "Bates", .UseVisualStyleBackColor = True}
        Me.tpCompression = New TabPage With {.Name = "tpCompression", .Text = "Conversion", .UseVisualStyleBackColor = True}
        Me.cmdSave = New Button With {.Name = "cmdSave", .Text = "Save", .Location = New Point(600, 484), .Size = New Size(75, 25), .TabIndex = 1}
        Me.cmdExit = New Button With {.Name = "cmdExit", .Text = "Exit", .Location = New Point(681, 484), .Size = New Size(75, 25), .TabIndex = 2}
        '
        'tpOutput
        '
        Me.chkOutputSubFolder = New CheckBox With {.Name = "chkOutputSubFolder", .Text = "Save each Outlook folder's PDFs in a sub-folder", .Location = New Point(8, 8), .AutoSize = True}
        Me.chkAddBookmark = New CheckBox With {.Name = "chkAddBookmark", .Text = "Add bookmarks to merged PDFs", .Location = New Point(8, 30), .AutoSize = True}
        Me.chkAddPagesCountInBookmark = New CheckBox With {.Name = "chkAddPagesCountInBookmark", .Text = "Show the page count in bookmarks", .Location = New Point(8, 52), .AutoSize = True}
        Me.chkFlattenFormFields = New CheckBox With {.Name = "chkFlattenFormFields", .Text = "Flatten PDF form fields", .Location = New Point(8, 74), .AutoSize = True}
        Me.chkEmbedAttachmentsInOriginalFormat = New CheckBox With {.Name = "chkEmbedAttachmentsInOriginalFormat", .Text = "Embed unsupported attachments in their original format", .Location = New Point(8, 96), .AutoSize = True}
        Me.GroupBox17 = New GroupBox With {.Name = "GroupBox17", .Location = New Point(8, 120), .Size = New Size(360, 92)}
        Me.Label36 = New Label With {.Name = "Label36", .Text = "When the PDF file already exists:", .Location = New Point(8, 14), .AutoSize = True}
        Me.optOverwritePdf = New RadioButton With {.Name = "optOverwritePdf", .Text = "Overwrite it", .Location = New Point(16, 32), .AutoSize = True}
        Me.optRenameExistingFileAsBak = New RadioButton With {.Name = "optRenameExistingFileAsBak", .Text = "Rename the existing file as .bak", .Location = New Point(16, 50), .AutoSize = True}
        Me.optKeepExistingPdf = New RadioButton With {.Name = "optKeepExistingPdf", .Text = "Keep the existing PDF", .Location = New Point(16, 68), .AutoSize = True}
        Me.GroupBox17.Controls.AddRange(New Control() {Me.Label36, Me.optOverwritePdf, Me.optRenameExistingFileAsBak, Me.optKeepExistingPdf})
        Me.GroupBox19 = New GroupBox With {.Name = "GroupBox19", .Location = New Point(8, 216), .Size = New Size(360, 92)}
        Me.Label40 = New Label With {.Name = "Label40", .Text = "Password-protected PDF attachments:", .Location = New Point(8, 14), .AutoSize = True}
        Me.optEncryptedPdfPromptPassword = New RadioButton With {.Name = "optEncryptedPdfPromptPassword", .Text = "Prompt for the password", .Location = New Point(16, 32), .AutoSize = True}
        Me.optEncryptedPdfEmbedAsAttachments = New RadioButton With {.Name = "optEncryptedPdfEmbedAsAttachments", .Text = "Embed them as attachments", .Location = New Point(16, 50), .AutoSize = True}
        Me.optEncryptedPdfIgnore = New RadioButton With {.Name = "optEncryptedPdfIgnore", .Text = "Ignore them", .Location = New Point(16, 68), .AutoSize = True}
        Me.GroupBox19.Controls.AddRange(New Control() {Me.Label40, Me.optEncryptedPdfPromptPassword, Me.optEncryptedPdfEmbedAsAttachments, Me.optEncryptedPdfIgnore})
        Me.GroupBox20 = New GroupBox With {.Name = "GroupBox20", .Location = New Point(8, 312), .Size = New Size(360, 92)}
        Me.Label11 = New Label With {.Name = "Label11", .Text = "Message content:", .Location = New Point(8, 14), .AutoSize = True}
        Me.chkDiscardMessageHeaders = New CheckBox With {.Name = "chkDiscardMessageHeaders", .Text = "Leave out the message headers", .Location = New Point(16, 32), .AutoSize = True}
        Me.chkIncludeCC = New CheckBox With {.Name = "chkIncludeCC", .Text = "Include CC", .Location = New Point(16, 50), .AutoSize = True}
        Me.chkIncludeBCC = New CheckBox With {.Name = "chkIncludeBCC", .Text = "Include BCC", .Location = New Point(16, 68), .AutoSize = True}
        Me.GroupBox20.Controls.AddRange(New Control() {Me.Label11, Me.chkDiscardMessageHeaders, Me.chkIncludeCC, Me.chkIncludeBCC})
        Me.gbPageNumber = New GroupBox With {.Name = "gbPageNumber", .Location = New Point(376, 8), .Size = New Size(356, 84)}
        Me.chkAddPageNumber = New CheckBox With {.Name = "chkAddPageNumber", .Text = "Add page numbers", .Location = New Point(8, 12), .AutoSize = True}
        Me.optTopLeft = New RadioButton With {.Name = "optTopLeft", .Text = "Top left", .Location = New Point(16, 36), .Size = New Size(100, 18)}
        Me.optTopCenter = New RadioButton With {.Name = "optTopCenter", .Text = "Top center", .Location = New Point(124, 36), .Size = New Size(100, 18)}
        Me.optTopRight = New RadioButton With {.Name = "optTopRight", .Text = "Top right", .Location = New Point(232, 36), .Size = New Size(100, 18)}
        Me.optBottomLeft = New RadioButton With {.Name = "optBottomLeft", .Text = "Bottom left", .Location = New Point(16, 58), .Size = New Size(100, 18)}
        Me.optBottomCenter = New RadioButton With {.Name = "optBottomCenter", .Text = "Bottom center", .Location = New Point(124, 58), .Size = New Size(100, 18)}
        Me.optBottomRight = New RadioButton With {.Name = "optBottomRight", .Text = "Bottom right", .Location = New Point(232, 58), .Size = New Size(100, 18)}
        Me.gbPageNumber.Controls.AddRange(New Control() {Me.chkAddPageNumber, Me.optTopLeft, Me.optTopCenter, Me.optTopRight, Me.optBottomLeft, Me.optBottomCenter, Me.optBottomRight})
        Me.GroupBox3 = New GroupBox With {.Name = "GroupBox3", .Location = New Point(376, 96), .Size = New Size(356, 84)}
        Me.chkAddTitleCaption = New CheckBox With {.Name = "chkAddTitleCaption", .Text = "Add a title caption", .Location = New Point(8, 12), .AutoSize = True}
        Me.tbTitleCaption = New TextBox With {.Name = "tbTitleCaption", .Location = New Point(16, 34), .Size = New Size(328, 20)}
        Me.optTitleCaptionHeader = New RadioButton With {.Name = "optTitleCaptionHeader", .Text = "Header", .Location = New Point(16, 58), .Size = New Size(100, 18)}
        Me.optTitleCaptionFooter = New RadioButton With {.Name = "optTitleCaptionFooter", .Text = "Footer", .Location = New Point(124, 58), .Size = New Size(100, 18)}
        Me.GroupBox3.Controls.AddRange(New Control() {Me.chkAddTitleCaption, Me.tbTitleCaption, Me.optTitleCaptionHeader, Me.optTitleCaptionFooter})
        Me.GroupBox5 = New GroupBox With {.Name = "GroupBox5", .Location = New Point(376, 184), .Size = New Size(356, 60)}
        Me.chkPrintFileNameInHeader = New CheckBox With {.Name = "chkPrintFileNameInHeader", .Text = "Print the attachment file name", .Location = New Point(8, 12), .AutoSize = True}
        Me.optFileNameTop = New RadioButton With {.Name = "optFileNameTop", .Text = "Top", .Location = New Point(16, 34), .Size = New Size(100, 18)}
        Me.optFileNameBottom = New RadioButton With {.Name = "optFileNameBottom", .Text = "Bottom", .Location = New Point(124, 34), .Size = New Size(100, 18)}
        Me.GroupBox5.Controls.AddRange(New Control() {Me.chkPrintFileNameInHeader, Me.optFileNameTop, Me.optFileNameBottom})
        Me.GroupBox10 = New GroupBox With {.Name = "GroupBox10", .Location = New Point(376, 248), .Size = New Size(356, 156)}
        Me.Label17 = New Label With {.Name = "Label17", .Text = "Email list order (advanced mode):", .Location = New Point(8, 14), .AutoSize = True}
        Me.optAscending = New RadioButton With {.Name = "optAscending", .Text = "Oldest first", .Location = New Point(16, 32), .Size = New Size(100, 18)}
        Me.optDescending = New RadioButton With {.Name = "optDescending", .Text = "Newest first", .Location = New Point(124, 32), .Size = New Size(100, 18)}
        Me.chkAllowColumnSorting = New CheckBox With {.Name = "chkAllowColumnSorting", .Text = "Allow sorting by column", .Location = New Point(16, 56), .AutoSize = True}
        Me.chkAllowReorderingDragDrop = New CheckBox With {.Name = "chkAllowReorderingDragDrop", .Text = "Allow reordering by drag and drop", .Location = New Point(16, 78), .AutoSize = True}
        Me.Label18 = New Label With {.Name = "Label18", .Text = "Emails per page:", .Location = New Point(16, 108), .AutoSize = True}
        Me.cboEmailsPerPage = New ComboBox With {.Name = "cboEmailsPerPage", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(124, 104), .Size = New Size(90, 21)}
        Me.GroupBox10.Controls.AddRange(New Control() {Me.Label17, Me.optAscending, Me.optDescending, Me.chkAllowColumnSorting, Me.chkAllowReorderingDragDrop, Me.Label18, Me.cboEmailsPerPage})
        Me.tpOutput.Controls.AddRange(New Control() {Me.chkOutputSubFolder, Me.chkAddBookmark, Me.chkAddPagesCountInBookmark, Me.chkFlattenFormFields, Me.chkEmbedAttachmentsInOriginalFormat, Me.GroupBox17, Me.GroupBox19, Me.GroupBox20, Me.gbPageNumber, Me.GroupBox3, Me.GroupBox5, Me.GroupBox10})
        '
        'tpNaming
        '
        Me.GroupBox7 = New GroupBox With {.Name = "GroupBox7", .Location = New Point(8, 8), .Size = New Size(724, 82)}
        Me.GroupBox8 = New GroupBox With {.Name = "GroupBox8", .Location = New Point(8, 94), .Size = New Size(724, 82)}
        Me.GroupBox9 = New GroupBox With {.Name = "GroupBox9", .Location = New Point(8, 180), .Size = New Size(724, 82)}
        Me.lblForOutlookMailItem = New Label With {.Name = "lblForOutlookMailItem", .Text = "PDF file name for mail items:", .Location = New Point(8, 14), .AutoSize = True}
        Me.lblForOutlookAppointmentItem = New Label With {.Name = "lblForOutlookAppointmentItem", .Text = "PDF file name for appointment items:", .Location = New Point(8, 14), .AutoSize = True}
        Me.lblForOutlookTaskItem = New Label With {.Name = "lblForOutlookTaskItem", .Text = "PDF file name for task items:", .Location = New Point(8, 14), .AutoSize = True}
        Me.lblMail1 = New Label With {.Name = "lblMail1", .Text = "Field 1", .Location = New Point(8, 36), .Size = New Size(88, 15)}
        Me.cboMail1 = New ComboBox With {.Name = "cboMail1", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(8, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.lblSepMail1 = New Label With {.Name = "lblSepMail1", .Text = "Sep.", .Location = New Point(100, 36), .Size = New Size(46, 15)}
        Me.cboSeparatorMail = New ComboBox With {.Name = "cboSeparatorMail", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(100, 52), .Size = New Size(46, 21), .DropDownWidth = 110}
        Me.lblMail2 = New Label With {.Name = "lblMail2", .Text = "Field 2", .Location = New Point(150, 36), .Size = New Size(88, 15)}
        Me.cboMail2 = New ComboBox With {.Name = "cboMail2", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(150, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.lblSepMail2 = New Label With {.Name = "lblSepMail2", .Text = "Sep.", .Location = New Point(242, 36), .Size = New Size(46, 15)}
        Me.cboSeparatorMail2 = New ComboBox With {.Name = "cboSeparatorMail2", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(242, 52), .Size = New Size(46, 21), .DropDownWidth = 110}
        Me.lblMail3 = New Label With {.Name = "lblMail3", .Text = "Field 3", .Location = New Point(292, 36), .Size = New Size(88, 15)}
        Me.cboMail3 = New ComboBox With {.Name = "cboMail3", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(292, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.lblSepMail3 = New Label With {.Name = "lblSepMail3", .Text = "Sep.", .Location = New Point(384, 36), .Size = New Size(46, 15)}
        Me.cboSeparatorMail3 = New ComboBox With {.Name = "cboSeparatorMail3", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(384, 52), .Size = New Size(46, 21), .DropDownWidth = 110}
        Me.lblMail4 = New Label With {.Name = "lblMail4", .Text = "Field 4", .Location = New Point(434, 36), .Size = New Size(88, 15)}
        Me.cboMail4 = New ComboBox With {.Name = "cboMail4", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(434, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.lblSepMail4 = New Label With {.Name = "lblSepMail4", .Text = "Sep.", .Location = New Point(526, 36), .Size = New Size(46, 15)}
        Me.cboSeparatorMail4 = New ComboBox With {.Name = "cboSeparatorMail4", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(526, 52), .Size = New Size(46, 21), .DropDownWidth = 110}
        Me.lblMail5 = New Label With {.Name = "lblMail5", .Text = "Field 5", .Location = New Point(576, 36), .Size = New Size(88, 15)}
        Me.cboMail5 = New ComboBox With {.Name = "cboMail5", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(576, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.GroupBox7.Controls.AddRange(New Control() {Me.lblForOutlookMailItem, Me.lblMail1, Me.cboMail1, Me.lblSepMail1, Me.cboSeparatorMail, Me.lblMail2, Me.cboMail2, Me.lblSepMail2, Me.cboSeparatorMail2, Me.lblMail3, Me.cboMail3, Me.lblSepMail3, Me.cboSeparatorMail3, Me.lblMail4, Me.cboMail4, Me.lblSepMail4, Me.cboSeparatorMail4, Me.lblMail5, Me.cboMail5})
        Me.lblAppointment1 = New Label With {.Name = "lblAppointment1", .Text = "Field 1", .Location = New Point(8, 36), .Size = New Size(88, 15)}
        Me.cboAppointment1 = New ComboBox With {.Name = "cboAppointment1", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(8, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.lblSepAppointment1 = New Label With {.Name = "lblSepAppointment1", .Text = "Sep.", .Location = New Point(100, 36), .Size = New Size(46, 15)}
        Me.cboSeparatorAppointment = New ComboBox With {.Name = "cboSeparatorAppointment", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(100, 52), .Size = New Size(46, 21), .DropDownWidth = 110}
        Me.lblAppointment2 = New Label With {.Name = "lblAppointment2", .Text = "Field 2", .Location = New Point(150, 36), .Size = New Size(88, 15)}
        Me.cboAppointment2 = New ComboBox With {.Name = "cboAppointment2", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(150, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.lblSepAppointment2 = New Label With {.Name = "lblSepAppointment2", .Text = "Sep.", .Location = New Point(242, 36), .Size = New Size(46, 15)}
        Me.cboSeparatorAppointment2 = New ComboBox With {.Name = "cboSeparatorAppointment2", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(242, 52), .Size = New Size(46, 21), .DropDownWidth = 110}
        Me.lblAppointment3 = New Label With {.Name = "lblAppointment3", .Text = "Field 3", .Location = New Point(292, 36), .Size = New Size(88, 15)}
        Me.cboAppointment3 = New ComboBox With {.Name = "cboAppointment3", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(292, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.lblSepAppointment3 = New Label With {.Name = "lblSepAppointment3", .Text = "Sep.", .Location = New Point(384, 36), .Size = New Size(46, 15)}
        Me.cboSeparatorAppointment3 = New ComboBox With {.Name = "cboSeparatorAppointment3", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(384, 52), .Size = New Size(46, 21), .DropDownWidth = 110}
        Me.lblAppointment4 = New Label With {.Name = "lblAppointment4", .Text = "Field 4", .Location = New Point(434, 36), .Size = New Size(88, 15)}
        Me.cboAppointment4 = New ComboBox With {.Name = "cboAppointment4", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(434, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.lblSepAppointment4 = New Label With {.Name = "lblSepAppointment4", .Text = "Sep.", .Location = New Point(526, 36), .Size = New Size(46, 15)}
        Me.cboSeparatorAppointment4 = New ComboBox With {.Name = "cboSeparatorAppointment4", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(526, 52), .Size = New Size(46, 21), .DropDownWidth = 110}
        Me.lblAppointment5 = New Label With {.Name = "lblAppointment5", .Text = "Field 5", .Location = New Point(576, 36), .Size = New Size(88, 15)}
        Me.cboAppointment5 = New ComboBox With {.Name = "cboAppointment5", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(576, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.GroupBox8.Controls.AddRange(New Control() {Me.lblForOutlookAppointmentItem, Me.lblAppointment1, Me.cboAppointment1, Me.lblSepAppointment1, Me.cboSeparatorAppointment, Me.lblAppointment2, Me.cboAppointment2, Me.lblSepAppointment2, Me.cboSeparatorAppointment2, Me.lblAppointment3, Me.cboAppointment3, Me.lblSepAppointment3, Me.cboSeparatorAppointment3, Me.lblAppointment4, Me.cboAppointment4, Me.lblSepAppointment4, Me.cboSeparatorAppointment4, Me.lblAppointment5, Me.cboAppointment5})
        Me.lblTask1 = New Label With {.Name = "lblTask1", .Text = "Field 1", .Location = New Point(8, 36), .Size = New Size(88, 15)}
        Me.cboTask1 = New ComboBox With {.Name = "cboTask1", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(8, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.lblSepTask1 = New Label With {.Name = "lblSepTask1", .Text = "Sep.", .Location = New Point(100, 36), .Size = New Size(46, 15)}
        Me.cboSeparatorTask = New ComboBox With {.Name = "cboSeparatorTask", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(100, 52), .Size = New Size(46, 21), .DropDownWidth = 110}
        Me.lblTask2 = New Label With {.Name = "lblTask2", .Text = "Field 2", .Location = New Point(150, 36), .Size = New Size(88, 15)}
        Me.cboTask2 = New ComboBox With {.Name = "cboTask2", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(150, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.lblSepTask2 = New Label With {.Name = "lblSepTask2", .Text = "Sep.", .Location = New Point(242, 36), .Size = New Size(46, 15)}
        Me.cboSeparatorTask2 = New ComboBox With {.Name = "cboSeparatorTask2", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(242, 52), .Size = New Size(46, 21), .DropDownWidth = 110}
        Me.lblTask3 = New Label With {.Name = "lblTask3", .Text = "Field 3", .Location = New Point(292, 36), .Size = New Size(88, 15)}
        Me.cboTask3 = New ComboBox With {.Name = "cboTask3", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(292, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.lblSepTask3 = New Label With {.Name = "lblSepTask3", .Text = "Sep.", .Location = New Point(384, 36), .Size = New Size(46, 15)}
        Me.cboSeparatorTask3 = New ComboBox With {.Name = "cboSeparatorTask3", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(384, 52), .Size = New Size(46, 21), .DropDownWidth = 110}
        Me.lblTask4 = New Label With {.Name = "lblTask4", .Text = "Field 4", .Location = New Point(434, 36), .Size = New Size(88, 15)}
        Me.cboTask4 = New ComboBox With {.Name = "cboTask4", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(434, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.lblSepTask4 = New Label With {.Name = "lblSepTask4", .Text = "Sep.", .Location = New Point(526, 36), .Size = New Size(46, 15)}
        Me.cboSeparatorTask4 = New ComboBox With {.Name = "cboSeparatorTask4", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(526, 52), .Size = New Size(46, 21), .DropDownWidth = 110}
        Me.lblTask5 = New Label With {.Name = "lblTask5", .Text = "Field 5", .Location = New Point(576, 36), .Size = New Size(88, 15)}
        Me.cboTask5 = New ComboBox With {.Name = "cboTask5", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(576, 52), .Size = New Size(88, 21), .DropDownWidth = 160}
        Me.GroupBox9.Controls.AddRange(New Control() {Me.lblForOutlookTaskItem, Me.lblTask1, Me.cboTask1, Me.lblSepTask1, Me.cboSeparatorTask, Me.lblTask2, Me.cboTask2, Me.lblSepTask2, Me.cboSeparatorTask2, Me.lblTask3, Me.cboTask3, Me.lblSepTask3, Me.cboSeparatorTask3, Me.lblTask4, Me.cboTask4, Me.lblSepTask4, Me.cboSeparatorTask4, Me.lblTask5, Me.cboTask5})
        Me.lblDateFormatToUse = New Label With {.Name = "lblDateFormatToUse", .Text = "Date format in file names:", .Location = New Point(16, 274), .AutoSize = True}
        Me.cboDateFormat = New ComboBox With {.Name = "cboDateFormat", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(180, 270), .Size = New Size(160, 21)}
        Me.GroupBox4 = New GroupBox With {.Name = "GroupBox4", .Location = New Point(8, 300), .Size = New Size(724, 80)}
        Me.Label4 = New Label With {.Name = "Label4", .Text = "Prefix of extracted attachment file names:", .Location = New Point(8, 14), .AutoSize = True}
        Me.RadioButton1 = New RadioButton With {.Name = "RadioButton1", .Text = "Default", .Location = New Point(16, 32), .Size = New Size(100, 18)}
        Me.optAttachmentPrefixNone = New RadioButton With {.Name = "optAttachmentPrefixNone", .Text = "None", .Location = New Point(124, 32), .Size = New Size(100, 18)}
        Me.optAttachmentPrefixFileName = New RadioButton With {.Name = "optAttachmentPrefixFileName", .Text = "PDF file name", .Location = New Point(232, 32), .Size = New Size(110, 18)}
        Me.optAttachmentPrefixSubject = New RadioButton With {.Name = "optAttachmentPrefixSubject", .Text = "Subject", .Location = New Point(350, 32), .Size = New Size(100, 18)}
        Me.chkUseShortenPrefix = New CheckBox With {.Name = "chkUseShortenPrefix", .Text = "Use a shortened prefix", .Location = New Point(16, 54), .AutoSize = True}
        Me.GroupBox4.Controls.AddRange(New Control() {Me.Label4, Me.RadioButton1, Me.optAttachmentPrefixNone, Me.optAttachmentPrefixFileName, Me.optAttachmentPrefixSubject, Me.chkUseShortenPrefix})
        Me.Label8 = New Label With {.Name = "Label8", .Text = "The fields are joined in order by the chosen separators; empty fields are left out.", .Location = New Point(16, 388), .AutoSize = True}
        Me.tpNaming.Controls.AddRange(New Control() {Me.GroupBox7, Me.GroupBox8, Me.GroupBox9, Me.lblDateFormatToUse, Me.cboDateFormat, Me.GroupBox4, Me.Label8})
        '
        'tpExemptedExtensions
        '
        Me.GroupBox6 = New GroupBox With {.Name = "GroupBox6", .Location = New Point(8, 8), .Size = New Size(724, 400)}
        Me.lblDontProcessFollowingAttachments = New Label With {.Name = "lblDontProcessFollowingAttachments", .Text = "Do not convert attachments with these extensions:", .Location = New Point(8, 16), .AutoSize = True}
        Me.lbExtensions = New ListBox With {.Name = "lbExtensions", .SelectionMode = SelectionMode.MultiExtended, .Location = New Point(16, 36), .Size = New Size(200, 264)}
        Me.txtNewExtension = New TextBox With {.Name = "txtNewExtension", .Location = New Point(232, 36), .Size = New Size(200, 20)}
        Me.cmdAddNewExtension = New Button With {.Name = "cmdAddNewExtension", .Text = "Add", .Location = New Point(440, 34), .Size = New Size(75, 23)}
        Me.lblEnterDotNote = New Label With {.Name = "lblEnterDotNote", .Text = "Type extensions without the dot, separated by commas, e.g. ""zip,exe"".", .Location = New Point(232, 62), .AutoSize = True}
        Me.cmdRemoveExtensions = New Button With {.Name = "cmdRemoveExtensions", .Text = "Remove selected", .Location = New Point(16, 306), .Size = New Size(120, 23)}
        Me.chkEmbedExemptedAttachmentsToPdf = New CheckBox With {.Name = "chkEmbedExemptedAttachmentsToPdf", .Text = "Embed these attachments in the PDF as they are", .Location = New Point(16, 340), .AutoSize = True}
        Me.GroupBox6.Controls.AddRange(New Control() {Me.lblDontProcessFollowingAttachments, Me.lbExtensions, Me.txtNewExtension, Me.cmdAddNewExtension, Me.lblEnterDotNote, Me.cmdRemoveExtensions, Me.chkEmbedExemptedAttachmentsToPdf})
        Me.tpExemptedExtensions.Controls.Add(Me.GroupBox6)
        '
        'tpWatermark
        '
        Me.GroupBox11 = New GroupBox With {.Name = "GroupBox11", .Text = "Watermark templates", .Location = New Point(8, 8), .Size = New Size(724, 400)}
        Me.lbTemplatesWatermark = New ListBox With {.Name = "lbTemplatesWatermark", .Location = New Point(16, 24), .Size = New Size(300, 264)}
        Me.cbNewWatermark = New Button With {.Name = "cbNewWatermark", .Text = "New", .Location = New Point(328, 24), .Size = New Size(90, 25)}
        Me.cbEditWatermark = New Button With {.Name = "cbEditWatermark", .Text = "Edit", .Location = New Point(328, 54), .Size = New Size(90, 25)}
        Me.cbRemoveWatermark = New Button With {.Name = "cbRemoveWatermark", .Text = "Remove", .Location = New Point(328, 84), .Size = New Size(90, 25)}
        Me.Label12 = New Label With {.Name = "Label12", .Text = "Default template:", .Location = New Point(16, 304), .AutoSize = True}
        Me.cboTemplatesWatermark = New ComboBox With {.Name = "cboTemplatesWatermark", .Location = New Point(130, 300), .Size = New Size(186, 21)}
        Me.GroupBox11.Controls.AddRange(New Control() {Me.lbTemplatesWatermark, Me.cbNewWatermark, Me.cbEditWatermark, Me.cbRemoveWatermark, Me.Label12, Me.cboTemplatesWatermark})
        Me.tpWatermark.Controls.Add(Me.GroupBox11)
        '
        'tpSecurity
        '
        Me.GroupBox12 = New GroupBox With {.Name = "GroupBox12", .Text = "Security templates", .Location = New Point(8, 8), .Size = New Size(724, 400)}
        Me.lbTemplatesSecurity = New ListBox With {.Name = "lbTemplatesSecurity", .Location = New Point(16, 24), .Size = New Size(300, 264)}
        Me.cbNewSecurity = New Button With {.Name = "cbNewSecurity", .Text = "New", .Location = New Point(328, 24), .Size = New Size(90, 25)}
        Me.cbEditSecurity = New Button With {.Name = "cbEditSecurity", .Text = "Edit", .Location = New Point(328, 54), .Size = New Size(90, 25)}
        Me.cbRemoveSecurity = New Button With {.Name = "cbRemoveSecurity", .Text = "Remove", .Location = New Point(328, 84), .Size = New Size(90, 25)}
        Me.Label14 = New Label With {.Name = "Label14", .Text = "Default template:", .Location = New Point(16, 304), .AutoSize = True}
        Me.cboTemplatesSecurity = New ComboBox With {.Name = "cboTemplatesSecurity", .Location = New Point(130, 300), .Size = New Size(186, 21)}
        Me.chkAdvancedEncryptionSettings = New CheckBox With {.Name = "chkAdvancedEncryptionSettings", .Text = "Advanced encryption settings", .Location = New Point(440, 24), .AutoSize = True}
        Me.GroupBox24 = New GroupBox With {.Name = "GroupBox24", .Location = New Point(440, 48), .Size = New Size(270, 116)}
        Me.lblEncryptionAlgorithm = New Label With {.Name = "lblEncryptionAlgorithm", .Text = "Encryption algorithm:", .Location = New Point(8, 14), .AutoSize = True}
        Me.optRC4_40 = New RadioButton With {.Name = "optRC4_40", .Text = "RC4 40-bit", .Location = New Point(16, 32), .AutoSize = True}
        Me.optRC4_128 = New RadioButton With {.Name = "optRC4_128", .Text = "RC4 128-bit", .Location = New Point(16, 52), .AutoSize = True}
        Me.optAES_128 = New RadioButton With {.Name = "optAES_128", .Text = "AES 128-bit", .Location = New Point(16, 72), .AutoSize = True}
        Me.optAES_256 = New RadioButton With {.Name = "optAES_256", .Text = "AES 256-bit", .Location = New Point(16, 92), .AutoSize = True}
        Me.GroupBox24.Controls.AddRange(New Control() {Me.lblEncryptionAlgorithm, Me.optRC4_40, Me.optRC4_128, Me.optAES_128, Me.optAES_256})
        Me.GroupBox25 = New GroupBox With {.Name = "GroupBox25", .Location = New Point(440, 170), .Size = New Size(270, 116)}
        Me.Label13 = New Label With {.Name = "Label13", .Text = "Encrypt:", .Location = New Point(8, 14), .AutoSize = True}
        Me.optEncryptAll = New CheckBox With {.Name = "optEncryptAll", .Text = "All document contents", .Location = New Point(16, 32), .AutoSize = True}
        Me.optEncryptContent = New CheckBox With {.Name = "optEncryptContent", .Text = "Content", .Location = New Point(16, 52), .AutoSize = True}
        Me.optEncryptMetadata = New CheckBox With {.Name = "optEncryptMetadata", .Text = "Metadata", .Location = New Point(16, 72), .AutoSize = True}
        Me.optEncryptEmbeddedFiles = New CheckBox With {.Name = "optEncryptEmbeddedFiles", .Text = "Embedded files", .Location = New Point(16, 92), .AutoSize = True}
        Me.GroupBox25.Controls.AddRange(New Control() {Me.Label13, Me.optEncryptAll, Me.optEncryptContent, Me.optEncryptMetadata, Me.optEncryptEmbeddedFiles})
        Me.GroupBox12.Controls.AddRange(New Control() {Me.lbTemplatesSecurity, Me.cbNewSecurity, Me.cbEditSecurity, Me.cbRemoveSecurity, Me.Label14, Me.cboTemplatesSecurity, Me.chkAdvancedEncryptionSettings, Me.GroupBox24, Me.GroupBox25})
        Me.tpSecurity.Controls.Add(Me.GroupBox12)
        '
        'tpBates
        '
        Me.GroupBox13 = New GroupBox With {.Name = "GroupBox13", .Text = "Bates numbering templates", .Location = New Point(8, 8), .Size = New Size(724, 400)}
        Me.lbTemplatesBates = New ListBox With {.Name = "lbTemplatesBates", .Location = New Point(16, 24), .Size = New Size(300, 264)}
        Me.cbNewBates = New Button With {.Name = "cbNewBates", .Text = "New", .Location = New Point(328, 24), .Size = New Size(90, 25)}
        Me.cbEditBates = New Button With {.Name = "cbEditBates", .Text = "Edit", .Location = New Point(328, 54), .Size = New Size(90, 25)}
        Me.cbDeleteBates = New Button With {.Name = "cbDeleteBates", .Text = "Remove", .Location = New Point(328, 84), .Size = New Size(90, 25)}
        Me.Label9 = New Label With {.Name = "Label9", .Text = "Default template:", .Location = New Point(16, 304), .AutoSize = True}
        Me.cboTemplatesBates = New ComboBox With {.Name = "cboTemplatesBates", .Location = New Point(130, 300), .Size = New Size(186, 21)}
        Me.Label15 = New Label With {.Name = "Label15", .Text = "Each template keeps its own running number across documents.", .Location = New Point(16, 336), .AutoSize = True}
        Me.GroupBox13.Controls.AddRange(New Control() {Me.lbTemplatesBates, Me.cbNewBates, Me.cbEditBates, Me.cbDeleteBates, Me.Label9, Me.cboTemplatesBates, Me.Label15})
        Me.tpBates.Controls.Add(Me.GroupBox13)
        '
        'tpCompression
        '
        Me.GroupBox1 = New GroupBox With {.Name = "GroupBox1", .Location = New Point(8, 8), .Size = New Size(360, 84)}
        Me.Label24 = New Label With {.Name = "Label24", .Text = "PDF/A conformance:", .Location = New Point(8, 20), .AutoSize = True}
        Me.cboPDFA = New ComboBox With {.Name = "cboPDFA", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(140, 16), .Size = New Size(120, 21)}
        Me.Label3 = New Label With {.Name = "Label3", .Text = "PDF/A is for long-term archiving.", .Location = New Point(8, 50), .AutoSize = True}
        Me.GroupBox1.Controls.AddRange(New Control() {Me.Label24, Me.cboPDFA, Me.Label3})
        Me.GroupBox22 = New GroupBox With {.Name = "GroupBox22", .Location = New Point(8, 96), .Size = New Size(360, 104)}
        Me.chkEnableImageDpi = New CheckBox With {.Name = "chkEnableImageDpi", .Text = "Set the image resolution", .Location = New Point(8, 16), .AutoSize = True}
        Me.Label54 = New Label With {.Name = "Label54", .Text = "Resolution:", .Location = New Point(16, 44), .AutoSize = True}
        Me.cboImageDPI = New ComboBox With {.Name = "cboImageDPI", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(90, 40), .Size = New Size(260, 21)}
        Me.Label46 = New Label With {.Name = "Label46", .Text = "A lower resolution gives smaller files.", .Location = New Point(16, 74), .AutoSize = True}
        Me.GroupBox22.Controls.AddRange(New Control() {Me.chkEnableImageDpi, Me.Label54, Me.cboImageDPI, Me.Label46})
        Me.GroupBox2 = New GroupBox With {.Name = "GroupBox2", .Location = New Point(376, 8), .Size = New Size(356, 140)}
        Me.chkOverwritePageSetup = New CheckBox With {.Name = "chkOverwritePageSetup", .Text = "Override the page setup", .Location = New Point(8, 16), .AutoSize = True}
        Me.lblPaperSize = New Label With {.Name = "lblPaperSize", .Text = "Paper size:", .Location = New Point(16, 44), .AutoSize = True}
        Me.cboPaperSize = New ComboBox With {.Name = "cboPaperSize", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(100, 40), .Size = New Size(140, 21)}
        Me.Label6 = New Label With {.Name = "Label6", .Text = "Orientation:", .Location = New Point(16, 72), .AutoSize = True}
        Me.optOrientationPortrait = New RadioButton With {.Name = "optOrientationPortrait", .Text = "Portrait", .Location = New Point(100, 70), .Size = New Size(80, 18)}
        Me.optOrientationLandscape = New RadioButton With {.Name = "optOrientationLandscape", .Text = "Landscape", .Location = New Point(184, 70), .Size = New Size(90, 18)}
        Me.PictureBox3 = New PictureBox With {.Name = "PictureBox3", .Location = New Point(290, 40), .Size = New Size(48, 48)}
        Me.Label7 = New Label With {.Name = "Label7", .Text = "Applies to the documents converted from attachments.", .Location = New Point(16, 104), .AutoSize = True}
        Me.GroupBox2.Controls.AddRange(New Control() {Me.chkOverwritePageSetup, Me.lblPaperSize, Me.cboPaperSize, Me.Label6, Me.optOrientationPortrait, Me.optOrientationLandscape, Me.PictureBox3, Me.Label7})
        Me.gbExcel = New GroupBox With {.Name = "gbExcel", .Location = New Point(376, 152), .Size = New Size(356, 128)}
        Me.Label5 = New Label With {.Name = "Label5", .Text = "Excel worksheets:", .Location = New Point(8, 14), .AutoSize = True}
        Me.chkExcelPrintHeadings = New CheckBox With {.Name = "chkExcelPrintHeadings", .Text = "Print row and column headings", .Location = New Point(16, 32), .AutoSize = True}
        Me.chkExcelPrintGridlines = New CheckBox With {.Name = "chkExcelPrintGridlines", .Text = "Print gridlines", .Location = New Point(16, 54), .AutoSize = True}
        Me.chkExcelCenterHorizontally = New CheckBox With {.Name = "chkExcelCenterHorizontally", .Text = "Center horizontally", .Location = New Point(16, 76), .AutoSize = True}
        Me.chkExcelCenterVertically = New CheckBox With {.Name = "chkExcelCenterVertically", .Text = "Center vertically", .Location = New Point(16, 98), .AutoSize = True}
        Me.gbExcel.Controls.AddRange(New Control() {Me.Label5, Me.chkExcelPrintHeadings, Me.chkExcelPrintGridlines, Me.chkExcelCenterHorizontally, Me.chkExcelCenterVertically})
        Me.GroupBox15 = New GroupBox With {.Name = "GroupBox15", .Location = New Point(8, 204), .Size = New Size(360, 76)}
        Me.Label1 = New Label With {.Name = "Label1", .Text = "Conversion of attachments:", .Location = New Point(8, 16), .AutoSize = True}
        Me.Label2 = New Label With {.Name = "Label2", .Text = "Office files, images and web pages are converted to PDF.", .Location = New Point(16, 40), .AutoSize = True}
        Me.GroupBox15.Controls.AddRange(New Control() {Me.Label1, Me.Label2})
        Me.Label10 = New Label With {.Name = "Label10", .Text = "Save stores these settings; Exit discards the changes.", .Location = New Point(16, 300), .AutoSize = True}
        Me.Label16 = New Label With {.Name = "Label16", .Text = "The settings apply to the next conversion.", .Location = New Point(16, 320), .AutoSize = True}
        Me.tpCompression.Controls.AddRange(New Control() {Me.GroupBox1, Me.GroupBox22, Me.GroupBox2, Me.gbExcel, Me.GroupBox15, Me.Label10, Me.Label16})
        '
        'tabMain
        '
        Me.tabMain.TabPages.AddRange(New TabPage() {Me.tpOutput, Me.tpNaming, Me.tpExemptedExtensions, Me.tpWatermark, Me.tpSecurity, Me.tpBates, Me.tpCompression})
        '
        'fSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdExit
        Me.ClientSize = New System.Drawing.Size(764, 517)
        Me.Controls.AddRange(New Control() {Me.tabMain, Me.cmdSave, Me.cmdExit})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
    End Sub
End Class
