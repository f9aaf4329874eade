' Stand-in for: Redemption RDOAppointmentItem (a calendar item, or a meeting item, of a MAPI store).
' Hands on to: RDOMail (subject, sender, body, attachments) and the .msg's own MAPI properties as
' MsgReader reads them: Start and End (PidLidAppointmentStartWhole/EndWhole, UTC, given in local
' time), Duration in minutes (PidLidAppointmentDuration, else End - Start), Location, BusyStatus,
' IsRecurring (PidLidRecurring) and RecurrenceState, MeetingStatus (the meeting, received and
' canceled bits of PidLidAppointmentStateFlags, which are Outlook's OlMeetingStatus values),
' RequiredAttendees and OptionalAttendees (PidLidToAttendeesString/CcAttendeesString, else the To
' and Cc recipients), Resources (the Bcc, resource and room recipients), Organizer (the
' sent-representing name, else the sender). Only the members that the program's appointment naming
' fields read are here. SaveAs olHTML's header block: Subject, Location, Start, End, Organizer, attendees,
' Attachments.
Namespace Redemption
    ''' <summary>
    ''' An appointment or meeting item of a stand-in store.
    ''' </summary>
    Public Class RDOAppointmentItem
        Inherits RDOMail

        Friend Sub New(strEntryID As String, strStoreID As String, arrData As Byte(), blnMsg As Boolean, dteTime As Date, objProps As MsgProperties)
            MyBase.New(strEntryID, strStoreID, arrData, blnMsg, dteTime, objProps)
        End Sub

        Public ReadOnly Property Start As Date
            Get
                Return Props.Time("820D")
            End Get
        End Property

        Public ReadOnly Property [End] As Date
            Get
                Return Props.Time("820E")
            End Get
        End Property

        Public ReadOnly Property Duration As Integer
            Get
                If Props.Has("8213") Then Return CInt(Props.Number("8213"))
                If Props.Has("820D") AndAlso Props.Has("820E") Then Return CInt(([End] - Start).TotalMinutes)
                Return 0
            End Get
        End Property

        Public ReadOnly Property Location As String
            Get
                Return Props.Text("8208")
            End Get
        End Property

        Public ReadOnly Property Organizer As String
            Get
                Return If(Props.Text("0042") <> "", Props.Text("0042"), SenderName)
            End Get
        End Property

        Public ReadOnly Property RequiredAttendees As String
            Get
                Return If(Props.Has("823B"), Props.Text("823B"), Props.Recipients(1))
            End Get
        End Property

        Public ReadOnly Property OptionalAttendees As String
            Get
                Return If(Props.Has("823C"), Props.Text("823C"), Props.Recipients(2))
            End Get
        End Property

        Public ReadOnly Property Resources As String
            Get
                Return Props.Recipients(3, 4, 5)
            End Get
        End Property

        Public ReadOnly Property IsRecurring As Boolean
            Get
                Return Props.Flag("8223")
            End Get
        End Property

        ''' <summary>0 not recurring, 1 the series (a store holds no single occurrences).</summary>
        Public ReadOnly Property RecurrenceState As Integer
            Get
                Return If(IsRecurring, 1, 0)
            End Get
        End Property

        ''' <summary>0 free, 1 tentative, 2 busy, 3 out of office, 4 working elsewhere.</summary>
        Public ReadOnly Property BusyStatus As Integer
            Get
                Return CInt(Props.Number("8205"))
            End Get
        End Property

        ''' <summary>0 not a meeting, 1 meeting, 3 received, 5 canceled, 7 received and canceled.</summary>
        Public ReadOnly Property MeetingStatus As Integer
            Get
                Return CInt(Props.Number("8217")) And 7
            End Get
        End Property

        Protected Overrides Function HeaderFields() As String(,)
            Return {{"Subject", Subject}, {"Location", Location}, {"Start", Shown(Start, "F")}, {"End", Shown([End], "F")},
                    {"Organizer", Organizer}, {"Required Attendees", RequiredAttendees}, {"Optional Attendees", OptionalAttendees}}
        End Function
    End Class
End Namespace
