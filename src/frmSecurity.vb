''' <summary>
''' A modal dialog for editing the open password, permissions password and permission flags that
''' make up a PDF security profile. Profiles live in objGlobalSettings.Securitys.dicList and are
''' stored through SaveSecurityTemplates. The caller sets blnSettingsMode and TemplateNameToEdit
''' before the form loads. In settings mode one named profile is created or edited in a text box.
''' Otherwise the user picks, creates, saves or removes profiles from a combo box. Load copies a
''' cSecurity into the controls, SaveSecurityTemplate rebuilds one from them, and tmpPDFSecurity is
''' the working object both sides share.
''' </summary>
Public Class frmSecurity
    ''' <summary>
    ''' Working profile that moves between the controls and the dictionary. Load and
    ''' SelectedIndexChanged may point it at a dictionary entry, but saving always assigns a fresh
    ''' instance. The form therefore never changes a stored entry in place.
    ''' </summary>
    Public tmpPDFSecurity As New cSecurity
    ''' <summary>
    ''' Must be set before the form loads, because Load reads it to choose the visible panel and the
    ''' source of the initial values.
    ''' </summary>
    Public blnSettingsMode As Boolean = False
    ''' <summary>
    ''' In settings mode an empty value means a new profile and a non-empty value means edit that
    ''' profile. After a successful save it holds the trimmed name that was saved.
    ''' </summary>
    Public TemplateNameToEdit As String = ""

    ''' <summary>
    ''' Runs the checks in a fixed order. On the first failure it writes lblWarning and returns
    ''' without setting DialogResult, so the dialog stays open. Example: with open password required
    ''' and the text "   ", it stops at the first check, because Trim gives "".
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        On Error GoTo L0

        If Trim(tbOpenPassword.Text) = "" And chkRequireOpenPassword.Checked = True Then
            lblWarning.Text = "Document Open Password cannot be empty!"
            Exit Sub
        End If

        If Trim(tbPermissionsPassword.Text) = "" And chkRestrictPDF.Checked = True Then
            lblWarning.Text = "Permissions Password cannot be empty!"
            Exit Sub
        End If

        ' Runs whenever the open text is non-blank, whatever the checkboxes say. Example: " abc"
        ' and "abc " both trim to "abc" and are rejected.
        If Trim(tbOpenPassword.Text) <> "" Then
            If Trim(tbOpenPassword.Text) = Trim(tbPermissionsPassword.Text) Then
                lblWarning.Text = "The Document Open Password and Permissions Password cannot be the same!"
                Exit Sub
            End If
        End If

        If blnSettingsMode = True Then 'called from settings screen, in edit mode
            If Trim(tbTemplateName.Text) = "" Then
                lblWarning.Text = "Enter a template name to continue!"
                Exit Sub
            Else
                ' The duplicate check only applies while the name box is editable, which is the
                ' new-profile case. When editing, Load made the box read-only, so saving over the
                ' existing key is allowed.
                If tbTemplateName.ReadOnly = False And objGlobalSettings.Securitys.dicList.ContainsKey(Trim(tbTemplateName.Text)) = True Then
                    lblWarning.Text = "A Profile with the same name already exists! Please try with another name"
                    Exit Sub
                End If
                TemplateNameToEdit = Trim(tbTemplateName.Text)
                Call SaveSecurityTemplate(TemplateNameToEdit)
            End If
        Else
            If Trim(cboTemplates.Text) = "" Then
                lblWarning.Text = "Choose an existing profile or type in a new name to continue"
                Exit Sub
            Else
                ' Only the combo path insists on at least one protection. Settings mode can save a
                ' profile with both checkboxes cleared.
                If chkRequireOpenPassword.Checked = False And chkRestrictPDF.Checked = False Then
                    lblWarning.Text = "You need to enable at least a Document Open Password or Permissions Password or both to continue!"
                    Exit Sub
                Else
                    ' Remembers the chosen profile so the next Load can reselect it.
                    objUISettings.SelectedTemplate_Security = Trim(cboTemplates.Text)
                    objUISettings.SaveUITemplates()
                End If
                TemplateNameToEdit = Trim(cboTemplates.Text)
                Call SaveSecurityTemplate(TemplateNameToEdit)
            End If

            ' Replaces the object SaveSecurityTemplate just built with another one read from the
            ' same controls. Unlike in SaveSecurityTemplate, TemplateName is not assigned here.
            tmpPDFSecurity = New cSecurity
            tmpPDFSecurity.blnOpenPassword = chkRequireOpenPassword.Checked
            tmpPDFSecurity.strOpenPassword = tbOpenPassword.Text
            tmpPDFSecurity.blnPermissionsPassword = chkRestrictPDF.Checked
            tmpPDFSecurity.strPermissionsPassword = tbPermissionsPassword.Text
            tmpPDFSecurity.blnAllowQualityPrint = chkAllowQualityPrint.Checked
            tmpPDFSecurity.blnAllowPrinting = chkAllowPrinting.Checked
            tmpPDFSecurity.blnAllowChanges = chkAllowChanges.Checked
            tmpPDFSecurity.blnAllowCopy = chkAllowCopy.Checked
            tmpPDFSecurity.blnAllowAnnotation = chkAllowAnnotation.Checked
            tmpPDFSecurity.blnAllowAssembly = chkAllowAssembly.Checked
            tmpPDFSecurity.blnAllowAccessibility = chkAllowAccessibility.Checked
            tmpPDFSecurity.blnAllowFormFilling = chkAllowFormFilling.Checked
        End If
        ' Reached only after every check has passed. A runtime error jumps to L0 instead, leaving
        ' DialogResult unset.
        Me.DialogResult = DialogResult.OK
        Exit Sub

