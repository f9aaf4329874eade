Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class fLicense

	''' <summary>
	''' Shows the current license state and lets the user activate a key. subApplyLicense picks and
	''' fills either the trial frame or the registered frame from shared license globals, and the
	''' Load event calls it. cmdActivate_Click checks the input and calls fncActivateLicense. That
	''' function first accepts a small built-in table of email and key pairs through
	''' fncIsLocalLicenses; otherwise it sends the email, key, machine details and build to an
	''' activation URL and reads the reply text. On success the key and email go into shared
	''' globals, the license is saved through SaveLicenseToSettingsFile, and the form closes, while
	''' cmdChangeLicense_Click switches back to the trial frame so a new key can be entered.
	''' </summary>
	Public blnStartupMode As Boolean

    ''' <summary>
    ''' Both frames are first hidden and moved to the top-left corner, so only the one chosen by
    ''' blnRegistered is shown, and it sits in the same place. In the trial branch the remaining
    ''' days come from intRemainingdays, but the "[X]" in the description is always replaced with
    ''' 30. In the registered branch the edition text is chosen by IsEnterpriseLicense and then
    ''' IsLimitedTeamLicense. strMessage is shown in lblSuccess, and the Load event passes nothing,
    ''' so that label starts empty.
    ''' </summary>
    Public Sub subApplyLicense(Optional strMessage As String = "")
        'PURPOSE: Update form label captions and other stuff based on the current license status.
        'NOTE: This routine is typically called following a change in the license state; trial vs. registered.

10:     On Error GoTo L0

20:     frameLicenseRegistered.Visible = False
30:     frameLicenseTrial.Visible = False

40:     frameLicenseTrial.Top = 0
50:     frameLicenseTrial.Left = 0

60:     frameLicenseRegistered.Left = 0
70:     frameLicenseRegistered.Top = 0

170:    If blnRegistered = False Then

180:        Me.Text = LANG_REGISTER
190:        lblLicenseDesc.Text = Replace(LANG_LICENSE_DESC, "[X]", 30)

200:        lblTrialDays.Text = Replace(LANG_DAYS_LEFT, "[X]", intRemainingdays)

210:        frameLicenseTrial.Visible = True
220:    Else
230:        Me.Text = LANG_LICENSE_INFORMATION

240:        txtLicenseKey.Text = strLicensedKey
250:        txtRegisteredUser.Text = strRegisteredEmail
260:        lblActivatedDate.Text = strDateActivated

270:        If Not IsEnterpriseLicense Then
310:            txtEdition.Text = "Porfessional License"
330:        Else
370:            If IsLimitedTeamLicense Then
380:                txtEdition.Text = "Limited Team License"
390:            Else
400:                txtEdition.Text = "Enterprise license"
410:            End If

430:        End If


440:        lblSuccess.Text = strMessage

450:        frameLicenseRegistered.Visible = True
460:    End If
470:    Exit Sub
' Erl reports the numeric line label where the error happened, so these labels must stay on the
' statements if the routine is edited.
L0:
480:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "ApplyLicense")
    End Sub

    ''' <summary>
    ''' Only enables or disables the two input boxes. False locks them while the activation request
    ''' runs and True unlocks them, and any error is ignored.
    ''' </summary>
    Private Sub subIdleProgressBar(ByVal blnProcess As Boolean)
10:     On Error Resume Next

30:     txtCode.Enabled = blnProcess
40:     txtRegisteredEmail.Enabled = blnProcess

60:     Err.Clear()
    End Sub


    ''' <summary>
    ''' A blank email or key stops the routine with a warning before anything is sent. If the stored
    ''' email and the typed email are both one of three fixed addresses, activation is refused, so
    ''' those built-in keys cannot be applied again to renew themselves. A returned key ending in
    ''' "DX" sets blnExtendLicense instead of blnRegistered, which makes SaveLicenseToSettingsFile
    ''' extend the trial and changes the confirmation text. The confirmation appears only when the
    ''' save returns a non-empty string, but the form closes in either case.
    ''' </summary>
    Private Sub cmdActivate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdActivate.Click
