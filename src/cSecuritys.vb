''' <summary>
''' Keeps a set of cSecurity entries keyed by template name and converts them to and from one text
''' string, in which "&gt;" separates entries and "|" separates fields. ToText writes the format
''' that FromText reads, and FromText rebuilds dicList from scratch. ToComboBox and ToListBox show
''' the template names from dicList. Each method reports runtime errors to
''' mErrorHandling.subGlobalErrorHandler, passing the numbered line from Erl, and then exits.
''' </summary>
Public Class cSecuritys
    ''' <summary>
    ''' Keyed by TemplateName. FromText adds only non-empty names that are not already keys.
    ''' </summary>
    Public dicList As Dictionary(Of String, cSecurity)

    Public Sub New()
        MyBase.New()

        dicList = New Dictionary(Of String, cSecurity)()

    End Sub

    ''' <summary>
    ''' Writes 13 fields per entry: the name, the open-password flag and password, the
    ''' permissions-password flag and password, then eight permission flags. CInt turns True into -1
    ''' and False into 0. Names and passwords must not contain "|" or "&gt;", because FromText
    ''' splits on those characters.
    ''' </summary>
    Public Function ToText() As String

10:     Dim objOption As cSecurity
20:     Dim strString As String = ""
30:     Dim strNewString As String = ""

40:     On Error GoTo error_handler

50:     If dicList.Count > 0 Then
60:         For Each objOption In dicList.Values
70:             If (Not (objOption Is Nothing)) Then
80:                 With objOption
                        'Template Name|Option1|Option2|...
90:                     strString = .TemplateName & "|"
100:                    strString = strString & CInt(.blnOpenPassword) & "|"
110:                    strString = strString & .strOpenPassword & "|"
120:                    strString = strString & CInt(.blnPermissionsPassword) & "|"
130:                    strString = strString & .strPermissionsPassword & "|"
140:                    strString = strString & CInt(.blnAllowPrinting) & "|"
150:                    strString = strString & CInt(.blnAllowQualityPrint) & "|"
160:                    strString = strString & CInt(.blnAllowChanges) & "|"
170:                    strString = strString & CInt(.blnAllowCopy) & "|"
180:                    strString = strString & CInt(.blnAllowAnnotation) & "|"
190:                    strString = strString & CInt(.blnAllowAssembly) & "|"
200:                    strString = strString & CInt(.blnAllowAccessibility) & "|"
210:                    strString = strString & CInt(.blnAllowFormFilling)
220:                End With

                    ' Puts ">" only between entries, so two entries give "A|...>B|...". An empty
                    ' dictionary gives "".
                    If strNewString <> "" Then
230:                    strNewString = strNewString & ">" & strString
240:                Else
250:                    strNewString = strString
260:                End If

270:            End If
280:        Next objOption
290:    End If

300:    objOption = Nothing
310:    ToText = strNewString
320:    Exit Function
' ToText is assigned only on the success path, so after an error the caller gets the function's
' default String value, Nothing.
error_handler:
330:    Call mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSecuritys.ToText")
        Exit Function
    End Function

    ''' <summary>
    ''' Clears dicList before parsing, so empty input leaves an empty list. Fields are read by
    ''' position 0 to 12, so a segment with fewer than 13 fields raises an index error. When a name
    ''' is duplicated, the first entry is kept, and entries with an empty name are dropped.
    ''' </summary>
    Public Sub FromText(StringToParse As String)

10:     Dim varToBeParsed As Object = Nothing
20:     Dim varItems As Object = Nothing
30:     Dim varParams As Object = Nothing
        Dim objOption As cSecurity

40:     On Error GoTo error_handler

60:     dicList = New Dictionary(Of String, cSecurity)()

70:     If fNZ(StringToParse, VariantType.Char) = "" Then Exit Sub

80:     varToBeParsed = Split(StringToParse, ">")

90:     For Each varItems In varToBeParsed
100:        varParams = Split(varItems, "|")

110:        objOption = New cSecurity

120:        With objOption
130:            .TemplateName = fNZ(varParams(0), VariantType.String)
140:            .blnOpenPassword = fNZ(varParams(1), VariantType.Boolean)
150:            .strOpenPassword = fNZ(varParams(2), VariantType.String)
160:            .blnPermissionsPassword = fNZ(varParams(3), VariantType.Boolean)
170:            .strPermissionsPassword = fNZ(varParams(4), VariantType.String)
180:            .blnAllowPrinting = fNZ(varParams(5), VariantType.Boolean)
190:            .blnAllowQualityPrint = fNZ(varParams(6), VariantType.Boolean)
200:            .blnAllowChanges = fNZ(varParams(7), VariantType.Boolean)
210:            .blnAllowCopy = fNZ(varParams(8), VariantType.Boolean)
220:            .blnAllowAnnotation = fNZ(varParams(9), VariantType.Boolean)
230:            .blnAllowAssembly = fNZ(varParams(10), VariantType.Boolean)
240:            .blnAllowAccessibility = fNZ(varParams(11), VariantType.Boolean)
250:            .blnAllowFormFilling = fNZ(varParams(12), VariantType.Boolean)

260:            If .TemplateName <> "" Then
270:                If Not dicList.ContainsKey(.TemplateName) Then
280:                    dicList.Add(.TemplateName, objOption)
290:                End If
300:            End If
310:        End With
        Next varItems

320:    objOption = Nothing

330:    Exit Sub
' An error stops the loop at the bad segment. Entries added before it stay in dicList.
error_handler:
340:    Call mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSecuritys.FromText")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Adds names in the dictionary's enumeration order. When blnEmptyValue is True, a blank item
    ''' goes last so that no template can be chosen.
    ''' </summary>
    Public Sub ToComboBox(ByRef cboList As ComboBox, Optional ByVal blnEmptyValue As Boolean = True)

10:     On Error GoTo error_handler

30:     cboList.Items.Clear()

40:     If dicList.Count > 0 Then
            Dim objOption As cSecurity

50:         For Each objOption In dicList.Values
60:             cboList.Items.Add(objOption.TemplateName)
70:         Next objOption
80:     End If

90:     If blnEmptyValue Then
100:        cboList.Items.Add("")
110:    End If

120:    Exit Sub

error_handler:
130:    Call mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSecuritys.FromString")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Works the same way as ToComboBox but never adds a blank item.
    ''' </summary>
    Public Sub ToListBox(ByRef cboList As ListBox)

10:     On Error GoTo error_handler

30:     cboList.Items.Clear()

40:     If dicList.Count > 0 Then
            Dim objOption As cSecurity

50:         For Each objOption In dicList.Values
60:             cboList.Items.Add(objOption.TemplateName)
70:         Next objOption
80:     End If

120:    Exit Sub

error_handler:
130:    Call mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cSecuritys.ToListBox")
        Exit Sub
    End Sub
End Class
