Imports System.Text
Imports Telbebex.Data
Imports System.Security.Cryptography
Imports Telbebex.Setup

Namespace WarehousePro.Entities
Public Class UsersService
  Private usersDB As UsersDBL

  Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Configuration)
    usersDB = New UsersDBL(dbApp, dbRepl, cfg)
  End Sub

  ''' <summary>
  ''' Returns all users from database WITHOUT passwords
  ''' </summary>
  Public Function GetAllUsers() As List(Of User)
    Return usersDB.GetAllUsers()
  End Function

  ''' <summary>
  ''' Returns list
  ''' </summary>
  ''' <returns>List of roles with language-respecting captions</returns>
  ''' <remarks>Every string returned is enumeration of Common.UserLevel type</remarks>
  Public Function GetAllRoles() As List(Of String)
    Dim result As New List(Of String)
    result.Add(Resources.Dictionary.GetResource("strOperator"))
    result.Add(Resources.Dictionary.GetResource("strLevelChief"))
    result.Add(Resources.Dictionary.GetResource("strLevelAdmin"))
    result.Add(Resources.Dictionary.GetResource("strLevelOwner"))
    Return result
  End Function

  Public Sub SaveUser(ByVal userObj As User)
    If IsValid(userObj) Then
      If userObj.Password.Trim = String.Empty Then
        userObj.Password = EncryptText(" ")
      Else
        userObj.Password = EncryptText(userObj.Password)
      End If
      usersDB.AddUser(userObj)
    End If
  End Sub

  Public Sub SavePOSUser(ByVal userObj As User)
    If userObj.Password.Trim = String.Empty Then Throw New ApplicationException(Resources.Dictionary.GetResource("strPasswordCannotBeBlank"))
    If IsValid(userObj) Then
      userObj.Password = EncryptText(userObj.Password)
      usersDB.AddUser(userObj)
    End If
  End Sub

  Public Function HasOwner() As Boolean
    Return usersDB.HasOwner
  End Function

  Private Function IsValid(ByVal userObj As User) As Boolean
    If userObj.Name.Trim = String.Empty Then Return False
    Return True
  End Function

  ''' <summary>
  ''' Encrypts text using DES Cryptography encoder with default 
  ''' key-string and 8-byte Initialization Vector.
  ''' </summary>
  ''' <param name="strText">Text to be encrypted</param>
  ''' <remarks>This function is declared as PRIVATE, because users 
  '''should always input its password in PLAIN TEXT</remarks>
  Private Function EncryptText(ByVal strText As String) As String
    'Default key for encryption
    Return Encrypt(strText, "ENCRYPTION_KEY")
  End Function

  ''' <summary>
  ''' Encrypts text using DES Cryptography encoder with custom 
  ''' key-string and 8-byte Initialization Vector.
  ''' </summary>
  ''' <param name="strText">Text to be encrypted</param>
  ''' <param name="strEncrKey">Encrypt key</param>
  ''' <remarks>This function is declared as PRIVATE, because users 
  '''should always input its password in PLAIN TEXT</remarks>
  Private Shared Function Encrypt(ByVal strText As String, ByVal strEncrKey As String) As String
    ' Default byte array for vector
    Dim byKey() As Byte
    Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

    Try
      byKey = System.Text.Encoding.UTF8.GetBytes(Left(strEncrKey, 8))

      ' Create DES Cryptography encoder
      Dim des As New DESCryptoServiceProvider()
      Dim inputByteArray() As Byte = Encoding.UTF8.GetBytes(strText)
      ' Create memory stream for encrypted content
      Dim ms As New IO.MemoryStream()
      Dim cs As New CryptoStream(ms, des.CreateEncryptor(byKey, IV), _
          CryptoStreamMode.Write)

      ' Starting encrypt job
      cs.Write(inputByteArray, 0, inputByteArray.Length)
      cs.FlushFinalBlock()

      Return Convert.ToBase64String(ms.ToArray())
    Catch ex As Exception
      Return ex.Message
    End Try
  End Function
End Class
End Namespace