10:     Dim blnExtendLicense As Boolean

        '------------------------------------------------------------------------------
        ' Abstract  : Contains code that deals with displaying the license information
        '             for this application. This displays different output depending
        '             on whether or not the software is registered.

        ' If the software is registered the license details are displayed. Otherwise
        ' a license key is needed to register the product.
        '------------------------------------------------------------------------------

20:     Dim strActivationKey As String


30:     On Error GoTo L0

40:     If Trim$(txtCode.Text) = "" Or Trim$(txtRegisteredEmail.Text) = "" Then
50:         lblWarning.Text = LANG_LICENSE_ENTER_AGAIN
60:         Exit Sub
        End If

        '------------------------------------------
        'Temporary Hack.... To prevent the license details are extended/reset by using temporary demo email
        '------------------------------------------

70:     If (LCase(strRegisteredEmail) = "demo@vendor.example" And LCase(Trim(txtRegisteredEmail.Text)) = "demo@vendor.example") Or ((LCase(strRegisteredEmail) = "extendedtrial@vendor.example" And LCase(Trim(txtRegisteredEmail.Text)) = "extendedtrial@vendor.example")) Or ((LCase(strRegisteredEmail) = "sales@partner.example" And LCase(Trim(txtRegisteredEmail.Text)) = "sales@partner.example")) Then
80:         lblWarning.Text = CONST_TEMPORARY_LICENSE_ALREADY_USED
90:         Exit Sub
        End If


110:    subIdleProgressBar(False)

120:    strActivationKey = fncActivateLicense(Trim(txtRegisteredEmail.Text), Trim(txtCode.Text))

130:    If strActivationKey = "" Then
140:        subIdleProgressBar(True)
150:        lblWarning.Text = LANG_LICENSE_INVALID
            ' The input boxes are unlocked only on this branch, so the user can correct the
            ' entries and try again.
            Exit Sub
        ElseIf strActivationKey = "EXPIRED" Then
            ' "EXPIRED" means fncActivateLicense has already shown its own message, so the form
            ' closes without changing strLicensedKey or blnRegistered.
            Me.Close()
160:        Exit Sub
        End If

180:    subIdleProgressBar(True)

190:    strLicensedKey = strActivationKey
200:    strRegisteredEmail = Trim(txtRegisteredEmail.Text)

210:    If VB.Right(Trim(strActivationKey), 2) = "DX" Then
220:        blnExtendLicense = True
230:        Me.TopMost = False
240:    Else
250:        blnRegistered = True
260:    End If


        'Customer is registered i.e. not trial license.
        Dim strRegResponse As String

270:    strRegResponse = SaveLicenseToSettingsFile(blnExtendLicense)

280:    If strRegResponse <> "" Then
290:        Me.Hide()

300:        If blnExtendLicense Then
310:            MsgBox(LANG_TRAIL_EXTENDED)
320:        Else
330:            MsgBox(LANG_LICENSE_APPLIED_SUCCESSFULLY)
340:        End If
350:    End If

420:    Me.Close()

450:    Exit Sub
' Reports the error with the failing label and the name "cmdActivate.Click".
L0:
460:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cmdActivate.Click")
    End Sub


    ''' <summary>
    ''' Returns True only when the lower-cased email and the exact key, compared case-sensitively,
    ''' match one of four built-in pairs; every other input returns the default False. Three of
    ''' these keys end in "DX", so cmdActivate_Click treats them as trial extensions, and the fourth
    ''' registers the product.
    ''' </summary>
    Public Function fncIsLocalLicenses(ByVal strEmail As String, ByVal strKey As String) As Boolean
