''' <summary>
''' Turns the filter choices held in the shared enFilterData structure into a query string of the
''' form "SELECT Subject FROM FOLDER WHERE …". GetSQL reads keyword, sender, recipient and
''' date-range fields and joins each non-empty part with AND. For a date filter it first calls
''' GetTimePeriod, which writes dteStartDate and dteEndDate back onto enFilterData; GetSQL then
''' reads those two fields, so that call must come first. GetTimePeriod uses TotalDays to find the
''' last day of the previous month. Errors in the two main functions go to subGlobalErrorHandler.
''' </summary>
Public Module mFilter

    ''' <summary>
    ''' GetSQL declares a local variable with this same name, so GetSQL returns its result rather
    ''' than storing it in this field.
    ''' </summary>
    Public strSQL As String = ""

    ''' <summary>
    ''' When every filter field is empty, crit stays "" and the function returns "" with no SELECT.
    ''' For example, fKeyword "O'Neil" with fIn 0 and nothing else set gives "SELECT Subject FROM
    ''' FOLDER WHERE Subject LIKE '%O''Neil%'".
    ''' </summary>
    Function GetSQL() As String
        '*****************************************************************************************************************************
        '* Purpose:  If the user enters any Filter Criteria, check which fields were modified and build the SQL statement
        '*****************************************************************************************************************************
10:     Dim strSQL As String = ""
20:     Dim crit As String = ""
30:     Dim primCrit As String = ""

40:     On Error GoTo ErrorHandler

50:     With enFilterData

            'Get Search Within Options -------------------------------------------------------------------------------------------------------------------------------------------------------------------
60:         If .fKeyword <> "" Then
70:             Select Case (.fIn)
                    ' fIn is read as a number: 0 searches Subject, 1 searches Body, and any other
                    ' value searches both, with OR inside parentheses.
                    Case (0) 'Search in the Subject box
80:                     crit = "Subject LIKE '%" & EscapeSqlText(.fKeyword) & "%'"
90:                 Case (1) 'Search in the Body box
100:                    crit = "Body LIKE '%" & EscapeSqlText(.fKeyword) & "%'"
110:                Case Else 'Search Subject and Body boxes
120:                    crit = "(Subject LIKE '%" & EscapeSqlText(.fKeyword) & "%' OR Body LIKE '%" & EscapeSqlText(.fKeyword) & "%')"
130:            End Select
140:        End If

            'Get Filter From -----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
150:        If .fFrom <> "" Then
160:            If crit <> "" Then
170:                crit = crit & " AND (SenderEmailAddress LIKE '%" & EscapeSqlText(.fFrom) & "%' OR SenderName LIKE '%" & EscapeSqlText(.fFrom) & "%')"
180:            Else
190:                crit = "(SenderEmailAddress LIKE '%" & EscapeSqlText(.fFrom) & "%' OR SenderName LIKE '%" & EscapeSqlText(.fFrom) & "%')"
200:            End If
210:        End If

            'Get Filter To -------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
220:        If .fTo <> "" Then
230:            If crit <> "" Then
240:                crit = crit & " AND To LIKE '%" & EscapeSqlText(.fTo) & "%'"
250:            Else
260:                crit = "To LIKE '%" & EscapeSqlText(.fTo) & "%'"
270:            End If
280:        End If

            'Get Filter Time -----------------------------------------------------------------------------------------------------------------------------------------------------------------------------
290:        If (.fTime <> "None") And (.fTimeValue <> "None") Then
300:            GetTimePeriod(.fTimeValue)
310:            Select Case (.fTime)
                    ' The four cases differ only in the column they compare. With "Custom" or
                    ' "On", GetTimePeriod leaves the dates unchanged, so whatever values
                    ' enFilterData already holds are used. An fTime not listed here leaves
                    ' primCrit empty, so no date clause is added.
                    Case ("Received")
320:                    primCrit = "(ReceivedTime >= '" & GetRedemptionFriendlyDate(enFilterData.dteStartDate, True, False, False) & "' AND "
330:                    primCrit = primCrit & "ReceivedTime <= '" & GetRedemptionFriendlyDate(enFilterData.dteEndDate, False, False, False) & "')"
340:                Case ("Sent")
350:                    primCrit = "(SentOn >= '" & GetRedemptionFriendlyDate(enFilterData.dteStartDate, True, False, False) & "' AND "
360:                    primCrit = primCrit & "SentOn <= '" & GetRedemptionFriendlyDate(enFilterData.dteEndDate, False, False, False) & "')"
370:                Case ("Created")
380:                    primCrit = "(CreationTime >= '" & GetRedemptionFriendlyDate(enFilterData.dteStartDate, True, False, False) & "' AND "
390:                    primCrit = primCrit & "CreationTime <= '" & GetRedemptionFriendlyDate(enFilterData.dteEndDate, False, False, False) & "')"
400:                Case ("Modified")
410:                    primCrit = "(LastModificationTime >= '" & GetRedemptionFriendlyDate(enFilterData.dteStartDate, True, False, False) & "' AND "
420:                    primCrit = primCrit & "LastModificationTime <= '" & GetRedemptionFriendlyDate(enFilterData.dteEndDate, False, False, False) & "')"
430:                Case Else
440:                    primCrit = ""
450:            End Select
            End If

460:        If primCrit <> "" Then
470:            If crit <> "" Then
480:                crit = crit & " AND " & primCrit
490:            Else
500:                crit = primCrit
510:            End If
520:        End If
        End With

530:    If crit <> "" Then
540:        crit = " WHERE " & crit
550:        strSQL = "SELECT Subject FROM FOLDER" & crit
560:    End If

570:    GetSQL = strSQL

580:    Exit Function

' The error's description, number and Erl line number are passed on. The function's return value
' was never assigned, so the caller receives Nothing.
ErrorHandler:
600:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmFilters.GetSQL")
    End Function
    ''' <summary>
    ''' Doubles each single quote so that user text stays inside the quoted LIKE literals that
    ''' GetSQL builds.
    ''' </summary>
    Private Function EscapeSqlText(ByVal value As String) As String
        ' Example: "it's" becomes "it''s", which reads back as one apostrophe inside '%it''s%'.
        Return Replace(value, "'", "''")
    End Function
    ''' <summary>
    ''' Sets enFilterData.dteStartDate and dteEndDate for a named period and returns a display label
    ''' such as "Today [date]". GetSQL ignores the label and uses only the dates. Most ends come
    ''' from Now, so they keep the current time of day rather than midnight.
    ''' </summary>
    Private Function GetTimePeriod(TimePeriod As String) As String
