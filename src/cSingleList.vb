''' <summary>
''' Holds a set of distinct, trimmed strings in dicList and moves it to and from delimited text,
''' arrays, and Windows Forms ListBox and ListView controls. The From methods fill the dictionary,
''' keyed by the trimmed string (lower-cased in FromListBox), with the trimmed string as the value.
''' All From methods except FromString throw away the earlier contents first. The To methods read
''' dicList.Values in dictionary order, trimming each one, and then join them into a single string,
''' build a one-column array, or clear and refill a control. Each routine except fncHasItemName
''' traps errors with On Error, passes them to subGlobalErrorHandler with the Erl() line label, and
''' then returns normally.
''' </summary>
Public Class cSingleList
    ''' <summary>
    ''' The keys decide uniqueness using the default ordinal, case-sensitive comparer. The values
    ''' are what the To methods output, and they equal the keys except after FromListBox.
    ''' </summary>
    Public dicList As New Dictionary(Of String, String)
    Public ListName As String

    ''' <summary>
    ''' Adds to the existing entries instead of replacing them. Example: "a" &amp; vbCrLf &amp; " b
    ''' " &amp; vbCrLf &amp; vbCrLf &amp; "a" gives the entries "a" and "b", because blank pieces
    ''' are skipped and the repeated "a" is ignored.
    ''' </summary>
    Public Sub FromString(ByVal strLists As String, Optional ByVal strSeparator As String = vbCrLf)

10:
20:
        Dim strLstItems As String = ""
        Dim arrLstItems As Object
30:
        ' If a failure occurs, the entries added before the error stay in dicList.
        On Error GoTo L0

40:     If Not strLists = "" Then

50:         arrLstItems = Split(strLists, strSeparator)

60:         For Each objLstItem As Object In arrLstItems
70:             If Trim(CStr(objLstItem)) <> "" Then
80:                 strLstItems = Trim(CStr(objLstItem))
90:                 If Not dicList.ContainsKey(strLstItems) Then
100:                    dicList.Add(strLstItems, strLstItems)
110:                End If
120:            End If
130:        Next
140:    End If

150:    Exit Sub
' Erl() reports the numeric label of the statement that failed, so the statement labels feed the
' error report. After the handler runs, the routine exits without rethrowing.
L0:

160:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SingleList.SetString")

    End Sub
    ''' <summary>
    ''' An empty dictionary still gets a one-slot array holding Nothing, which Join turns into an
    ''' empty string. Example: the values "a" and "b" with the default separator return "a" &amp;
    ''' vbCrLf &amp; "b". Returns Nothing if an error is trapped.
    ''' </summary>
    Public Function ToStringValues(Optional ByVal strSeparator As String = vbCrLf) As String

10:
20:

        Dim arrLst As Object
        Dim strLst As String

30:
40:
50:     On Error GoTo L0

        Dim lngCount As Integer

60:     If dicList.Count > 0 Then
70:         ReDim arrLst(dicList.Count - 1)
80:     Else
90:         ReDim arrLst(0)
100:    End If

        Dim lstVal As String

110:    For Each lstVal In dicList.Values
120:        arrLst(lngCount) = Trim(lstVal)
130:        lngCount = lngCount + 1
140:    Next

150:    strLst = Join(arrLst, strSeparator)

160:    ToStringValues = Trim(strLst)

170:    Exit Function
L0:

180:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SingleList.GetString")


    End Function
    ''' <summary>
    ''' Returns a Count-by-1 array. Empty values are skipped, so their rows are left at the end as
    ''' Nothing. Example: the values "x", "", "y" give the rows "x", "y", Nothing.
    ''' </summary>
    Public Function ToArray()

10:
20:
30:
40:     On Error GoTo L0

        Dim arrList

        Dim lngCount As Integer
50:     ReDim arrList(dicList.Count - 1, 0)

60:     For Each strVal As String In dicList.Values
70:         If Not strVal = "" Then
80:             arrList(lngCount, 0) = Trim(strVal)
90:             lngCount = lngCount + 1
100:        End If
110:    Next

120:    Return arrList

