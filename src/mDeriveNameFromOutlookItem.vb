''' <summary>
''' Builds a default document or file name for a late-bound Outlook item by reading up to five named
''' fields and joining their text with separators. GetValueFromItem is the single lookup used for
''' every field: it first tries GetSafeFieldValue, which covers recipient, sender, attendee,
''' task-party and contact e-mail fields, and falls back to GetOutlookValueFromObjectModel for
''' everything else, where dates are formatted with the shared objGlobalSettings.DateFormatToUse.
''' GetDefaultNameForDocument takes its field and separator choices from objGlobalSettings according
''' to the item's MessageClass, while GetBatchDefaultNameForDocument takes them as arguments. The
''' combo loaders fill the pickers with field names these lookups recognise and with separator
''' labels that GetSeparatorSymbol turns back into symbols.
''' </summary>
Public Module mDeriveNameFromOutlookItem
    ''' <summary>
    ''' Returns True only when strFieldName is one of the listed address-type fields and every
    ''' property read for it succeeded; the value comes back through strValue. A False result tells
    ''' GetValueFromItem to try GetOutlookValueFromObjectModel instead, so a field listed here
    ''' always takes this path first.
    ''' </summary>
    Public Function GetSafeFieldValue(objSafeItem As Object, strFieldName As String, ByRef strValue As Object) As Boolean
        ' Resume Next lets a read of a member the late-bound item lacks, or a read through a
        ' Nothing Sender, skip its assignment instead of throwing; the Err.Number test after the
        ' Select then turns such a failure into False.
        On Error Resume Next

        Dim blnSuccess As Boolean

        blnSuccess = False

        Select Case strFieldName
            ' Mail and recipient fields. blnSuccess is set True before the read so that the later
            ' Err.Number test alone decides the outcome.
            Case "ReceivedByName", "SenderEmailAddress", "SenderName", "To", "SentOnBehalfOfName", "ReceivedOnBehalfOfName", "ReplyRecipientNames", "BCC", "CC", "Recipients", "From"
                blnSuccess = True

                If strFieldName = "ReceivedByName" Then
                    strValue = objSafeItem.ReceivedByName
                ElseIf strFieldName = "SenderEmailAddress" Then
                    ' Goes through the Sender object rather than the item's SenderEmailAddress
                    ' property; if Sender cannot be read, the error makes the result False and
                    ' GetValueFromItem then reads SenderEmailAddress through the fallback.
                    strValue = objSafeItem.Sender.SmtpAddress
                ElseIf strFieldName = "SenderName" Then
                    strValue = objSafeItem.SenderName
                ElseIf strFieldName = "To" Then
                    strValue = objSafeItem.To
                ElseIf strFieldName = "SentOnBehalfOfName" Then
                    strValue = objSafeItem.SentOnBehalfOfName
                ElseIf strFieldName = "ReceivedOnBehalfOfName" Then
                    strValue = objSafeItem.ReceivedOnBehalfOfName
                ElseIf strFieldName = "Recipients" Then
                    ' Recipients is accepted but always yields an empty string with success True,
                    ' so no fallback lookup happens for it.
                    strValue = ""
                ElseIf strFieldName = "ReplyRecipientNames" Then
                    strValue = objSafeItem.ReplyRecipientNames
                ElseIf strFieldName = "BCC" Then
                    strValue = objSafeItem.BCC
                ElseIf strFieldName = "CC" Then
                    strValue = objSafeItem.cc
                ElseIf strFieldName = "From" Then
                    ' Combines name and SMTP address as "Name (address)"; for SenderName "Sales"
                    ' and address "x" the value is "Sales (x)". The fallback method has no From
                    ' case, so if this read fails the field ends up empty.
                    strValue = objSafeItem.SenderName & " (" & objSafeItem.Sender.SmtpAddress & ")"

                End If
            ' Meeting and appointment fields, read the same way; on a non-appointment item the
            ' missing member raises and the result becomes False.
            Case "OptionalAttendees", "Organizer", "RequiredAttendees", "Resources", "NetMeetingOrganizerAlias"
                blnSuccess = True
                If strFieldName = "OptionalAttendees" Then
                    strValue = objSafeItem.OptionalAttendees
                ElseIf strFieldName = "Organizer" Then
                    strValue = objSafeItem.Organizer
                ElseIf strFieldName = "RequiredAttendees" Then
                    strValue = objSafeItem.RequiredAttendees
                ElseIf strFieldName = "Resources" Then
                    strValue = objSafeItem.Resources
                ElseIf strFieldName = "NetMeetingOrganizerAlias" Then
                    strValue = objSafeItem.NetMeetingOrganizerAlias
                End If


            ' Task party and status-recipient fields, following the same success-then-check
            ' pattern.
            Case "ContactNames", "Delegator", "Owner", "StatusOnCompletionRecipients", "StatusUpdateRecipients"
                blnSuccess = True
                If strFieldName = "ContactNames" Then
                    strValue = objSafeItem.ContactNames


                ElseIf strFieldName = "Delegator" Then
                    strValue = objSafeItem.Delegator
                ElseIf strFieldName = "Owner" Then
                    strValue = objSafeItem.Owner
                ElseIf strFieldName = "StatusOnCompletionRecipients" Then
                    strValue = objSafeItem.StatusOnCompletionRecipients
                ElseIf strFieldName = "StatusUpdateRecipients" Then
                    strValue = objSafeItem.StatusUpdateRecipients
                End If

            ' Contact e-mail, instant-message and referral fields; all three e-mail slots use the
            ' same property naming pattern with the digit 1, 2 or 3.
            Case "Email1Address", "Email1AddressType", "Email1DisplayName", "Email1EntryID", "Email2Address", "Email2AddressType", "Email2DisplayName", "Email2EntryID", "Email3Address", "Email3AddressType", "Email3DisplayName", "Email3EntryID", "IMAddress", "ReferredBy"
                blnSuccess = True
                If strFieldName = "Email1Address" Then
                    strValue = objSafeItem.Email1Address
                ElseIf strFieldName = "Email1AddressType" Then
                    strValue = objSafeItem.Email1AddressType
                ElseIf strFieldName = "Email1DisplayName" Then
                    strValue = objSafeItem.Email1DisplayName
                ElseIf strFieldName = "Email1EntryID" Then
                    strValue = objSafeItem.Email1EntryID


                ElseIf strFieldName = "Email2Address" Then
                    strValue = objSafeItem.Email2Address
                ElseIf strFieldName = "Email2AddressType" Then
                    strValue = objSafeItem.Email2AddressType
                ElseIf strFieldName = "Email2DisplayName" Then
                    strValue = objSafeItem.Email2DisplayName
                ElseIf strFieldName = "Email2EntryID" Then
                    strValue = objSafeItem.Email2EntryID


                ElseIf strFieldName = "Email3Address" Then
                    strValue = objSafeItem.Email3Address
                ElseIf strFieldName = "Email3AddressType" Then
                    strValue = objSafeItem.Email3AddressType
                ElseIf strFieldName = "Email3DisplayName" Then
                    strValue = objSafeItem.Email3DisplayName
                ElseIf strFieldName = "Email3EntryID" Then
                    strValue = objSafeItem.Email3EntryID


                ElseIf strFieldName = "IMAddress" Then
                    strValue = objSafeItem.IMAddress
                ElseIf strFieldName = "ReferredBy" Then
                    strValue = objSafeItem.ReferredBy
                End If

            ' Any other field name leaves blnSuccess False and clears strValue, which is the
            ' signal for the caller to use the general lookup.
            Case Else
                strValue = ""

        End Select

        ' Any error raised in the branch above overrides the earlier True, so a partial or failed
        ' read is never reported as a success.
        If Err.Number <> 0 Then
            blnSuccess = False
        End If

ExitFunction:
        ' Clears the error swallowed by Resume Next so it does not stay visible in Err for the
        ' caller, which runs under its own error handler.
        Err.Clear()
        GetSafeFieldValue = blnSuccess
        Exit Function

ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "AMTLib.GetSafeFieldValue")
        blnSuccess = False
        GoTo ExitFunction
    End Function
    ''' <summary>
    ''' Reads one named property from a late-bound Outlook item and returns it as an Object: date
    ''' fields come back as a formatted string when a date format is configured, and as a Date
    ''' otherwise. Enum-valued fields go through GetEnumString, booleans and numbers are returned as
    ''' read, and an unknown field name returns vbNullString.
    ''' </summary>
    Public Function GetOutlookValueFromObjectModel(objOutlookItem As Object, strField As String) As Object
        Dim strValue As Object
        Dim dtmDate As Date

        ' These starting values are what the caller sees when nothing overwrites them:
        ' vbNullString for a field name with no Case, and Date.MinValue for a date whose read
        ' fails under Resume Next and is then formatted anyway.
        strValue = vbNullString
        dtmDate = Date.MinValue

        ' Errors from reading a member the item type does not have are swallowed, so a mismatch
        ' between field and item type yields the starting value rather than an exception.
        On Error Resume Next

        Select Case strField
            ' Every date case below follows the same pattern: read into dtmDate, then format with
            ' DateFormatToUse when it is non-empty, otherwise return the Date itself.
            Case "DeferredDeliveryTime"
                'Returns the deferred delivery time of the Item.
                dtmDate = objOutlookItem.DeferredDeliveryTime
                ' An empty DateFormatToUse means no custom format, so the raw Date is returned and
                ' its text form is left to the later string conversion in GetValueFromItem.
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If

            Case "CreationTime"
                'Returns the creation time for the Item.
                dtmDate = objOutlookItem.CreationTime
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If

            ' CurrentTime comes from the clock, not the item, and always uses the short time form,
            ' ignoring DateFormatToUse.
            Case "CurrentTime"
                dtmDate = Now
                strValue = dtmDate.ToShortTimeString
            ' CurrentDateTime also comes from the clock, but unlike CurrentTime it honours
            ' DateFormatToUse.
            Case "CurrentDateTime"
                dtmDate = Now
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If

            Case "DateCompleted"
                dtmDate = objOutlookItem.DateCompleted
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If

            Case "LastModificationTime"
                'Returns the time and date when the Item was last modified
                dtmDate = objOutlookItem.LastModificationTime
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If

            Case "ReceivedTime"
                'Gets the received time for a MailItem. Note that the ReceivedTime property is valid only after the sender sends the item.
                'Items other than mail and posts use their creation time.

                Dim strType As String = UCase(objOutlookItem.MessageClass)

                ' InStr matches a substring of the upper-cased MessageClass, so derived classes
                ' such as "IPM.NOTE.SOMETHING" also count as mail; every other item type takes
                ' CreationTime in place of a received time.
                If InStr(strType, "IPM.NOTE") > 0 Or InStr(strType, "IPM.POST") > 0 Then
                    On Error Resume Next
                    dtmDate = objOutlookItem.ReceivedTime
                    If objGlobalSettings.DateFormatToUse <> "" Then
                        strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                    Else
                        strValue = dtmDate
                    End If
                Else
                    ' Non-mail, non-post items take their creation time here, so the ReceivedTime
                    ' field still yields a date for appointments, tasks and contacts.
                    dtmDate = objOutlookItem.CreationTime
                    If objGlobalSettings.DateFormatToUse <> "" Then
                        strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                    Else
                        strValue = dtmDate
                    End If
                End If
            Case "ReminderTime"
                'Gets the time at which the reminder is cued to fire.
                dtmDate = objOutlookItem.ReminderTime
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If
            Case "ReplyTime"
                'Gets the reply time of the item.
                dtmDate = objOutlookItem.ReplyTime
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If
            Case "Start"
                'Specifies the start time for an item.
                dtmDate = objOutlookItem.Start
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If
            Case "StartDate"
                'Returns or sets the start date for the task as a Date. Read/write.
                dtmDate = objOutlookItem.StartDate
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If

            Case "Birthday"
                'Returns or sets the date for the contact's birthday.
                dtmDate = objOutlookItem.Birthday
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If

            Case "DueDate"
                'Returns or sets the due date for a task.
                dtmDate = objOutlookItem.DueDate
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If
            Case "End"
                'Returns or sets the end date and time for the Appointment. Read/write.
                dtmDate = objOutlookItem.End
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If
            Case "ExpiryTime"
                'Returns or sets the expiration date and time for an item.
                dtmDate = objOutlookItem.ExpiryTime

                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If

            Case "SentOn"
                'Gets the date and time that the item was sent. Read-only.
                'For an item not yet sent, SentOn returns a placeholder date in the year 4501.
                On Error Resume Next
                ' SentOn is the only date case with its own fallback: a failed read is replaced by
                ' the current time instead of leaving Date.MinValue.
                dtmDate = objOutlookItem.SentOn

                If Err.Number Then
                    dtmDate = Now
                End If
                ' Clears the error so the fallback does not leave Err set for the rest of the
                ' method.
                Err.Clear()
                If objGlobalSettings.DateFormatToUse <> "" Then
                    strValue = dtmDate.ToString(objGlobalSettings.DateFormatToUse)
                Else
                    strValue = dtmDate
                End If
            Case "Subject"
                ' An empty subject is replaced by "Untitled" so a name built from the subject is
                ' never left blank by this field.
                strValue = objOutlookItem.Subject
                If strValue = "" Then strValue = "Untitled"
            Case "AlternateRecipientAllowed"
                strValue = objOutlookItem.AlternateRecipientAllowed
            Case "AutoForwarded"
                strValue = objOutlookItem.AutoForwarded
            Case "DeleteAfterSubmit"
                strValue = objOutlookItem.DeleteAfterSubmit
            Case "FlagRequest"
                strValue = objOutlookItem.FlagRequest
            Case "OriginatorDeliveryReportRequested"
                strValue = objOutlookItem.OriginatorDeliveryReportRequested
            Case "ReadReceiptRequested"
                strValue = objOutlookItem.ReadReceiptRequested

            Case "ReceivedByName"
                strValue = objOutlookItem.ReceivedByName
            Case "ReceivedOnBehalfOfName"
                strValue = objOutlookItem.ReceivedOnBehalfOfName
            Case "RecipientReassignmentProhibited"
                strValue = objOutlookItem.RecipientReassignmentProhibited

            Case "ReplyRecipientNames"
                strValue = objOutlookItem.ReplyRecipientNames
            Case "SenderName"
                strValue = objOutlookItem.SenderName
            Case "SenderEmailAddress"
                strValue = objOutlookItem.SenderEmailAddress

            Case "Sent"
                'Indicates whether an item has been sent.
                strValue = objOutlookItem.Sent
            Case "SentOnBehalfOfName"
                'Returns the display name of the intended sender of the item, not the email address.
                strValue = objOutlookItem.SentOnBehalfOfName
            Case "Submitted"
                'Indicates whether the item has been submitted.
                strValue = objOutlookItem.Submitted
            Case "VotingResponse"
                strValue = objOutlookItem.VotingResponse

            Case "AllDayEvent"
                strValue = objOutlookItem.AllDayEvent
            Case "BillingInformation"
                strValue = objOutlookItem.BillingInformation

            Case "BusyStatus"
                ' Enum-valued fields pass the lower-cased field name, here "busystatus", together
                ' with the raw numeric value to GetEnumString; the same call form is used for each
                ' enum field below.
                strValue = GetEnumString(LCase("BusyStatus"), objOutlookItem.BusyStatus)
            Case "Categories"
                strValue = objOutlookItem.Categories

            Case "Companies"
                strValue = objOutlookItem.Companies
            Case "ConversationIndex"
                strValue = objOutlookItem.ConversationIndex
            Case "ConversationTopic"
                strValue = objOutlookItem.ConversationTopic
            Case "Duration"
                strValue = objOutlookItem.Duration
            Case "EntryID"
                strValue = objOutlookItem.EntryID

            Case "Importance"
                strValue = GetEnumString(LCase("Importance"), objOutlookItem.Importance)
            Case "IsRecurring"
                strValue = objOutlookItem.IsRecurring
            Case "RecurrenceState"
                strValue = GetEnumString(LCase("RecurrenceState"), objOutlookItem.RecurrenceState)

            Case "Location"
                strValue = objOutlookItem.Location
            Case "MeetingStatus"
                strValue = GetEnumString(LCase("MeetingStatus"), objOutlookItem.MeetingStatus)
            Case "MeetingWorkspaceURL"
                strValue = objOutlookItem.MeetingWorkspaceURL
            Case "MessageClass"
                strValue = objOutlookItem.MessageClass

            Case "Mileage"
                strValue = objOutlookItem.Mileage
            ' From here on, plain scalar and text properties are copied unchanged; on an item that
            ' lacks the property the starting vbNullString is returned.
            Case "NoAging"
                strValue = objOutlookItem.NoAging
            Case "OptionalAttendees"
                strValue = objOutlookItem.OptionalAttendees
            Case "Organizer"
                strValue = objOutlookItem.Organizer


            Case "ReminderMinutesBeforeStart"
                strValue = objOutlookItem.ReminderMinutesBeforeStart
            Case "ReminderOverrideDefault"
                strValue = objOutlookItem.ReminderOverrideDefault
            Case "ReminderPlaySound"
                strValue = objOutlookItem.ReminderPlaySound
            Case "ReminderSet"
                strValue = objOutlookItem.ReminderSet
            Case "ReminderSoundFile"
                strValue = objOutlookItem.ReminderSoundFile

            Case "RequiredAttendees"
                strValue = objOutlookItem.RequiredAttendees
            Case "Resources"
                strValue = objOutlookItem.Resources

            Case "ResponseRequested"
                strValue = objOutlookItem.ResponseRequested
            Case "ResponseStatus"
                'Returns or sets the current response status of the recipient. Read/write.
                strValue = GetEnumString(LCase("ResponseStatus"), objOutlookItem.ResponseStatus)
            Case "Sensitivity"
                'Returns or sets a value indicating the sensitivity level for an item. Read/write OlSensitivity.
                'Indicates the sensitivity level of the item. Possible values are:
                'olPrivate The item has been marked as Private.
                'olNormal The item has been marked as Normal.
                'olConfidential The item has been marked as Confidential.
                strValue = GetEnumString(LCase("Sensitivity"), objOutlookItem.Sensitivity)
            Case "Size"
                '       Returns an integer representing the size in bytes of an Item.  Read-only.
                strValue = objOutlookItem.Size
            Case "UnRead"
                'Indicates whether the item has not been opened (read).
                strValue = objOutlookItem.UnRead
            Case "ActualWork"
                strValue = objOutlookItem.ActualWork

            Case "CardData"
                strValue = objOutlookItem.CardData

            Case "Complete"
                'Returns or sets a Boolean value indicating that the task is marked complete. Read/write.
                strValue = objOutlookItem.Complete

            Case "ContactNames"
                strValue = objOutlookItem.ContactNames
            Case "DelegationState"

                strValue = GetEnumString(LCase("DelegationState"), objOutlookItem.DelegationState)
            Case "Delegator"
                strValue = objOutlookItem.Delegator

            Case "Ordinal"
                strValue = objOutlookItem.Ordinal
            Case "Owner"
                strValue = objOutlookItem.Owner

            Case "Ownership"
                strValue = GetEnumString(LCase("Ownership"), objOutlookItem.Ownership)
            Case "PercentComplete"
                strValue = objOutlookItem.PercentComplete
            Case "ResponseState"
                strValue = objOutlookItem.ResponseState

            Case "Role"
                strValue = objOutlookItem.Role

            Case "SchedulePlusPriority"
                'Returns or sets a string value that specifies the Microsoft Schedule+ priority for a task or other item. Read/write. String.
                strValue = objOutlookItem.SchedulePlusPriority

            Case "Status"
                ' Status uses the same GetEnumString lookup, keyed by "status".
                strValue = GetEnumString(LCase("Status"), objOutlookItem.Status)
            Case "StatusOnCompletionRecipients"
                strValue = objOutlookItem.StatusOnCompletionRecipients
            Case "StatusUpdateRecipients"

                strValue = objOutlookItem.StatusUpdateRecipients
            Case "TeamTask"
                strValue = objOutlookItem.TeamTask
            Case "TotalWork"
                strValue = objOutlookItem.TotalWork
            Case "AssistantName"
                strValue = objOutlookItem.AssistantName
            Case "AssistantTelephoneNumber"
                strValue = objOutlookItem.AssistantTelephoneNumber
            Case "Business2TelephoneNumber"
                strValue = objOutlookItem.Business2TelephoneNumber
            Case "BusinessAddress"
                strValue = objOutlookItem.BusinessAddress
            Case "BusinessAddressCity"

                strValue = objOutlookItem.BusinessAddressCity
            Case "BusinessAddressCountry"
                strValue = objOutlookItem.BusinessAddressCountry
            Case "BusinessAddressPostalCode"
                strValue = objOutlookItem.BusinessAddressPostalCode
            Case "BusinessAddressPostOfficeBox"
                strValue = objOutlookItem.BusinessAddressPostOfficeBox
            Case "BusinessAddressState"
                strValue = objOutlookItem.BusinessAddressState
            Case "BusinessAddressStreet"

                strValue = objOutlookItem.BusinessAddressStreet
            Case "BusinessFaxNumber"
                strValue = objOutlookItem.BusinessFaxNumber
            Case "BusinessHomePage"
                strValue = objOutlookItem.BusinessHomePage
            Case "BusinessTelephoneNumber"
                strValue = objOutlookItem.BusinessTelephoneNumber
            Case "CallbackTelephoneNumber"

                strValue = objOutlookItem.CallbackTelephoneNumber
            Case "CarTelephoneNumber"
                strValue = objOutlookItem.CarTelephoneNumber
            Case "Children"
                strValue = objOutlookItem.Children
            Case "CompanyMainTelephoneNumber"
                strValue = objOutlookItem.CompanyMainTelephoneNumber
            Case "CompanyName"
                strValue = objOutlookItem.CompanyName

            Case "ComputerNetworkName"
                strValue = objOutlookItem.ComputerNetworkName
            Case "CustomerID"
                strValue = objOutlookItem.CustomerID
            Case "Department"
                strValue = objOutlookItem.Department
            Case "FileAs"
                strValue = objOutlookItem.FileAs
            Case "FirstName"

                strValue = objOutlookItem.FirstName
            Case "FTPSite"
                strValue = objOutlookItem.FTPSite
            Case "FullName"
                strValue = objOutlookItem.FullName
            ' Contact fields follow; they are read only when the item actually has them, as with
            ' the other item-specific groups.
            Case "Gender"
                ' As Integer:
                ' olUnspecified 0 (default) The sex of the contact is unspecified.
                ' olFemale 1 The contact is female.
                ' olMale 2 The contact is male.
                strValue = GetEnumString(LCase("Gender"), objOutlookItem.Gender)
            Case "GovernmentIDNumber"
                strValue = objOutlookItem.GovernmentIDNumber

            Case "HasPicture"
                strValue = objOutlookItem.HasPicture
            Case "Hobby"
                strValue = objOutlookItem.Hobby
            Case "Home2TelephoneNumber"

                strValue = objOutlookItem.Home2TelephoneNumber
            Case "HomeAddress"
                strValue = objOutlookItem.HomeAddress
            Case "HomeAddressCity"
                strValue = objOutlookItem.HomeAddressCity
            Case "HomeAddressCountry"

                strValue = objOutlookItem.HomeAddressCountry
            Case "HomeAddressPostOfficeBox"
                strValue = objOutlookItem.HomeAddressPostOfficeBox
            Case "HomeAddressState"
                strValue = objOutlookItem.HomeAddressState
            Case "HomeAddressStreet"
                strValue = objOutlookItem.HomeAddressStreet
            Case "HomeFaxNumber"

                strValue = objOutlookItem.HomeFaxNumber
            Case "HomeTelephoneNumber"
                strValue = objOutlookItem.HomeTelephoneNumber
            Case "IMAddress"
                strValue = objOutlookItem.IMAddress
            Case "Initials"
                strValue = objOutlookItem.Initials

            Case "InternetFreeBusyAddress"
                strValue = objOutlookItem.InternetFreeBusyAddress
            Case "ISDNNumber"
                strValue = objOutlookItem.ISDNNumber
            Case "JobTitle"
                strValue = objOutlookItem.JobTitle
            Case "Journal"

                strValue = objOutlookItem.Journal
            Case "Language"
                strValue = objOutlookItem.Language
            Case "LastName"
                strValue = objOutlookItem.LastName
            Case "MailingAddress"
                strValue = objOutlookItem.MailingAddress
            Case "MailingAddressCity"

                strValue = objOutlookItem.MailingAddressCity
            Case "MailingAddressCountry"
                strValue = objOutlookItem.MailingAddressCountry
            Case "MailingAddressPostalCode"
                strValue = objOutlookItem.MailingAddressPostalCode
            Case "MailingAddressPostOfficeBox"

                strValue = objOutlookItem.MailingAddressPostOfficeBox
            Case "MailingAddressState"
                strValue = objOutlookItem.MailingAddressState
            Case "MailingAddressStreet"
                strValue = objOutlookItem.MailingAddressStreet
            Case "ManagerName"
                strValue = objOutlookItem.ManagerName

            Case "MiddleName"
                strValue = objOutlookItem.MiddleName
            Case "MobileTelephoneNumber"
                strValue = objOutlookItem.MobileTelephoneNumber
            Case "NetMeetingServer"
                strValue = objOutlookItem.NetMeetingServer

            Case "NickName"
                strValue = objOutlookItem.NickName
            Case "OfficeLocation"
                strValue = objOutlookItem.OfficeLocation
            Case "OrganizationalIDNumber"
                strValue = objOutlookItem.OrganizationalIDNumber

            Case "OtherAddress"
                strValue = objOutlookItem.OtherAddress
            Case "OtherAddressCity"
                strValue = objOutlookItem.OtherAddressCity
            Case "OtherAddressCountry"
                strValue = objOutlookItem.OtherAddressCountry

            Case "OtherAddressPostalCode"
                strValue = objOutlookItem.OtherAddressPostalCode
            Case "OtherAddressState"
                strValue = objOutlookItem.OtherAddressState
            Case "OtherAddressStreet"
                strValue = objOutlookItem.OtherAddressStreet

            Case "OtherFaxNumber"
                strValue = objOutlookItem.OtherFaxNumber
            Case "OtherTelephoneNumber"

                strValue = objOutlookItem.OtherTelephoneNumber
            Case "PagerNumber"
                strValue = objOutlookItem.PagerNumber
            Case "PersonalHomePage"
                strValue = objOutlookItem.PersonalHomePage
            Case "PrimaryTelephoneNumber"

                strValue = objOutlookItem.PrimaryTelephoneNumber
            Case "Profession"
                strValue = objOutlookItem.Profession
            Case "RadioTelephoneNumber"
                strValue = objOutlookItem.RadioTelephoneNumber
            Case "ReferredBy"
                strValue = objOutlookItem.ReferredBy
            ' The numeric mailing-address selector is turned into text through GetEnumString
            ' rather than returned as a number.
            Case "SelectedMailingAddress"
                ' olNone 0 No mailing address designed
                ' olHome 2 The Home address is designated as the mailing address.
                ' olBusiness 3 The Business address is designated as the mailing address.
                ' olOther 4 The Other address is designated as the mailing address.
                strValue = GetEnumString(LCase("SelectedMailingAddress"), objOutlookItem.SelectedMailingAddress)
            Case "Spouse"
                strValue = objOutlookItem.Spouse
            Case "Suffix"
                strValue = objOutlookItem.Suffix

            Case "TelexNumber"
                strValue = objOutlookItem.TelexNumber
            Case "Title"
                strValue = objOutlookItem.Title
            Case "TTYTDDTelephoneNumber"
                strValue = objOutlookItem.TTYTDDTelephoneNumber

            Case "User1"
                strValue = objOutlookItem.User1
            Case "User2"

                strValue = objOutlookItem.User2
            Case "User3"
                strValue = objOutlookItem.User3
            Case "User4"
                strValue = objOutlookItem.User4
            Case "WebPage"
                strValue = objOutlookItem.WebPage

            Case "YomiCompanyName"
                strValue = objOutlookItem.YomiCompanyName
            Case "YomiFirstName"
                strValue = objOutlookItem.YomiFirstName
            Case "YomiLastName"
                strValue = objOutlookItem.YomiLastName
        End Select

        ' Clears any error left by the Resume Next reads so a failed lookup is silent and only the
        ' starting value shows it.
        Err.Clear()
        GetOutlookValueFromObjectModel = strValue


ExitFunction:
        Exit Function

ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOffice.GetValueFromRdoItem")
        GoTo ExitFunction

    End Function

    ''' <summary>
    ''' Returns one field of an item as text. It is the lookup used by both name builders, so every
    ''' field name offered in the combo boxes must be handled by one of the two lookup methods
    ''' called here.
    ''' </summary>
    Public Function GetValueFromItem(ouiItem As Object, strField As String) As String
        On Error GoTo ErrorHandler

        Dim retVal As String = ""

        ' A Nothing item leaves the function without assigning it, so the String result is Nothing
        ' rather than an empty string.
        If (ouiItem Is Nothing = True) Then
            Exit Function
        End If


        'Important branch
        If GetSafeFieldValue(ouiItem, strField, retVal) = False Then
            retVal = GetOutlookValueFromObjectModel(ouiItem, strField)
        End If

        ' The raw value, which may be a Date, Boolean, number or Nothing, is passed through fNZ
        ' with VariantType.Char before being returned as the String result.
        GetValueFromItem = fNZ(retVal, VariantType.Char)