10:     On Error Resume Next
30:     If LCase(strEmail) = "demo@vendor.example" Then
40:         If strKey = "DEMO-KEY-PLACEHOLDER-DX" Then
50:             fncIsLocalLicenses = True
60:         End If

70:     ElseIf LCase(strEmail) = "extendedtrial@vendor.example" Then
80:         If strKey = "TRIAL-KEY-PLACEHOLDER-DX" Then
90:             fncIsLocalLicenses = True
100:        End If
110:    ElseIf LCase(strEmail) = "sales@partner.example" Then
120:        If strKey = "TRIAL-KEY-PLACEHOLDER-DX" Then
130:            fncIsLocalLicenses = True
140:        End If
150:    ElseIf LCase(strEmail) = "customer@client.example" Then
160:        If strKey = "CUSTOMER-KEY-PLACEHOLDER-PRO" Then
170:            fncIsLocalLicenses = True
180:        End If
190:    End If


200:    Err.Clear()
    End Function

    ''' <summary>
    ''' Returns the trimmed key on success. It returns "EXPIRED" when the server reports an expired
    ''' support contract or too many activations, and "" in every other case, including a failed
    ''' request or an unrecognised reply. A key ending in "LE", "EL", "ELG" or "DX" is sent with
    ''' App=PTPCEL; any other key is sent with App=PTPCPRO.
    ''' </summary>
    Public Function fncActivateLicense(ByVal strRegisteredEmail As String, ByVal strLicenseKey As String) As String
10:     On Error GoTo L1


        ' Holds the raw reply text from ExecuteUrl, which is searched for fixed marker strings.
        Dim strSQL As String
        ' Built from the ActivationServerUrl registry setting, or the default address when that
        ' setting is absent, followed by the query string.
        Dim strUrl As String

20:     fncActivateLicense = ""

30:     If fncIsLocalLicenses(strRegisteredEmail, strLicenseKey) Then
40:         fncActivateLicense = Trim(strLicenseKey)
50:     Else

80:         If VB.Right(strLicenseKey, 2) = "LE" Or VB.Right(strLicenseKey, 2) = "EL" Or VB.Right(strLicenseKey, 3) = "ELG" Or VB.Right(Trim(strLicenseKey), 2) = "DX" Then
90:             strUrl = ReadSettingFromRegistry("", "ActivationServerUrl", "https://www.vendor.example/dbscripts/RegisterProduct2.php") & "?" & "App=PTPCEL" & "&Email=" & strRegisteredEmail & "&Key=" & strLicenseKey & "&Computer=" & ComputerName() & "&User=" & ComputerUserName() & "&IP=" & IPAddress() & "&Build=" & fncAppVersion
100:        Else
110:            strUrl = ReadSettingFromRegistry("", "ActivationServerUrl", "https://www.vendor.example/dbscripts/RegisterProduct2.php") & "?" & "App=PTPCPRO" & "&Email=" & strRegisteredEmail & "&Key=" & strLicenseKey & "&Computer=" & ComputerName() & "&User=" & ComputerUserName() & "&IP=" & IPAddress() & "&Build=" & fncAppVersion
120:        End If

130:        On Error Resume Next
140:        strSQL = ExecuteUrl(strUrl, True, -1)

150:        If Err.Number = 5 Then
160:            lblFailedMessage.Text = LANG_LICENSE_FAILED_POSSIBLE_REASON
170:        ElseIf Err.Number = 0 Then
180:            If InStr(1, strSQL, "RegistrationSuccessful") > 0 Then
190:                fncActivateLicense = Trim(strLicenseKey)
200:            ElseIf InStr(1, strSQL, "Support-Contract-Expired-On:") > 0 Then

210:                Dim strExpirationDate As String = ""

220:                strExpirationDate = Trim(Replace(strSQL, "Support-Contract-Expired-On:", ""))

                    ' Only the part before the first "/" is shown; for a reply
                    ' "Support-Contract-Expired-On: A/B" the message shows "A". Split always
                    ' returns at least one element, so the UBound check always passes.
                    Dim strArray As Object
