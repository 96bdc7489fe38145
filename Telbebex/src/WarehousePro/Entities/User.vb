Namespace WarehousePro.Entities
Public Class User
  ''' <summary>
  ''' Filled from the ID column by GetAllUsers; AddUser does not write it.
  ''' </summary>
  Private _userID As Integer
  Private _code As String = String.Empty
  Private _name As String = String.Empty
  Private _password As String = String.Empty
  ''' <summary>
  ''' Loaded by casting the integer UserLevel column; AddUser stores it back as an integer.
  ''' </summary>
  Private _userLevel As Common.CommonModule.UserLevel
  ''' <summary>
  ''' Written to the IsVeryUsed column by AddUser, which is the first sort key in GetAllUsers.
  ''' </summary>
  Private _priority As Integer = 0
  ''' <summary>
  ''' Starts at -1 and is written as GroupID by AddUser unless changed.
  ''' </summary>
  Private _groupID As Integer = -1
  ''' <summary>
  ''' Saved into the Deleted column; GetAllUsers returns only rows where that column is 0.
  ''' </summary>
  Private _disabled As Boolean
  ''' <summary>
  ''' Saved into the CardNumber column by AddUser.
  ''' </summary>
  Private _cardNo As String = String.Empty
  ''' <summary>
  ''' Saved into the Name2 column by AddUser.
  ''' </summary>
  Private _printName As String = String.Empty

  Public Property UserID() As Integer
    Get
      Return _userID
    End Get
    Set(ByVal value As Integer)
      _userID = value
    End Set
  End Property

  Public Property Code() As String
    Get
      Return _code
    End Get
    Set(ByVal value As String)
      _code = value
    End Set
  End Property

  Public Property Name() As String
    Get
      Return _name
    End Get
    Set(ByVal value As String)
      _name = value
    End Set
  End Property

  Public Property Password() As String
    Get
      Return _password
    End Get
    Set(ByVal value As String)
      _password = value
    End Set
  End Property

  Public Property UserLevel() As Common.CommonModule.UserLevel
    Get
      Return _userLevel
    End Get
    Set(ByVal value As Common.CommonModule.UserLevel)
      _userLevel = value
    End Set
  End Property

  Public Property Priority() As Integer
    Get
      Return _priority
    End Get
    Set(ByVal value As Integer)
      _priority = value
    End Set
  End Property

  Public Property GroupID() As Integer
    Get
      Return _groupID
    End Get
    Set(ByVal value As Integer)
      _groupID = value
    End Set
  End Property

  Public Property Disabled() As Boolean
    Get
      Return _disabled
    End Get
    Set(ByVal value As Boolean)
      _disabled = value
    End Set
  End Property

  Public Property CardNo() As String
    Get
      Return _cardNo
    End Get
    Set(ByVal value As String)
      _cardNo = value
    End Set
  End Property

  Public Property PrintName() As String
    Get
      Return _printName
    End Get
    Set(ByVal value As String)
      _printName = value
    End Set
  End Property

  ''' <summary>
  ''' Returns Name, so a User shown through ToString, as in a list control, displays its name.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Name
  End Function
End Class
End Namespace
