Imports System.Security.Cryptography

Partial Public Class Crypto

    ''' <summary>
    ''' Decrypts bytes kept in the same DES scheme, without the Base64 text form (the users'
    ''' report definitions, .mur files).
    ''' </summary>
    Public Shared Function DecryptArray(ByVal data() As Byte) As Byte()
        Dim des As New DESCryptoServiceProvider()
        Return des.CreateDecryptor(Key(), IV).TransformFinalBlock(data, 0, data.Length)
    End Function

End Class