130:    Exit Function
L0:

140:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SingleList.GetArray")

    End Function
    ''' <summary>
    ''' Replaces dicList, then trims each element of the enumerable input through late binding.
    ''' Blank elements and elements that repeat after trimming are dropped, so {" a", "a ", "b"}
    ''' gives "a" and "b".
    ''' </summary>
    Public Sub FromArray(ByVal ArrayToSplit)
10:     On Error GoTo L0

20:     dicList = New Dictionary(Of String, String)
30:     For Each strVal As Object In ArrayToSplit
40:         If Not Trim(strVal) = "" Then
50:             If Not dicList.ContainsKey(Trim(strVal)) Then
60:                 dicList.Add(Trim(strVal), Trim(strVal))
70:             End If
80:         End If
90:     Next
100:    Exit Sub
L0:

110:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SingleList.SetArray")

    End Sub
    ''' <summary>
    ''' Joins the non-blank values with tabs and always adds a tab and a space at the end. So "a"
    ''' and "b" give "a" &amp; vbTab &amp; "b" &amp; vbTab &amp; " ", and an empty list gives vbTab
    ''' &amp; " ".
    ''' </summary>
    Public Function ToStringTab() As String

10:
20:

        Dim arrLst As Object
        Dim strLst As String

30:
40:
50:     On Error GoTo L0

        Dim lngCount As Integer

60:     If dicList.Count > 0 Then
70:         ReDim arrLst(dicList.Count - 1)
80:     Else
90:         ReDim arrLst(0)
100:    End If

        Dim lstVal As Object

110:    For Each lstVal In dicList.Values
120:        If Not Trim(lstVal) = "" Then
130:            arrLst(lngCount) = Trim(lstVal)
140:            lngCount = lngCount + 1
150:        End If
160:    Next

170:    strLst = Join(arrLst, vbTab)

180:    ToStringTab = Trim(strLst) + vbTab + " "

190:    Exit Function
L0:

200:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SingleList.GetString")

    End Function
    ''' <summary>
    ''' Follows the same steps as ToStringValues and returns the same text.
    ''' </summary>
    Public Function ToString2(Optional ByVal strSeparator As String = vbCrLf) As String

10:
20:

        Dim arrLst As Object
        Dim strLst As String

30:
40:
50:     On Error GoTo L0

        Dim lngCount As Integer

60:     If dicList.Count > 0 Then
70:         ReDim arrLst(dicList.Count - 1)
80:     Else
90:         ReDim arrLst(0)
100:    End If

        Dim lstVal As String

110:    For Each lstVal In dicList.Values
120:        arrLst(lngCount) = Trim(lstVal)
130:        lngCount = lngCount + 1
140:    Next

150:    strLst = Join(arrLst, strSeparator)

160:    ToString2 = Trim(strLst)

170:    Exit Function
L0:

180:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SingleList.GetString")

    End Function
    ''' <summary>
    ''' Clears the box first, then adds the non-blank values in lower case. ToListBoxOriginal does
    ''' the same without changing the case.
    ''' </summary>
    Public Sub ToListBox(ByRef Lb As Windows.Forms.ListBox)

10:     On Error GoTo L0
20:

30:     Lb.Items.Clear()

40:     If dicList.Count > 0 Then
            Dim Val As String
50:         For Each Val In dicList.Values
60:             If Not Trim(Val) = "" Then
70:                 Lb.Items.Add(LCase(Val))
80:             End If
90:         Next
100:    End If

110:    Exit Sub
L0:
120:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SingleList.ToListBox")

    End Sub
    ''' <summary>
    ''' The keys are lower-cased, so entries that differ only in case collapse to the first one
    ''' seen, and its original casing is kept as the value. Example: "Foo" then "foo " leaves one
    ''' entry with key "foo" and value "Foo".
    ''' </summary>
    Public Sub FromListBox(ByRef Lb As Windows.Forms.ListBox)

10:     On Error GoTo L0

