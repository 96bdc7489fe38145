' Inserts stores into the objects table and derives numeric codes from existing rows. Codes are
' compared as numbers only where IsNumeric accepts them, and every other code counts as 0. Inserts
' go through dbApp, while both code lookups read from dbRepl.
Imports Telbebex.WarehousePro.Entities
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro.Entities
    Public Class StoreDBL
        Dim SQL As String
        Dim _dbApp As Database
        Dim _dbrepl As Database
        Dim _config As Configuration

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Configuration)
            _dbApp = dbApp
            _dbrepl = dbRepl
            _config = cfg

        End Sub

        ''' <summary>
        ''' True calls ExecuteNonQuery and False calls ExecuteNonQuerySpecial; the SQL and arguments
        ''' are the same in both cases.
        ''' </summary>
        Public Sub AddStore(ByVal storeObj As Store, Optional ByVal closeConnection As Boolean = True)
            SQL = "INSERT INTO [objects] (Code, Name, Name2, PriceGroup, IsVeryUsed, GroupID, [Deleted]) VALUES (?, ?, ?, ?, ?, ?, ?)"
            With storeObj
                If closeConnection Then
                    ' PrintName goes to Name2 and Priority to IsVeryUsed. Disabled is stored via
                    ' CInt, so True becomes -1.
                    _dbApp.ExecuteNonQuery(SQL, .Code, .Name, .PrintName, CInt(.PriceGroup), .Priority, .GroupID, CInt(.Disabled))
                Else
                    _dbApp.ExecuteNonQuerySpecial(SQL, .Code, .Name, .PrintName, CInt(.PriceGroup), .Priority, .GroupID, CInt(.Disabled))
                End If

            End With


        End Sub

        Public Function GetMaxRestaurantMainStoreCode() As Integer
            SQL = "SELECT MAX(CASE IsNumeric(Code) WHEN 1 THEN CAST(Code AS FLOAT) ELSE 0 END) FROM [objects]"

            Try
                ' Any failure returns 0, including an empty table, because the resulting DBNull
                ' cannot be converted by CInt. Fractional codes are rounded by CInt.
                Return CInt(_dbrepl.ExecuteScalar(SQL))
            Catch ex As Exception
                Return 0
            End Try

        End Function

        ''' <summary>
        ''' Returns the largest numeric code below parentStoreCode plus 1, e.g. codes 100, 101, 102
        ''' and 200 with parent 200 give 103. If the query fails or finds no rows, the result is 1.
        ''' </summary>
        Public Function GetNextTableNo(ByVal parentStoreCode As Integer) As Integer
            SQL = "SELECT MAX(CASE IsNumeric(Code) WHEN 1 THEN CAST(Code AS FLOAT) ELSE 0 END) FROM [objects] WHERE CASE IsNumeric(Code) WHEN 1 THEN CAST(Code AS FLOAT) ELSE 0 END < ?"

            Try
                Return CInt(_dbrepl.ExecuteScalar(SQL, parentStoreCode)) + 1
            Catch ex As Exception
                Return 1
            End Try
        End Function


    End Class
End Namespace
