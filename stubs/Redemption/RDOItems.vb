' Stand-in for: Redemption RDOItems (the messages of a MAPI folder, with Restrict and Sort).
' Hands on to: the message list of an RDOFolder; Restrict evaluates the SQL WHERE clause itself
' (LIKE with % and _ case-insensitive, = <> < > <= >= on text, numbers and dates, AND, OR, NOT,
' parentheses) against the RDOMail properties named in it.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Redemption
    ''' <summary>
    ''' A list of messages. Restrict returns a new list; Sort reorders this one.
    ''' </summary>
    Public Class RDOItems
        Implements IEnumerable
        Private lstMessages As List(Of RDOMail)
        Private arrTokens As String()
        Private intPos As Integer

        Friend Sub New(lst As IEnumerable(Of RDOMail))
            lstMessages = New List(Of RDOMail)(lst)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return lstMessages.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return lstMessages.ToList().GetEnumerator()
        End Function

        ''' <summary>
        ''' Sorts in place by the named property (brackets allowed), ascending unless Descending.
        ''' Equal keys keep their order.
        ''' </summary>
        Public Sub Sort(Optional Columns As String = "ReceivedTime", Optional Descending As Boolean = False)
            ' Only one property is taken, so a comma-separated list of columns, which Redemption
            ' accepts, is looked up as a single name and fails.
            Dim strProp = Columns.Trim("["c, "]"c, " "c)
            Dim fnKey As Func(Of RDOMail, Object) = Function(m) CallByName(m, strProp, CallType.Get)
            If Descending Then
                lstMessages = lstMessages.OrderByDescending(fnKey, Comparer(Of Object).Default).ToList()
            Else
                lstMessages = lstMessages.OrderBy(fnKey, Comparer(Of Object).Default).ToList()
            End If
        End Sub

        ''' <summary>
        ''' The messages matching "SELECT ... FROM FOLDER WHERE cond" (or a bare cond). An
        ''' unreadable condition raises an error.
        ''' </summary>
        Public Function Restrict(Filter As String) As RDOItems
            Dim objMatch = Regex.Match(Filter, "^\s*SELECT\s.*?\sWHERE\s(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim strCond = If(objMatch.Success, objMatch.Groups(1).Value, Filter)
            arrTokens = Regex.Matches(strCond, "'(?:[^']|'')*'|>=|<=|<>|[()=<>]|[^\s()=<>']+").Cast(Of Match)().Select(Function(m) m.Value).ToArray()
            Dim objResult As New List(Of RDOMail)
            For Each objMail In lstMessages
                intPos = 0
                Dim blnMatch = ParseOr(objMail)
                If intPos <> arrTokens.Length Then Throw New ArgumentException("Invalid restriction near '" & arrTokens(intPos) & "'.")
                If blnMatch Then objResult.Add(objMail)
            Next
            Return New RDOItems(objResult)
        End Function

        Private Function PeekIs(strWord As String) As Boolean
            Return intPos < arrTokens.Length AndAlso String.Equals(arrTokens(intPos), strWord, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function NextToken() As String
            If intPos >= arrTokens.Length Then Throw New ArgumentException("Incomplete restriction.")
            intPos += 1
            Return arrTokens(intPos - 1)
        End Function

        Private Function ParseOr(objMail As RDOMail) As Boolean
            Dim blnResult = ParseAnd(objMail)
            While PeekIs("OR")
                intPos += 1
                blnResult = ParseAnd(objMail) Or blnResult
            End While
            Return blnResult
        End Function

        Private Function ParseAnd(objMail As RDOMail) As Boolean
            Dim blnResult = ParseTerm(objMail)
            While PeekIs("AND")
                intPos += 1
                blnResult = ParseTerm(objMail) And blnResult
            End While
            Return blnResult
        End Function

        Private Function ParseTerm(objMail As RDOMail) As Boolean
            If PeekIs("NOT") Then
                intPos += 1
                Return Not ParseTerm(objMail)
            End If
            If PeekIs("(") Then
                intPos += 1
                Dim blnResult = ParseOr(objMail)
                If NextToken() <> ")" Then Throw New ArgumentException("Missing ')' in restriction.")
                Return blnResult
            End If
            Dim strProp = NextToken().Trim("["c, "]"c)
            Dim strOp = UCase(NextToken())
            Dim strLit = NextToken()
            If Not strLit.StartsWith("'") Then Throw New ArgumentException("A quoted value is expected after " & strProp & ".")
            strLit = strLit.Substring(1, strLit.Length - 2).Replace("''", "'")
            ' The name is looked up only among this stub's RDOMail members, so a DASL or MAPI
            ' property name that Redemption accepts fails here.
            Return Compare(CallByName(objMail, strProp, CallType.Get), strOp, strLit)
        End Function

        Private Shared Function Compare(objValue As Object, strOp As String, strLit As String) As Boolean
            If strOp = "LIKE" Then
                Dim strPattern = "^" & Regex.Escape(strLit).Replace("%", ".*").Replace("_", ".") & "$"
                Return Regex.IsMatch(CStr(If(objValue, "")), strPattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
            Dim intCmp As Integer
            If TypeOf objValue Is Date Then
                intCmp = CDate(objValue).CompareTo(Date.Parse(strLit, CultureInfo.InvariantCulture))
            ElseIf TypeOf objValue Is Integer Then
                intCmp = CInt(objValue).CompareTo(Integer.Parse(strLit, CultureInfo.InvariantCulture))
            Else
                intCmp = String.Compare(CStr(If(objValue, "")), strLit, StringComparison.OrdinalIgnoreCase)
            End If
            Select Case strOp
                Case "=" : Return intCmp = 0
                Case "<>" : Return intCmp <> 0
                Case "<" : Return intCmp < 0
                Case ">" : Return intCmp > 0
                Case "<=" : Return intCmp <= 0
                Case ">=" : Return intCmp >= 0
            End Select
            Throw New ArgumentException("Unknown operator " & strOp & " in restriction.")
        End Function
    End Class
End Namespace