20:     dicList = New Dictionary(Of String, String)
30:     For Each strVal As Object In Lb.Items
40:         If Not Trim(strVal) = "" Then
50:             If Not dicList.ContainsKey(LCase(Trim(strVal))) Then
60:                 dicList.Add(LCase(Trim(strVal)), Trim(strVal))
70:             End If
80:         End If
90:     Next

100:    Exit Sub
L0:

110:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SingleList.FromListBox")

    End Sub
    ''' <summary>
    ''' Uses each item's Name, not its displayed text, as both the key and the value. Blank names
    ''' are not skipped.
    ''' </summary>
    Public Sub FromListView(ByRef Lb As Windows.Forms.ListView)

10:     On Error GoTo L0
        Dim itmA As Windows.Forms.ListViewItem = Nothing
20:     dicList = New Dictionary(Of String, String)
30:     For Each itmA In Lb.Items
50:         If Not dicList.ContainsKey(itmA.Name) Then
60:             dicList.Add(Trim(itmA.Name), Trim(itmA.Name))
70:         End If
90:     Next
100:    Exit Sub
L0:

110:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SingleList.FromListView")

    End Sub
    Public Sub ToListBoxOriginal(ByRef Lb As Windows.Forms.ListBox)

10:     On Error GoTo L0
20:

30:     Lb.Items.Clear()

40:     If dicList.Count > 0 Then
            Dim Val As String
50:         For Each Val In dicList.Values
60:             If Not Trim(Val) = "" Then
70:                 Lb.Items.Add(Val)
80:             End If
90:         Next
100:    End If

110:    Exit Sub
L0:

120:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SingleList.ToListBoxOriginal")

    End Sub
    ''' <summary>
    ''' Each value becomes an item whose Name is the full value, whose text comes from
    ''' fncGetFileName and whose image key is "pdf", with fncGetFolderPath supplying the sub-item.
    ''' fncHasItemName skips values that are already present with exactly the same case.
    ''' </summary>
    Public Sub ToListView(ByRef Lb As Windows.Forms.ListView)

10:     On Error GoTo L0
20:
        Dim strValToAdd As String = ""
        Dim itm As Windows.Forms.ListViewItem = Nothing
30:     Lb.Items.Clear()

40:     If dicList.Count > 0 Then

50:         For Each strValToAdd In dicList.Values
121:            If Not fncHasItemName(Lb, strValToAdd) Then
122:                itm = Lb.Items.Add(strValToAdd, fncGetFileName(strValToAdd), "pdf")
123:                itm.SubItems.Add(fncGetFolderPath(strValToAdd))
                End If
90:         Next
100:    End If

110:    Exit Sub
L0:

120:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SingleList.ToListView")

    End Sub
    ''' <summary>
    ''' True when an item's Name is strName, compared with case, unlike Items.ContainsKey.
    ''' </summary>
    Private Function fncHasItemName(ByVal Lb As Windows.Forms.ListView, ByVal strName As String) As Boolean
        ' Scans every item on each call, so filling a view with n values makes about n squared
        ' comparisons.
        For Each itmB As Windows.Forms.ListViewItem In Lb.Items
            If String.Equals(itmB.Name, strName, StringComparison.Ordinal) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Works like ToStringValues, except that each trimmed value goes through
    ''' GetFileNameWithoutExtension before the join.
    ''' </summary>
    Public Function ToStringNamesOnly(Optional ByVal strSeparator As String = vbCrLf) As String

10:
20:

        Dim arrLst As Object
        Dim strLst As String

30:
40:
50:     On Error GoTo L0

        Dim lngCount As Integer

60:     If dicList.Count > 0 Then
70:         ReDim arrLst(dicList.Count - 1)
80:     Else
90:         ReDim arrLst(0)
100:    End If

        Dim lstVal As String

110:    For Each lstVal In dicList.Values
120:        arrLst(lngCount) = GetFileNameWithoutExtension(Trim(lstVal))
130:        lngCount = lngCount + 1
140:    Next

150:    strLst = Join(arrLst, strSeparator)

160:    ToStringNamesOnly = Trim(strLst)

170:    Exit Function
L0:

180:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "SingleList.ToStringNamesOnly")

    End Function
End Class
