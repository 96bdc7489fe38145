' Inserts Partner objects into the partners table through the application Database given to the
' constructor; the configuration supplies the active user ID stored with each row.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro.Entities
    ''' <summary>
    ''' Access to the database level inside the Partners form
    ''' </summary>
    Public Class PartnersDBL
        ''' <summary>
        ''' Holds the statement text and is shared by every method on the instance.
        ''' </summary>
        Dim SQL As String

        Private _dbApp As Database
        Private _dbrepl As Database
        Private _config As Configuration

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Configuration)
            _dbApp = dbApp
            _dbrepl = dbRepl
            _config = cfg
        End Sub

        ''' <summary>
        ''' Add partner into the database.
        ''' </summary>
        ''' <param name="partnerObj">The Partner object will be added into the database</param>
        ''' <param name="closeConnection">Should the connection be closed after the operation.</param>
        Public Sub AddPartner(ByVal partnerObj As Partner, Optional ByVal closeConnection As Boolean = True)
            ' Thirty-three columns but only thirty-two placeholders, because GETDATE() fills
            ' UserRealTime on the server; the argument array below must follow the column order
            ' exactly.
            SQL = "INSERT INTO partners " & _
            "(Code, Company, Company2, MOL, MOL2, City, City2, Address, Address2, Phone, " & _
            "Phone2, Fax, eMail, TaxNo, Bulstat, " & _
            "BankName, BankCode, BankAcct, BankVATName, BankVATCode, BankVATAcct, " & _
            "PriceGroup, Discount, Type, IsVeryUsed, UserID, UserRealTime, GroupID, [Deleted], " & _
            "CardNumber, Note1, Note2,PaymentDays) " & _
            "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
            "GETDATE(), ?, ?, ?, ?, ?, ?)"

            With partnerObj
                ' Values bind by position, so several properties land in differently named
                ' columns: UserField1 to UserField3 fill the BankVAT columns, Priority fills
                ' IsVeryUsed, Disabled fills Deleted, and UserField4 and UserField5 fill Note1 and
                ' Note2. The enums are cast to Integer.
                Dim argums() As Object = {.Code, .CompanyName, .PrintCompanyName, .ContactName, _
                .PrintContactName, .City, .PrintCity, .Address, .PrintAddress, .PhoneNo, .PrintPhoneNo, _
                .FaxNo, .eMail, .TaxNo, .Bulstat, .BankName, .BankCode, .BankAccountNo, .UserField1, _
                .UserField2, .UserField3, CType(.PriceGroup, Integer), .Discount, CType(.Type, Integer), _
                .Priority, _config.ActiveUserID, .GroupID, CInt(.Disabled), .CardNo, .UserField4, _
                .UserField5, .PaymentDays}

                ' The flag only chooses between ExecuteNonQuery and ExecuteNonQuerySpecial for the
                ' same statement and arguments.
                If closeConnection Then
                    _dbApp.ExecuteNonQuery(SQL, argums)
                Else
                    _dbApp.ExecuteNonQuerySpecial(SQL, argums)
                End If

            End With
        End Sub
    End Class
End Namespace