240:                strArray = Split(strExpirationDate, "/")
250:                If UBound(strArray) >= 0 Then
260:                    strExpirationDate = strArray(0)
270:                End If

                    ' Answering Yes passes the email and key to subCheckSupportSubscription;
                    ' either answer still returns "EXPIRED".
                    Dim dlgResponse As MsgBoxResult

280:                dlgResponse = MsgBox("The Support Contract for this license had already expired on " & strExpirationDate & "." & vbCrLf & vbCrLf _
                        & "NOTE: You can no longer register this license key with this version of the product." & vbCrLf & vbCrLf _
                        & "Do you like to renew the Support Contract to enable registration of your license again?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, "PST 2 PDF Converter")

290:                If dlgResponse = MsgBoxResult.Yes Then
300:                    subCheckSupportSubscription(strRegisteredEmail, strLicenseKey)
310:                End If

320:                fncActivateLicense = "EXPIRED"
                    Exit Function

330:            ElseIf InStr(1, strSQL, "Maximum-Activation-Exceeded:") > 0 Then
340:                Dim iActivatedCount As Integer = 0
350:                Dim iMaxActivationCount As Integer = 0
360:                Dim strActivatedCount As String = ""

370:                strActivatedCount = Replace(strSQL, "Maximum-Activation-Exceeded:", "")

                    ' For the reply "Maximum-Activation-Exceeded:3/2" the message shows 3
                    ' activations against a limit of 2. Without a "/" both counts stay 0 in the
                    ' message.
                    Dim strArray As Object
390:                strArray = Split(strActivatedCount, "/")
400:                If UBound(strArray) > 0 Then
410:                    iActivatedCount = fNZ(strArray(0), VariantType.Integer)
420:                    iMaxActivationCount = fNZ(strArray(1), VariantType.Integer)
430:                End If

440:                MsgBox("The number of activation of your license (" & iActivatedCount & ") has already exceeded the maximum allowed limit (" & iMaxActivationCount & ")." & vbCrLf & vbCrLf _
                        & "NOTE: You can no longer register this license key with this version of the product." & vbCrLf & vbCrLf _
                        & "Please contact support@vendor.example for more assistance.", MsgBoxStyle.Information, "PST 2 PDF Converter")

450:                fncActivateLicense = "EXPIRED"
                    Exit Function

460:            End If
470:        End If

480:    End If

490:    Exit Function
' Only errors raised before the switch to On Error Resume Next reach this handler. After that
' switch, error 5 from ExecuteUrl sets lblFailedMessage, and any other error returns "" without a
' message.
L1:
510:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fncActivateLicense")

    End Function


    ''' <summary>
    ''' Fills the form from the current license state with no success message.
    ''' </summary>
    Private Sub fLicense_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call subApplyLicense()
    End Sub

	Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Lets a registered user enter a different key by showing the trial frame again. lblTrialDays
    ''' is reused to name the current edition instead of the remaining days, and any enterprise
    ''' license, including a limited team license, is described as Enterprise. Errors are ignored,
    ''' and the previous input boxes are not cleared.
    ''' </summary>
    Private Sub cmdChangeLicense_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChangeLicense.Click
10:     On Error Resume Next

20:     Dim strLicenseVersion As String

30:     If Not IsEnterpriseLicense Then
40:         strLicenseVersion = "a Professional License"
50:     Else
60:         strLicenseVersion = "an Enterprise License"
70:     End If

80:     lblTrialDays.Text = "You currently have " & strLicenseVersion

90:     lblLicenseDesc.Text = Replace(LANG_LICENSE_DESC, "[X]", 30)


100:    frameLicenseRegistered.Visible = False
110:    frameLicenseTrial.Visible = True

120:    Err.Clear()

	End Sub
End Class
