''' <summary>
''' Holds named Bates numbering templates in a dictionary, converts them to one delimited string and
''' back, and fills combo or list boxes with their names. ToText writes each template as nine
''' "|"-separated fields in a fixed order and joins the templates with "&gt;". FromText splits on
''' those same delimiters and reads the fields back by position, so the two field orders must stay
''' in step. Errors in any method go to the shared global handler.
''' </summary>
Public Class cBate
    Public BatesTemplateName As String
    Public batesDigits As Integer
    Public batesStartAt As Integer
    Public batesPrefix As String
    Public batesSuffix As String
    Public batesFontSize As Double
    ''' <summary>
    ''' Written out by ToText as its integer value and restored by FromText through CInt.
    ''' </summary>
    Public batesPlacement As enBatesPlacement
    Public FontName As String
    Public intFontColor As Integer
End Class

Public Class cBates
    ''' <summary>
    ''' Keyed by template name. FromText replaces this whole dictionary rather than merging into it.
    ''' </summary>
    Public dicList As New Dictionary(Of String, cBate)

    ''' <summary>
    ''' A Nothing entry is skipped, and an empty dictionary returns "". Values are written without
    ''' escaping, so a round trip only works when no value contains "|" or "&gt;". For example,
    ''' templates "A" and "B" give "A|…|placement&gt;B|…|placement".
    ''' </summary>
    Function ToText() As String
        Const subName = "cBates.ToText"
        Dim arrBates As cBate
10:     Dim strText As String = ""
20:     Dim strCollection As String = ""
30:
40:     On Error GoTo ErrorHandler
50:     If dicList.Count > 0 Then
60:         For Each arrBates In dicList.Values
70:             If Not arrBates Is Nothing Then
80:                 With arrBates
90:                     strText = .BatesTemplateName & "|"
100:                    strText &= .batesDigits & "|"
110:                    strText &= .batesStartAt & "|"
120:                    strText &= .batesPrefix & "|"
130:                    strText &= .batesSuffix & "|"
140:                    strText &= .FontName & "|"
150:                    strText &= .batesFontSize & "|"
160:                    strText &= .intFontColor & "|"
170:                    strText &= CInt(.batesPlacement)
180:                End With
                    ' The first record is stored as is, and each later one gets a ">" in front of
                    ' it, so the string never starts or ends with a separator.
                    If strCollection <> "" Then
190:                    strCollection &= ">" & strText
200:                Else
210:                    strCollection = strText
220:                End If
230:            End If
240:        Next arrBates
250:    End If
260:    arrBates = Nothing
270:    Return strCollection
' Reports the error with the Erl line number. The function then ends without a Return, so the
' caller receives Nothing.
ErrorHandler:
290:    mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cBates.ToText")
    End Function

    ''' <summary>
    ''' Clears the dictionary first, so blank input leaves it empty. A record with fewer than nine
    ''' fields raises an index error, which stops parsing and keeps the records read so far. Records
    ''' with empty names are dropped, and for duplicate names only the first is kept.
    ''' </summary>
    Sub FromText(ByVal StringToParse As String)
10:     Dim arrOfBatchTemplates = Nothing
20:     Dim objBatchTemplate = Nothing
30:     Dim arrOneBatch = Nothing
40:     On Error GoTo ErrorHandler
50:     Const subName = "cBates.FromText"
        ' A new cBate is created for each record, so every dictionary entry is a separate object.
        Dim batch As cBate
60:     dicList = New Dictionary(Of String, cBate)
70:     If fNZ(StringToParse, VariantType.Char) = "" Then Exit Sub
80:     arrOfBatchTemplates = Split(StringToParse, ">")
90:     For Each objBatchTemplate In arrOfBatchTemplates
100:        arrOneBatch = Split(objBatchTemplate, "|")
110:        batch = New cBate
120:        With batch
130:            .BatesTemplateName = fNZ(arrOneBatch(0), vbString)
140:            .batesDigits = fNZ(arrOneBatch(1), vbInteger)
150:            .batesStartAt = fNZ(arrOneBatch(2), vbInteger)
160:            .batesPrefix = fNZ(arrOneBatch(3), vbString)
170:            .batesSuffix = fNZ(arrOneBatch(4), vbString)
180:            .FontName = fNZ(arrOneBatch(5), VariantType.String)
190:            .batesFontSize = fNZ(arrOneBatch(6), VariantType.Double)
200:            .intFontColor = fNZ(arrOneBatch(7), VariantType.Integer)
210:            .batesPlacement = CInt(fNZ(arrOneBatch(8), vbInteger))
220:            If .BatesTemplateName <> "" Then
230:                If Not (dicList.ContainsKey(.BatesTemplateName)) Then
240:                    dicList.Add(.BatesTemplateName, batch)
250:                End If
260:            End If
270:        End With
        Next objBatchTemplate
280:    batch = Nothing
290:    Exit Sub
ErrorHandler:
300:    mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cBates.FromText")
    End Sub

    ''' <summary>
    ''' Names appear in dictionary enumeration order. When blnEmptyValue is set, an empty item is
    ''' added last so the user can pick no template.
    ''' </summary>
    Sub ToComboBox(ByRef cboList As ComboBox, Optional ByVal blnEmptyValue As Boolean = True)
        '// returns a list of names only
10:     On Error GoTo ErrorHandler
20:     Const subName = "cBates.FromString"
30:     cboList.Items.Clear()
40:     If dicList.Count > 0 Then
50:         For Each arrBates As cBate In dicList.Values
60:             cboList.Items.Add(arrBates.BatesTemplateName)
70:         Next arrBates
80:     End If
90:     If blnEmptyValue Then
100:        cboList.Items.Add("")
110:    End If
120:    Exit Sub
ErrorHandler:
130:    mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cBates.FromString")
    End Sub

    ''' <summary>
    ''' Same as ToComboBox, but never adds the empty item.
    ''' </summary>
    Sub ToListBox(ByRef cboList As ListBox)
        '// returns a list of names only
10:     On Error GoTo ErrorHandler
20:     Const subName = "cBates.ToListBox"
30:     cboList.Items.Clear()
40:     If dicList.Count > 0 Then
50:         For Each arrBates As cBate In dicList.Values
60:             cboList.Items.Add(arrBates.BatesTemplateName)
70:         Next arrBates
80:     End If
120:    Exit Sub
ErrorHandler:
130:    mErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cBates.ToListBox")
    End Sub
End Class