L0:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmSecurity.cmdSave_Click")
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub chkRequireOpenPassword_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRequireOpenPassword.CheckedChanged
        Call OpenPasswordControls(chkRequireOpenPassword.Checked)
    End Sub

    ''' <summary>
    ''' Only changes the Enabled state. The text stays in the box and is still copied into the
    ''' profile on save.
    ''' </summary>
    Private Sub OpenPasswordControls(ByVal blnEnable As Boolean)
        tbOpenPassword.Enabled = blnEnable
        lblOpenPassword.Enabled = blnEnable
        lblOpenPasswordInfo.Enabled = blnEnable
        pb1.Enabled = blnEnable
    End Sub

    Private Sub chkRestrictPDF_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRestrictPDF.CheckedChanged
        Call MasterPasswordControls(chkRestrictPDF.Checked)
    End Sub

    ''' <summary>
    ''' Toggles the permissions password and all eight permission checkboxes together, so the flags
    ''' are editable only when restriction is on.
    ''' </summary>
    Private Sub MasterPasswordControls(ByVal blnEnable As Boolean)
        lblPermissionsPassword.Enabled = blnEnable
        lblPermissionsPasswordInfo.Enabled = blnEnable
        chkAllowPrinting.Enabled = blnEnable
        chkAllowChanges.Enabled = blnEnable
        chkAllowCopy.Enabled = blnEnable
        tbPermissionsPassword.Enabled = blnEnable
        pb2.Enabled = blnEnable
        chkAllowQualityPrint.Enabled = blnEnable
        chkAllowAnnotation.Enabled = blnEnable
        chkAllowAssembly.Enabled = blnEnable
        chkAllowAccessibility.Enabled = blnEnable
        chkAllowFormFilling.Enabled = blnEnable
    End Sub

    ''' <summary>
    ''' Chooses the starting profile in priority order. First the remembered combo selection, then
    ''' the global default, then a fallback chosen by blnInitializePDFSecurity. It then copies the
    ''' result into the controls, and defaults replace it when no name applies.
    ''' </summary>
    Private Sub frmSecurity_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0

        ' Both panels share one position, and only one is shown depending on the mode.
        PanelCurrentTemplate.Left = PanelLoadTemplate.Left
        PanelCurrentTemplate.Top = PanelLoadTemplate.Top

        If blnSettingsMode = False Then 'not invoked from settings screen
            PanelLoadTemplate.Visible = True
            PanelCurrentTemplate.Visible = False
            objGlobalSettings.Securitys.ToComboBox(cboTemplates, True)

            objUISettings.ReadUITemplates()

            If Trim(objUISettings.SelectedTemplate_Security) <> "" Then
                ' Resume Next stays active for the rest of the procedure unless the
                ' default-template branch below restores GoTo L0. Setting Text to a listed name
                ' can raise SelectedIndexChanged, which loads that profile into the controls.
                On Error Resume Next
                cboTemplates.Text = Trim(objUISettings.SelectedTemplate_Security)
                Err.Clear()
                If objGlobalSettings.Securitys.dicList.ContainsKey(cboTemplates.Text) = True Then
                    tmpPDFSecurity = objGlobalSettings.Securitys.dicList.Item(cboTemplates.Text)
                End If
            End If

            ' Also reached when the remembered name was set but the combo text ended up blank.
            If Trim(cboTemplates.Text) = "" Then
                If Trim(objGlobalSettings.DefaultTemplateSecurity) <> "" Then
                    ' Takes the global PDFSecurity object, not the dictionary entry named by the
                    ' default. Only the combo text uses that name.
                    tmpPDFSecurity = PDFSecurity
                    On Error Resume Next
                    cboTemplates.Text = Trim(objGlobalSettings.DefaultTemplateSecurity)
                    Err.Clear()
                    On Error GoTo L0
                Else
                    ' With no default template, blnInitializePDFSecurity decides between the
                    ' UI-settings copy and the global PDFSecurity.
                    If blnInitializePDFSecurity = False Then
                        tmpPDFSecurity = objUISettings.PDFSecurity
                    Else
                        tmpPDFSecurity = PDFSecurity
                    End If
                End If
            End If
        Else 'Settings Mode
            PanelLoadTemplate.Visible = False
            PanelCurrentTemplate.Visible = True
            tbTemplateName.Text = TemplateNameToEdit

            ' Editing an existing profile locks its name, because it is the dictionary key and
            ' renaming is not supported here.
            If TemplateNameToEdit <> "" Then
                tbTemplateName.ReadOnly = True
                tbTemplateName.BackColor = System.Drawing.SystemColors.Info
                lblSecurity.Text = "Edit Security"
            Else
                lblSecurity.Text = "New Security"
            End If

            ' An unknown or empty name leaves tmpPDFSecurity unchanged. That is a new cSecurity
            ' unless the caller assigned one.
            If objGlobalSettings.Securitys.dicList.ContainsKey(TemplateNameToEdit) = True Then
                tmpPDFSecurity = objGlobalSettings.Securitys.dicList.Item(TemplateNameToEdit)
            End If
        End If

        ' Copies the chosen profile into the controls. CheckedChanged only fires when a value
        ' actually changes.
        chkRequireOpenPassword.Checked = tmpPDFSecurity.blnOpenPassword
        tbOpenPassword.Text = tmpPDFSecurity.strOpenPassword
        chkRestrictPDF.Checked = tmpPDFSecurity.blnPermissionsPassword
        tbPermissionsPassword.Text = tmpPDFSecurity.strPermissionsPassword
        chkAllowQualityPrint.Checked = tmpPDFSecurity.blnAllowQualityPrint
        chkAllowPrinting.Checked = tmpPDFSecurity.blnAllowPrinting
        chkAllowChanges.Checked = tmpPDFSecurity.blnAllowChanges
        chkAllowCopy.Checked = tmpPDFSecurity.blnAllowCopy
        chkAllowAnnotation.Checked = tmpPDFSecurity.blnAllowAnnotation
        chkAllowAssembly.Checked = tmpPDFSecurity.blnAllowAssembly
        chkAllowAccessibility.Checked = tmpPDFSecurity.blnAllowAccessibility
        chkAllowFormFilling.Checked = tmpPDFSecurity.blnAllowFormFilling

        ' Called explicitly so the Enabled states match even when the Checked values did not
        ' change and no event fired.
        OpenPasswordControls(chkRequireOpenPassword.Checked)
        MasterPasswordControls(chkRestrictPDF.Checked)

        ' A new settings-mode profile, or a blank combo, throws away the values loaded above and
        ' shows the defaults instead.
        If blnSettingsMode = True Then
            If TemplateNameToEdit = "" Then
                LoadDefaultparametersToControls()
            End If
            tbTemplateName.Focus()
        Else
            If cboTemplates.Text = "" Then
                LoadDefaultparametersToControls()
            End If
        End If
        Exit Sub
L0:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmSecurity.frmSecurity_Load")
    End Sub

    ''' <summary>
    ''' Defaults: open password required and empty, restriction off, every permission allowed.
    ''' </summary>
    Private Sub LoadDefaultparametersToControls()
        On Error GoTo L0
        chkRequireOpenPassword.Checked = True
        tbOpenPassword.Text = ""
        chkRestrictPDF.Checked = False
        tbPermissionsPassword.Text = ""
        chkAllowQualityPrint.Checked = True
        chkAllowPrinting.Checked = True
        chkAllowChanges.Checked = True
        chkAllowCopy.Checked = True
        chkAllowAnnotation.Checked = True
        chkAllowAssembly.Checked = True
        chkAllowAccessibility.Checked = True
        chkAllowFormFilling.Checked = True
        Exit Sub
