' Writes company registration records: one method inserts a MyCompany into the registration table,
' and the other resets IsDefault on every row. The SQL text is held in an instance field that each
' call overwrites.
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro.Entities
    Public Class MyCompanyDBL
        Dim SQL As String
        Dim _dbApp As Database
        Dim _dbrepl As Database
        Dim _config As Configuration

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Configuration)
            _dbApp = dbApp
            _dbrepl = dbRepl
            _config = cfg

        End Sub

        Public Sub AddMyCompany(ByVal companyObj As MyCompany)
            SQL = "INSERT INTO [registration] (Code, Company, MOL, City, Address, Phone, Fax, eMail, TaxNo, " & _
                  "Bulstat, BankName, BankCode, BankAcct, BankVATAcct, IsDefault, UserID, UserRealTime, " & _
                  "[Deleted], Note1, Note2) VALUES (?, ?, ?, ?, ?, ?, ?," & _
                  " ?, ?, ?, ?, ?, ?, ?, ?, ?, GETDATE(), ?, ?, ?)"

            With companyObj
                ' Arguments bind by position to 19 placeholders, with UserRealTime taken from the
                ' server's GETDATE(). ContactName goes to MOL, UserField1 to BankVATAcct, Disabled
                ' to Deleted, and UserField2/3 to Note1/Note2. CInt(True) is -1 in VB, so a
                ' default row stores IsDefault = -1.
                _dbApp.ExecuteNonQuery(SQL, .Code, .CompanyName, .ContactName, .City, .Address, .PhoneNo, .FaxNo, .eMail, .TaxNo, _
               .Bulstat, .BankName, .BankCode, .BankAccountNo, .UserField1, CInt(.IsDefault), _config.ActiveUserID, .Disabled, .UserField2, .UserField3)
            End With

        End Sub

        Public Sub ClearDefaultCompanies()
            ' No WHERE clause, so every registration row loses its default flag.
            SQL = "UPDATE [registration] SET IsDefault = 0"
            _dbApp.ExecuteNonQuery(SQL)
        End Sub
    End Class
End Namespace