ExitFunction:
        Exit Function

ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOffice.GetValueFromItem")
        GoTo ExitFunction


    End Function

    '- CR2365 - Added to extract the default name which is need to be shown in GUI.
    Public Function GetDefaultNameForDocument(ouiItem As Object) As String
        ' Builds the default name for an item from the per-type field and separator settings. It
        ' creates and reads the shared settings object if none exists yet, and that object is what
        ' the later date formatting depends on. The result is five values joined by four
        ' separators and passed through GetValidWindowsFileName.
        On Error GoTo ErrorHandler

        Dim strReturn As String = ""
        Dim strFirstField As String = ""
        Dim strSecondField As String = ""
        Dim strThirdField As String = ""
        Dim strFourthField As String = ""
        Dim strFifthField As String = ""
        Dim strFirstValue As String = ""
        Dim strSecondValue As String = ""
        Dim strThirdValue As String = ""
        Dim strFourthValue As String = ""
        Dim strFifthValue As String = ""
        Dim strSep As String = ""
        Dim strSep2 As String = ""
        Dim strSep3 As String = ""
        Dim strSep4 As String = ""
        Dim strItemType As String = ""

        ' The settings are created lazily and stored in the shared objGlobalSettings, so later
        ' calls, and the date formatting inside GetOutlookValueFromObjectModel, reuse this same
        ' instance.
        If objGlobalSettings Is Nothing = True Then
            objGlobalSettings = New cSettings
            objGlobalSettings.ReadSettings()
        End If


        ' Reading MessageClass needs a live item; a failure jumps to ErrorHandler and the function
        ' returns Nothing.
        strItemType = UCase(ouiItem.MessageClass)

        ' Appointment, schedule and meeting classes all use the appointment settings; the checks
        ' are substring matches on the upper-cased class.
        If InStr(strItemType, "IPM.APPOINTMENT") > 0 Or InStr(strItemType, "IPM.SCHEDULE") > 0 Or InStr(strItemType, "IPM.MEETING") > 0 Then 'Calendar
            strFirstField = objGlobalSettings.strDefaultNameAppointment1
            strSecondField = objGlobalSettings.strDefaultNameAppointment2
            strThirdField = objGlobalSettings.strDefaultNameAppointment3
            strFourthField = objGlobalSettings.strDefaultNameAppointment4
            strFifthField = objGlobalSettings.strDefaultNameAppointment5
            strSep = objGlobalSettings.strDefaultNameSeparatorAppointment
            strSep2 = objGlobalSettings.strDefaultNameSeparatorAppointment2
            strSep3 = objGlobalSettings.strDefaultNameSeparatorAppointment3
            strSep4 = objGlobalSettings.strDefaultNameSeparatorAppointment4
        Else
            ' Only task classes get the task settings; every other class, including contacts and
            ' posts, falls through to the mail settings.
            If InStr(strItemType, "IPM.TASK") > 0 Then 'Task
                strFirstField = objGlobalSettings.strDefaultNameTask1
                strSecondField = objGlobalSettings.strDefaultNameTask2
                strThirdField = objGlobalSettings.strDefaultNameTask3
                strFourthField = objGlobalSettings.strDefaultNameTask4
                strFifthField = objGlobalSettings.strDefaultNameTask5
                strSep = objGlobalSettings.strDefaultNameSeparatorTask
                strSep2 = objGlobalSettings.strDefaultNameSeparatorTask2
                strSep3 = objGlobalSettings.strDefaultNameSeparatorTask3
                strSep4 = objGlobalSettings.strDefaultNameSeparatorTask4
            Else 'Mail
                strFirstField = objGlobalSettings.strDefaultNameMail1
                strSecondField = objGlobalSettings.strDefaultNameMail2
                strThirdField = objGlobalSettings.strDefaultNameMail3
                strFourthField = objGlobalSettings.strDefaultNameMail4
                strFifthField = objGlobalSettings.strDefaultNameMail5
                strSep = objGlobalSettings.strDefaultNameSeparatorMail
                strSep2 = objGlobalSettings.strDefaultNameSeparatorMail2
                strSep3 = objGlobalSettings.strDefaultNameSeparatorMail3
                strSep4 = objGlobalSettings.strDefaultNameSeparatorMail4
            End If
        End If

        '- If no first field is set, default to the subject, followed by the received time when no second field is set.
        If strFirstField = "" Then
            ' The second field gets ReceivedTime only when the first field was also unset; a
            ' configured second field with an empty first field keeps its own setting.
            strFirstField = "Subject"
            If strSecondField = "" Then
                strSecondField = "ReceivedTime"
            End If
        End If

        ' All five lookups run even for empty field names. Those return empty values, but their
        ' separators are still added below.
        strFirstValue = GetValueFromItem(ouiItem, strFirstField)
        strSecondValue = GetValueFromItem(ouiItem, strSecondField)
        strThirdValue = GetValueFromItem(ouiItem, strThirdField)
        strFourthValue = GetValueFromItem(ouiItem, strFourthField)
        strFifthValue = GetValueFromItem(ouiItem, strFifthField)

        ' The settings hold separator labels such as "Under Score (_)", which are turned into the
        ' actual symbols here; unrecognised labels become empty.
        strSep = GetSeparatorSymbol(strSep)
        strSep2 = GetSeparatorSymbol(strSep2)
        strSep3 = GetSeparatorSymbol(strSep3)
        strSep4 = GetSeparatorSymbol(strSep4)

        ' Separators are added between every slot regardless of whether a value is empty. With
        ' Subject "Report", ReceivedTime "T", three unset fields and four underscore separators,
        ' the text is "Report_T___".
        strReturn = strFirstValue & strSep & strSecondValue & strSep2 & strThirdValue & strSep3 & strFourthValue & strSep4 & strFifthValue

        ' The joined text is passed to GetValidWindowsFileName, and its result is what this
        ' function returns.
        GetDefaultNameForDocument = GetValidWindowsFileName(strReturn)

