' Stand-in for: cAMTLibLoader, the maker's loader of the Redemption COM library (outside code).
' Hands on to: CreateObject("Redemption.RDOSession"), which finds the RDOSession stand-in of this
' library by its ProgId. Kept in the global namespace of the stand-ins library, because
' mRedemption.vb names it unqualified and imports no namespace for it.

''' <summary>
''' Creates RDO sessions. The constructor does nothing, so it never throws at start-up.
''' </summary>
Public Class cAMTLibLoader
    ''' <summary>
    ''' Returns a new, independent session object on each call.
    ''' </summary>
    Public Function new_RDOSession() As Object
        Return CreateObject("Redemption.RDOSession")
    End Function
End Class
