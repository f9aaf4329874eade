' Stand-in for: Redemption RDOTaskItem (a task of a MAPI store).
' Hands on to: RDOMail (subject, sender, body, attachments) and the .msg's own MAPI properties as
' MsgReader reads them (MS-OXOTASK named properties): StartDate, DueDate and DateCompleted (held as
' local time, given as they are), Complete, Status (OlTaskStatus), Owner, ActualWork and TotalWork
' (minutes), PercentComplete, IsRecurring (PidLidTaskFRecurring, else PidLidRecurring), Role,
' TeamTask, Delegator (PidLidTaskAssigner), DelegationState and ResponseState (both
' PidLidTaskAcceptanceState), Ownership, ContactNames (PidLidContacts). Only the members that the
' program's task naming fields read are here. SaveAs olHTML's header block: Subject, Start date, Due
' date, Status, % Complete, Owner, Attachments.
Namespace Redemption
    ''' <summary>
    ''' A task of a stand-in store.
    ''' </summary>
    Public Class RDOTaskItem
        Inherits RDOMail

        Friend Sub New(strEntryID As String, strStoreID As String, arrData As Byte(), blnMsg As Boolean, dteTime As Date, objProps As MsgProperties)
            MyBase.New(strEntryID, strStoreID, arrData, blnMsg, dteTime, objProps)
        End Sub

        Public ReadOnly Property StartDate As Date
            Get
                Return Props.LocalTime("8104")
            End Get
        End Property

        Public ReadOnly Property DueDate As Date
            Get
                Return Props.LocalTime("8105")
            End Get
        End Property

        Public ReadOnly Property DateCompleted As Date
            Get
                Return Props.LocalTime("810F")
            End Get
        End Property

        Public ReadOnly Property Complete As Boolean
            Get
                Return Props.Flag("811C")
            End Get
        End Property

        ''' <summary>0 not started, 1 in progress, 2 completed, 3 waiting, 4 deferred.</summary>
        Public ReadOnly Property Status As Integer
            Get
                Return CInt(Props.Number("8101"))
            End Get
        End Property

        ''' <summary>PidLidPercentComplete (0 to 1) as 0 to 100.</summary>
        Public ReadOnly Property PercentComplete As Integer
            Get
                Return CInt(Props.Number("8102") * 100)
            End Get
        End Property

        ''' <summary>0 simple, 1 assigned, 2 accepted, 3 declined: the acceptance state.</summary>
        Public ReadOnly Property ResponseState As Integer
            Get
                Return DelegationState
            End Get
        End Property

        Public ReadOnly Property Owner As String
            Get
                Return Props.Text("811F")
            End Get
        End Property

        Public ReadOnly Property ActualWork As Integer
            Get
                Return CInt(Props.Number("8110"))
            End Get
        End Property

        Public ReadOnly Property TotalWork As Integer
            Get
                Return CInt(Props.Number("8111"))
            End Get
        End Property

        Public ReadOnly Property IsRecurring As Boolean
            Get
                Return If(Props.Has("8126"), Props.Flag("8126"), Props.Flag("8223"))
            End Get
        End Property

        Public ReadOnly Property Role As String
            Get
                Return Props.Text("8127")
            End Get
        End Property

        Public ReadOnly Property TeamTask As Boolean
            Get
                Return Props.Flag("8103")
            End Get
        End Property

        Public ReadOnly Property Delegator As String
            Get
                Return Props.Text("8121")
            End Get
        End Property

        ''' <summary>0 not delegated, 1 unknown, 2 accepted, 3 declined.</summary>
        Public ReadOnly Property DelegationState As Integer
            Get
                Return CInt(Props.Number("812A"))
            End Get
        End Property

        ''' <summary>0 new, 1 delegated, 2 own.</summary>
        Public ReadOnly Property Ownership As Integer
            Get
                Return CInt(Props.Number("8129"))
            End Get
        End Property

        Public ReadOnly Property ContactNames As String
            Get
                Return Props.Text("853A")
            End Get
        End Property

        Protected Overrides Function HeaderFields() As String(,)
            Dim arrStatus = {"Not Started", "In Progress", "Completed", "Waiting on someone else", "Deferred"}
            Return {{"Subject", Subject}, {"Start date", Shown(StartDate, "D")}, {"Due date", Shown(DueDate, "D")},
                    {"Status", If(Props.Has("8101") AndAlso Status >= 0 AndAlso Status < arrStatus.Length, arrStatus(Status), "")},
                    {"% Complete", If(Props.Has("8102"), PercentComplete & "%", "")}, {"Owner", Owner}}
        End Function
    End Class
End Namespace
