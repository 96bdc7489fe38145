' Loads a partner's financial summary and last five purchases in the background. The constructor
' builds its own Database, then GenerateReportDataAsync queues one thread-pool job that runs five
' queries against Payments and Operations and fills the report structure and lastFivePurchase. A
' ManualResetEvent starts unsignaled and is set when that job ends, and every public getter waits
' on it, so callers block until the first run completes. Setting BasePartnerData queues another
' run that writes into the same fields.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro.Entities
Public Class PartnerInfo
    Private db As Database
    Private config As Configuration
    Private m_partner As TPartner
    Private lastFivePurchase As DataTable
    Private report As PartnerReport
    ''' <summary>
    ''' Created unsignaled and set by the worker after its final query; every getter's WaitOne
    ''' depends on that Set.
    ''' </summary>
    Private GenerateReportDataEvent As New System.Threading.ManualResetEvent(False)

    Public Sub New(ByVal dbApp As Database, ByVal config As Configuration, ByRef partner As TPartner)
        If dbApp.DatabaseType = Database.DatabaseTypes.MSAccess Then
            db = New Database(dbApp.DatabasePath)
        Else
            db = New Database(dbApp.ServerName, dbApp.UserName, dbApp.UserPassword, dbApp.DatabaseName, dbApp.DatabaseType, 15)
        End If

        Me.config = config
        m_partner = partner

        ' Returns at once: the queries run on a thread-pool thread, and the getters block until
        ' they finish.
        GenerateReportDataAsync()
    End Sub

    Private Structure PartnerReport
        Friend debt As Double
        Friend prepayment As Double
        Friend incomeForLast30Days As Double
        Friend averageBill As Double
    End Structure

    Public ReadOnly Property FivePurchase() As DataTable
        Get
            GenerateReportDataEvent.WaitOne()

            Return lastFivePurchase
        End Get
    End Property

    Public Property BasePartnerData() As TPartner
        Get
            ' Even the plain partner getter waits, so reading BasePartnerData before the first run
            ' ends blocks the caller.
            GenerateReportDataEvent.WaitOne()
            Return m_partner
        End Get
        Set(ByVal value As TPartner)
            m_partner = value
            ' Starts another background run for the new partner; its results overwrite report and
            ' lastFivePurchase as each query returns.
            GenerateReportDataAsync()
        End Set
    End Property

    Public ReadOnly Property Debt() As Double
        Get
            GenerateReportDataEvent.WaitOne()
            Return report.debt
        End Get
    End Property

    Public ReadOnly Property Prepayment() As Double
        Get
            GenerateReportDataEvent.WaitOne()
            Return report.prepayment
        End Get
    End Property

    Public ReadOnly Property IncomeForLast30Days() As Double
        Get
            GenerateReportDataEvent.WaitOne()
            Return report.incomeForLast30Days
        End Get
    End Property

    Public ReadOnly Property AverageBill() As Double
        Get
            GenerateReportDataEvent.WaitOne()
            Return report.averageBill
        End Get
    End Property

    ''' <summary>
    ''' Chooses the expression by config.DatabaseType, while the NOLOCK hints in the worker test
    ''' db.DatabaseType. Rows dated today give 0, so &lt;= 30 spans today and the 30 days before it.
    ''' </summary>
    Private ReadOnly Property DatePartSQLQuery() As String
        Get
            Dim result As String = String.Empty
            Select Case config.DatabaseType
                Case TDBAccessType.MSAccess
                    result = "Datediff(""d"", Date, NOW())"
                Case TDBAccessType.SQLLite
                    result = "DATEDIFF(NOW(), Date)"
                Case Else
                    result = "DATEDIFF(DAY, Date, GETDATE())"
            End Select
            Return result
        End Get
    End Property

    Private Sub GenerateReportDataAsync()
        ' The lambda captures the instance, so it reads m_partner and config at the moment each
        ' query is built, not when the job was queued.
        System.Threading.ThreadPool.QueueUserWorkItem(Sub(ByVal state As Object)
                                                          Dim SQL As String
                                                          ' Debt
                                                          SQL = "SELECT SUM(Qtty * Mode) FROM Payments " & IIf(db.DatabaseType = Database.DatabaseTypes.MicrosoftSQLServer, "WITH (NOLOCK)", "") & " WHERE PartnerID = ? AND Sign = 1 AND (OperType = ? OR OperType = ?)"
                                                          Dim debtValue As Double = ConvertTableItemsToDbl(db.ExecuteScalar(SQL, New Object() {m_partner.ID, CInt(TPaymentType.ptClaim), CInt(TPaymentType.ptPOSCredit)}))

                                                          ' Only a negative balance is kept as debt: -200
                                                          ' stays -200, while 0 or 75 becomes 0.
                                                          If debtValue < 0 Then
                                                              report.debt = debtValue
                                                          Else
                                                              report.debt = 0
                                                          End If

                                                          ' Prepayment
                                                          SQL = "SELECT SUM(Qtty * Mode) FROM Payments " & IIf(db.DatabaseType = Database.DatabaseTypes.MicrosoftSQLServer, "WITH (NOLOCK)", "") & " WHERE PartnerID = ? AND Sign = 1 AND OperType = ?"
                                                          ' The prepayment sum is not clamped, so it can have
                                                          ' either sign; its operation type is passed as a
                                                          ' literal number.
                                                          report.prepayment = ConvertTableItemsToDbl(db.ExecuteScalar(SQL, New Object() {m_partner.ID, 36}))

                                                          ' Selling last 30 days
                                                          SQL = String.Format("SELECT SUM(Qtty) FROM Payments " & IIf(db.DatabaseType = Database.DatabaseTypes.MicrosoftSQLServer, "WITH (NOLOCK)", "") & "WHERE PartnerID = {0} AND {1} <= {2} AND Sign = 1" & _
                                                                              " AND (OperType = 2 OR OperType = 16) AND Mode = 1", m_partner.ID, DatePartSQLQuery, 30)
                                                          ' The partner ID and both operation types are
                                                          ' inlined into the text here, so ExecuteScalar is
                                                          ' called without parameters; only Mode = 1 rows
                                                          ' count as income.
                                                          report.incomeForLast30Days = ConvertTableItemsToDbl(db.ExecuteScalar(SQL))

                                                          ' Average bill
                                                          SQL = String.Format("SELECT SUM(Qtty)/COUNT(Qtty) FROM Payments  " & IIf(db.DatabaseType = Database.DatabaseTypes.MicrosoftSQLServer, "WITH (NOLOCK)", "") & "WHERE PartnerID = {0} AND {1} <= {2} AND Sign = 1" & _
                                                                              " AND (OperType = ? OR OperType = ?) AND Mode = -1", m_partner.ID, DatePartSQLQuery, 30)
                                                          ' Averages Qtty over the partner's Mode = -1 rows in
                                                          ' the same 30-day window as SUM/COUNT; the ID is
                                                          ' inlined while the two operation types are bound.
                                                          report.averageBill = ConvertTableItemsToDbl(db.ExecuteScalar(SQL, New Object() {CInt(TPaymentType.ptClaim), CInt(TPaymentType.ptPOSCredit)}))

                                                          'Last 5 purchase
                                                          SQL = "SELECT TOP 5 Acct, SUM(Qtty * PriceOut) AS [Sum], MAX(Date) AS [Date] FROM Operations " & IIf(db.DatabaseType = Database.DatabaseTypes.MicrosoftSQLServer, "WITH (NOLOCK)", "") & " WHERE PartnerID = ? AND (OperType = ? OR OperType = ?) " & _
                                                                 "GROUP BY Acct ORDER BY MAX(UserRealTime) DESC"
                                                          ' SQLite takes LIMIT instead of TOP, so the TOP 5
                                                          ' text is removed and LIMIT 5 is appended after
                                                          ' ORDER BY, keeping the same five most recent
                                                          ' accounts.
                                                          If config.DatabaseType = TDBAccessType.SQLLite Then
                                                              SQL = SQL.Replace("TOP 5", "")
                                                              SQL = SQL + " LIMIT 5"
                                                          End If
                                                          ' A failure here is swallowed and leaves
                                                          ' lastFivePurchase at its previous value, which is
                                                          ' Nothing on the first run; the event is still set
                                                          ' afterwards.
                                                          Try
                                                              lastFivePurchase = db.ExecuteDataset(SQL, New Object() {m_partner.ID, 2, 16}).Tables(0)
                                                          Catch ex As Exception

                                                          End Try
                                                          GenerateReportDataEvent.Set()
                                                      End Sub)
    End Sub

    ''' <summary>
    ''' Converts visual basic value of data table column to double
    ''' </summary>
    ''' <param name="item">Value of the table column</param>
    ''' <returns>double value of the item</returns>
    ''' <remarks>0 if an exception is catched</remarks>
    Private Function ConvertTableItemsToDbl(ByVal item As Object) As Double
        ' Gives 0 for DBNull, which SUM returns over no rows, and for any failed conversion.
        Try
            If Not IsDBNull(item) Then
                Return CType(item, Double)
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Converts visual basic value of data table column to int
    ''' </summary>
    ''' <param name="item">Value of the table column</param>
    ''' <returns>int value of the item</returns>
    ''' <remarks>0 if an exception is catched</remarks>
    Private Function ConvertTableItemsToInt(ByVal item As Object) As Integer
        ' CType to Integer rounds a fractional value to the nearest even integer at .5, so 2.5
        ' becomes 2 and 3.5 becomes 4; DBNull or a failed conversion gives 0.
        Try
            If Not IsDBNull(item) Then
                Return CType(item, Integer)
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function
End Class
End Namespace
