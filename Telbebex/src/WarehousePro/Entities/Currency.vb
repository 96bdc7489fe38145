' Maps rows of the currencies table to Currency objects and back. CurrenciesService is the entry
' point: it checks a currency's name, then uses the IsNew flag to choose between insert and update
' in CurrenciesDBL. Reads go through the Database passed as dbRepl, while inserts and updates go
' through dbApp, so both handles must be supplied. When a read query fails, the read methods
' return an empty or partial list, or Currency.Empty, instead of raising.
Imports Telbebex.Data

Namespace WarehousePro.Entities
Public Class ProgressChangedEventArgs
    Inherits EventArgs
    Public Property ProgressPercentage As Integer
End Class

Public Class CurrenciesDBL
    Dim SQL As String
    Dim _dbApp As Database
    Dim _dbrepl As Database
    Dim _config As Setup.Configuration

    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Setup.Configuration)
        _dbApp = dbApp
        _dbrepl = dbRepl
        _config = cfg
    End Sub

    Function GetAllCurrencies() As List(Of Currency)
        Dim currencyColl As New List(Of Currency)
        Try
            ' Only rows with Deleted = 0 are returned, ordered by ID, so a currency saved with
            ' Disabled = True drops out of this list.
            SQL = "SELECT ID, [Currency], [ExchangeRate] FROM currencies WHERE [Deleted] = 0 ORDER BY ID"

            Using dr As IDataReader = _dbrepl.ExecuteReader(SQL)
            Do While dr.Read
                ' Columns are read by ordinal, so they must stay in SELECT order; a NULL in any of
                ' them makes the Get call raise and ends the read.
                currencyColl.Add(New Currency With {
                                 .IsNew = False _
                                 , .CurrencyID = dr.GetInt32(0) _
                                 , .Name = dr.GetString(1) _
                                 , .ExchangeRate = dr.GetDouble(2)
                                 })
            Loop
            End Using
        Catch ex As Exception

        End Try

        ' If the query or a read fails, the exception is discarded and the rows collected before
        ' it are returned, possibly none.
        Return currencyColl
    End Function

    Function GetDefaultCurrency() As Currency
        ' Starts as Currency.Empty (blank name, rate 0, IsNew True), so a missing ID 1 row or a
        ' failed read yields that object rather than Nothing.
        Dim currencyObj As Currency = Currency.Empty
        Try
            SQL = "SELECT ID, [Currency], [Description], [ExchangeRate] FROM currencies WHERE ID = 1"

            Using dr As IDataReader = _dbrepl.ExecuteReader(SQL)
            If dr.Read Then
                currencyObj = New Currency With {
                    .IsNew = False,
                    .CurrencyID = dr.GetInt32(0),
                    .Name = dr.GetString(1),
                    .Description = dr.GetString(2),
                    .ExchangeRate = dr.GetDouble(3)
                    }
            End If
            End Using
        Catch ex As Exception

        End Try

        Return currencyObj
    End Function

    Sub AddCurrency(currencyObj As Currency)
        SQL = "INSERT INTO currencies ([Currency], [Description], ExchangeRate, Deleted) VALUES (?, ?, ?, ?)"
        Dim currencyParams As Object()
        With currencyObj
            ' Values bind to the ? markers by position; Disabled fills the Deleted column.
            currencyParams = New Object() {
                .Name, _
                .Description, _
                .ExchangeRate, _
                .Disabled}
        End With
        _dbApp.ExecuteNonQuery(SQL, currencyParams)
    End Sub

    Sub UpdateCurrency(currencyObj As Currency)
        ' An ID of zero or less cannot name a stored row, so the update is refused with an
        ' exception.
        If currencyObj.CurrencyID <= 0 Then
            Throw New ApplicationException("Cannot udpate currency!")
        End If

        SQL = "UPDATE currencies SET [Currency] = ?, [Description] = ?, ExchangeRate = ?, Deleted = ? WHERE ID = ?"
        Dim currencyParams As Object()
        With currencyObj
            ' The ID comes last because it binds to the WHERE marker after the four SET values.
            currencyParams = New Object() {
               .Name, _
               .Description, _
               .ExchangeRate, _
               .Disabled, _
               .CurrencyID}
        End With
        _dbApp.ExecuteNonQuery(SQL, currencyParams)
    End Sub
End Class

Public Class Currency
    ''' <summary>
    ''' Defaults to True, so SaveCurrency inserts a Currency built directly, while one read by
    ''' CurrenciesDBL is updated.
    ''' </summary>
    Property IsNew As Boolean = True
    Property CurrencyID As Integer
    Property Name As String = String.Empty
    Property Description As String = String.Empty
    Property ExchangeRate As Double
    Property Disabled As Boolean

    Public Shared ReadOnly Property Empty As Currency
        Get
            Return New Currency With {.Name = String.Empty, .ExchangeRate = 0}
        End Get
    End Property
End Class

Public Class CurrenciesService

#Region "Variables"

    Dim currenciesDB As CurrenciesDBL

#End Region

    Public Sub New(ByVal _dbApp As Database, ByVal _dbRepl As Database, ByVal cfg As Setup.Configuration)
        currenciesDB = New CurrenciesDBL(_dbApp, _dbRepl, cfg)
    End Sub

    Public Function GetAllCurrencies() As List(Of Currency)
        Return currenciesDB.GetAllCurrencies
    End Function

    Public Function GetDefaultCurrency() As Currency
        Return currenciesDB.GetDefaultCurrency
    End Function

    Public Sub SaveCurrency(currencyObj As Currency)
        If IsValid(currencyObj) Then
            If currencyObj.IsNew Then
                currenciesDB.AddCurrency(currencyObj)
            Else
                currenciesDB.UpdateCurrency(currencyObj)
            End If
        End If
    End Sub

    Private Function IsValid(currencyObj As Currency) As Boolean
        ' Name is trimmed before both checks: "usd " passes as three characters, "EURO" fails at
        ' four, and a blank name fails. A failing currency is skipped without any signal to the
        ' caller, and a Name of Nothing makes Trim raise.
        If currencyObj.Name.Trim() = String.Empty Then
            Return False
        ElseIf currencyObj.Name.Trim.Length > 3 Then
            Return False
        End If

        Return True
    End Function
End Class
End Namespace
