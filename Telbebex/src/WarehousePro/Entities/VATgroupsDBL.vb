Imports System.Text
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro.Entities
Public Class VATGroupsDBL
  Private SQL As String
  Private _dbApp As Database
  Private _dbrepl As Database
  Private _config As Configuration

  ''' <summary>
  ''' Constructs new DBL object
  ''' </summary>
  ''' <param name="dbApp">IDbConnection instance linked to the local DB</param>
  ''' <param name="dbRepl">IDbConnection instance linked to replicated remote server</param>
  Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Configuration)
    _dbApp = dbApp
    _dbrepl = dbRepl
    _config = cfg
  End Sub

  ''' <summary>
  ''' Loads the group with ID 1 from the replicated database; if that row is missing, the Empty
  ''' group is returned instead.
  ''' </summary>
  Public Function GetDefaultVATGroup() As VATGroup
    Dim result As VATGroup = VATGroup.Empty
    SQL = "SELECT ID, [Code], Name, [VATValue] FROM vatgroups WHERE ID = 1"
    Using reader As System.Data.IDataReader = _dbrepl.ExecuteReader(SQL)
      If reader.Read Then
        result = New VATGroup With {.IsNew = False, .VATGroupID = reader.GetInt32(0), .Code = reader.GetString(1),
                                    .Name = reader.GetString(2), .VATValue = reader.GetDouble(3)}
      End If
    End Using
    Return result
  End Function

  Public Function GetAllVATGroups() As List(Of VATGroup)
    Dim result As New List(Of VATGroup)
    ' Reads every group with no filter or ordering, and each result is marked as not new.
    SQL = "SELECT ID, [Code], Name, [VATValue] FROM vatgroups"
    Using reader As System.Data.IDataReader = _dbrepl.ExecuteReader(SQL)
      While reader.Read
        result.Add(New VATGroup With {.IsNew = False, .VATGroupID = reader.GetInt32(0), .Code = reader.GetString(1),
                                    .Name = reader.GetString(2), .VATValue = reader.GetDouble(3)})
      End While
    End Using
    Return result
  End Function

  ''' <summary>
  ''' Writes to the local database with only Code, Name and VATValue; the object's ID and IsNew flag
  ''' are left unchanged.
  ''' </summary>
  Public Sub AddVATGroup(ByVal vatGroupObj As VATGroup)
    SQL = "INSERT INTO [vatgroups] (Code, Name, [VATValue]) VALUES (?, ?, ?)"
    With vatGroupObj
      _dbApp.ExecuteNonQuery(SQL, .Code, .Name, .VATValue)
    End With
  End Sub

  Public Sub UpdateVATGroup(ByVal vatGroupObj As VATGroup)
    ' Rejects groups without a positive ID, such as an Empty or unsaved group with ID 0, before
    ' any SQL runs.
    If vatGroupObj.VATGroupID <= 0 Then Throw New ApplicationException("Cannot udpate VAT group!")
    SQL = "UPDATE vatgroups SET [Code] = ?, [Name] = ?, [VATValue] = ? WHERE ID = ?"
    With vatGroupObj
      ' The ID is passed last to match the WHERE placeholder after the three SET values.
      _dbApp.ExecuteNonQuery(SQL, .Code, .Name, .VATValue, .VATGroupID)
    End With
  End Sub
End Class
End Namespace
