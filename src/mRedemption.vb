' Wraps one shared RDO session plus helpers for reading, deleting and releasing mail items held as
' late-bound COM objects. StartRdoSession creates objRdoSession lazily through RedemptionLoaded,
' sets its AuthKey and caches the local UTC offset in dbOffsetUTCLocalMinutes.
' DeleteItemFromOutlookPermanently needs that session, and GetRedemptionFriendlyDate reads the
' cached offset, so an offset of zero is used until a session has started. subShutdownRdoSession
' releases the session so the next start builds a new one and reads the offset again. COM
' references go back through ReleaseCOM, which clears the caller's variable.
Option Explicit On

Public Module mRedemption
    Public Enum enOutlookCurrentUserInfo
        UserName = 0
        Email = 1
    End Enum
      
    Public Const REDEMPTIONKEY As String = "YOUR_REDEMPTION_AUTH_KEY"
    Public objRdoSessionCollection As New Collection
    
    Public objRdoSession As Object = Nothing
    ''' <summary>
    ''' Created when the module loads; StartRdoSession recreates it if it has been set to Nothing,
    ''' and asks it for each new session.
    ''' </summary>
    Public RedemptionLoaded As New cAMTLibLoader
    Public Bit64Office As Boolean = False
    ''' <summary>
    ''' Of the two bitness flags, only Bit64App is read here, by GetBitness; it stays False, giving
    ''' "32-bit", until other code sets it.
    ''' </summary>
    Public Bit64App As Boolean = False
    ''' <summary>
    ''' Minutes that local time is ahead of UTC, negative west of UTC, captured once per session by
    ''' StartRdoSession and zero before that.
    ''' </summary>
    Public dbOffsetUTCLocalMinutes As Double
    
    Public Function GetBitness() As String
        Dim strBitness As String = ""
        If Bit64App Then
            strBitness = "64-bit"
        Else
            strBitness = "32-bit"
        End If
        GetBitness = strBitness
    End Function
    
    ''' <summary>
    ''' Reopens the given item through the RDO session by its EntryID and its parent's StoreID, then
    ''' deletes that RDO copy. Returns True only when Delete raises no error; a session that cannot
    ''' start, an item without an EntryID or a lookup that finds nothing all give False.
    ''' </summary>
    Public Function DeleteItemFromOutlookPermanently(ouiOutlookItem As Object) As Boolean
        On Error GoTo PROC_ERR
        
        Dim blnRemoved As Boolean = False
        Dim rdoObj As Object = Nothing
        If Not StartRdoSession() Then Exit Function
        Dim strFolderID As String = ""
        Dim strMessageID As String = ""
        ' With Resume Next from here on, a missing EntryID or Parent leaves the string empty
        ' instead of jumping to PROC_ERR.
        On Error Resume Next
        
        strMessageID = ouiOutlookItem.EntryID
        strFolderID = ouiOutlookItem.Parent.StoreID
        
        Err.Clear()
        On Error Resume Next
        
        If strMessageID <> "" Then
            ' The StoreID narrows the lookup to the item's own store; when the parent supplies
            ' none, the EntryID is passed alone.
            If strFolderID <> "" Then
                rdoObj = objRdoSession.GetMessageFromID(strMessageID, strFolderID)
            Else
                rdoObj = objRdoSession.GetMessageFromID(strMessageID)
            End If
        End If
        
        If rdoObj IsNot Nothing Then
            On Error Resume Next
            rdoObj.Delete()
            If Err.Number = 0 Then
                blnRemoved = True
            End If
            Err.Clear()
        End If
        
        ' Runs whether or not the delete worked; ReleaseCOM also forces a garbage collection by
        ' default.
        Call ReleaseCOM(rdoObj)
        rdoObj = Nothing
        
PROC_EXIT:
        DeleteItemFromOutlookPermanently = blnRemoved
        Exit Function
        
PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Redemption.DeleteItemFromOutlookPermanently")
        
        Resume PROC_EXIT
        
    End Function
    
    ''' <summary>
    ''' Creates objRdoSession only on the first call or after subShutdownRdoSession, then reuses it
    ''' and returns True whenever a session exists. The UTC offset is read only when a session is
    ''' created, so a long-lived session keeps the offset it started with.
    ''' </summary>
    Public Function StartRdoSession() As Boolean
        On Error GoTo PROC_ERR

        Dim blnSuccess As Boolean = False
        
        If RedemptionLoaded Is Nothing Then
            RedemptionLoaded = New cAMTLibLoader
        End If

        If objRdoSession Is Nothing Then
            ' Under Resume Next a failing new_RDOSession leaves objRdoSession Nothing, so the
            ' function returns False instead of going through PROC_ERR.
            On Error Resume Next
            objRdoSession = RedemptionLoaded.new_RDOSession()
            If objRdoSession IsNot Nothing Then
                objRdoSession.AuthKey = REDEMPTIONKEY
                dbOffsetUTCLocalMinutes = GetOffsetTimeUTCAndLocal()
                blnSuccess = True
            End If
        Else
            blnSuccess = True
        End If
