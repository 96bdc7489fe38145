' Computes sales figures for one object from the Payments table. The constructor opens its own
' Database from the given connection settings and at once runs three aggregate queries, caching
' their results in a private report structure that the read-only properties return. Replacing
' BaseObjectData re-runs those queries. DateFrom and DateTo affect only Debt, which queries fresh
' on every read. DatePartSQLQuery supplies a day-difference expression for each database type so
' the same filters work on each backend.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro.Entities
Public Class ObjectInfo
    Private db As Database
    Private config As Configuration
    Private m_object As TObject
    Private report As ObjectReport
    Private m_dateFrom As Date
    Private m_dateTo As Date

    ''' <summary>
    ''' Builds a separate Database instead of reusing dbApp: Access needs only the file path, while
    ''' other types copy the server, credentials, database name and type.
    ''' </summary>
    Public Sub New(ByVal dbApp As Database, ByVal config As Configuration, ByRef [object] As TObject)
        If dbApp.DatabaseType = Database.DatabaseTypes.MSAccess Then
            db = New Database(dbApp.DatabasePath)
        Else
            db = New Database(dbApp.ServerName, dbApp.UserName, dbApp.UserPassword, dbApp.DatabaseName, dbApp.DatabaseType, 15)
        End If

        Me.config = config
        m_object = [object]

        ' Runs before the date range is set, which does not matter because none of the three
        ' report queries reads m_dateFrom or m_dateTo.
        GenerateReportData()

        ' The default range runs from a fixed early date up to the moment of construction, so Debt
        ' covers that whole span until DateFrom or DateTo are changed.
        m_dateFrom = DateSerial(1991, 1, 1)
        m_dateTo = Date.Now
    End Sub

    Private Structure ObjectReport
        Friend incomeForLast30Days As Double
        Friend incomeForCurrentDay As Double
        Friend averageBill As Double
        Friend debtToObject As Double
    End Structure

    Public Property BaseObjectData() As TObject
        Get
            Return m_object
        End Get
        Set(ByVal value As TObject)
            m_object = value
            ' Assigning a new object recomputes the cached report synchronously, so the setter
            ' blocks until three queries finish.
            GenerateReportData()
        End Set
    End Property

    Public ReadOnly Property IncomeForLast30Days() As Double
        Get
            Return report.incomeForLast30Days
        End Get
    End Property

    Public ReadOnly Property IncomeForCurrentDay() As Double
        Get
            Return report.incomeForCurrentDay
        End Get
    End Property

    Public ReadOnly Property AverageBill() As Double
        Get
            Return report.averageBill
        End Get
    End Property

    Public ReadOnly Property Debt() As Double
        Get
            ' Sums Qtty * Mode, so Mode acts as a sign. DateTo is passed as the next day with a
            ' strict <, which keeps every row on DateTo itself whatever its time: a DateTo on day
            ' D gives the bound Date < D+1.
            Dim SQL As String = "SELECT SUM(Qtty * Mode) FROM Payments " & _
                                " WHERE ObjectID = ? AND Sign = 1 AND (OperType = ? OR OperType = ?) AND Date >= ? " & _
                                " AND Date < ?"

            Dim debtValue As Double = ConvertTableItemsToDbl( _
                db.ExecuteScalar(SQL, New Object() {m_object.ID, CInt(TPaymentType.ptClaim), CInt(TPaymentType.ptPOSCredit), m_dateFrom.ToString("yyyy-MM-dd"), m_dateTo.AddDays(1).ToString("yyyy-MM-dd")}))
            ' Only a negative balance counts as debt: a sum of -150 is returned as -150, while 0
            ' or +40 gives 0. The result is also written into report.
            If debtValue < 0 Then
                report.debtToObject = debtValue
            Else
                report.debtToObject = 0
            End If

            Return report.debtToObject
        End Get
    End Property

    Public Property DateFrom() As Date
        Get
            Return m_dateFrom
        End Get
        Set(ByVal value As Date)
            m_dateFrom = value
        End Set
    End Property

    Public Property DateTo() As Date
        Get
            Return m_dateTo
        End Get
        Set(ByVal value As Date)
            m_dateTo = value
        End Set
    End Property

    ''' <summary>
    ''' Yields an expression for the whole days from a row's Date up to now. Rows dated today give
    ''' 0, so &lt;= 30 covers today plus the 30 preceding days and = 0 selects today only.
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

    Private Sub GenerateReportData()
        Dim SQL As String
        ' Selling last 30 days
        SQL = String.Format("SELECT SUM(Qtty) FROM Payments WHERE ObjectID = ?" & _
                            " AND {0} <= {1} AND Sign = 1 AND (OperType = ? OR OperType = ?) AND Mode = 1", DatePartSQLQuery, 30)
        report.incomeForLast30Days = ConvertTableItemsToDbl(db.ExecuteScalar(SQL, New Object() {m_object.ID, CInt(TPaymentType.ptClaim), CInt(TPaymentType.ptPOSCredit)}))

        ' Average bill
        SQL = String.Format("SELECT SUM(Qtty)/COUNT(Qtty) FROM Payments WHERE ObjectID = {0}" & _
                            " AND {1} <= {2} AND Sign = 1 AND (OperType = ? OR OperType = ?) AND Mode = -1", m_object.ID, DatePartSQLQuery, 30)
        ' Averages as SUM divided by COUNT over Mode = -1 rows, where the income sums take Mode =
        ' 1. The object ID is formatted into the text, so only the two operation types are bound.
        report.averageBill = ConvertTableItemsToDbl(db.ExecuteScalar(SQL, New Object() {CInt(TPaymentType.ptClaim), CInt(TPaymentType.ptPOSCredit)}))

        ' Selling current day
        SQL = String.Format("SELECT SUM(Qtty) FROM Payments WHERE ObjectID = ?" & _
                            " AND {0} = {1} AND Sign = 1 AND (OperType = ? OR OperType = ?) AND Mode = 1", DatePartSQLQuery, 0)
        report.incomeForCurrentDay = ConvertTableItemsToDbl(db.ExecuteScalar(SQL, New Object() {m_object.ID, CInt(TPaymentType.ptClaim), CInt(TPaymentType.ptPOSCredit)}))
    End Sub


    ''' <summary>
    ''' Converts visual basic value of data table column to double
    ''' </summary>
    ''' <param name="item">Value of the table column</param>
    ''' <returns>double value of the item</returns>
    ''' <remarks>0 if an exception is catched</remarks>
    Private Function ConvertTableItemsToDbl(ByVal item As Object) As Double
        ' Returns 0 for DBNull, which SUM yields when no rows match, and for any value that cannot
        ' convert to Double, since the exception is swallowed; Nothing also converts to 0.
        Try
            If Not IsDBNull(item) Then
                Return CType(item, Double)
            End If
        Catch ex As Exception

        End Try
        Return 0
    End Function

End Class
End Namespace
