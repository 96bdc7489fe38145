' Gathers a stock and price snapshot for one good: total quantity summed over all Store rows, the
' five most recent delivery groups, the five most recent sale groups for one partner, and a markup
' percentage from the good's own prices. The constructor builds its own Database from the caller's
' connection settings and loads all report data before returning. Assigning BaseGoodData reloads
' everything, but assigning PartnerID does not, so GenerateReportData must be called again before
' LastFiveSales reflects a new partner.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro.Entities
    Public Class GoodInfo

        ''' <summary>
        ''' A separate Database instance created in the constructor, so the report queries run on
        ''' their own object rather than on the caller's dbApp.
        ''' </summary>
        Private goodDatabase As Database
        Private config As Configuration
        Private good As TGood
        ''' <summary>
        ''' Replaced as a whole on each GenerateReportData run; readers get the table from the most
        ''' recent run.
        ''' </summary>
        Private m_lastFiveDeliveries As DataTable
        Private lastFiveSalesToCurrentPartner As DataTable
        Private m_totalQtty As Double
        Private selectedPartnerID As Integer
        Private selectedObjectID As Integer

        ''' <summary>
        ''' The connection type chooses the Database overload: Access needs only the file path, and
        ''' every other type reuses server, credentials, database name and type. Report data loads
        ''' before the constructor returns, so any query failure surfaces here.
        ''' </summary>
        Sub New(ByVal dbApp As Database, ByVal config As Configuration, ByRef good As TGood, ByVal selectedPartner As Integer, ByVal selectedObject As Integer)
            If dbApp.DatabaseType = Data.Database.DatabaseTypes.Access Then
                Me.goodDatabase = New Database(dbApp.DatabasePath)
            Else
                Me.goodDatabase = New Database(dbApp.ServerName, dbApp.UserName, dbApp.UserPassword, dbApp.DatabaseName, dbApp.DatabaseType, 15)
            End If

            Me.config = config
            Me.good = good
            Me.selectedPartnerID = selectedPartner
            Me.selectedObjectID = selectedObject

            GenerateReportData()
        End Sub

        Public Property BaseGoodData() As TGood
            Get
                Return Me.good
            End Get
            Set(value As TGood)
                Me.good = value
                Me.GenerateReportData()
            End Set
        End Property

        Public Property PartnerID() As Integer
            Get
                Return Me.selectedPartnerID
            End Get
            Set(value As Integer)
                Me.selectedPartnerID = value
            End Set
        End Property

        Public Property ObjectID() As Integer
            Get
                Return Me.selectedObjectID
            End Get
            Set(value As Integer)
                Me.selectedObjectID = value
            End Set
        End Property

        Public ReadOnly Property TotalQtty() As Double
            Get
                Return Me.m_totalQtty
            End Get
        End Property

        ''' <summary>
        ''' Read from the TGood passed in rather than queried, unlike TotalQtty, which sums every
        ''' Store row for the good.
        ''' </summary>
        Public ReadOnly Property QttyIntoObject() As Double
            Get
                Return Me.good.Qtty
            End Get
        End Property

        ''' <summary>
        ''' Markup over purchase price in percent, e.g. PriceIn 80 and PriceOut 100 give (100 / 80 -
        ''' 1) * 100 = 25. A zero PriceIn returns 0 instead of dividing by zero.
        ''' </summary>
        Public ReadOnly Property PriceMargin() As Double
            Get
                Dim retVal As Double
                If Me.good.PriceIn <> 0 Then
                    retVal = ((Me.good.PriceOut / Me.good.PriceIn) - 1) * 100
                Else
                    retVal = 0
                End If
                Return retVal
            End Get
        End Property

        Public ReadOnly Property LastFiveDeliveries() As DataTable
            Get
                Return Me.m_lastFiveDeliveries
            End Get
        End Property


        Public ReadOnly Property LastFiveSales() As DataTable
            Get
                Return Me.lastFiveSalesToCurrentPartner
            End Get
        End Property

        Private ReadOnly Property DatePartSQLQuery() As String
            Get
                Dim datepartSql As String = String.Empty
                Select Case Me.config.DatabaseType
                    Case Common.TDBAccessType.ADO
                        datepartSql = "Datediff(""d"", Date, NOW())"
                    Case Common.TDBAccessType.MySQL
                        datepartSql = "DATEDIFF(NOW(), Date)"
                    Case Else
                        datepartSql = "DATEDIFF(DAY, Date, GETDATE())"
                End Select
                Return datepartSql
            End Get
        End Property

        ''' <summary>
        ''' Runs three queries in order and overwrites the cached total and both tables, using the
        ''' current good and the partner ID held at the time of the call.
        ''' </summary>
        Public Sub GenerateReportData()
            Dim sqlString As String

            sqlString = "SELECT SUM(Qtty) FROM Store WHERE GoodID = ?"
            ' SUM over no matching rows returns DBNull, which ConvertTableItemsToDbl turns into 0.
            Me.m_totalQtty = ConvertTableItemsToDbl(Me.goodDatabase.ExecuteScalar(sqlString, Me.good.ID))

            ' Rows are grouped by date and purchase price, so one date with two prices yields two
            ' rows; TOP 5 limits those groups, not individual operations.
            sqlString = "SELECT TOP 5 Date, SUM(Qtty) AS [Quantity], PriceIn FROM Operations WHERE OperType = ? And GoodID = ? GROUP BY Date, PriceIn ORDER BY Date DESC"
            ' MySQL has no TOP clause, so the row limit moves to a trailing LIMIT 5.
            If Me.config.DatabaseType = Common.TDBAccessType.MySQL Then
                sqlString = sqlString.Replace("TOP 5", "")
                sqlString += " LIMIT 5"
            End If


            ' Placeholders bind by position: the fixed operation type 1 first, then the good ID.
            Me.m_lastFiveDeliveries = goodDatabase.ExecuteDataset(sqlString, 1, Me.good.ID).Tables(0)

            sqlString = "SELECT TOP 5 Date, SUM(Qtty) AS [Quantity], PriceOut FROM Operations WHERE OperType in (?, ?) AND GoodID = ? AND PartnerID = ? GROUP BY Date, PriceOut ORDER BY Date DESC"
            If Me.config.DatabaseType = Common.TDBAccessType.MySQL Then
                sqlString = sqlString.Replace("TOP 5", "")
                sqlString += " LIMIT 5"
            End If


            ' Both operation type codes 2 and 16 are matched, and the partner filter uses
            ' selectedPartnerID as it stands when this runs.
            lastFiveSalesToCurrentPartner = goodDatabase.ExecuteDataset(sqlString, 2, 16, Me.good.ID, Me.selectedPartnerID).Tables(0)

        End Sub


        ''' <summary>
        ''' Returns 0 both for DBNull and for any value CDbl cannot convert, because the exception
        ''' is caught and discarded.
        ''' </summary>
        Private Function ConvertTableItemsToDbl(ByVal item As Object) As Double
            Try
                If Not IsDBNull(item) Then
                    ConvertTableItemsToDbl = CDbl(item)
                    Exit Function
                End If
            Catch ex As Exception
            End Try
            ConvertTableItemsToDbl = 0
        End Function

    End Class
End Namespace
