' Applies the company-saving rules on top of MyCompanyDBL. A default company clears the flag on
' all existing rows before it is inserted, and an ordinary company is inserted with the flag off.
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro.Entities
    Public Class MyCompanyService
        Dim myCompanyDB As MyCompanyDBL

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Configuration)
            myCompanyDB = New MyCompanyDBL(dbApp, dbRepl, cfg)
        End Sub

        ''' <summary>
        ''' A blank or whitespace-only CompanyName skips both the reset and the insert, so the
        ''' current default is kept.
        ''' </summary>
        Public Sub SaveDefaultCompany(ByVal companyObj As MyCompany)
            If IsValid(companyObj) Then
                myCompanyDB.ClearDefaultCompanies()
                companyObj.IsDefault = True
                myCompanyDB.AddMyCompany(companyObj)
            End If
        End Sub

        Public Sub SaveMyCompany(ByVal companyObj As MyCompany)
            ' Overwrites IsDefault on the caller's object; no name check is made on this path.
            companyObj.IsDefault = False
            myCompanyDB.AddMyCompany(companyObj)
        End Sub

        Private Function IsValid(ByVal companyObj As MyCompany) As Boolean
            If companyObj.CompanyName.Trim = String.Empty Then
                Return False
            Else
                Return True
            End If
        End Function
    End Class
End Namespace
