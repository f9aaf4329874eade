Imports System.Windows.Forms
Imports Footprint.Pst2Pdf
Imports StubSupport

''' <summary>
''' The settings window, the Bates editor, About and licence activation, driven as the user drives
''' them. Activation only ever talks to the refusing licence-server stand-in on 127.0.0.1.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    Private ReadOnly dicStored As Dictionary(Of String, Object) = Snapshot()

    ''' <summary>
    ''' The stored settings but the licence, by "subkey|value name", so that each test can give them back.
    ''' </summary>
    Friend Shared Function Snapshot() As Dictionary(Of String, Object)
        Dim dic As New Dictionary(Of String, Object)
        Using objRoot = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\PeldeNor\PTPC")
            For Each strKey In {""}.Concat(objRoot.GetSubKeyNames())
                Using objKey = If(strKey = "", objRoot.OpenSubKey(""), objRoot.OpenSubKey(strKey))
                    For Each strName In objKey.GetValueNames().Where(Function(x) x <> "linfo")
                        dic(strKey & "|" & strName) = objKey.GetValue(strName)
                    Next
                End Using
            Next
        End Using
        Return dic
    End Function

    ''' <summary>
    ''' Gives back the settings as they were before the test, so the other classes' jobs run on them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Restore(dicStored)
    End Sub

    ''' <summary>
    ''' Gives back the settings of a Snapshot: values stored since are removed, the others rewritten.
    ''' </summary>
    Friend Shared Sub Restore(dicStored As Dictionary(Of String, Object))
        For Each kv In Snapshot().Where(Function(x) Not dicStored.ContainsKey(x.Key))
            Dim arrKey = kv.Key.Split("|"c)
            Using objKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(("Software\PeldeNor\PTPC\" & arrKey(0)).TrimEnd("\"c), True)
                objKey.DeleteValue(arrKey(1))
            End Using
        Next
        For Each kv In dicStored
            Dim arrKey = kv.Key.Split("|"c)
            Using objKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(("Software\PeldeNor\PTPC\" & arrKey(0)).TrimEnd("\"c))
                objKey.SetValue(arrKey(1), kv.Value)
            End Using
        Next
        ReadStoredSettings()
    End Sub

    Private Shared Sub ReadStoredSettings()
        objGlobalSettings = New cSettings
        objGlobalSettings.ReadSettings()
    End Sub

    ''' <summary>
    ''' Starts the program and, in the batch window, runs onBatch once (posted, so that a dialog it
    ''' opens runs outside the driver's tick); the next time the batch window shows, closes it.
    ''' </summary>
    Private Shared Function FromBatchWindow(onBatch As Action(Of frmBatchConvert), handler As Action(Of Form)) As List(Of String)
        Dim blnDone = False
        Return RunWithForms(AddressOf mMain.Main,
            Sub(f)
                If TypeOf f Is frmBatchConvert Then
                    If blnDone Then f.Close() Else blnDone = True : f.BeginInvoke(New MethodInvoker(Sub() onBatch(f)))
                Else
                    handler(f)
                End If
            End Sub)
    End Function

    <Fact>
    Public Sub Settings_ShowStoredValues_SaveKeepsChanges_ExitDiscards()
        WriteSettingToRegistry("", "intEmailsPerPage", "4")
        Dim lstShown As New List(Of Object)
        Dim lstErrors = FromBatchWindow(Sub(b) b.cmdSettings.PerformClick(),
            Sub(f)
                Dim s = TryCast(f, fSettings)
                If s Is Nothing Then Return
                lstShown.AddRange({s.tabMain.SelectedTab.Name, s.cboEmailsPerPage.Text, s.cboMail1.SelectedItem, s.cboSeparatorMail.SelectedItem, s.cboDateFormat.SelectedItem, s.optKeepExistingPdf.Checked, s.optAES_128.Checked, s.lbTemplatesBates.Items.Contains("Sample"),
                                   s.cboMail1.Items.Contains("SenderName"), s.cboAppointment1.Items.Contains("Location"), s.cboTask1.Items.Contains("ActualWork")})
                s.chkOutputSubFolder.Checked = True
                s.cboMail2.SelectedItem = "From"
                s.cboTemplatesWatermark.Text = "Sample"
                s.optAES_256.Checked = True
                s.cboTemplatesBates.Text = "Sample"
                s.cboPDFA.SelectedIndex = 2
                s.cmdSave.PerformClick()
            End Sub)
        Assert.Empty(lstErrors)
        Assert.Equal(New Object() {"tpOutput", "500", "ReceivedTime", "Hypen (-)", "yyyy-MM-dd-HH-mm-ss", True, True, True, True, True, True}, lstShown)

        ReadStoredSettings()
        Dim lstReopened As New List(Of Object)
        lstErrors = RunWithForms(Sub() subShowSettings(4),
            Sub(f)
                Dim s = TryCast(f, fSettings)
                If s Is Nothing Then Return
                lstReopened.AddRange({s.tabMain.SelectedTab.Name, s.chkOutputSubFolder.Checked, s.cboMail2.SelectedItem, s.cboTemplatesWatermark.Text, s.optAES_256.Checked, s.cboTemplatesBates.Text, s.cboPDFA.SelectedIndex})
                s.chkOutputSubFolder.Checked = False
                s.cmdExit.PerformClick()
            End Sub)
        Assert.Empty(lstErrors)
        Assert.Equal(New Object() {"tpSecurity", True, "From", "Sample", True, "Sample", 2}, lstReopened)
        ReadStoredSettings()
        Assert.NotEqual(0, objGlobalSettings.intOutputToSubFolder)
    End Sub

    <Fact>
    Public Sub ExemptedExtensions_AddEachOnceInLowerCase_RemoveSelected()
        WriteSettingToRegistry("", "AttachmentExtensions", "")
        ReadStoredSettings()
        Dim lstAdded As New List(Of String)
        Dim lstErrors = RunWithForms(Sub() subShowSettings(2),
            Sub(f)
                Dim s = TryCast(f, fSettings)
                If s Is Nothing Then Return
                s.txtNewExtension.Text = "PDF,doc"
                s.cmdAddNewExtension.PerformClick()
                s.txtNewExtension.Text = "pdf"
                s.cmdAddNewExtension.PerformClick()
                lstAdded.AddRange(s.lbExtensions.Items.Cast(Of Object).Select(Function(x) CStr(x)))
                s.lbExtensions.SelectedItem = "pdf"
                s.cmdRemoveExtensions.PerformClick()
                s.cmdSave.PerformClick()
            End Sub)
        Assert.Empty(lstErrors)
        Assert.Equal({"pdf", "doc"}, lstAdded)
        Assert.Equal("doc", ReadSettingFromRegistry("", "AttachmentExtensions"))
    End Sub

    ''' <summary>
    ''' With "txt" exempted, a text attachment gets no PDF while a .log one does; with the embed
    ''' setting on, "combine email and attachments" embeds the text file in the email's PDF instead.
    ''' </summary>
    <Fact>
    Public Sub ExemptedAttachment_IsNotConverted_AndEmbeddedWhenSet()
        WriteSettingToRegistry("", "AttachmentExtensions", "txt")
        Dim p As New PstTests, strStore = Path.Combine(Path.GetTempPath(), "Exempt" & Guid.NewGuid().ToString("N") & ".pst")
        Using objZip = IO.Compression.ZipFile.Open(strStore, IO.Compression.ZipArchiveMode.Create)
            PstTests.AddMail(objZip, "Inbox/a.eml", "Alice <alice@x.com>", "Bob <bob@y.com>", "First", "05 Mar 2024 12:00", "Hello", "notes.txt")
            PstTests.AddMail(objZip, "Inbox/b.eml", "Alice <alice@x.com>", "Bob <bob@y.com>", "Second", "06 Mar 2024 12:00", "Hello", "b.log")
        End Using
        Dim strInbox = Path.Combine(p.strOut, Path.GetFileNameWithoutExtension(strStore), "Inbox")
        For Each arrCase In {({"0", "optAttachmentToPdf"}), ({"-1", "optCombineEmailAndAttachmentsToOnePdf"})}
            WriteSettingToRegistry("", "intEmbedExemptedAttachmentsToPdf", arrCase(0))
            If Directory.Exists(p.strOut) Then Directory.Delete(p.strOut, True)
            Assert.Empty(p.RunBatch(0, arrCase(1), strStore))
            Dim strFirst = Path.Combine(strInbox, "2024-03-05-12-00-00-First"), strSecond = Path.Combine(strInbox, "2024-03-06-12-00-00-Second")
            Assert.False(File.Exists(strFirst & "---notes.txt.pdf"))
            Assert.Equal(arrCase(0) = "-1", PdfTests.Tool("pdfdetach", "-list """ & strFirst & ".pdf""").Contains("notes.txt"))
            Assert.Equal(1, PdfSharp.Pdf.IO.PdfReader.Open(strFirst & ".pdf", PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount)
            Assert.True(If(arrCase(0) = "0", File.Exists(strSecond & "---b.log.pdf"), PdfSharp.Pdf.IO.PdfReader.Open(strSecond & ".pdf", PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount = 2))
        Next
    End Sub

    ''' <summary>
    ''' New, Edit, Remove and the default Bates template, through the settings window's Bates tab
    ''' as the save dialogs' customize button opens it.
    ''' </summary>
    <Fact>
    Public Sub BatesTemplates_NewEditRemoveAndDefault_AreStored()
        WriteSettingToRegistry("Bates", "Bates", "")
        ReadStoredSettings()
        Dim intStep = 0
        Dim lstSeen As New List(Of Object)
        Dim lstErrors = RunWithForms(Sub() subShowSettings(5),
            Sub(f)
                Dim s = TryCast(f, fSettings), b = TryCast(f, frmBates)
                If s IsNot Nothing And intStep = 0 Then
                    intStep = 1 : f.BeginInvoke(New MethodInvoker(AddressOf s.cbNewBates.PerformClick))
                ElseIf b IsNot Nothing And intStep = 1 Then
                    lstSeen.Add(b.lblBates.Text)
                    b.tbTemplateName.Text = "Court" : b.tbPrefix.Text = "EX_" : b.nudDigits.Value = 6 : b.nudStartAt.Value = 100 : b.optBottomRight.Checked = True
                    intStep = 2 : b.cmdSave.PerformClick()
                ElseIf s IsNot Nothing And intStep = 2 Then
                    lstSeen.Add(s.cboTemplatesBates.Items.Contains("Court"))
                    s.lbTemplatesBates.SelectedItem = "Court"
                    intStep = 3 : f.BeginInvoke(New MethodInvoker(AddressOf s.cbEditBates.PerformClick))
                ElseIf b IsNot Nothing And intStep = 3 Then
                    lstSeen.AddRange({b.lblBates.Text, b.tbTemplateName.ReadOnly, b.tbPrefix.Text, b.nudDigits.Value})
                    b.tbSuffix.Text = "_V2"
                    intStep = 4 : b.cmdSave.PerformClick()
                ElseIf s IsNot Nothing And intStep = 4 Then
                    s.lbTemplatesBates.SelectedItem = "Sample"
                    s.cbDeleteBates.PerformClick()
                    s.cboTemplatesBates.Text = "Court"
                    intStep = 5 : s.cmdSave.PerformClick()
                End If
            End Sub)
        Assert.Empty(lstErrors)
        Assert.Equal(New Object() {"New Bates", True, "Edit Bates", True, "EX_", 6D}, lstSeen)
        ReadStoredSettings()
        Assert.Equal({"Court"}, objGlobalSettings.Bates.dicList.Keys.ToArray())
        Assert.Equal("Court", objGlobalSettings.DefaultTemplateBates)
        Dim objCourt = objGlobalSettings.Bates.dicList("Court")
        Assert.Equal("EX_|6|100|_V2|BottomRight", String.Join("|", objCourt.batesPrefix, objCourt.batesDigits, objCourt.batesStartAt, objCourt.batesSuffix, objCourt.batesPlacement))
    End Sub

    ''' <summary>
    ''' Makes a template with the New button of the settings window's watermark (3) or security (4)
    ''' tab; with blnDefault it is chosen as that tab's default before saving.
    ''' </summary>
    Private Shared Sub NewTemplate(intTab As Integer, blnDefault As Boolean)
        Dim intStep = 0
        Dim lstErrors = RunWithForms(Sub() subShowSettings(intTab),
            Sub(f)
                Dim s = TryCast(f, fSettings), w = TryCast(f, frmWatermark), c = TryCast(f, frmSecurity)
                If s IsNot Nothing And intStep = 0 Then
                    intStep = 1 : f.BeginInvoke(New MethodInvoker(AddressOf If(intTab = 3, s.cbNewWatermark, s.cbNewSecurity).PerformClick))
                ElseIf w IsNot Nothing And intStep = 1 Then
                    w.tbTemplateName.Text = "Draft" : w.tbTexts.Text = "DRAFT"
                    intStep = 2 : w.cmdSave.PerformClick()
                ElseIf c IsNot Nothing And intStep = 1 Then
                    c.tbTemplateName.Text = "Locked" : c.tbOpenPassword.Text = "open1"
                    intStep = 2 : c.cmdSave.PerformClick()
                ElseIf s IsNot Nothing And intStep = 2 Then
                    s.cboTemplatesWatermark.Text = If(intTab = 3 And blnDefault, "Draft", s.cboTemplatesWatermark.Text)
                    s.cboTemplatesSecurity.Text = If(intTab = 4 And blnDefault, "Locked", s.cboTemplatesSecurity.Text)
                    intStep = 3 : s.cmdSave.PerformClick()
                End If
            End Sub)
        Assert.Empty(lstErrors)
    End Sub

    ''' <summary>
    ''' New watermark and security templates made from their tabs are stored and can be chosen as
    ''' the defaults.
    ''' </summary>
    <Fact>
    Public Sub WatermarkAndSecurityTemplates_NewFromTheirTabs_AreStoredAsDefaults()
        ReadStoredSettings()
        NewTemplate(3, True)
        NewTemplate(4, True)
        ReadStoredSettings()
        Assert.Equal("DRAFT", objGlobalSettings.Watermarks.dicList("Draft").watermarkText(0))
        Assert.Equal("open1", objGlobalSettings.Securitys.dicList("Locked").strOpenPassword)
        Assert.Equal("Draft|Locked", objGlobalSettings.DefaultTemplateWatermark & "|" & objGlobalSettings.DefaultTemplateSecurity)
    End Sub

    ''' <summary>
    ''' A new watermark template is listed in the batch run's save dialog and, picked there, is
    ''' drawn on the PDFs the run produces.
    ''' </summary>
    <Fact>
    Public Sub NewWatermarkTemplate_IsListedInTheBatchDialog_AndDrawnOnItsPdfs()
        ReadStoredSettings()
        NewTemplate(3, False)
        Dim p As New PstTests, strStore = p.MakeStore("Marked")
        Dim blnListed = False
        Assert.Empty(p.RunInWindow(Sub(b)
                                       PstTests.CallPrivate(b, "LoadPST", strStore)
                                       b.lblAccountsList.Checked = True
                                       PstTests.CallPrivate(b, "cmdStartBatchConversionToPdf_Click", Nothing, EventArgs.Empty)
                                   End Sub,
                                   Sub(d)
                                       Dim s = TryCast(d, fSaveAsPdfPst)
                                       If s Is Nothing Then Return
                                       blnListed = s.cboTemplatesWatermark1.Items.Contains("Draft")
                                       s.cboTemplatesWatermark1.SelectedItem = "Draft"
                                       p.Convert(d, 0, "optNone")
                                   End Sub))
        Assert.True(blnListed)
        Dim strPdf = Directory.GetFiles(Path.Combine(p.strOut, "Marked", "Inbox")).First()
        Assert.Contains("DRAFT", PdfTests.Tool("pdftotext", "-raw """ & strPdf & """ -").Replace(vbLf, ""))
    End Sub

    ''' <summary>A stored template with out-of-range numbers opens in the editor without an error.</summary>
    <Fact>
    Public Sub BatesEditor_BadStoredTemplate_OpensWithValuesInRange()
        WriteSettingToRegistry("Bates", "Bates", "Odd|0|-5|p|s|NoSuchFont|0|99|9")
        ReadStoredSettings()
        Dim lstSeen As New List(Of Object)
        Dim lstErrors = RunWithForms(Sub() subShowSettings(5),
            Sub(f)
                If TypeOf f Is fSettings And lstSeen.Count = 0 Then
                    CType(f, fSettings).lbTemplatesBates.SelectedItem = "Odd"
                    lstSeen.Add("edit") : f.BeginInvoke(New MethodInvoker(AddressOf CType(f, fSettings).cbEditBates.PerformClick))
                ElseIf TypeOf f Is frmBates Then
                    Dim b = CType(f, frmBates)
                    lstSeen.AddRange({b.nudDigits.Value, b.nudStartAt.Value, b.cboFonts.Text, b.cboColor.SelectedIndex})
                    b.cmdSave.PerformClick()
                    lstSeen.Add(b.lblWarning.Text)
                    b.cmdExit.PerformClick()
                ElseIf TypeOf f Is fSettings And lstSeen.Count = 6 Then
                    f.Close()
                End If
            End Sub)
        Assert.Empty(lstErrors)
        Assert.Equal(New Object() {"edit", 1D, 0D, "Helvetica", 0, "Font Size should be greater than zero!"}, lstSeen)
    End Sub

    <Fact>
    Public Sub About_FromHelpMenu_ShowsProductVersionAndTrialEdition()
        Dim lstSeen As New List(Of String)
        Dim lstErrors = FromBatchWindow(Sub(b) b.AboutToolStripMenuItem.PerformClick(),
            Sub(f)
                Dim a = TryCast(f, frmAbout)
                If a Is Nothing Then Return
                lstSeen.AddRange({a.lblTitle.Text, a.lblVersion.Text, a.lblEdition.Text})
                a.cmdOK.PerformClick()
            End Sub)
        Assert.Empty(lstErrors)
        Assert.Equal({APP_TITLE, fileVersion(), LANG_FREE_EDITION}, lstSeen)
    End Sub

    ''' <summary>
    ''' Licence information shows the trial days; an empty field asks again; a key sent to the
    ''' server is refused and the program stays a trial.
    ''' </summary>
    <Fact>
    Public Sub Licence_ShowsTrialDays_EmptyFieldAsksAgain_ServerRefusalKeepsTrial()
        Using objServer As New LicenseServerStub
            WriteSettingToRegistry("", "ActivationServerUrl", objServer.ActivationUrl)
            Dim lstSeen As New List(Of String)
            Dim lstErrors = FromBatchWindow(Sub(b) b.LicenseInformationToolStripMenuItem.PerformClick(),
                Sub(f)
                    Dim l = TryCast(f, fLicense)
                    If l Is Nothing Then Return
                    lstSeen.Add(l.lblTrialDays.Text)
                    l.txtRegisteredEmail.Text = ""
                    l.txtCode.Text = "ABCD-1234-PRO"
                    l.cmdActivate.PerformClick()
                    lstSeen.Add(l.lblWarning.Text)
                    l.txtRegisteredEmail.Text = "someone@example.org"
                    l.cmdActivate.PerformClick()
                    lstSeen.Add(l.lblWarning.Text)
                    l.Close()
                End Sub)
            Assert.Empty(lstErrors)
            Assert.Equal({Replace(LANG_DAYS_LEFT, "[X]", intRemainingdays), LANG_LICENSE_ENTER_AGAIN, LANG_LICENSE_INVALID}, lstSeen)
            Assert.Single(objServer.Requests)
            Assert.Contains(LicenseServerStub.ActivationPath & "?App=PTPCPRO&Email=someone@example.org&Key=ABCD-1234-PRO", objServer.Requests(0))
            Assert.False(blnRegistered)
        End Using
    End Sub

    ''' <summary>A wrong address (404) and an unreachable server both give the connection message.</summary>
    <Fact>
    Public Sub Activation_WrongOrUnreachableServer_ReportsConnectionProblem()
        Dim objServer As New LicenseServerStub
        Dim strWrong = objServer.ActivationUrl & "/wrong", strClosed = "http://127.0.0.1:" & objServer.Port & "/closed"
        For Each strUrl In {strWrong, strClosed}
            If strUrl Is strClosed Then objServer.Dispose()
            WriteSettingToRegistry("", "ActivationServerUrl", strUrl)
            Dim frm As New fLicense
            Assert.Equal("", frm.fncActivateLicense("someone@example.org", "ABCD-1234-PRO"))
            Assert.Equal(LANG_LICENSE_FAILED_POSSIBLE_REASON, frm.lblFailedMessage.Text)
        Next
        Assert.False(blnRegistered)
    End Sub
End Class