10:     On Error GoTo ErrorHandler

20:     Dim tPeriod As String = ""

30:     Select Case TimePeriod
            ' Example for "This Week": on a Wednesday, Weekday with Sunday as the first day
            ' returns 4. The start is Now minus 3 days (Sunday) and the end is Now plus 3 days
            ' (Saturday). "Last Week" moves both dates back 7 days. "Last Month" starts at the 1st
            ' of this month, steps back one month, and ends on the day number that TotalDays
            ' gives.
            Case "Today"
40:             enFilterData.dteStartDate = Now
50:             enFilterData.dteEndDate = Now
60:             tPeriod = TimePeriod & " [" & FormatDateTime(enFilterData.dteStartDate, 2) & "]"
70:         Case "Yesterday"
80:             enFilterData.dteStartDate = DateAdd("d", -1, Now)
90:             enFilterData.dteEndDate = DateAdd("d", -1, Now)
100:            tPeriod = TimePeriod & " [" & FormatDateTime(enFilterData.dteStartDate, 2) & "]"
110:        Case "Last 7 Days"
120:            enFilterData.dteStartDate = DateAdd("d", -7, Now)
130:            enFilterData.dteEndDate = DateAdd("d", -1, Now)
140:            tPeriod = TimePeriod & " [" & FormatDateTime(enFilterData.dteStartDate, 2) & " to " & FormatDateTime(enFilterData.dteEndDate, 2) & "]"
150:        Case "This Week"
160:            enFilterData.dteStartDate = DateAdd("d", -(Weekday(Now, FirstDayOfWeek.Sunday) - 1), Now)
170:            enFilterData.dteEndDate = DateAdd("d", 7 - Weekday(Now, FirstDayOfWeek.Sunday), Now)
180:            tPeriod = TimePeriod & " [" & FormatDateTime(enFilterData.dteStartDate, 2) & " to " & FormatDateTime(enFilterData.dteEndDate, 2) & "]"
190:        Case "Last Week"
200:            enFilterData.dteStartDate = DateAdd("d", -(Weekday(Now, FirstDayOfWeek.Sunday) - 1), Now)
210:            enFilterData.dteEndDate = DateAdd("d", 7 - Weekday(Now, FirstDayOfWeek.Sunday), Now)
220:            enFilterData.dteStartDate = DateAdd("d", -7, enFilterData.dteStartDate)
230:            enFilterData.dteEndDate = DateAdd("d", -7, enFilterData.dteEndDate)
240:            tPeriod = TimePeriod & " [" & FormatDateTime(enFilterData.dteStartDate, 2) & " to " & FormatDateTime(enFilterData.dteEndDate, 2) & "]"
250:        Case "This Month"
260:            enFilterData.dteStartDate = DateSerial(Year(Now), Month(Now), 1)
270:            enFilterData.dteEndDate = Now
280:            tPeriod = TimePeriod & " [" & FormatDateTime(enFilterData.dteStartDate, 2) & " to " & FormatDateTime(enFilterData.dteEndDate, 2) & "]"
290:        Case "Last Month"
300:            enFilterData.dteStartDate = DateSerial(Year(Now), Month(Now), 1)
310:            enFilterData.dteStartDate = DateAdd("m", -1, enFilterData.dteStartDate)
320:            enFilterData.dteEndDate = DateSerial(Year(enFilterData.dteStartDate), Month(enFilterData.dteStartDate), TotalDays(Month(enFilterData.dteStartDate)))
330:            tPeriod = TimePeriod & " [" & FormatDateTime(enFilterData.dteStartDate, 2) & " to " & FormatDateTime(enFilterData.dteEndDate, 2) & "]"
340:        Case "This Year"
350:            enFilterData.dteStartDate = DateSerial(Year(Now), 1, 1)
360:            enFilterData.dteEndDate = Now
370:            tPeriod = TimePeriod & " [" & FormatDateTime(enFilterData.dteStartDate, 2) & " to " & FormatDateTime(enFilterData.dteEndDate, 2) & "]"
380:        Case "Last Year"
390:            enFilterData.dteStartDate = DateSerial(Year(Now) - 1, 1, 1)
400:            enFilterData.dteEndDate = DateSerial(Year(Now) - 1, 12, 31)
410:            tPeriod = TimePeriod & " [" & FormatDateTime(enFilterData.dteStartDate, 2) & " to " & FormatDateTime(enFilterData.dteEndDate, 2) & "]"
420:        Case "Custom"
430:        Case "On"
440:    End Select

450:    GetTimePeriod = tPeriod

460:    Exit Function

' Same reporting path as GetSQL. The label is not returned, but any dates already written to
' enFilterData stay set.
ErrorHandler:
470:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmFilters.GetTimePeriod")
    End Function
    ''' <summary>
    ''' Returns the day count for a month number from 1 to 12. For February, the leap-year test uses
    ''' the year of Now and only checks whether it divides by 4.
    ''' </summary>
    Private Function TotalDays(intMonth As Integer) As Integer
10:     On Error Resume Next
20:     Select Case intMonth
            ' Any other number, including values outside 1 to 12, falls through to the Case Else
            ' branch and gets 30.
            Case 1, 3, 5, 7, 8, 10, 12
30:             TotalDays = 31
40:         Case 2
50:             If Year(Now) Mod 4 = 0 Then
60:                 TotalDays = 29
70:             Else
80:                 TotalDays = 28
90:             End If
100:        Case Else
110:            TotalDays = 30
120:    End Select
        ' Together with On Error Resume Next, clearing here means the caller never sees an error
        ' raised inside this function.
        Call Err.Clear()
    End Function
End Module