L0:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmSecurity_LoadDefaultparametersToControls")
    End Sub

    ''' <summary>
    ''' A name found in the dictionary loads its values. A blank name resets the controls to
    ''' defaults and disables Save and Remove. A non-blank name not in the dictionary leaves the
    ''' controls as they are and still enables both buttons.
    ''' </summary>
    Private Sub cboTemplates_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTemplates.SelectedIndexChanged
        On Error GoTo L0
        Dim strSelectedTemplate As String = ""

        strSelectedTemplate = Trim(cboTemplates.Text)

        If objGlobalSettings.Securitys.dicList.ContainsKey(strSelectedTemplate) = True Then
            tmpPDFSecurity = objGlobalSettings.Securitys.dicList.Item(strSelectedTemplate)
            LoadSettingsFromParameters(tmpPDFSecurity)

            lblWarning.Text = "'" & strSelectedTemplate & "' loaded!"
        End If

        If Trim(strSelectedTemplate) <> "" Then
            cbSaveTemplate.Enabled = True
            cbRemove.Enabled = True
        Else
            LoadDefaultparametersToControls()
            cbSaveTemplate.Enabled = False
            cbRemove.Enabled = False
        End If

        Exit Sub
L0:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmSecurity.cboTemplates_SelectedIndexChanged")
    End Sub

    Private Sub cbNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbNew.Click
        On Error GoTo L0
        Dim strTemplateName As String = ""

        ' InputBox returns "" on Cancel, which the check below treats as no action. The name is
        ' trimmed here.
        strTemplateName = Trim(InputBox("Enter a name for the Profile", "New Profile", "Profile1"))

        If strTemplateName <> "" Then
            If objGlobalSettings.Securitys.dicList.ContainsKey(strTemplateName) = True Then
                MsgBox("A Profile with the same name already exists!" & vbCrLf & "Please try with another name")
                Exit Sub
            Else
                ' Saves the current control values under the new name. It then refills the combo
                ' and selects the name, which can raise SelectedIndexChanged and reload those same
                ' values.
                Call SaveSecurityTemplate(strTemplateName)

                lblWarning.Text = "Profile Created!"
                objGlobalSettings.Securitys.ToComboBox(cboTemplates, True)
                cboTemplates.Text = strTemplateName
            End If
        End If
        Exit Sub
L0:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmSecurity.cbNew_Click")
    End Sub

    ''' <summary>
    ''' Only overwrites a profile that already exists. A typed name that is not in the dictionary is
    ''' silently ignored, and new names go through cbNew.
    ''' </summary>
    Private Sub cbSaveTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSaveTemplate.Click
        On Error GoTo L0
        Dim strTemplateName As String = ""

        strTemplateName = Trim(cboTemplates.Text)

        If objGlobalSettings.Securitys.dicList.ContainsKey(strTemplateName) = True Then
            Call SaveSecurityTemplate(strTemplateName)

            lblWarning.Text = "Profile Saved!"
        End If
        Exit Sub
L0:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmSecurity.cbSaveTemplate_Click")
    End Sub

    ''' <summary>
    ''' Deletes and stores the profile, then clears the global default and the remembered selection
    ''' if either named it, so the next Load does not look for a removed name. These name checks run
    ''' even when the name was not in the dictionary.
    ''' </summary>
    Private Sub cbRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbRemove.Click
        On Error GoTo L0
        Dim strTemplateName As String = ""

        strTemplateName = Trim(cboTemplates.Text)

        If objGlobalSettings.Securitys.dicList.ContainsKey(strTemplateName) = True Then
            objGlobalSettings.Securitys.dicList.Remove(strTemplateName)
            objGlobalSettings.SaveSecurityTemplates()
        End If

        objGlobalSettings.Securitys.ToComboBox(cboTemplates, True)
        cboTemplates.Text = ""

        If objGlobalSettings.DefaultTemplateSecurity = strTemplateName Then
            objGlobalSettings.DefaultTemplateSecurity = ""
            objGlobalSettings.WriteSettings()
        End If

        If objUISettings.SelectedTemplate_Security = strTemplateName Then
            objUISettings.SelectedTemplate_Security = ""
            objUISettings.SaveUITemplates()
        End If

        Exit Sub
