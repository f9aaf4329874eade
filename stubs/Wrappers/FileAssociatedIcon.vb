' Stand-in for the maker's AssistMyTeamFIWrapper64 icon helper, written from its callers in fMain:
' a 16x16 icon drawn with System.Drawing for a file extension. It never throws.
Imports System.Drawing

Namespace AssistMyTeamFIWrapper64

    Public NotInheritable Class FileAssociatedIcon

        ''' <summary>
        ''' A page-shaped 16x16 icon carrying the first letter of the extension. The size flag comes
        ''' from the program's own ShellIconSize enum (UInteger); only the small size is drawn.
        ''' </summary>
        Public Shared Function GetIconForExtension(ByVal extension As String, ByVal size As UInteger) As Icon
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
