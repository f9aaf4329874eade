<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSaveAsPdfPst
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fSaveAsPdfPst))
        Me.optExtractAttachment = New System.Windows.Forms.RadioButton()
        Me.optEmbedAttachment = New System.Windows.Forms.RadioButton()
        Me.optAttachmentToPdf = New System.Windows.Forms.RadioButton()
        Me.optCombineEmailAndAttachmentsToOnePdf = New System.Windows.Forms.RadioButton()
        Me.optCombineAttachmentsToOnePdf = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbDestinationFolder = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.cmdConvert = New System.Windows.Forms.Button()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.optNone = New System.Windows.Forms.RadioButton()
        Me.FBD = New System.Windows.Forms.FolderBrowserDialog()
        Me.gbEach = New System.Windows.Forms.GroupBox()
        Me.gbFolderCombine = New System.Windows.Forms.GroupBox()
        Me.optCombineFolderNone = New System.Windows.Forms.RadioButton()
        Me.optCombineFolderAttachmentToPdf = New System.Windows.Forms.RadioButton()
        Me.optCombineFolderEmbedAttachment = New System.Windows.Forms.RadioButton()
        Me.optCombineFolderExtractAttachment = New System.Windows.Forms.RadioButton()
        Me.cboTemplatesWatermark1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cboTemplatesSecurity1 = New System.Windows.Forms.ComboBox()
        Me.cboPaperSize = New System.Windows.Forms.ComboBox()
        Me.lblPaperSize = New System.Windows.Forms.Label()
        Me.optOrientationLandscape = New System.Windows.Forms.RadioButton()
        Me.optOrientationPortrait = New System.Windows.Forms.RadioButton()
        Me.gbWatermark = New System.Windows.Forms.GroupBox()
        Me.gbWatermarkPanel = New System.Windows.Forms.Panel()
        Me.cbBatesCustomize = New System.Windows.Forms.Button()
        Me.cboTemplatesBates1 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbSecurityCustomize = New System.Windows.Forms.Button()
        Me.cbWatermarkCustomize = New System.Windows.Forms.Button()
        Me.gbPstCombine = New System.Windows.Forms.GroupBox()
        Me.optCombinePstNone = New System.Windows.Forms.RadioButton()
        Me.optCombinePstAttachmentToPdf = New System.Windows.Forms.RadioButton()
        Me.optCombinePstEmbedAttachment = New System.Windows.Forms.RadioButton()
        Me.optCombinePstExtractAttachment = New System.Windows.Forms.RadioButton()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkOverwritePageSetup = New System.Windows.Forms.CheckBox()
        Me.cmbPDF = New System.Windows.Forms.ComboBox()
        Me.lblTrialMode = New System.Windows.Forms.Label()
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.gbEach.SuspendLayout()
        Me.gbFolderCombine.SuspendLayout()
        Me.gbWatermark.SuspendLayout()
        Me.gbWatermarkPanel.SuspendLayout()
        Me.gbPstCombine.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'optExtractAttachment
        '
        Me.optExtractAttachment.AutoSize = True
        Me.optExtractAttachment.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExtractAttachment.Location = New System.Drawing.Point(24, 75)
        Me.optExtractAttachment.Name = "optExtractAttachment"
        Me.optExtractAttachment.Size = New System.Drawing.Size(178, 17)
        Me.optExtractAttachment.TabIndex = 2
        Me.optExtractAttachment.Text = "Extract Attachments separately"
        Me.optExtractAttachment.UseVisualStyleBackColor = True
        '
        'optEmbedAttachment
        '
        Me.optEmbedAttachment.AutoSize = True
        Me.optEmbedAttachment.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optEmbedAttachment.Location = New System.Drawing.Point(24, 103)
        Me.optEmbedAttachment.Name = "optEmbedAttachment"
        Me.optEmbedAttachment.Size = New System.Drawing.Size(156, 17)
        Me.optEmbedAttachment.TabIndex = 3
        Me.optEmbedAttachment.Text = "Embed Attachments to PDF"
        Me.optEmbedAttachment.UseVisualStyleBackColor = True
        '
        'optAttachmentToPdf
        '
        Me.optAttachmentToPdf.AutoSize = True
        Me.optAttachmentToPdf.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAttachmentToPdf.Location = New System.Drawing.Point(24, 47)
        Me.optAttachmentToPdf.Name = "optAttachmentToPdf"
        Me.optAttachmentToPdf.Size = New System.Drawing.Size(208, 17)
        Me.optAttachmentToPdf.TabIndex = 1
        Me.optAttachmentToPdf.Text = "Convert Attachments to own PDF files"
        Me.optAttachmentToPdf.UseVisualStyleBackColor = True
        '
        'optCombineEmailAndAttachmentsToOnePdf
        '
        Me.optCombineEmailAndAttachmentsToOnePdf.AutoSize = True
        Me.optCombineEmailAndAttachmentsToOnePdf.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombineEmailAndAttachmentsToOnePdf.Location = New System.Drawing.Point(24, 159)
        Me.optCombineEmailAndAttachmentsToOnePdf.Name = "optCombineEmailAndAttachmentsToOnePdf"
        Me.optCombineEmailAndAttachmentsToOnePdf.Size = New System.Drawing.Size(279, 17)
        Me.optCombineEmailAndAttachmentsToOnePdf.TabIndex = 5
        Me.optCombineEmailAndAttachmentsToOnePdf.Text = "Combine Email && Attachments (as Pages) to One PDF"
        Me.optCombineEmailAndAttachmentsToOnePdf.UseVisualStyleBackColor = True
        '
        'optCombineAttachmentsToOnePdf
        '
        Me.optCombineAttachmentsToOnePdf.AutoSize = True
        Me.optCombineAttachmentsToOnePdf.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombineAttachmentsToOnePdf.Location = New System.Drawing.Point(24, 131)
        Me.optCombineAttachmentsToOnePdf.Name = "optCombineAttachmentsToOnePdf"
        Me.optCombineAttachmentsToOnePdf.Size = New System.Drawing.Size(242, 17)
        Me.optCombineAttachmentsToOnePdf.TabIndex = 4
        Me.optCombineAttachmentsToOnePdf.Text = "Combine Attachments (as Pages) to One PDF"
        Me.optCombineAttachmentsToOnePdf.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(54, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(327, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Choose one of the PDF export option:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(55, 336)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(180, 18)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Save in Destination Folder"
        '
        'tbDestinationFolder
        '
        Me.tbDestinationFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDestinationFolder.Location = New System.Drawing.Point(58, 359)
        Me.tbDestinationFolder.Name = "tbDestinationFolder"
        Me.tbDestinationFolder.Size = New System.Drawing.Size(562, 23)
        Me.tbDestinationFolder.TabIndex = 7
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Image = CType(resources.GetObject("cmdBrowse.Image"), System.Drawing.Image)
        Me.cmdBrowse.Location = New System.Drawing.Point(626, 352)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(151, 30)
        Me.cmdBrowse.TabIndex = 8
        Me.cmdBrowse.Text = "Browse..."
        Me.cmdBrowse.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdBrowse.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'cmdConvert
        '
        Me.cmdConvert.Image = CType(resources.GetObject("cmdConvert.Image"), System.Drawing.Image)
        Me.cmdConvert.Location = New System.Drawing.Point(490, 424)
        Me.cmdConvert.Name = "cmdConvert"
        Me.cmdConvert.Size = New System.Drawing.Size(142, 35)
        Me.cmdConvert.TabIndex = 10
        Me.cmdConvert.Text = "Convert"
        Me.cmdConvert.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdConvert.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdConvert.UseVisualStyleBackColor = True
        '
        'lblWarning
        '
        Me.lblWarning.ForeColor = System.Drawing.Color.Red
        Me.lblWarning.Location = New System.Drawing.Point(6, 424)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(410, 33)
        Me.lblWarning.TabIndex = 9
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'optNone
        '
        Me.optNone.AutoSize = True
        Me.optNone.Checked = True
        Me.optNone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNone.Location = New System.Drawing.Point(24, 19)
        Me.optNone.Name = "optNone"
        Me.optNone.Size = New System.Drawing.Size(50, 17)
        Me.optNone.TabIndex = 0
        Me.optNone.TabStop = True
        Me.optNone.Text = "None"
        Me.optNone.UseVisualStyleBackColor = True
        '
        'gbEach
        '
        Me.gbEach.Controls.Add(Me.optNone)
        Me.gbEach.Controls.Add(Me.optAttachmentToPdf)
        Me.gbEach.Controls.Add(Me.optEmbedAttachment)
        Me.gbEach.Controls.Add(Me.optCombineEmailAndAttachmentsToOnePdf)
        Me.gbEach.Controls.Add(Me.optExtractAttachment)
        Me.gbEach.Controls.Add(Me.optCombineAttachmentsToOnePdf)
        Me.gbEach.Location = New System.Drawing.Point(55, 130)
        Me.gbEach.Name = "gbEach"
        Me.gbEach.Size = New System.Drawing.Size(357, 190)
        Me.gbEach.TabIndex = 3
        Me.gbEach.TabStop = False
        Me.gbEach.Text = "Attachment Options"
        '
        'gbFolderCombine
        '
        Me.gbFolderCombine.Controls.Add(Me.optCombineFolderNone)
        Me.gbFolderCombine.Controls.Add(Me.optCombineFolderAttachmentToPdf)
        Me.gbFolderCombine.Controls.Add(Me.optCombineFolderEmbedAttachment)
        Me.gbFolderCombine.Controls.Add(Me.optCombineFolderExtractAttachment)
        Me.gbFolderCombine.Location = New System.Drawing.Point(444, 571)
        Me.gbFolderCombine.Name = "gbFolderCombine"
        Me.gbFolderCombine.Size = New System.Drawing.Size(357, 190)
        Me.gbFolderCombine.TabIndex = 14
        Me.gbFolderCombine.TabStop = False
        Me.gbFolderCombine.Text = "Attachment Options"
        '
        'optCombineFolderNone
        '
        Me.optCombineFolderNone.AutoSize = True
        Me.optCombineFolderNone.Checked = True
        Me.optCombineFolderNone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombineFolderNone.Location = New System.Drawing.Point(24, 27)
        Me.optCombineFolderNone.Name = "optCombineFolderNone"
        Me.optCombineFolderNone.Size = New System.Drawing.Size(50, 17)
        Me.optCombineFolderNone.TabIndex = 0
        Me.optCombineFolderNone.TabStop = True
        Me.optCombineFolderNone.Text = "None"
        Me.optCombineFolderNone.UseVisualStyleBackColor = True
        '
        'optCombineFolderAttachmentToPdf
        '
        Me.optCombineFolderAttachmentToPdf.AutoSize = True
        Me.optCombineFolderAttachmentToPdf.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombineFolderAttachmentToPdf.Location = New System.Drawing.Point(24, 55)
        Me.optCombineFolderAttachmentToPdf.Name = "optCombineFolderAttachmentToPdf"
        Me.optCombineFolderAttachmentToPdf.Size = New System.Drawing.Size(194, 17)
        Me.optCombineFolderAttachmentToPdf.TabIndex = 1
        Me.optCombineFolderAttachmentToPdf.Text = "Append Attachments as PDF Pages"
        Me.optCombineFolderAttachmentToPdf.UseVisualStyleBackColor = True
        '
        'optCombineFolderEmbedAttachment
        '
        Me.optCombineFolderEmbedAttachment.AutoSize = True
        Me.optCombineFolderEmbedAttachment.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombineFolderEmbedAttachment.Location = New System.Drawing.Point(24, 111)
        Me.optCombineFolderEmbedAttachment.Name = "optCombineFolderEmbedAttachment"
        Me.optCombineFolderEmbedAttachment.Size = New System.Drawing.Size(156, 17)
        Me.optCombineFolderEmbedAttachment.TabIndex = 3
        Me.optCombineFolderEmbedAttachment.Text = "Embed Attachments to PDF"
        Me.optCombineFolderEmbedAttachment.UseVisualStyleBackColor = True
        '
        'optCombineFolderExtractAttachment
        '
        Me.optCombineFolderExtractAttachment.AutoSize = True
        Me.optCombineFolderExtractAttachment.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombineFolderExtractAttachment.Location = New System.Drawing.Point(24, 83)
        Me.optCombineFolderExtractAttachment.Name = "optCombineFolderExtractAttachment"
        Me.optCombineFolderExtractAttachment.Size = New System.Drawing.Size(178, 17)
        Me.optCombineFolderExtractAttachment.TabIndex = 2
        Me.optCombineFolderExtractAttachment.Text = "Extract Attachments separately"
        Me.optCombineFolderExtractAttachment.UseVisualStyleBackColor = True
        '
        'cboTemplatesWatermark1
        '
        Me.cboTemplatesWatermark1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplatesWatermark1.FormattingEnabled = True
        Me.cboTemplatesWatermark1.Location = New System.Drawing.Point(115, 6)
        Me.cboTemplatesWatermark1.Name = "cboTemplatesWatermark1"
        Me.cboTemplatesWatermark1.Size = New System.Drawing.Size(194, 21)
        Me.cboTemplatesWatermark1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Apply Watermark"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 36)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Apply Password"
        '
        'cboTemplatesSecurity1
        '
        Me.cboTemplatesSecurity1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplatesSecurity1.FormattingEnabled = True
        Me.cboTemplatesSecurity1.Location = New System.Drawing.Point(115, 33)
        Me.cboTemplatesSecurity1.Name = "cboTemplatesSecurity1"
        Me.cboTemplatesSecurity1.Size = New System.Drawing.Size(194, 21)
        Me.cboTemplatesSecurity1.TabIndex = 4
        '
        'cboPaperSize
        '
        Me.cboPaperSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPaperSize.FormattingEnabled = True
        Me.cboPaperSize.Location = New System.Drawing.Point(123, 28)
        Me.cboPaperSize.Name = "cboPaperSize"
        Me.cboPaperSize.Size = New System.Drawing.Size(194, 21)
        Me.cboPaperSize.TabIndex = 2
        '
        'lblPaperSize
        '
        Me.lblPaperSize.AutoSize = True
        Me.lblPaperSize.Location = New System.Drawing.Point(3, 31)
        Me.lblPaperSize.Name = "lblPaperSize"
        Me.lblPaperSize.Size = New System.Drawing.Size(58, 13)
        Me.lblPaperSize.TabIndex = 1
        Me.lblPaperSize.Text = "Paper Size"
        '
        'optOrientationLandscape
        '
        Me.optOrientationLandscape.AutoSize = True
        Me.optOrientationLandscape.Location = New System.Drawing.Point(228, 55)
        Me.optOrientationLandscape.Name = "optOrientationLandscape"
        Me.optOrientationLandscape.Size = New System.Drawing.Size(78, 17)
        Me.optOrientationLandscape.TabIndex = 4
        Me.optOrientationLandscape.TabStop = True
        Me.optOrientationLandscape.Text = "Landscape"
        Me.optOrientationLandscape.UseVisualStyleBackColor = True
        '
        'optOrientationPortrait
        '
        Me.optOrientationPortrait.AutoSize = True
        Me.optOrientationPortrait.Location = New System.Drawing.Point(123, 55)
        Me.optOrientationPortrait.Name = "optOrientationPortrait"
        Me.optOrientationPortrait.Size = New System.Drawing.Size(58, 17)
        Me.optOrientationPortrait.TabIndex = 3
        Me.optOrientationPortrait.TabStop = True
        Me.optOrientationPortrait.Text = "Portrait"
        Me.optOrientationPortrait.UseVisualStyleBackColor = True
        '
        'gbWatermark
        '
        Me.gbWatermark.Controls.Add(Me.gbWatermarkPanel)
        Me.gbWatermark.Location = New System.Drawing.Point(427, 130)
        Me.gbWatermark.Name = "gbWatermark"
        Me.gbWatermark.Size = New System.Drawing.Size(360, 111)
        Me.gbWatermark.TabIndex = 4
        Me.gbWatermark.TabStop = False
        Me.gbWatermark.Text = "PDF Security"
        '
        'gbWatermarkPanel
        '
        Me.gbWatermarkPanel.Controls.Add(Me.cbBatesCustomize)
        Me.gbWatermarkPanel.Controls.Add(Me.cboTemplatesBates1)
        Me.gbWatermarkPanel.Controls.Add(Me.Label5)
        Me.gbWatermarkPanel.Controls.Add(Me.cboTemplatesWatermark1)
        Me.gbWatermarkPanel.Controls.Add(Me.cbSecurityCustomize)
        Me.gbWatermarkPanel.Controls.Add(Me.cboTemplatesSecurity1)
        Me.gbWatermarkPanel.Controls.Add(Me.cbWatermarkCustomize)
        Me.gbWatermarkPanel.Controls.Add(Me.Label4)
        Me.gbWatermarkPanel.Controls.Add(Me.Label1)
        Me.gbWatermarkPanel.Location = New System.Drawing.Point(8, 15)
        Me.gbWatermarkPanel.Name = "gbWatermarkPanel"
        Me.gbWatermarkPanel.Size = New System.Drawing.Size(345, 90)
        Me.gbWatermarkPanel.TabIndex = 0
        '
        'cbBatesCustomize
        '
        Me.cbBatesCustomize.Image = CType(resources.GetObject("cbBatesCustomize.Image"), System.Drawing.Image)
        Me.cbBatesCustomize.Location = New System.Drawing.Point(313, 60)
        Me.cbBatesCustomize.Name = "cbBatesCustomize"
        Me.cbBatesCustomize.Size = New System.Drawing.Size(24, 24)
        Me.cbBatesCustomize.TabIndex = 8
        Me.cbBatesCustomize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbBatesCustomize.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cbBatesCustomize.UseVisualStyleBackColor = True
        '
        'cboTemplatesBates1
        '
        Me.cboTemplatesBates1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplatesBates1.FormattingEnabled = True
        Me.cboTemplatesBates1.Location = New System.Drawing.Point(115, 60)
        Me.cboTemplatesBates1.Name = "cboTemplatesBates1"
        Me.cboTemplatesBates1.Size = New System.Drawing.Size(194, 21)
        Me.cboTemplatesBates1.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(103, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Apply Bates Number"
        '
        'cbSecurityCustomize
        '
        Me.cbSecurityCustomize.Image = CType(resources.GetObject("cbSecurityCustomize.Image"), System.Drawing.Image)
        Me.cbSecurityCustomize.Location = New System.Drawing.Point(315, 32)
        Me.cbSecurityCustomize.Name = "cbSecurityCustomize"
        Me.cbSecurityCustomize.Size = New System.Drawing.Size(24, 24)
        Me.cbSecurityCustomize.TabIndex = 5
        Me.cbSecurityCustomize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbSecurityCustomize.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cbSecurityCustomize.UseVisualStyleBackColor = True
        '
        'cbWatermarkCustomize
        '
        Me.cbWatermarkCustomize.Image = CType(resources.GetObject("cbWatermarkCustomize.Image"), System.Drawing.Image)
        Me.cbWatermarkCustomize.Location = New System.Drawing.Point(315, 6)
        Me.cbWatermarkCustomize.Name = "cbWatermarkCustomize"
        Me.cbWatermarkCustomize.Size = New System.Drawing.Size(24, 24)
        Me.cbWatermarkCustomize.TabIndex = 2
        Me.cbWatermarkCustomize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbWatermarkCustomize.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cbWatermarkCustomize.UseVisualStyleBackColor = True
        '
        'gbPstCombine
        '
        Me.gbPstCombine.Controls.Add(Me.optCombinePstNone)
        Me.gbPstCombine.Controls.Add(Me.optCombinePstAttachmentToPdf)
        Me.gbPstCombine.Controls.Add(Me.optCombinePstEmbedAttachment)
        Me.gbPstCombine.Controls.Add(Me.optCombinePstExtractAttachment)
        Me.gbPstCombine.Location = New System.Drawing.Point(61, 571)
        Me.gbPstCombine.Name = "gbPstCombine"
        Me.gbPstCombine.Size = New System.Drawing.Size(357, 190)
        Me.gbPstCombine.TabIndex = 13
        Me.gbPstCombine.TabStop = False
        Me.gbPstCombine.Text = "Attachment Options"
        '
        'optCombinePstNone
        '
        Me.optCombinePstNone.AutoSize = True
        Me.optCombinePstNone.Checked = True
        Me.optCombinePstNone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombinePstNone.Location = New System.Drawing.Point(24, 29)
        Me.optCombinePstNone.Name = "optCombinePstNone"
        Me.optCombinePstNone.Size = New System.Drawing.Size(50, 17)
        Me.optCombinePstNone.TabIndex = 0
        Me.optCombinePstNone.TabStop = True
        Me.optCombinePstNone.Text = "None"
        Me.optCombinePstNone.UseVisualStyleBackColor = True
        '
        'optCombinePstAttachmentToPdf
        '
        Me.optCombinePstAttachmentToPdf.AutoSize = True
        Me.optCombinePstAttachmentToPdf.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombinePstAttachmentToPdf.Location = New System.Drawing.Point(24, 57)
        Me.optCombinePstAttachmentToPdf.Name = "optCombinePstAttachmentToPdf"
        Me.optCombinePstAttachmentToPdf.Size = New System.Drawing.Size(194, 17)
        Me.optCombinePstAttachmentToPdf.TabIndex = 1
        Me.optCombinePstAttachmentToPdf.Text = "Append Attachments as PDF Pages"
        Me.optCombinePstAttachmentToPdf.UseVisualStyleBackColor = True
        '
        'optCombinePstEmbedAttachment
        '
        Me.optCombinePstEmbedAttachment.AutoSize = True
        Me.optCombinePstEmbedAttachment.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombinePstEmbedAttachment.Location = New System.Drawing.Point(24, 113)
        Me.optCombinePstEmbedAttachment.Name = "optCombinePstEmbedAttachment"
        Me.optCombinePstEmbedAttachment.Size = New System.Drawing.Size(156, 17)
        Me.optCombinePstEmbedAttachment.TabIndex = 3
        Me.optCombinePstEmbedAttachment.Text = "Embed Attachments to PDF"
        Me.optCombinePstEmbedAttachment.UseVisualStyleBackColor = True
        '
        'optCombinePstExtractAttachment
        '
        Me.optCombinePstExtractAttachment.AutoSize = True
        Me.optCombinePstExtractAttachment.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCombinePstExtractAttachment.Location = New System.Drawing.Point(24, 85)
        Me.optCombinePstExtractAttachment.Name = "optCombinePstExtractAttachment"
        Me.optCombinePstExtractAttachment.Size = New System.Drawing.Size(178, 17)
        Me.optCombinePstExtractAttachment.TabIndex = 2
        Me.optCombinePstExtractAttachment.Text = "Extract Attachments separately"
        Me.optCombinePstExtractAttachment.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(638, 424)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(142, 35)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.DarkGray
        Me.PictureBox1.Location = New System.Drawing.Point(1, 408)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1000, 1)
        Me.PictureBox1.TabIndex = 39
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkOverwritePageSetup)
        Me.Panel1.Controls.Add(Me.cboPaperSize)
        Me.Panel1.Controls.Add(Me.lblPaperSize)
        Me.Panel1.Controls.Add(Me.optOrientationPortrait)
        Me.Panel1.Controls.Add(Me.optOrientationLandscape)
        Me.Panel1.Location = New System.Drawing.Point(427, 248)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(360, 86)
        Me.Panel1.TabIndex = 5
        '
        'chkOverwritePageSetup
        '
        Me.chkOverwritePageSetup.BackColor = System.Drawing.SystemColors.Control
        Me.chkOverwritePageSetup.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkOverwritePageSetup.Location = New System.Drawing.Point(0, -1)
        Me.chkOverwritePageSetup.Name = "chkOverwritePageSetup"
        Me.chkOverwritePageSetup.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkOverwritePageSetup.Size = New System.Drawing.Size(360, 17)
        Me.chkOverwritePageSetup.TabIndex = 0
        Me.chkOverwritePageSetup.Text = "Overwrite Page Setup in PDF Output "
        Me.chkOverwritePageSetup.UseVisualStyleBackColor = False
        '
        'cmbPDF
        '
        Me.cmbPDF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPDF.FormattingEnabled = True
        Me.cmbPDF.Location = New System.Drawing.Point(55, 103)
        Me.cmbPDF.Name = "cmbPDF"
        Me.cmbPDF.Size = New System.Drawing.Size(732, 21)
        Me.cmbPDF.TabIndex = 2
        '
        'lblTrialMode
        '
        Me.lblTrialMode.ForeColor = System.Drawing.Color.Green
        Me.lblTrialMode.Location = New System.Drawing.Point(36, 476)
        Me.lblTrialMode.Name = "lblTrialMode"
        Me.lblTrialMode.Size = New System.Drawing.Size(708, 26)
        Me.lblTrialMode.TabIndex = 12
        Me.lblTrialMode.Text = "Trial Mode: Only 50 emails per PST folder are supported for conversion to PDF. On" & _
    "ce registered, this limit is removed."
        Me.lblTrialMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblHeading
        '
        Me.lblHeading.AutoSize = True
        Me.lblHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.ForeColor = System.Drawing.Color.Gray
        Me.lblHeading.Location = New System.Drawing.Point(67, 20)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(541, 31)
        Me.lblHeading.TabIndex = 0
        Me.lblHeading.Text = "Convert whole PST to PDF (Bulk Export)"
        '
        'fSaveAsPdfPst
        '
        Me.AcceptButton = Me.cmdConvert
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(798, 541)
        Me.Controls.Add(Me.lblHeading)
        Me.Controls.Add(Me.lblTrialMode)
        Me.Controls.Add(Me.cmbPDF)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.cmdConvert)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.gbPstCombine)
        Me.Controls.Add(Me.gbWatermark)
        Me.Controls.Add(Me.gbFolderCombine)
        Me.Controls.Add(Me.gbEach)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.tbDestinationFolder)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fSaveAsPdfPst"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PST to PDF Batch Export Options"
        Me.gbEach.ResumeLayout(False)
        Me.gbEach.PerformLayout()
        Me.gbFolderCombine.ResumeLayout(False)
        Me.gbFolderCombine.PerformLayout()
        Me.gbWatermark.ResumeLayout(False)
        Me.gbWatermarkPanel.ResumeLayout(False)
        Me.gbWatermarkPanel.PerformLayout()
        Me.gbPstCombine.ResumeLayout(False)
        Me.gbPstCombine.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optExtractAttachment As System.Windows.Forms.RadioButton
    Friend WithEvents optEmbedAttachment As System.Windows.Forms.RadioButton
    Friend WithEvents optAttachmentToPdf As System.Windows.Forms.RadioButton
    Friend WithEvents optCombineEmailAndAttachmentsToOnePdf As System.Windows.Forms.RadioButton
    Friend WithEvents optCombineAttachmentsToOnePdf As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbDestinationFolder As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents cmdConvert As System.Windows.Forms.Button
    Friend WithEvents optNone As System.Windows.Forms.RadioButton
    Friend WithEvents FBD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents gbEach As System.Windows.Forms.GroupBox
    Friend WithEvents gbFolderCombine As System.Windows.Forms.GroupBox
    Friend WithEvents optCombineFolderNone As System.Windows.Forms.RadioButton
    Friend WithEvents optCombineFolderAttachmentToPdf As System.Windows.Forms.RadioButton
    Friend WithEvents optCombineFolderEmbedAttachment As System.Windows.Forms.RadioButton
    Friend WithEvents optCombineFolderExtractAttachment As System.Windows.Forms.RadioButton
    Friend WithEvents cboTemplatesWatermark1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboTemplatesSecurity1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboPaperSize As System.Windows.Forms.ComboBox
    Friend WithEvents lblPaperSize As System.Windows.Forms.Label
    Friend WithEvents optOrientationLandscape As System.Windows.Forms.RadioButton
    Friend WithEvents optOrientationPortrait As System.Windows.Forms.RadioButton
    Friend WithEvents gbWatermark As System.Windows.Forms.GroupBox
    Friend WithEvents gbPstCombine As System.Windows.Forms.GroupBox
    Friend WithEvents optCombinePstNone As System.Windows.Forms.RadioButton
    Friend WithEvents optCombinePstAttachmentToPdf As System.Windows.Forms.RadioButton
    Friend WithEvents optCombinePstEmbedAttachment As System.Windows.Forms.RadioButton
    Friend WithEvents optCombinePstExtractAttachment As System.Windows.Forms.RadioButton
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cbWatermarkCustomize As System.Windows.Forms.Button
    Friend WithEvents cbSecurityCustomize As System.Windows.Forms.Button
    Friend WithEvents gbWatermarkPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmbPDF As System.Windows.Forms.ComboBox
    Friend WithEvents cbBatesCustomize As System.Windows.Forms.Button
    Friend WithEvents cboTemplatesBates1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkOverwritePageSetup As System.Windows.Forms.CheckBox
    Friend WithEvents lblTrialMode As Label
    Friend WithEvents lblHeading As Label
End Class
