Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' 設定ファイルの項目を TripleDES で暗号化・復号する（Base64 文字列）
''' </summary>
Public Class Encryption
    ''' <summary>
    ''' The key is 24 bytes, which selects three-key TripleDES. The 8-byte IV matches the 64-bit
    ''' block size. Both directions use the same arrays, so stored values decrypt only while these
    ''' stay unchanged.
    ''' </summary>
    Private Shared ReadOnly desKey As Byte() = {&HC6, &H61, &HEC, &H55, &HA6, &H72, &H50, &HC2, &H1, &H7A, &H97, &H6C, _
                                                 &H4C, &H26, &H8B, &H3B, &H6, &HF5, &HEC, &H14, &H51, &HE1, &H19, &HCB}
    Private Shared ReadOnly desIV As Byte() = {&H50, &HE0, &H87, &H65, &H53, &H49, &HA8, &H2E}

    Public Shared Function TripleEncryptString(ByVal str As String) As String
        Dim src As Byte() = Encoding.UTF8.GetBytes(str)
        Using des As New TripleDESCryptoServiceProvider()
            ' Uses the default CBC mode with PKCS7 padding, so the ciphertext is a multiple of 8
            ' bytes before Base64. Because the IV is fixed, equal inputs always give equal output.
            Return Convert.ToBase64String(des.CreateEncryptor(desKey, desIV).TransformFinalBlock(src, 0, src.Length))
        End Using
    End Function

    Public Shared Function TripleDecryptString(ByVal str As String) As String
        Dim src As Byte() = Convert.FromBase64String(str)
        Using des As New TripleDESCryptoServiceProvider()
            ' Throws FormatException for input that is not Base64, and CryptographicException when
            ' the padding does not check out.
            Return Encoding.UTF8.GetString(des.CreateDecryptor(desKey, desIV).TransformFinalBlock(src, 0, src.Length))
        End Using
    End Function
End Class