PROC_EXIT:
        StartRdoSession = blnSuccess
        Exit Function

PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "Helper.StartRdoSession")
        Resume PROC_EXIT
    End Function
    
    ''' <summary>
    ''' Gives the UTC offset in effect now, including any daylight saving, in minutes; e.g.
    ''' UTC+05:30 gives 330 and UTC-05:00 gives -300. On error the result is 0.
    ''' </summary>
    Public Function GetOffsetTimeUTCAndLocal() As Double
        
        On Error GoTo PROC_ERR
        
        Dim TI As TimeSpan
        
        TI = TimeZoneInfo.Local.GetUtcOffset(Now)
        GetOffsetTimeUTCAndLocal = TI.TotalMinutes
        
PROC_EXIT:
        Exit Function

PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "GetOffsetTimeUTCAndLocal")
        Resume PROC_EXIT
    End Function
    
    ''' <summary>
    ''' Clearing objRdoSession makes the next StartRdoSession build a new session and capture the
    ''' offset again; release errors are ignored.
    ''' </summary>
    Public Sub subShutdownRdoSession()
        On Error Resume Next
        Call ReleaseCOM(objRdoSession)
        objRdoSession = Nothing
        Err.Clear()
    End Sub
    
    ''' <summary>
    ''' Report items, whose upper-cased message class contains REPORT.IPM.NOTE, use the plain Body;
    ''' other items prefer HTMLBody and fall back to Body when it is empty. A Nothing item gives an
    ''' empty string, and a property that fails to read leaves strBody unchanged.
    ''' </summary>
    Public Function GetSafeBody(objSafeItem As Object) As String
        On Error GoTo PROC_ERR
    
        Dim strBody As String = ""
        
        On Error Resume Next
        
        If objSafeItem IsNot Nothing Then
            
            If InStr(UCase(objSafeItem.MessageClass), "REPORT.IPM.NOTE") > 0 Then
                strBody = objSafeItem.Body
            Else
                strBody = objSafeItem.HTMLBody
                If strBody = "" Then
                    strBody = objSafeItem.Body
                End If
            End If
        
        End If
        
        Err.Clear()
    
PROC_EXIT:
        GetSafeBody = strBody
        Exit Function
    
PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "getSafeBody")
    
        GetSafeBody = Nothing
        Resume PROC_EXIT
    End Function
    
    ''' <summary>
    ''' blnPlainBody forces the plain Body; otherwise HTMLBody is used, with Body as the fallback
    ''' when empty. Property errors are swallowed, so a failed read returns whatever was read before
    ''' it.
    ''' </summary>
    Public Function GetSafeBodyFromOutlookItem(ouiOutlookItem As Object, Optional blnPlainBody As Boolean = False) As String
        On Error Resume Next
        
        Dim strBody As String = ""
        If Not blnPlainBody Then
            strBody = ouiOutlookItem.HTMLBody
            
            If strBody = "" Then
                strBody = ouiOutlookItem.Body
            End If
        Else
            strBody = ouiOutlookItem.Body
        End If
        Return strBody
        Err.Clear()
    
PROC_EXIT:
        Exit Function
    
PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "GetSafeBodyFromOutlookItem")
        Resume PROC_EXIT
    End Function
    
    ''' <summary>
    ''' Returns the count Marshal.ReleaseComObject reports after the release, or 0 when objCOM is
    ''' Nothing; the caller's variable is set to Nothing through ByRef either way.
    ''' </summary>
    Public Function ReleaseCOMObject(ByRef objCOM As Object) As Integer
        On Error Resume Next
    
        Dim intRC As Integer = Nothing
        If objCOM IsNot Nothing Then
            intRC = System.Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
        End If
        objCOM = Nothing
        Err.Clear()
    
PROC_EXIT:
        ReleaseCOMObject = intRC
        Exit Function
    
PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "OutlookCode.ReleaseCOMObject")
        Resume PROC_EXIT
    End Function
    
    ''' <summary>
    ''' Releases the object, followed by GC.Collect unless blnGCCollect is False, and clears the
    ''' caller's variable. The return value is never assigned, so it is always 0; ReleaseCOMObject
    ''' returns the remaining count.
    ''' </summary>
    Public Function ReleaseCOM(ByRef objCOM As Object, Optional ByVal blnGCCollect As Boolean = True) As Integer
        On Error Resume Next
        
        If Not IsNothing(objCOM) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
            If blnGCCollect Then
                GC.Collect()
            End If
        End If
        objCOM = Nothing
        Err.Clear()
    
PROC_EXIT:
        Exit Function
    
PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "OutlookCode.ReleaseCOM")
        Resume PROC_EXIT
    End Function
    
    ''' <summary>
    ''' The result is a string in year-month-day hour:minute:second form with month, day and time
    ''' zero-padded; on error the function value stays unset and Nothing is returned.
    ''' </summary>
    Public Function GetRedemptionFriendlyDate(ByVal dtDate As Date, ByVal blnStart As Boolean, Optional blnNow As Boolean = False, Optional blnConvertToUTC As Boolean = True) As Object
        ' Returns friendly complete Date
        ' (1) dtDate is the date to convert
        ' (2) blnStart, indicates whether we are converting the start date, if so time will be 00:00:00 else it will be 23:59:00
        ' (3) blnNow, indicates whether now date is being converted. If This parameter is true the time will be exactly the current date and time of the dtDate parameter, otherwise Start and End parameter will apply
        ' (4) blnConvertToUTC, TimeOffset indicates whether the passed time must be considered on the Local Time Zone and therefore converted to or it is already on the UTC Time Zone
        ' Both the incoming dtDate and returned date are using the user's Local Time Zone
        
        Dim strTime As String
        Dim strMonth As String
        Dim strDay As String
        
        On Error GoTo PROC_ERR
        
        If Not blnNow Then
            ' The fixed 00:00:00 and 23:59:00 times apply when conversion is off or the cached
            ' offset is zero, which includes every call made before StartRdoSession has run.
            If Not blnConvertToUTC Or dbOffsetUTCLocalMinutes = 0D Then
                If blnStart Then
                    ' 23-06-2015: Manage Start Date : 
                    strTime = "00:00:00"
                Else
                    ' 23-06-2015: Manage End Date : 
                    strTime = "23:59:00"
                End If
            Else
                Dim intHourOffset As Integer = 0
                Dim intMinuteOffset As Integer = 0
                ' Splits the absolute offset into whole hours and minutes, e.g. 330 gives 5 and
                ' 30; the branches below handle the sign.
                intHourOffset = GetHourPartFromHoursMinutesInteger(Math.Abs(dbOffsetUTCLocalMinutes))
                intMinuteOffset = GetMinutesPartFromHoursMinutesInteger(Math.Abs(dbOffsetUTCLocalMinutes))
                
                Dim strHour As String = ""
                Dim strMinute As String = ""
                
                ' Start date: a positive offset, e.g. 60, gives 23-1 and 59-0, so 22:59:00 on the
                ' previous day; a negative offset, e.g. -300, gives 05:00:00 on the same day.
                If blnStart Then
                    ' 23-06-2015: Manage Start Date : 
                    If dbOffsetUTCLocalMinutes > 0D Then
                        strHour = 23 - intHourOffset
                        strMinute = 59 - intMinuteOffset
                        dtDate = dtDate.AddDays(-1)
                    Else
                        strHour = intHourOffset
                        strMinute = intMinuteOffset
                    End If
                Else
                    ' End date: a positive offset, e.g. 60, gives 22:59:00 on the same day; a
                    ' negative offset, e.g. -300, gives 05:00:00 on the next day.
                    If dbOffsetUTCLocalMinutes > 0D Then
                        strHour = 23 - intHourOffset
                        strMinute = 59 - intMinuteOffset
                    Else
                        strHour = intHourOffset
                        strMinute = intMinuteOffset
                        dtDate = dtDate.AddDays(1)
                    End If
                End If
                
                ' The Integer results were converted to String on assignment, so single digits are
                ' padded here to keep two-digit fields.
                If Len(strHour) = 1 Then strHour = "0" & strHour
                If Len(strMinute) = 1 Then strMinute = "0" & strMinute
            
                strTime = strHour & ":" & strMinute & ":00"
            End If
        Else
            ' In this branch the date's own time is kept to the second; ToUniversalTime treats a
            ' date of unspecified kind as local time.
            If blnConvertToUTC Then
                dtDate = dtDate.ToUniversalTime
            End If
            Dim strHour As String = Hour(dtDate)
            If Len(strHour) = 1 Then strHour = "0" & strHour
            Dim strMinute As String = Minute(dtDate)
            If Len(strMinute) = 1 Then strMinute = "0" & strMinute
            Dim strSecond As String = Second(dtDate)
            If Len(strSecond) = 1 Then strSecond = "0" & strSecond
            
            strTime = strHour & ":" & strMinute & ":" & strSecond
        End If
        ' Month and day are read after any day shift above, so the shifted date is what appears in
        ' the result.
        strMonth = Month(dtDate)
        If Len(strMonth) = 1 Then strMonth = "0" & strMonth
        strDay = DateAndTime.Day(dtDate)
        If Len(strDay) = 1 Then strDay = "0" & strDay
        
        ' Return a String as the 24 hour limit of the US date does not format correctly against the
        ' Windows 8 UI Style date
        GetRedemptionFriendlyDate = Year(dtDate) & "-" & strMonth & "-" & strDay & " " & strTime
        
        Exit Function
        
PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "GetRedemptionFriendlyDate")
        
    End Function
    
    ''' <summary>
    ''' Returns the whole hours in a minute count by rounding minutes/60 to two decimals and cutting
    ''' its text at the current culture's decimal separator; e.g. 330 gives 5.5, cut to "5", so 5.
    ''' When the text has no separator, e.g. 120 gives 2, the whole value is used.
    ''' </summary>
    Public Function GetHourPartFromHoursMinutesInteger(intMinutes As Double) As Integer
        
        On Error GoTo PROC_ERR
        
        Dim intHours As Integer = 0
        Dim strMinutes As String
        Dim blnSuccess As Boolean = False
    
        Dim objUserCultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
    
        ' Get the current thread's numberic decimal separator, e.g. '.' can ','
        Dim strDecimalSeparator As String = objUserCultureInfo.NumberFormat.NumberDecimalSeparator
        If strDecimalSeparator = "" Then strDecimalSeparator = "."
        
        ' FormatNumber's text is parsed back to Double, and InStr below searches that Double's
        ' text form in the current culture.
        Dim dbValue As Double = FormatNumber(intMinutes / 60, 2)
        Dim intPos As Integer = InStr(dbValue, strDecimalSeparator)
            
        If intPos > 0 Then
            strMinutes = Left(dbValue, intPos - 1)
        Else
            strMinutes = dbValue
        End If

        If strMinutes = "" Then
            strMinutes = 0
        End If

        intHours = strMinutes

        blnSuccess = True

