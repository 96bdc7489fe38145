Imports System.Text
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro.Entities
Public Class UsersDBL
  ''' <summary>
  ''' Holds the statement text; each method overwrites it before executing.
  ''' </summary>
  Private SQL As String
  Private _dbApp As Database
  Private _dbrepl As Database
  Private _config As Configuration

  ''' <summary>
  ''' Constructs class
  ''' </summary>
  ''' <param name="dbApp">IDbConnection object for local DB</param>
  ''' <param name="dbRepl">IDbConnection object for replicated DB</param>
  ''' <param name="cfg">Reference to Warehouse Configuration</param>
  Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Configuration)
    _dbApp = dbApp
    _dbrepl = dbRepl
    _config = cfg
  End Sub

  ''' <summary>
  ''' Reads from the replicated database, returning only rows whose Deleted is 0, ordered by
  ''' IsVeryUsed then Name. Only ID, Code, Name and UserLevel are filled; other properties keep
  ''' their defaults.
  ''' </summary>
  Public Function GetAllUsers() As List(Of User)
    Dim result As New List(Of User)
    SQL = "SELECT ID, Code, Name, UserLevel " & _
          "FROM users WHERE [Deleted] = 0 " & _
          "ORDER BY IsVeryUsed, Name"
    Using reader As System.Data.IDataReader = _dbrepl.ExecuteReader(SQL)
      While reader.Read()
        ' Columns are read by ordinal, so their order must match the SELECT list.
        result.Add(New User With {.UserID = reader.GetInt32(0), .Code = reader.GetString(1),
                                  .Name = reader.GetString(2),
                                  .UserLevel = CType(reader.GetInt32(3), Common.CommonModule.UserLevel)})
      End While
    End Using
    Return result
  End Function

  ''' <summary>
  ''' Inserts into the local database, not the replicated one; parameters follow the column list
  ''' order, and no ID is written.
  ''' </summary>
  Public Sub AddUser(ByVal userObj As User)
    SQL = "INSERT INTO [users] (Code, Name, Name2, [Password], Userlevel, " & _
          "IsVeryUsed, GroupID, [Deleted], CardNumber) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)"
    With userObj
      _dbApp.ExecuteNonQuery(SQL, .Code, .Name, .PrintName, .Password, CInt(.UserLevel), .Priority, .GroupID, .Disabled, .CardNo)
    End With
  End Sub

  Public Function HasOwner() As Boolean
    ' ID 1 is excluded, so the check asks whether some other user has the Owner level.
    SQL = "SELECT ID FROM [users] WHERE ID <> 1 AND UserLevel = ?"
    Try
      ' Only the first matching ID is read; no row gives Nothing, which converts to 0 and so
      ' False, and any exception also yields False.
      Return CInt(_dbrepl.ExecuteScalar(SQL, CInt(Common.CommonModule.UserLevel.Owner))) > 0
    Catch ex As Exception
      Return False
    End Try
  End Function
End Class
End Namespace
