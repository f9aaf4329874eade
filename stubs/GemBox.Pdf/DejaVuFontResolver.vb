' Stand-in support: a PDFsharp font resolver for Mono/Linux, where PDFsharp's GDI build cannot read
' platform fonts (gdi32 GetDC). It hands every family on to the TTF files of Debian's
' fonts-dejavu-core in /usr/share/fonts/truetype/dejavu: monospaced names to DejaVu Sans Mono,
' serif names to DejaVu Serif, everything else (Helvetica, Arial, ...) to DejaVu Sans.
Imports System.IO
Imports PdfSharp.Fonts

Namespace StubSupport

    ''' <summary>
    ''' Font resolver mapping any family onto the DejaVu TTF files.
    ''' </summary>
    Public Class DejaVuFontResolver
        Implements IFontResolver

        Private Const FontFolder As String = "/usr/share/fonts/truetype/dejavu/"
        Private Shared ReadOnly objLock As New Object()

        ''' <summary>
        ''' Sets the resolver once for the whole process; later calls do nothing.
        ''' </summary>
        Public Shared Sub Install()
            SyncLock objLock
                If GlobalFontSettings.FontResolver Is Nothing Then
                    GlobalFontSettings.FontResolver = New DejaVuFontResolver()
                End If
            End SyncLock
        End Sub

        Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Dim strName As String = LCase(familyName & "")
            Dim strFace As String = "DejaVuSans"
            Dim strItalic As String = "Oblique"
            If strName.Contains("mono") OrElse strName.Contains("courier") OrElse strName.Contains("consol") Then
                strFace = "DejaVuSansMono"
            ElseIf strName.Contains("times") OrElse strName.Contains("roman") OrElse (strName.Contains("serif") AndAlso Not strName.Contains("sans")) OrElse strName.Contains("georgia") Then
                strFace = "DejaVuSerif"
                strItalic = "Italic"
            End If
            If isBold AndAlso isItalic Then
                strFace &= "-Bold" & strItalic
            ElseIf isBold Then
                strFace &= "-Bold"
            ElseIf isItalic Then
                strFace &= "-" & strItalic
            End If
            If Not File.Exists(FontFolder & strFace & ".ttf") Then
                ' Only the regular face exists: let PDFsharp simulate bold/italic.
                Return New FontResolverInfo("DejaVuSans", isBold, isItalic)
            End If
            Return New FontResolverInfo(strFace)
        End Function

        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            Return File.ReadAllBytes(FontFolder & faceName & ".ttf")
        End Function

    End Class

End Namespace
