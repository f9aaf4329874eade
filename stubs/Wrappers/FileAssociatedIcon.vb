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
            Try
                Using bmp As New Bitmap(16, 16), g = Graphics.FromImage(bmp), font As New Font(FontFamily.GenericSansSerif, 7, FontStyle.Bold, GraphicsUnit.Pixel)
                    g.FillRectangle(Brushes.White, 2, 0, 12, 15)
                    g.DrawRectangle(Pens.Gray, 2, 0, 11, 15)
                    g.DrawString(UCase(Left(Replace(extension & "", ".", ""), 1)), font, Brushes.SteelBlue, 4, 4)
                    Return Icon.FromHandle(bmp.GetHicon())
                End Using
            Catch ex As Exception
                Return SystemIcons.WinLogo
            End Try
        End Function

    End Class

End Namespace
