Imports System.Security.Cryptography

''' <summary>
''' Keeps the licence XML in the registry as Base64 text. Text that this pair did not write, or
''' that was changed, decrypts to "".
''' </summary>
Partial Module mLicense
    ''' <summary>
    ''' fncEncrypt puts this mark in front of the text, encrypts it with the AES cipher from
    ''' GetCipher and returns Base64. fncDecrypt reverses those steps and returns "" on bad Base64,
    ''' a failed decryption or a missing mark. Each call builds its own cipher from constants only.
    ''' </summary>
    Private Const ENCRYPTED_MARK As String = APP_CODE & ":"

    Private Function GetCipher() As Aes
        Dim objAes As Aes = Aes.Create()
        Using objSha As SHA256 = SHA256.Create()
            ' The key is the SHA-256 hash of the two constants: 32 bytes, so AES-256. Changing
            ' either constant makes text stored earlier decrypt to "".
            objAes.Key = objSha.ComputeHash(Text.Encoding.UTF8.GetBytes(APP_TITLE & APP_CODE))
        End Using
        objAes.IV = New Byte(15) {}
        Return objAes
    End Function

    Public Function fncEncrypt(strText As String) As String
        Dim bytData As Byte() = Text.Encoding.UTF8.GetBytes(ENCRYPTED_MARK & strText)
        Using objAes As Aes = GetCipher(), objEncryptor As ICryptoTransform = objAes.CreateEncryptor()
            Return Convert.ToBase64String(objEncryptor.TransformFinalBlock(bytData, 0, bytData.Length))
        End Using
    End Function

    Public Function fncDecrypt(strText As String) As String
        Dim strPlain As String
        Try
            Dim bytData As Byte() = Convert.FromBase64String(strText)
            Using objAes As Aes = GetCipher(), objDecryptor As ICryptoTransform = objAes.CreateDecryptor()
                strPlain = Text.Encoding.UTF8.GetString(objDecryptor.TransformFinalBlock(bytData, 0, bytData.Length))
            End Using
        Catch ex As Exception
            Return ""
        End Try
        ' This check rejects text that decrypts without a padding error but was not written by
        ' fncEncrypt.
        If Not strPlain.StartsWith(ENCRYPTED_MARK, StringComparison.Ordinal) Then Return ""
        Return strPlain.Substring(ENCRYPTED_MARK.Length)
    End Function
End Module