ExitFunction:
        Exit Function

ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOffice.GetDefaultNameForDocument")
        GoTo ExitFunction

    End Function


    'If the naming for batch items is modified, please modify GetDefaultNameForDocument accordingly.
    'The two functions are similar and differ only in where the field names come from.
    Public Function GetBatchDefaultNameForDocument(ouiItem As Object, Optional strFieldName1 As String = "", Optional strFieldName2 As String = "", Optional strFieldName3 As String = "", Optional strFieldName4 As String = "", Optional strFieldName5 As String = "", Optional strSep As String = "", Optional strSep2 As String = "", Optional strSep3 As String = "", Optional strSep4 As String = "") As String
        ' The caller supplies the field names and separator labels. Unlike
        ' GetDefaultNameForDocument, this function never reads MessageClass, never substitutes
        ' Subject or ReceivedTime for missing fields, and never creates objGlobalSettings, so it
        ' relies on that object already existing for date formatting.
        On Error GoTo ErrorHandler

        Dim strReturn As String = ""
        Dim strFirstValue As String = ""
        Dim strSecondValue As String = ""
        Dim strThirdValue As String = ""
        Dim strFourthValue As String = ""
        Dim strFifthValue As String = ""

        ' Separator arguments are labels, not symbols; the default "" and any unrecognised label
        ' both map to no separator.
        strSep = GetSeparatorSymbol(strSep)
        strSep2 = GetSeparatorSymbol(strSep2)
        strSep3 = GetSeparatorSymbol(strSep3)
        strSep4 = GetSeparatorSymbol(strSep4)

        ' An empty field name skips the lookup and leaves the value as "", which matches what a
        ' lookup of "" would contribute to the name.
        If strFieldName1 <> "" Then
            strFirstValue = GetValueFromItem(ouiItem, strFieldName1)
        End If

        If strFieldName2 <> "" Then
            strSecondValue = GetValueFromItem(ouiItem, strFieldName2)
        End If

        If strFieldName3 <> "" Then
            strThirdValue = GetValueFromItem(ouiItem, strFieldName3)
        End If

        If strFieldName4 <> "" Then
            strFourthValue = GetValueFromItem(ouiItem, strFieldName4)
        End If

        If strFieldName5 <> "" Then
            strFifthValue = GetValueFromItem(ouiItem, strFieldName5)
        End If

        '-These are the default names..
        strReturn = strFirstValue & strSep & strSecondValue & strSep2 & strThirdValue & strSep3 & strFourthValue & strSep4 & (strFifthValue)

        ' As in GetDefaultNameForDocument, all four separators are always inserted, so empty
        ' middle or trailing fields still leave their separators in the name before it is passed
        ' to GetValidWindowsFileName.
        GetBatchDefaultNameForDocument = GetValidWindowsFileName(strReturn)

