Imports Telbebex.Data
Imports Telbebex.Setup

Namespace WarehousePro.Entities
Public Class OperatorInfo
#Region "Class variables"
  ''' <summary>
  ''' Private connection built in the constructor from the passed database's settings, so queries
  ''' here do not run on the caller's connection object.
  ''' </summary>
  Private dataBase As Database
  Private config As Configuration
  ''' <summary>
  ''' Operator whose ID filters every payment query; replacing it through BaseOperatorData
  ''' recomputes the cached report.
  ''' </summary>
  Private user As Common.CommonModule.TUser
  ''' <summary>
  ''' Cached figures filled by GenerateReportData; the income and average-bill properties return
  ''' these values without querying again.
  ''' </summary>
  Private report As UserReport
#End Region

#Region "Class Handlers"
  Public Sub New(ByVal dbApp As Database, ByVal config As Configuration, ByRef user As Common.CommonModule.TUser)
    ' A Jet database is opened by file path alone; any other type is opened by server, credentials
    ' and database name taken from dbApp.
    If dbApp.DatabaseType = Database.DatabaseTypes.Jet Then
      dataBase = New Database(dbApp.DatabasePath)
    Else
      dataBase = New Database(dbApp.ServerName, dbApp.UserName, dbApp.UserPassword, dbApp.DatabaseName, dbApp.DatabaseType, 15)
    End If
    Me.config = config
    Me.user = user
    ' Report figures are computed here so the read-only properties have values right after
    ' construction; they do not use the debt period set below.
    GenerateReportData()

    ' Initialize the start of the debt period at 01.01.1991
    m_dateFrom = New DateTime(1991, 1, 1)
    ' End of the debt period is the current date
    m_dateTo = DateTime.Now
  End Sub
#End Region

#Region "Public properties"
  Public Property BaseOperatorData() As Common.CommonModule.TUser
    Get
      Return user
    End Get
    Set(ByVal value As Common.CommonModule.TUser)
      user = value
      ' Recomputes the cached figures so they match the new operator's ID.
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
      Dim value As Double
      ' Mode acts as a sign on each amount, so the sum nets positive and negative rows of claim
      ' and POS-credit operations within the DateFrom to DateTo period.
      Dim sql As String = "SELECT SUM(Qtty * Mode) FROM Payments " & _
                            "WHERE UserID = ? " & _
                            "AND Sign = 1 " & _
                            "AND (OperType = ? OR OperType = ?) " & _
                            "AND Date>= ? AND Date < ?"
      ' The upper bound is the day after DateTo, written as a date-only string with a strict
      ' less-than, so every payment on the DateTo day counts whatever its time; a NULL sum becomes
      ' 0.
      value = ConvertTableItemsToDbl(dataBase.ExecuteScalar(sql, user.ID, CInt(Common.CommonModule.TPaymentType.ptClaim), CInt(Common.CommonModule.TPaymentType.ptPOSCredit), _
                               m_dateFrom.ToString("yyyy-MM-dd"), m_dateTo.AddDays(1).ToString("yyyy-MM-dd")))
      ' Only a negative net is treated as debt, and zero or positive nets report 0; unlike the
      ' other figures, Debt is queried again on each read.
      If value < 0 Then
        report.debt = value
      Else
        report.debt = 0
      End If
      Return report.debt
    End Get
  End Property

  Private m_dateFrom As DateTime
  ''' <summary>
  ''' Gets or sets the start of the period in which 
  ''' the debt is calculated.
  ''' </summary>
  Public Property DateFrom() As DateTime
    Get
      Return m_dateFrom
    End Get
    Set(ByVal value As DateTime)
      m_dateFrom = value
    End Set
  End Property

  Private m_dateTo As DateTime
  ''' <summary>
  ''' Gets or sets the end of the period in which
  ''' the debt is calculated
  ''' </summary>
  Public Property DateTo() As DateTime
    Get
      Return m_dateTo
    End Get
    Set(ByVal value As DateTime)
      m_dateTo = value
    End Set
  End Property