PROC_EXIT:
        GetHourPartFromHoursMinutesInteger = intHours
        Exit Function

PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CaseForm.GetHourPartFromHoursMinutesInteger")
        Resume PROC_EXIT
    End Function
    
    ''' <summary>
    ''' Returns the minutes left after whole hours by taking the fractional part of minutes/60,
    ''' rounded to two decimals, and multiplying it by 60; e.g. 330 gives the text ".5" and so 30,
    ''' while 20 gives 0.33, then 19.8, stored as 20.
    ''' </summary>
    Public Function GetMinutesPartFromHoursMinutesInteger(intMinutes As Double) As Integer
        ' Return exact minutes within hour based on % remainder from hours
        On Error GoTo PROC_ERR
        
        Dim intHours As Integer = 0
        Dim strMinutes As String
        Dim blnSuccess As Boolean = False

        Dim objUserCultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

        ' Get the current thread's numberic decimal separator, e.g. '.' can ','
        Dim strDecimalSeparator As String = objUserCultureInfo.NumberFormat.NumberDecimalSeparator
        If strDecimalSeparator = "" Then strDecimalSeparator = "."
        Dim dbValue As Double = FormatNumber(intMinutes / 60, 2)
        Dim intPos As Integer = InStr(dbValue, strDecimalSeparator)
        Dim intReturn As Integer = 0

        Dim lngValue As Long
            
        If intPos > 0 Then
            ' Right keeps the separator character with the digits, so the text parses as a
            ' fraction in the current culture.
            strMinutes = Right(dbValue, Len(dbValue) - intPos + 1)
        Else
            strMinutes = "0"
        End If

        ' Assigning the product to an Integer rounds it to the nearest whole minute.
        intReturn = strMinutes * 60
        intMinutes = intReturn
        
        GetMinutesPartFromHoursMinutesInteger = intMinutes
PROC_EXIT:
        Exit Function

PROC_ERR:
        Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "CaseForm.GetMinutesPartFromHoursMinutesInteger")
        Resume PROC_EXIT
    End Function
End Module
