<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSaveAsPdfEmail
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fSaveAsPdfEmail))
        Me.optExtractAttachment = New System.Windows.Forms.RadioButton()
        Me.optEmbedAttachment = New System.Windows.Forms.RadioButton()
        Me.optAttachmentToPdf = New System.Windows.Forms.RadioButton()
        Me.optCombineEmailAndAttachmentsToOnePdf = New System.Windows.Forms.RadioButton()
        Me.optCombineAttachmentsToOnePdf = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdConvert = New System.Windows.Forms.Button()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.optNone = New System.Windows.Forms.RadioButton()
        Me.gbEach = New System.Windows.Forms.GroupBox()
        Me.gbEachPanel = New System.Windows.Forms.Panel()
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbSecurityCustomize = New System.Windows.Forms.Button()
        Me.cbWatermarkCustomize = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.chkOverwritePageSetup = New System.Windows.Forms.CheckBox()
        Me.gbEach.SuspendLayout()
        Me.gbEachPanel.SuspendLayout()
        Me.gbWatermark.SuspendLayout()
        Me.gbWatermarkPanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'optExtractAttachment
        '
        Me.optExtractAttachment.AutoSize = True
        Me.optExtractAttachment.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExtractAttachment.Location = New System.Drawing.Point(17, 61)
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
        Me.optEmbedAttachment.Location = New System.Drawing.Point(17, 89)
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
        Me.optAttachmentToPdf.Location = New System.Drawing.Point(17, 33)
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
        Me.optCombineEmailAndAttachmentsToOnePdf.Location = New System.Drawing.Point(17, 145)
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
        Me.optCombineAttachmentsToOnePdf.Location = New System.Drawing.Point(17, 117)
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
        Me.Label2.Location = New System.Drawing.Point(59, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(298, 24)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Attachments PDF Export (optional)"
        '
        'cmdConvert
        '
        Me.cmdConvert.Image = CType(resources.GetObject("cmdConvert.Image"), System.Drawing.Image)
        Me.cmdConvert.Location = New System.Drawing.Point(499, 282)
        Me.cmdConvert.Name = "cmdConvert"
        Me.cmdConvert.Size = New System.Drawing.Size(142, 35)
        Me.cmdConvert.TabIndex = 9
        Me.cmdConvert.Text = "Convert"
        Me.cmdConvert.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdConvert.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdConvert.UseVisualStyleBackColor = True
        '
        'lblWarning
        '
        Me.lblWarning.ForeColor = System.Drawing.Color.Red
        Me.lblWarning.Location = New System.Drawing.Point(12, 279)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(406, 38)
        Me.lblWarning.TabIndex = 8
        Me.lblWarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'optNone
        '
        Me.optNone.AutoSize = True
        Me.optNone.Checked = True
        Me.optNone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNone.Location = New System.Drawing.Point(17, 5)
        Me.optNone.Name = "optNone"
        Me.optNone.Size = New System.Drawing.Size(50, 17)
        Me.optNone.TabIndex = 0
        Me.optNone.TabStop = True
        Me.optNone.Text = "None"
        Me.optNone.UseVisualStyleBackColor = True
        '
        'gbEach
        '
        Me.gbEach.Controls.Add(Me.gbEachPanel)
        Me.gbEach.Location = New System.Drawing.Point(66, 56)
        Me.gbEach.Name = "gbEach"
        Me.gbEach.Size = New System.Drawing.Size(352, 197)
        Me.gbEach.TabIndex = 1
        Me.gbEach.TabStop = False
        Me.gbEach.Text = "Attachment Options"
        '
        'gbEachPanel
        '
        Me.gbEachPanel.Controls.Add(Me.optNone)
        Me.gbEachPanel.Controls.Add(Me.optCombineAttachmentsToOnePdf)
        Me.gbEachPanel.Controls.Add(Me.optExtractAttachment)
        Me.gbEachPanel.Controls.Add(Me.optCombineEmailAndAttachmentsToOnePdf)
        Me.gbEachPanel.Controls.Add(Me.optEmbedAttachment)
        Me.gbEachPanel.Controls.Add(Me.optAttachmentToPdf)
        Me.gbEachPanel.Location = New System.Drawing.Point(6, 19)
        Me.gbEachPanel.Name = "gbEachPanel"
        Me.gbEachPanel.Size = New System.Drawing.Size(340, 171)
        Me.gbEachPanel.TabIndex = 0
        '
        'cboTemplatesWatermark1
        '
        Me.cboTemplatesWatermark1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplatesWatermark1.FormattingEnabled = True
        Me.cboTemplatesWatermark1.Location = New System.Drawing.Point(117, 3)
        Me.cboTemplatesWatermark1.Name = "cboTemplatesWatermark1"
        Me.cboTemplatesWatermark1.Size = New System.Drawing.Size(191, 21)
        Me.cboTemplatesWatermark1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Apply Watermark"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 33)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Apply Password"
        '
        'cboTemplatesSecurity1
        '
        Me.cboTemplatesSecurity1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplatesSecurity1.FormattingEnabled = True
        Me.cboTemplatesSecurity1.Location = New System.Drawing.Point(117, 30)
        Me.cboTemplatesSecurity1.Name = "cboTemplatesSecurity1"
        Me.cboTemplatesSecurity1.Size = New System.Drawing.Size(191, 21)
        Me.cboTemplatesSecurity1.TabIndex = 4
        '
        'cboPaperSize
        '
        Me.cboPaperSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPaperSize.FormattingEnabled = True
        Me.cboPaperSize.Location = New System.Drawing.Point(560, 203)
        Me.cboPaperSize.Name = "cboPaperSize"
        Me.cboPaperSize.Size = New System.Drawing.Size(191, 21)
        Me.cboPaperSize.TabIndex = 5
        '
        'lblPaperSize
        '
        Me.lblPaperSize.AutoSize = True
        Me.lblPaperSize.Location = New System.Drawing.Point(493, 206)
        Me.lblPaperSize.Name = "lblPaperSize"
        Me.lblPaperSize.Size = New System.Drawing.Size(58, 13)
        Me.lblPaperSize.TabIndex = 4
        Me.lblPaperSize.Text = "Paper Size"
        '
        'optOrientationLandscape
        '
        Me.optOrientationLandscape.AutoSize = True
        Me.optOrientationLandscape.Location = New System.Drawing.Point(647, 230)
        Me.optOrientationLandscape.Name = "optOrientationLandscape"
        Me.optOrientationLandscape.Size = New System.Drawing.Size(78, 17)
        Me.optOrientationLandscape.TabIndex = 7
        Me.optOrientationLandscape.TabStop = True
        Me.optOrientationLandscape.Text = "Landscape"
        Me.optOrientationLandscape.UseVisualStyleBackColor = True
        '
        'optOrientationPortrait
        '
        Me.optOrientationPortrait.AutoSize = True
        Me.optOrientationPortrait.Location = New System.Drawing.Point(564, 230)
        Me.optOrientationPortrait.Name = "optOrientationPortrait"
        Me.optOrientationPortrait.Size = New System.Drawing.Size(58, 17)
        Me.optOrientationPortrait.TabIndex = 6
        Me.optOrientationPortrait.TabStop = True
        Me.optOrientationPortrait.Text = "Portrait"
        Me.optOrientationPortrait.UseVisualStyleBackColor = True
        '
        'gbWatermark
        '
        Me.gbWatermark.Controls.Add(Me.gbWatermarkPanel)
        Me.gbWatermark.Location = New System.Drawing.Point(437, 56)
        Me.gbWatermark.Name = "gbWatermark"
        Me.gbWatermark.Size = New System.Drawing.Size(355, 112)
        Me.gbWatermark.TabIndex = 2
        Me.gbWatermark.TabStop = False
        Me.gbWatermark.Text = "PDF Security"
        '
        'gbWatermarkPanel
        '
        Me.gbWatermarkPanel.Controls.Add(Me.cbBatesCustomize)
        Me.gbWatermarkPanel.Controls.Add(Me.cboTemplatesBates1)
        Me.gbWatermarkPanel.Controls.Add(Me.Label3)
        Me.gbWatermarkPanel.Controls.Add(Me.cbSecurityCustomize)
        Me.gbWatermarkPanel.Controls.Add(Me.cboTemplatesWatermark1)
        Me.gbWatermarkPanel.Controls.Add(Me.cbWatermarkCustomize)
        Me.gbWatermarkPanel.Controls.Add(Me.cboTemplatesSecurity1)
        Me.gbWatermarkPanel.Controls.Add(Me.Label4)
        Me.gbWatermarkPanel.Controls.Add(Me.Label1)
        Me.gbWatermarkPanel.Location = New System.Drawing.Point(6, 19)
        Me.gbWatermarkPanel.Name = "gbWatermarkPanel"
        Me.gbWatermarkPanel.Size = New System.Drawing.Size(343, 89)
        Me.gbWatermarkPanel.TabIndex = 0
        '
        'cbBatesCustomize
        '
        Me.cbBatesCustomize.Image = CType(resources.GetObject("cbBatesCustomize.Image"), System.Drawing.Image)
        Me.cbBatesCustomize.Location = New System.Drawing.Point(314, 57)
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
        Me.cboTemplatesBates1.Location = New System.Drawing.Point(117, 57)
        Me.cboTemplatesBates1.Name = "cboTemplatesBates1"
        Me.cboTemplatesBates1.Size = New System.Drawing.Size(191, 21)
        Me.cboTemplatesBates1.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Apply Bates Number"
        '
        'cbSecurityCustomize
        '
        Me.cbSecurityCustomize.Image = CType(resources.GetObject("cbSecurityCustomize.Image"), System.Drawing.Image)
        Me.cbSecurityCustomize.Location = New System.Drawing.Point(314, 30)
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
        Me.cbWatermarkCustomize.Location = New System.Drawing.Point(314, 3)
        Me.cbWatermarkCustomize.Name = "cbWatermarkCustomize"
        Me.cbWatermarkCustomize.Size = New System.Drawing.Size(24, 24)
        Me.cbWatermarkCustomize.TabIndex = 2
        Me.cbWatermarkCustomize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbWatermarkCustomize.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cbWatermarkCustomize.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.DarkGray
        Me.PictureBox1.Location = New System.Drawing.Point(2, 269)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(800, 1)
        Me.PictureBox1.TabIndex = 36
        Me.PictureBox1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(647, 282)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(142, 35)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'chkOverwritePageSetup
        '
        Me.chkOverwritePageSetup.BackColor = System.Drawing.SystemColors.Control
        Me.chkOverwritePageSetup.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.chkOverwritePageSetup.Location = New System.Drawing.Point(437, 180)
        Me.chkOverwritePageSetup.Name = "chkOverwritePageSetup"
        Me.chkOverwritePageSetup.Padding = New System.Windows.Forms.Padding(4, 0, 0, 0)
        Me.chkOverwritePageSetup.Size = New System.Drawing.Size(360, 17)
        Me.chkOverwritePageSetup.TabIndex = 3
        Me.chkOverwritePageSetup.Text = "Overwrite Page Setup in PDF Output "
        Me.chkOverwritePageSetup.UseVisualStyleBackColor = False
        '
        'fSaveAsPdfEmail
        '
        Me.AcceptButton = Me.cmdConvert
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(803, 368)
        Me.Controls.Add(Me.chkOverwritePageSetup)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.optOrientationLandscape)
        Me.Controls.Add(Me.cmdConvert)
        Me.Controls.Add(Me.optOrientationPortrait)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.gbWatermark)
        Me.Controls.Add(Me.gbEach)
        Me.Controls.Add(Me.cboPaperSize)
        Me.Controls.Add(Me.lblPaperSize)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fSaveAsPdfEmail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Convert Email to PDF"
        Me.gbEach.ResumeLayout(False)
        Me.gbEachPanel.ResumeLayout(False)
        Me.gbEachPanel.PerformLayout()
        Me.gbWatermark.ResumeLayout(False)
        Me.gbWatermarkPanel.ResumeLayout(False)
        Me.gbWatermarkPanel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optExtractAttachment As System.Windows.Forms.RadioButton
    Friend WithEvents optEmbedAttachment As System.Windows.Forms.RadioButton
    Friend WithEvents optAttachmentToPdf As System.Windows.Forms.RadioButton
    Friend WithEvents optCombineEmailAndAttachmentsToOnePdf As System.Windows.Forms.RadioButton
    Friend WithEvents optCombineAttachmentsToOnePdf As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdConvert As System.Windows.Forms.Button
    Friend WithEvents optNone As System.Windows.Forms.RadioButton
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents gbEach As System.Windows.Forms.GroupBox
    Friend WithEvents cboTemplatesWatermark1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboTemplatesSecurity1 As System.Windows.Forms.ComboBox
    Friend WithEvents cboPaperSize As ComboBox
    Friend WithEvents lblPaperSize As Label
    Friend WithEvents optOrientationLandscape As RadioButton
    Friend WithEvents optOrientationPortrait As RadioButton
    Friend WithEvents gbWatermark As GroupBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cbSecurityCustomize As Button
    Friend WithEvents cbWatermarkCustomize As Button
    Friend WithEvents gbEachPanel As Panel
    Friend WithEvents gbWatermarkPanel As Panel
    Friend WithEvents cbBatesCustomize As Button
    Friend WithEvents cboTemplatesBates1 As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents chkOverwritePageSetup As CheckBox
End Class