#End Region

#Region "Private methods and properties"
  ''' <summary>
  ''' Builds, in the dialect chosen by config.DatabaseType, an expression for the whole days from a
  ''' payment's Date up to now; any type other than Access or MySQL gets the SQL Server form.
  ''' </summary>
  Private ReadOnly Property DatePartSQLQuery() As String
    Get
      Dim result As String = String.Empty
      Select Case config.DatabaseType
        Case Common.TDBAccessType.Access
          result = "Datediff(""d"", Date, NOW())"
        Case Common.TDBAccessType.MySQL
          result = "DATEDIFF(NOW(), Date)"
        Case Else
          result = "DATEDIFF(DAY, Date, GETDATE())"
      End Select
      Return result
    End Get
  End Property

  ''' <summary>
  ''' Runs three scalar queries for the current operator and stores the results in report. The day
  ''' expression and day limits are formatted into the SQL text, while the user ID and the two
  ''' operation types are bound as parameters in that order.
  ''' </summary>
  Public Sub GenerateReportData()
    Dim sql As String

    ' get the sum of money collected from the operator for last 30 days
    sql = String.Format("SELECT SUM(Qtty) " & _
                        "FROM Payments " & _
                        "WHERE UserID = ? " & _
                        "AND {0} <= {1} " & _
                        "AND Sign = 1 " & _
                        "AND (OperType = ? OR OperType = ?) " & _
                        "AND Mode = 1", DatePartSQLQuery, 30)
    report.incomeForLast30Days = ConvertTableItemsToDbl(dataBase.ExecuteScalar(sql, user.ID, CInt(Common.CommonModule.TPaymentType.ptClaim), CInt(Common.CommonModule.TPaymentType.ptPOSCredit)))

    ' get the sum of money collected from the operator for the current day
    sql = String.Format("SELECT SUM(Qtty) " & _
                        "FROM Payments " & _
                        "WHERE UserID = ? " & _
                        "AND {0} = {1} " & _
                        "AND Sign = 1 " & _
                        "AND (OperType = ? OR OperType = ?) " & _
                        "AND Mode = 1", DatePartSQLQuery, 0)
    report.incomeForCurrentDay = ConvertTableItemsToDbl(dataBase.ExecuteScalar(sql, user.ID, CInt(Common.CommonModule.TPaymentType.ptClaim), CInt(Common.CommonModule.TPaymentType.ptPOSCredit)))

    ' calculate the average bill amount in payments for the last 30 days
    sql = String.Format("SELECT SUM(Qtty)/COUNT(Qtty) " & _
                        "FROM Payments " & _
                        "WHERE UserID = ? " & _
                        "AND {0} <= {1} " & _
                        "AND Sign = 1 " & _
                        "AND (OperType = ? OR OperType = ?) " & _
                        "AND Mode = -1", DatePartSQLQuery, 30)
    report.averageBill = ConvertTableItemsToDbl(dataBase.ExecuteScalar(sql, user.ID, CInt(Common.CommonModule.TPaymentType.ptClaim), CInt(Common.CommonModule.TPaymentType.ptPOSCredit)))
  End Sub

  ''' <summary>
  ''' Returns 0 for DBNull and for any value that cannot be converted to Double, so empty or
  ''' unreadable results read as zero.
  ''' </summary>
  Private Function ConvertTableItemsToDbl(ByVal item As Object) As Double
    Try
      If Not IsDBNull(item) Then
        Return CType(item, Double)
      End If
    Catch ex As Exception
    End Try
    Return 0
  End Function

#End Region

#Region "Classes and Structs"
  ''' <summary>
  ''' As a value type, the report field starts with every figure at 0.
  ''' </summary>
  Private Structure UserReport
    Public incomeForLast30Days As Double
    Public incomeForCurrentDay As Double
    Public averageBill As Double
    Public debt As Double
  End Structure
#End Region

End Class
End Namespace
