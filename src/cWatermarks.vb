''' <summary>
''' Watermark templates keyed by name, stored as text like cSecuritys and cBates. FromText keeps only
''' the first template of a given name and skips any template with an empty name.
''' </summary>
Public Class cWatermarks
    Public dicList As New Dictionary(Of String, cWatermark)

    ''' <summary>
    ''' Writes each template as 11 fields joined by "|" and the templates joined by "&gt;", e.g.
    ''' "Sample|2||SAMPLE|Helvetica|-1|0|80|0|-45|20". The text lines are joined by a line break.
    ''' </summary>
    Public Function ToText() As String
10:     Dim objOption As cWatermark
20:     Dim strString As String = ""
30:     Dim strNewString As String = ""

40:     On Error GoTo error_handler

50:     For Each objOption In dicList.Values
60:         If Not objOption Is Nothing Then
70:             With objOption
                    'TemplateName|WatermarkType|WatermarkImagePath|watermarkText|FontName|blnBold|blnItalics|watermarkFontSize|intFontColor|watermarkRotation|watermarkFontOpacity
80:                 strString = .TemplateName & "|" & CInt(.WatermarkType) & "|" & .WatermarkImagePath & "|"
90:                 If .watermarkText IsNot Nothing Then strString &= Join(.watermarkText, vbCrLf)
100:                strString &= "|" & .FontName & "|" & CInt(.blnBold) & "|" & CInt(.blnItalics) & "|"
110:                strString &= .watermarkFontSize & "|" & .intFontColor & "|" & .watermarkRotation & "|" & .watermarkFontOpacity
120:            End With
130:            If strNewString <> "" Then strNewString &= ">"
140:            strNewString &= strString
150:        End If
160:    Next objOption
170:    Return strNewString
error_handler:
180:    Call mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cWatermarks.ToText")
    End Function

    ''' <summary>
    ''' Replaces the whole list with the templates in the text that ToText writes. A template with
    ''' fewer than 11 fields raises an error, and templates added before it stay in the list.
    ''' </summary>
    Public Sub FromText(StringToParse As String)
10:     Dim varItems As Object = Nothing
20:     Dim varParams As Object = Nothing
        Dim objOption As cWatermark

30:     On Error GoTo error_handler

40:     dicList = New Dictionary(Of String, cWatermark)
50:     If fNZ(StringToParse, VariantType.Char) = "" Then Exit Sub

60:     For Each varItems In Split(StringToParse, ">")
70:         varParams = Split(varItems, "|")
80:         objOption = New cWatermark
90:         With objOption
100:            .TemplateName = fNZ(varParams(0), VariantType.String)
110:            .WatermarkType = CInt(fNZ(varParams(1), VariantType.Integer))
120:            .WatermarkImagePath = fNZ(varParams(2), VariantType.String)
130:            If fNZ(varParams(3), VariantType.String) <> "" Then .watermarkText = Split(varParams(3), vbCrLf)
140:            .FontName = fNZ(varParams(4), VariantType.String)
150:            .blnBold = fNZ(varParams(5), VariantType.Boolean)
160:            .blnItalics = fNZ(varParams(6), VariantType.Boolean)
170:            .watermarkFontSize = fNZ(varParams(7), VariantType.Double)
180:            .intFontColor = fNZ(varParams(8), VariantType.Integer)
190:            .watermarkRotation = fNZ(varParams(9), VariantType.Double)
200:            .watermarkFontOpacity = fNZ(varParams(10), VariantType.Double)
210:            If .TemplateName <> "" AndAlso Not dicList.ContainsKey(.TemplateName) Then dicList.Add(.TemplateName, objOption)
220:        End With
230:    Next varItems
240:    Exit Sub
error_handler:
250:    Call mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cWatermarks.FromText")
    End Sub

    ''' <summary>
    ''' Lists the template names; the optional blank entry goes last and lets the user pick none.
    ''' </summary>
    Public Sub ToComboBox(ByRef cboList As ComboBox, Optional ByVal blnEmptyValue As Boolean = True)
10:     On Error GoTo error_handler
20:     cboList.Items.Clear()
30:     cboList.Items.AddRange(dicList.Keys.ToArray)
40:     If blnEmptyValue Then cboList.Items.Add("")
50:     Exit Sub
error_handler:
60:     Call mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cWatermarks.ToComboBox")
    End Sub

    ''' <summary>
    ''' Lists the template names, with no blank entry.
    ''' </summary>
    Public Sub ToListBox(ByRef lbList As ListBox)
10:     On Error GoTo error_handler
20:     lbList.Items.Clear()
30:     lbList.Items.AddRange(dicList.Keys.ToArray)
40:     Exit Sub
error_handler:
50:     Call mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "cWatermarks.ToListBox")
    End Sub
End Class
