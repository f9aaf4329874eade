Imports System.Xml

''' <summary>
''' Module-level public fields hold the license state shared by the whole program: ReadLicenseXML
''' and WriteLicenseXML fill them from the stored XML or persist them, and subGetLicense turns the
''' trial day count into the blnRegistered and blnEval flags that IsTrialOver and IsValidCall test.
''' </summary>
Module mLicense
    Public blnRegistered As Boolean
    Public strLicensedKey As String
    Public strRegisteredEmail As String
    Public strDateActivated As String
    ''' <summary>
    ''' IsEnterpriseLicense and IsLimitedTeamLicense are derived only from the suffix of
    ''' strLicensedKey, in ReadLicenseXML and WriteLicenseXML; IsEnterpriseSetup is not assigned in
    ''' this module.
    ''' </summary>
    Public IsEnterpriseLicense As Boolean
    Public IsLimitedTeamLicense As Boolean
    Public IsEnterpriseSetup As Boolean


    Private LNGUNREG As String = "Unregistered version!"
    Private LNGTRIALENDED As String = "The trial period is over! You need to register to use this application further!"
    ''' <summary>
    ''' fncGetTrialDaysRemaining checks this many past days plus today, so 31 candidate dates (0 to
    ''' 30 days back).
    ''' </summary>
    Public Const intTotalTrialDays As Integer = 30

    Public blnEval As Boolean
    Public intRemainingdays As Integer

    ''' <summary>
    ''' Both flags start False, so this reports True until subGetLicense has run and set one of
    ''' them.
    ''' </summary>
    Public Function IsTrialOver() As Boolean
        If blnRegistered = False And blnEval = False Then
            IsTrialOver = True
            Exit Function
        End If
        IsTrialOver = False
    End Function

    ''' <summary>
    ''' Builds a yyyy-MM-dd string; for example, 5 March 2024 gives "2024-03-05". Month and day are
    ''' padded through fncTwoDigits, but the year is not.
    ''' </summary>
    Public Function fncISODate(dteDate As Date) As String
        Dim strISODate As String

        strISODate = Year(dteDate)
        strISODate = strISODate & "-" & fncTwoDigits(DatePart("m", dteDate))
        strISODate = strISODate & "-" & fncTwoDigits(DatePart("d", dteDate))

        fncISODate = strISODate
    End Function

    ''' <summary>
    ''' Only one-character input is padded: 7 becomes "07", "12" is unchanged, and "" stays "".
    ''' Integer arguments from DatePart are converted to String implicitly.
    ''' </summary>
    Public Function fncTwoDigits(strNumber As String) As String
        Dim strValue As String = ""

        If (Len(strNumber) = 1) Then
            strValue = "0" & strNumber
        Else
            strValue = strNumber
        End If

        fncTwoDigits = strValue
    End Function

    ''' <summary>
    ''' Returns the text of the first field under the first Data element, which is the license
    ''' string WriteLicenseXML stores. As a side effect, it loads the key, the license flags, the
    ''' email and the activation date from the second to fourth fields.
    ''' </summary>
    Public Function ReadLicenseXML() As String
        On Error GoTo L1
        ' Leaving here returns Nothing, which callers compare as an empty string.
        If objGlobalSettings Is Nothing Then Exit Function
        Dim strLicense As String
        strLicense = objGlobalSettings.strLicenseXML

        Dim xDOM As New XmlDocument
        Dim xNode As XmlNode
        Dim strDefaultSetting As String = ""

        ' From here on, errors skip the failing line instead of reaching L1. A load error other
        ' than 5 leaves an empty document with no Data elements, so an empty string is returned.
        On Error Resume Next
        xDOM.LoadXml(strLicense)

        If Err.Number = 5 Then 'reason of error #5 :there is no license
            Exit Function ''no integrity check in this case.
        End If

        'Using documents collection
        Dim xNodeList As XmlNodeList
        xNodeList = xDOM.GetElementsByTagName("Data")
        If xNodeList IsNot Nothing Then
            If xNodeList.Count > 0 Then
                ' Fields are read by position, not by tag name: 0 license, 1 key, 2 user, 3
                ' dateactivated, matching the order WriteLicenseXML appends them. ChildNodes(0) is
                ' the element's text node, which is Nothing for an empty element, so an empty
                ' field leaves the previous module value untouched.
                xNode = xNodeList.Item(0).ChildNodes.Item(0).ChildNodes(0)
                If xNode IsNot Nothing Then strDefaultSetting = xNode.InnerText

                xNode = xNodeList.Item(0).ChildNodes.Item(1).ChildNodes(0)
                If xNode IsNot Nothing Then
                    strLicensedKey = xNode.InnerText
                    ' "...EL" or "...ELG" means enterprise. "...LE" sets both the limited-team and
                    ' enterprise flags; for example, "ABC-LE" makes both True. Any other suffix is
                    ' standard.
                    If Right(strLicensedKey, 2) = "EL" Or Right(strLicensedKey, 3) = "ELG" Then
                        'Enterprise license.
                        IsEnterpriseLicense = True
                    Else
                        If Right(strLicensedKey, 2) = "LE" Then
                            'Limited Team License. no sharing but allows all users with same burn/save key one time activation  [Login ID Check in Standard and Enterprise Edition.]
                            IsLimitedTeamLicense = True
                            IsEnterpriseLicense = True
                        Else
                            ''Single User Standarde License.
                            IsEnterpriseLicense = False
                        End If
                    End If
                End If

                xNode = xNodeList.Item(0).ChildNodes.Item(2).ChildNodes(0)
                If xNode IsNot Nothing Then strRegisteredEmail = xNode.InnerText

                On Error Resume Next
                xNode = xNodeList.Item(0).ChildNodes.Item(3).ChildNodes(0)
                If xNode IsNot Nothing Then strDateActivated = xNode.InnerText
            End If
        End If

        xDOM = Nothing : xNodeList = Nothing : xNode = Nothing

        Return strDefaultSetting
        Exit Function
L1:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "License.ReadLicenseXML")
    End Function
    ''' <summary>
    ''' Builds tblReg/Data with license, key, user and dateactivated children in the order
    ''' ReadLicenseXML reads them by index. It recomputes the license flags from strLicensedKey and
    ''' passes the serialized XML to objGlobalSettings.WriteRegLicense.
    ''' </summary>
    Public Function WriteLicenseXML(strTrialReg As String) As Boolean
        On Error GoTo L0

        ' The flags are reset first, so an empty key leaves both False.
        IsEnterpriseLicense = False
        IsLimitedTeamLicense = False
        Dim xDOM As XmlDocument
        Dim xElement As XmlElement
        Dim xRootElement As XmlElement
        Dim xNode As XmlNode

        'Using schemes collection
        xDOM = New XmlDocument
        xRootElement = xDOM.CreateElement("tblReg")

        xElement = xRootElement.AppendChild(xDOM.CreateElement("Data"))
        ''your user is available in strRegisteredEmail
        xNode = xElement.AppendChild(xDOM.CreateElement("license")) : xNode.InnerText = strTrialReg
        xNode = xElement.AppendChild(xDOM.CreateElement("key")) : xNode.InnerText = strLicensedKey
        If strLicensedKey <> "" Then
            If Right(strLicensedKey, 2) = "EL" Or Right(strLicensedKey, 3) = "ELG" Then
                'Enterprise license.
                IsEnterpriseLicense = True
            Else
                If Right(strLicensedKey, 2) = "LE" Then
                    'Limited Team License. no sharing but allows all users with same burn/save key one time activation  [Login ID Check in Standard and Enterprise Edition.]
                    IsLimitedTeamLicense = True
                    IsEnterpriseLicense = True
                Else
                    ''Single User Standarde License.
                    IsEnterpriseLicense = False
                End If
            End If
        End If
        xNode = xElement.AppendChild(xDOM.CreateElement("user")) : xNode.InnerText = strRegisteredEmail
        xNode = xElement.AppendChild(xDOM.CreateElement("dateactivated")) : xNode.InnerText = strDateActivated

        ' The root is attached only after its children are complete, so InnerXml holds the whole
        ' tree.
        xDOM.AppendChild(xRootElement)

        ' Without a settings object nothing is persisted, but the flags above have already been
        ' recomputed.
        If objGlobalSettings Is Nothing Then Exit Function
        objGlobalSettings.WriteRegLicense(xDOM.InnerXml)

        xDOM = Nothing : xRootElement = Nothing : xElement = Nothing : xNode = Nothing

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "License.WriteLicenseXML")
    End Function


    ''' <summary>
    ''' Stores a dated license string. The normal path dates it to the install folder's creation,
    ''' and the extended-trial path dates it to today. Because fncGetTrialDaysRemaining counts back
    ''' from today to the stored date, the today-dated string yields the full 30 days.
    ''' </summary>
    Public Sub subMarkItem(Optional blnExtendedTrialKey As Boolean = False)
        On Error GoTo L0
        Dim strText As String
        If blnExtendedTrialKey = False Then
            strText = fncBuildRegText(fncGetUniqueString(), GetCuluturedDate(fncISODate(GetInstallationFolderCreationDate)))
        Else
            strText = fncBuildRegText(fncGetUniqueString(), GetCuluturedDate(fncISODate(Now)))
        End If

        WriteLicenseXML(strText)
        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "License.TagItem")
    End Sub

    ''' <summary>
    ''' Produces the fixed label, a version tag, the unique string and ";", then the ISO date only
    ''' if its year is after 1950. For example, unique "2024-01-10" and date 15 Jan 2024 end in
    ''' "2024-01-10;2024-01-15".
    ''' </summary>
    Public Function fncBuildRegText(strUniqueString As String, Optional dteDate As Date = Nothing) As String

        On Error Resume Next
        Dim strData As String
        strData = "PTP.v11.0.128;" & strUniqueString & ";"

        ' An omitted date is Nothing, whose year is 1, so the undated form ends in ";".
        ' fncGetTrialDaysRemaining treats this undated form as registered.
        If Year(dteDate) > 1950 Then
            strData = strData & fncISODate(dteDate)
        End If
        strData = "PST to PDF Converter" & strData


        Return strData
        Err.Clear()
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "License.Initialize")
    End Function

    ''' <summary>
    ''' The unique string is just the install folder's creation date in ISO form, tying every
    ''' license string to that timestamp.
    ''' </summary>
    Public Function fncGetUniqueString() As String
        fncGetUniqueString = fncISODate(GetInstallationFolderCreationDate)
    End Function

    ''' <summary>
    ''' If the folder lookup fails, nothing is returned, so the default Date (year 1) comes back and
    ''' fncISODate turns it into "1-01-01".
    ''' </summary>
    Public Function GetInstallationFolderCreationDate() As Date
        On Error Resume Next
        Dim dir = My.Computer.FileSystem.GetDirectoryInfo(GetAppFolderPath)
        If dir Is Nothing = False Then
            Return dir.CreationTime
        End If
        Err.Clear()
    End Function

    ''' <summary>
    ''' Sets the activation date to today. It then stores either the undated, registered-form string
    ''' or, for an extended trial, a string dated today via subMarkItem.
    ''' </summary>
    Public Function SaveLicenseToSettingsFile(Optional blnExtendedTrialKey As Boolean = False) As Boolean
        On Error GoTo L0
        strDateActivated = fncISODate(Now)
        If blnExtendedTrialKey = False Then
            Dim strText As String
            strText = fncBuildRegText(fncGetUniqueString())

            SaveLicenseToSettingsFile = WriteLicenseXML(strText)

        Else
            subMarkItem(blnExtendedTrialKey)
        End If
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "License.SaveLicenseToSettings")
    End Function

    ''' <summary>
    ''' Returns -1 when the stored string equals the undated form. Otherwise it returns 30 minus the
    ''' number of days back at which a dated form matches, or 0 when no date within 30 days matches.
    ''' </summary>
    Public Function fncGetTrialDaysRemaining() As Integer
        On Error GoTo L0

        Dim strLicense As String = ""

        strLicense = ReadLicenseXML()

        Dim intIndex As Integer
        Dim intTotalDays As Integer

        intTotalDays = intTotalTrialDays

        Dim strUniquestring As String
        strUniquestring = fncGetUniqueString()

        Dim strLicenseToday As String
        strLicenseToday = fncBuildRegText(strUniquestring)

        Dim strLicenseDay As String
        ' Trim is applied only to this registered check; the dated comparisons below must match
        ' exactly. A missing license gives "", which matches neither form and so yields 0.
        If Trim(strLicenseToday) <> Trim(strLicense) Then
            ' For example, a string dated 12 days ago matches at intIndex 12 and returns 18. Dated
            ' today gives 30, and dated 30 days ago gives 0, the same as expired.
            For intIndex = 0 To intTotalDays
                strLicenseDay = fncBuildRegText(strUniquestring, DateAdd("d", (0 - intIndex), Now()))
                If strLicenseDay = strLicense Then Exit For
            Next
            ' A completed For loop leaves intIndex one past its limit (31), which is how "no
            ' match" is detected.
            If intIndex = intTotalDays + 1 Then
                fncGetTrialDaysRemaining = 0 'return Zero days remaining if the current result is zero.
            Else
                fncGetTrialDaysRemaining = (intTotalDays - intIndex) 'return remaining days
            End If
        Else
            fncGetTrialDaysRemaining = -1 'return minus one days to indicate registered mode
        End If

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "License.Apply")

    End Function


    ''' <summary>
    ''' Maps the day count to flags: -1 sets both flags and returns True, and a positive count sets
    ''' blnEval and returns True. Only when neither flag ends up set (the 0 case) does it show the
    ''' registration dialog.
    ''' </summary>
    Public Function subGetLicense() As Boolean
        On Error GoTo L0

        blnRegistered = False
        blnEval = False
        Dim strMessage As String
        Dim blnExit As Boolean = False

        intRemainingdays = fncGetTrialDaysRemaining()

        strMessage = LNGUNREG & " PST 2 PDF Converter!"


        Select Case intRemainingdays
            Case -1
                blnRegistered = True
                subGetLicense = True
                blnEval = True
            Case 0
                strMessage = strMessage & vbCrLf & LNGTRIALENDED
                blnExit = True
                blnEval = False
            Case Is > 0
                blnEval = True
                subGetLicense = True
        End Select

        If blnRegistered = False Then
            If blnEval = False Then
                ' The dialog's outcome is read back through the module flags by fncRegisterNow.
                blnEval = fncRegisterNow()
                If blnEval = False And blnExit Then
                    subGetLicense = False
                End If
            End If
        End If

        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "License.LoadLicense")

    End Function

    ''' <summary>
    ''' Opens the support subscription page for the app code through ExecuteShell. Email and key are
    ''' appended only when both are non-empty, and they are escaped so characters such as @, &amp;
    ''' or + cannot break the query string.
    ''' </summary>
    Public Sub subCheckSupportSubscription(strEmail As String, strKey As String)
        On Error GoTo L0

        Dim Uri As String = "https://support.example/help/AppSupportSubscription.php?App=" & "PTPC"

        If strEmail <> "" And strKey <> "" Then
            Dim Code As String = "PTPC"
            Uri = "https://support.example/help/AppSupportSubscription.php?App=" & Code & "&Email=" & System.Uri.EscapeDataString(strEmail) & "&Key=" & System.Uri.EscapeDataString(strKey)
        End If

        ExecuteShell(Uri)

        Exit Sub
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "License.ShowSupportSubscription2")
    End Sub

    ''' <summary>
    ''' The full license check runs only while both flags are False. Once a check sets either flag,
    ''' later calls return True without repeating it.
    ''' </summary>
    Public Function IsValidCall() As Boolean

        On Error GoTo L0

        Dim result As Boolean = True

        If blnRegistered = False And blnEval = False Then
            result = subGetLicense()
        Else
            result = True
        End If

        Return result
        Exit Function
L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Main.IsValidCall")
    End Function


    ''' <summary>
    ''' Shows the license form modally in startup mode and reads the result from blnRegistered and
    ''' blnEval after it closes. Any error is cleared and the function returns False.
    ''' </summary>
    Public Function fncRegisterNow() As Boolean
        On Error GoTo L0
        Dim oFrm As New fLicense
        oFrm.blnStartupMode = True
        oFrm.ShowDialog()
        fncRegisterNow = blnRegistered Or blnEval

        Exit Function
L0:
        Err.Clear()
    End Function


End Module
