Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' The DES scheme the users' passwords and the stored settings are kept in: the first eight
''' characters of the key and a fixed vector, Base64 text outside.
''' </summary>
Public Class Crypto

    Private Const EncryptionKey As String = "ENCRYPTION_KEY"
    Private Shared ReadOnly IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

    Public Shared Function EncryptText(ByVal strText As String) As String
        Dim des As New DESCryptoServiceProvider()
        Dim inputByteArray() As Byte = Encoding.UTF8.GetBytes(strText)
        Using ms As New IO.MemoryStream()
            Using cs As New CryptoStream(ms, des.CreateEncryptor(Key(), IV), CryptoStreamMode.Write)
                cs.Write(inputByteArray, 0, inputByteArray.Length)
                cs.FlushFinalBlock()
                Return Convert.ToBase64String(ms.ToArray())
            End Using
        End Using
    End Function

    Public Shared Function DecryptText(ByVal strText As String) As String
        Dim des As New DESCryptoServiceProvider()
        Dim inputByteArray() As Byte = Convert.FromBase64String(strText)
        Using ms As New IO.MemoryStream()
            Using cs As New CryptoStream(ms, des.CreateDecryptor(Key(), IV), CryptoStreamMode.Write)
                cs.Write(inputByteArray, 0, inputByteArray.Length)
                cs.FlushFinalBlock()
                Return Encoding.UTF8.GetString(ms.ToArray())
            End Using
        End Using
    End Function

    Private Shared Function Key() As Byte()
        Return Encoding.UTF8.GetBytes(Left(EncryptionKey, 8))
    End Function

    ''' <summary>
    ''' Decrypts bytes kept in the same DES scheme, without the Base64 text form (the users'
    ''' report definitions, .mur files).
    ''' </summary>
    Public Shared Function DecryptArray(ByVal data() As Byte) As Byte()
        Dim des As New DESCryptoServiceProvider()
        Return des.CreateDecryptor(Key(), IV).TransformFinalBlock(data, 0, data.Length)
    End Function

End Class
