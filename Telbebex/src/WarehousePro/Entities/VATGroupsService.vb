Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro.Entities
Public Class VATGroupsService
  Dim vatGroupsDB As VATGroupsDBL

  ''' <summary>
  ''' Constructs new DAS
  ''' </summary>
  ''' <param name="dbApp">IDbConnection assigned to the local DB</param>
  ''' <param name="dbRepl">IDbConnection assigned to repliated server</param>
  Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Configuration)
    vatGroupsDB = New VATGroupsDBL(dbApp, dbRepl, cfg)
  End Sub

  ''' <summary>
  ''' Returns default VAT group from database connected to main server
  ''' </summary>
  Public Function GetDefaultVATGroup() As VATGroup
    Return vatGroupsDB.GetDefaultVATGroup()
  End Function

  Public Sub SaveVatGroup(ByVal vatGroupObj As VATGroup)
    If IsValid(vatGroupObj) Then
      If vatGroupObj.IsNew Then
        vatGroupsDB.AddVATGroup(vatGroupObj)
      Else
        vatGroupsDB.UpdateVATGroup(vatGroupObj)
      End If
    End If
  End Sub

  Public Function GetAllVAtGroups() As List(Of VATGroup)
    Return vatGroupsDB.GetAllVATGroups
  End Function

  Private Function IsValid(ByVal vatGroupObj As VATGroup) As Boolean
    If vatGroupObj.Name.Trim = String.Empty Then Return False
    Return True
  End Function
End Class
End Namespace
