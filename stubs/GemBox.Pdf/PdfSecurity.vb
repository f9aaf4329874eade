' Stand-in for GemBox.Pdf.Security (password encryption settings of a save), handed on to PDFsharp's
' PdfSecuritySettings when the document is saved (see PdfSaveOptions.Apply).
' PDFsharp 1.50 writes only RC4: RC4 40-bit stays 40-bit; RC4 128 and both AES levels (128, 256)
' are written as RC4 128-bit, the strongest it has. PdfEncryptionOptions are kept but not applied
' (RC4 encrypts all strings and streams, metadata and embedded files included).
Namespace GemBox.Pdf.Security

    ''' <summary>
    ''' Encryption algorithm of a PdfEncryptionLevel.
    ''' </summary>
    Public Enum PdfEncryptionAlgorithm
        Rc4 = 0
        Aes = 1
    End Enum

    ''' <summary>
    ''' Algorithm and key length of the password encryption.
    ''' </summary>
    Public Class PdfEncryptionLevel
        Public ReadOnly Property Algorithm As PdfEncryptionAlgorithm
        Public ReadOnly Property KeyLength As Integer

        Public Sub New(algorithm As PdfEncryptionAlgorithm, keyLength As Integer)
            Me.Algorithm = algorithm
            Me.KeyLength = keyLength
        End Sub
    End Class

    ''' <summary>
    ''' Parts of the document to encrypt (not applied: RC4 encrypts everything).
    ''' </summary>
    <Flags>
    Public Enum PdfEncryptionOptions
        None = 0
        EmbeddedFiles = 1
        Metadata = 2
        AllExcludeEmbeddedFiles = 6
        All = 7
    End Enum

    ''' <summary>
    ''' User access permissions, with their PDF permission bit values.
    ''' </summary>
    <Flags>
    Public Enum PdfUserAccessPermissions
        None = 0
        SufficientPrinting = 4
        DocumentModification = 8
        ContentCopyingOrExtraction = 16
        InteractiveFormFillingAndSigning = 32
        FormFillingOrSigning = 256
        ContentExtractionForAccessibility = 512
        Assembly = 1024
        FullPrinting = 2048 Or 4
    End Enum

    ''' <summary>
    ''' Password encryption to apply when the document is saved.
    ''' </summary>
    Public Class PdfPasswordEncryption
        Public Property EncryptionLevel As PdfEncryptionLevel
        Public Property Options As PdfEncryptionOptions = PdfEncryptionOptions.All
        Public Property DocumentOpenPassword As String
        Public Property PermissionsPassword As String
        Public Property Permissions As PdfUserAccessPermissions = CType(4 Or 8 Or 16 Or 32 Or 256 Or 512 Or 1024 Or 2048, PdfUserAccessPermissions)

        ''' <summary>
        ''' Writes the passwords, level and permissions into PDFsharp's security settings.
        ''' </summary>
        Friend Sub Apply(doc As PdfSharp.Pdf.PdfDocument)
            If String.IsNullOrEmpty(DocumentOpenPassword) AndAlso String.IsNullOrEmpty(PermissionsPassword) Then Exit Sub
            Dim s = doc.SecuritySettings
            s.UserPassword = If(DocumentOpenPassword, "")
            s.OwnerPassword = If(PermissionsPassword, "")
            If EncryptionLevel IsNot Nothing AndAlso EncryptionLevel.Algorithm = PdfEncryptionAlgorithm.Rc4 AndAlso EncryptionLevel.KeyLength <= 40 Then
                s.DocumentSecurityLevel = PdfSharp.Pdf.Security.PdfDocumentSecurityLevel.Encrypted40Bit
            Else
                s.DocumentSecurityLevel = PdfSharp.Pdf.Security.PdfDocumentSecurityLevel.Encrypted128Bit
            End If
            Dim p As Integer = Permissions
            s.PermitPrint = (p And 4) <> 0
            s.PermitModifyDocument = (p And 8) <> 0
            s.PermitExtractContent = (p And 16) <> 0
            s.PermitAnnotations = (p And 32) <> 0
            s.PermitFormsFill = (p And 256) <> 0
            s.PermitAccessibilityExtractContent = (p And 512) <> 0
            s.PermitAssembleDocument = (p And 1024) <> 0
            s.PermitFullQualityPrint = (p And 2048) <> 0
        End Sub
    End Class

End Namespace
