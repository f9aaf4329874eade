''' <summary>
''' Holds one named template's document security settings: an open password and a permissions
''' password, each with a Boolean beside its string, plus Boolean flags for eight permitted actions.
''' </summary>
Public Class cSecurity
    '// Document Properties //
    Public TemplateName As String
    Public blnOpenPassword As Boolean
    Public strOpenPassword As String
    Public blnPermissionsPassword As Boolean
    Public strPermissionsPassword As String
    Public blnAllowQualityPrint As Boolean
    Public blnAllowPrinting As Boolean
    Public blnAllowChanges As Boolean
    Public blnAllowCopy As Boolean
    Public blnAllowAnnotation As Boolean
    Public blnAllowAssembly As Boolean
    Public blnAllowAccessibility As Boolean
    Public blnAllowFormFilling As Boolean
End Class