ExitFunction:
        Exit Function

ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "MSOffice.GetBatchDefaultNameForDocument")
        GoTo ExitFunction

    End Function

    ''' <summary>
    ''' Fills a picker with the mail field names. Each entry must match a Case in GetSafeFieldValue
    ''' or GetOutlookValueFromObjectModel exactly, because the selected text is passed on as the
    ''' field name.
    ''' </summary>
    Public Sub LoadComboMailFields(cbo As ComboBox)
        On Error Resume Next

        With cbo
            .Enabled = True
            .Items.Clear()

            .Items.Add("Subject")
            ' From is handled only by GetSafeFieldValue, which builds "Name (address)"; there is
            ' no fallback case for it.
            .Items.Add("From")
            .Items.Add("SenderName")
            .Items.Add("SenderEmailAddress")
            .Items.Add("SentOn")
            .Items.Add("ReceivedByName")
            .Items.Add("ReceivedTime")
            .Items.Add("CC")
            .Items.Add("BCC")
            .Items.Add("Categories")
            .Items.Add("Companies")
            .Items.Add("CreationTime")
            .Items.Add("LastModificationTime")
            .Items.Add("Mileage")
            .Items.Add("Size")
            .Items.Add("To")
            .Items.Add("CurrentTime")
            .Items.Add("CurrentDateTime")
            ' The empty entry lets the user pick no field for a slot, which makes that slot's
            ' value empty in the built name.
            .Items.Add("")

        End With
        Err.Clear()
    End Sub


    ''' <summary>
    ''' Attachment naming offers only the date fields and Size; the trailing empty entry again means
    ''' no field.
    ''' </summary>
    Public Sub LoadComboAttachmentFields(cbo As ComboBox)
        On Error Resume Next

        With cbo
            .Enabled = True
            .Items.Clear()

            .Items.Add("ReceivedTime")

            .Items.Add("CreationTime")
            .Items.Add("LastModificationTime")

            .Items.Add("Size")
            .Items.Add("")
        End With
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Fills a picker with appointment field names, each of which must match a lookup Case exactly.
    ''' </summary>
    Public Sub LoadComboAppointmentFields(cbo As ComboBox)
        On Error Resume Next

        With cbo
            .Enabled = True
            .Items.Clear()

            .Items.Add("BillingInformation")
            .Items.Add("BusyStatus")
            .Items.Add("Categories")
            .Items.Add("Companies")
            .Items.Add("CreationTime")
            .Items.Add("Duration")
            .Items.Add("End")
            .Items.Add("Importance")
            .Items.Add("IsRecurring")
            .Items.Add("LastModificationTime")
            .Items.Add("Location")
            .Items.Add("MeetingStatus")
            .Items.Add("Mileage")
            .Items.Add("Organizer")
            .Items.Add("OptionalAttendees")
            ' Recipients is accepted by GetSafeFieldValue but always returns an empty string.
            .Items.Add("Recipients")
            .Items.Add("RecurrenceState")
            .Items.Add("RequiredAttendees")
            .Items.Add("Resources")
            .Items.Add("Size")
            .Items.Add("Start")
            .Items.Add("Subject")
            .Items.Add("CurrentTime")
            .Items.Add("CurrentDateTime")
            .Items.Add("")
        End With
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Fills a picker with task field names; enum-valued ones such as DelegationState, Ownership
    ''' and Status come back as GetEnumString text.
    ''' </summary>
    Public Sub LoadComboTaskFields(cbo As ComboBox)
        On Error Resume Next

        With cbo
            .Enabled = True
            .Items.Clear()

            .Items.Add("ActualWork")
            .Items.Add("BillingInformation")
            .Items.Add("Categories")
            .Items.Add("Companies")
            .Items.Add("Complete")

            .Items.Add("ContactNames")
            .Items.Add("CreationTime")

            .Items.Add("DateCompleted")
            .Items.Add("DelegationState")
            .Items.Add("Delegator")
            .Items.Add("DueDate")
            .Items.Add("Importance")
            .Items.Add("IsRecurring")
            .Items.Add("LastModificationTime")
            .Items.Add("Mileage")
            .Items.Add("Owner")
            .Items.Add("Ownership")
            .Items.Add("PercentComplete")
            .Items.Add("ResponseState")
            .Items.Add("Role")
            .Items.Add("Size")
            .Items.Add("StartDate")
            .Items.Add("Status")
            .Items.Add("Subject")
            .Items.Add("TeamTask")

            .Items.Add("TotalWork")
            .Items.Add("CurrentTime")
            .Items.Add("CurrentDateTime")
            .Items.Add("")
        End With
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Loads the separator labels. GetSeparatorSymbol matches these exact strings, spelling
    ''' included, so changing any label here without changing it there makes that choice produce no
    ''' separator.
    ''' </summary>
    Public Sub LoadComboSeparator(cbo As ComboBox)
        On Error Resume Next

        With cbo
            .Enabled = True
            .Items.Clear()

            .Items.Add("Under Score (_)")
            .Items.Add("Hypen (-)")
            .Items.Add("Full Stop (.)")
            .Items.Add("White Space ( )")
            .Items.Add("None")
        End With

    End Sub

    ''' <summary>
    ''' Offers raw separator strings rather than labels, including forms with "zz" around the
    ''' symbol, plus "None".
    ''' </summary>
    Public Sub LoadComboSeparatorAttachment(cbo As ComboBox)
        On Error Resume Next

        With cbo
            .Enabled = True
            .Items.Clear()

            .Items.Add("_")
            .Items.Add("-")
            .Items.Add(".")
            .Items.Add(" ")
            .Items.Add("_zz_")
            .Items.Add("-zz-")
            .Items.Add(".zz.")
            .Items.Add(" zz ")
            .Items.Add("None")
        End With

    End Sub

    ''' <summary>
    ''' Maps one of the LoadComboSeparator labels to its symbol. Only those five labels are
    ''' recognised; any other input, including "" and raw symbols, gives "".
    ''' </summary>
    Public Function GetSeparatorSymbol(strSeparatorName As String) As String
        Dim retVal As String = ""

        Select Case strSeparatorName
            Case "Under Score (_)"
                retVal = "_"
            Case "Hypen (-)"
                retVal = "-"
            Case "Full Stop (.)"
                retVal = "."
            Case "White Space ( )"
                retVal = " "
            ' "None" maps to the same empty string as an unknown label, so both leave adjacent
            ' values directly joined.
            Case "None"
                retVal = ""
        End Select

        GetSeparatorSymbol = retVal
    End Function

End Module