L0:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmSecurity.cbRemove_Click")
    End Sub

    ''' <summary>
    ''' Builds a new cSecurity from every control and upserts it by name. SaveSecurityTemplates then
    ''' stores the whole dictionary. As a side effect tmpPDFSecurity now refers to this new
    ''' instance.
    ''' </summary>
    Private Sub SaveSecurityTemplate(ByVal strTemplate As String)
        On Error GoTo L0

        tmpPDFSecurity = New cSecurity
        tmpPDFSecurity.TemplateName = strTemplate
        tmpPDFSecurity.blnOpenPassword = chkRequireOpenPassword.Checked
        tmpPDFSecurity.strOpenPassword = tbOpenPassword.Text
        tmpPDFSecurity.blnPermissionsPassword = chkRestrictPDF.Checked
        tmpPDFSecurity.strPermissionsPassword = tbPermissionsPassword.Text
        tmpPDFSecurity.blnAllowQualityPrint = chkAllowQualityPrint.Checked
        tmpPDFSecurity.blnAllowPrinting = chkAllowPrinting.Checked
        tmpPDFSecurity.blnAllowChanges = chkAllowChanges.Checked
        tmpPDFSecurity.blnAllowCopy = chkAllowCopy.Checked
        tmpPDFSecurity.blnAllowAnnotation = chkAllowAnnotation.Checked
        tmpPDFSecurity.blnAllowAssembly = chkAllowAssembly.Checked
        tmpPDFSecurity.blnAllowAccessibility = chkAllowAccessibility.Checked
        tmpPDFSecurity.blnAllowFormFilling = chkAllowFormFilling.Checked
        ' Checking first avoids Add failing on a key that already exists. An existing entry is
        ' replaced by the new object rather than modified.
        If objGlobalSettings.Securitys.dicList.ContainsKey(tmpPDFSecurity.TemplateName) = True Then
            objGlobalSettings.Securitys.dicList.Item(tmpPDFSecurity.TemplateName) = tmpPDFSecurity
        Else
            objGlobalSettings.Securitys.dicList.Add(tmpPDFSecurity.TemplateName, tmpPDFSecurity)
        End If

        objGlobalSettings.SaveSecurityTemplates()

        Exit Sub
L0:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmSecurity.SaveTemplate")
    End Sub

    ''' <summary>
    ''' The parameter shadows the field of the same name, so the With block reads the argument.
    ''' After copying, the Enabled states are refreshed for the same reason as in Load.
    ''' </summary>
    Private Sub LoadSettingsFromParameters(ByVal tmpPDFSecurity As cSecurity)
        On Error GoTo L0

        With tmpPDFSecurity

            chkRequireOpenPassword.Checked = .blnOpenPassword
            tbOpenPassword.Text = .strOpenPassword
            chkRestrictPDF.Checked = .blnPermissionsPassword
            tbPermissionsPassword.Text = .strPermissionsPassword
            chkAllowQualityPrint.Checked = .blnAllowQualityPrint
            chkAllowPrinting.Checked = .blnAllowPrinting
            chkAllowChanges.Checked = .blnAllowChanges
            chkAllowCopy.Checked = .blnAllowCopy
            chkAllowAnnotation.Checked = .blnAllowAnnotation
            chkAllowAssembly.Checked = .blnAllowAssembly
            chkAllowAccessibility.Checked = .blnAllowAccessibility
            chkAllowFormFilling.Checked = .blnAllowFormFilling

        End With

        OpenPasswordControls(chkRequireOpenPassword.Checked)
        MasterPasswordControls(chkRestrictPDF.Checked)

        Exit Sub
L0:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "frmSecurity.LoadSettingsFromParameters")
    End Sub
End Class
