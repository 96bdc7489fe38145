Imports MySqlConnector

''' <summary>
''' The program's one way to its database. The MySQL kind runs on MySQL/MariaDB through
''' MySqlConnector; the given SQL is taken as written, with positional "?" parameters, and the
''' SQL Server forms that MySQL lacks are rewritten by SqlDialect before it runs.
''' </summary>
Public Class Database
    Implements IDisposable

    ''' <summary>
    ''' Several names share each value; Connection throws DatabaseConnectionException for every kind
    ''' but MySQL, so an object built from a path, which is the Access kind, holds settings but runs
    ''' no statement.
    ''' </summary>
    Public Enum DatabaseTypes
        Access = 0
        MSAccess = 0
        Jet = 0
        MSSQL = 1
        SQLServer = 1
        MicrosoftSQLServer = 1
        MySQL = 2
        Oracle = 3
        MS_Compact = 4
    End Enum

    Private m_type As DatabaseTypes
    Private m_path As String = String.Empty
    Private m_server As String = String.Empty
    Private m_user As String = String.Empty
    Private m_password As String = String.Empty
    Private m_name As String = String.Empty
    ''' <summary>
    ''' Connection timeout in seconds; Connection raises anything below 1 to 1 before the unsigned
    ''' conversion, so zero or a negative value never reaches CUInt.
    ''' </summary>
    Private m_timeout As Integer = 15
    Private m_oracleSID As String = String.Empty
    ''' <summary>
    ''' One connection per object, made on first use and reused by every later command; m_lock
    ''' serializes its use.
    ''' </summary>
    Private m_connection As MySqlConnection
    Private m_transaction As MySqlTransaction
    Private ReadOnly m_lock As New Object

    Public Sub New(ByVal path As String)
        m_type = DatabaseTypes.Access
        m_path = path
    End Sub

    Public Sub New(ByVal server As String, ByVal user As String, ByVal password As String, ByVal dbName As String, ByVal dbType As DatabaseTypes)
        m_server = server
        m_user = user
        m_password = password
        m_name = dbName
        m_type = dbType
    End Sub

    Public Sub New(ByVal server As String, ByVal user As String, ByVal password As String, ByVal dbName As String, ByVal dbType As DatabaseTypes, ByVal timeout As Integer)
        Me.New(server, user, password, dbName, dbType)
        m_timeout = timeout
    End Sub

    Public Sub New(ByVal server As String, ByVal user As String, ByVal password As String, ByVal dbName As String, ByVal dbType As DatabaseTypes, ByVal oracleSID As String)
        Me.New(server, user, password, dbName, dbType)
        m_oracleSID = oracleSID
    End Sub

#Region "Properties"
    Public ReadOnly Property DatabaseType() As DatabaseTypes
        Get
            Return m_type
        End Get
    End Property

    Public ReadOnly Property DatabasePath() As String
        Get
            Return m_path
        End Get
    End Property

    Public ReadOnly Property ServerName() As String
        Get
            Return m_server
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return m_user
        End Get
    End Property

    Public ReadOnly Property UserPassword() As String
        Get
            Return m_password
        End Get
    End Property

    Public ReadOnly Property DatabaseName() As String
        Get
            Return m_name
        End Get
    End Property
#End Region

#Region "Connection"
    ''' <summary>
    ''' Builds the connection string once, then before each use reopens the connection unless it is
    ''' Open; Close first resets a closed or broken connection so Open can start over, and a failed
    ''' open is raised through Translate.
    ''' </summary>
    Private Function Connection() As MySqlConnection
        If m_type <> DatabaseTypes.MySQL Then
            Throw New DatabaseConnectionException(String.Format("No {0} server can be reached from this program.", m_type))
        End If
        If m_connection Is Nothing Then
            Dim csb As New MySqlConnectionStringBuilder()
            csb.Server = m_server
            csb.UserID = m_user
            csb.Password = m_password
            csb.Database = m_name
            csb.ConnectionTimeout = CUInt(Math.Max(m_timeout, 1))
            csb.CharacterSet = "utf8mb4"
            ' AllowUserVariables lets statements use @ variables without MySqlConnector taking
            ' them for missing parameters; ConvertZeroDateTime gives zero dates back as
            ' DateTime.MinValue.
            csb.AllowUserVariables = True
            csb.ConvertZeroDateTime = True
            ' The flags are read back as numbers, as the program writes and compares them (0, 1, -1).
            csb.TreatTinyAsBoolean = False
            csb.Pooling = False
            m_connection = New MySqlConnection(csb.ConnectionString)
        End If
        If m_connection.State <> ConnectionState.Open Then
            Try
                m_connection.Close()
                m_connection.Open()
            Catch ex As MySqlException
                Throw Translate(ex)
            End Try
        End If
        Return m_connection
    End Function

    Private Function CreateCommand(ByVal sql As String, ByVal params() As Object) As MySqlCommand
        ' The SQL is rewritten for MySQL and bound to the connection and to the current
        ' transaction, Nothing outside one; the values become unnamed parameters in the order
        ' given, matching the ? marks from left to right.
        Dim cmd As New MySqlCommand(SqlDialect.ToMySql(sql), Connection(), m_transaction)
        For Each value As Object In Flatten(params)
            ' An enum value is sent as its number, so a member worth 2 reaches the server as 2;
            ' Nothing becomes DBNull.
            If TypeOf value Is [Enum] Then value = Convert.ToInt32(value)
            cmd.Parameters.Add(New MySqlParameter() With {.Value = If(value, DBNull.Value)})
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' The callers pass the values loose, as one Object() or as one list of them.
    ''' </summary>
    Private Shared Function Flatten(ByVal params() As Object) As IEnumerable(Of Object)
        ' Opens one level of lists: the values 1, a List holding 2 and 3, and "ab" give 1, 2, 3,
        ' "ab"; strings and byte arrays are enumerable but stay whole.
        Dim result As New List(Of Object)
        If params Is Nothing Then Return result
        For Each value As Object In params
            If TypeOf value Is IEnumerable AndAlso Not TypeOf value Is String AndAlso Not TypeOf value Is Byte() Then
                For Each item As Object In CType(value, IEnumerable)
                    result.Add(item)
                Next
            Else
                result.Add(value)
            End If
        Next
        Return result
    End Function

    Private Shared Function Translate(ByVal ex As MySqlException) As Exception
        ' Server error numbers are grouped into the program's own exception types, each keeping
        ' the MySqlException as its inner exception; any other number comes back unchanged and is
        ' thrown as it is.
        Select Case ex.Number
            Case 0, 1042, 1044, 1045, 1049, 2002, 2003, 2005, 2006, 2013
                Return New DatabaseConnectionException(ex.Message, ex)
            Case 1021, 1114
                Return New DatabaseNoSpaceException(ex.Message, ex)
            Case 126, 127, 145, 1194, 1195
                Return New DatabaseCorruptedException(ex.Message, ex)
            Case 1644
                Return New DatabaseTriggerMessageException(ex.Message, ex)
        End Select
        Return ex
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The object stays usable: the next command finds no connection and builds a new one.
        If m_connection IsNot Nothing Then m_connection.Dispose()
        m_connection = Nothing
    End Sub
#End Region

#Region "Execute"
    Public Function ExecuteReader(ByVal sql As String, ByVal ParamArray params() As Object) As IDataReader
        ' The whole result is loaded into a DataSet first, with the bit columns already turned
        ' into Booleans, and the reader walks its first table, so it holds no connection and takes
        ' no lock.
        Return ExecuteDataset(sql, params).Tables(0).CreateDataReader()
    End Function

    Public Function ExecuteScalar(ByVal sql As String, ByVal ParamArray params() As Object) As Object
        SyncLock m_lock
            Try
                Using cmd As MySqlCommand = CreateCommand(sql, params)
                    Return cmd.ExecuteScalar()
                End Using
            Catch ex As MySqlException
                Throw Translate(ex)
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns the number of rows the statement matched.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal sql As String, ByVal ParamArray params() As Object) As Integer
        SyncLock m_lock
            Try
                Using cmd As MySqlCommand = CreateCommand(sql, params)
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch ex As MySqlException
                Throw Translate(ex)
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Statements that build or seed the database itself; on MySQL they run as any other.
    ''' </summary>
    Public Function ExecuteNonQuerySpecial(ByVal sql As String, ByVal ParamArray params() As Object) As Integer
        Return ExecuteNonQuery(sql, params)
    End Function

    ''' <summary>
    ''' A call with one String after the SQL picks this overload, so that string names the table and
    ''' is never sent as a parameter.
    ''' </summary>
    Public Function ExecuteDataset(ByVal sql As String, ByVal tableName As String) As DataSet
        Dim ds As New DataSet
        FillDataset(sql, ds, New String() {tableName})
        Return ds
    End Function

    Public Function ExecuteDataset(ByVal sql As String, ByVal ParamArray params() As Object) As DataSet
        Dim ds As New DataSet
        FillDataset(sql, ds, New String() {"Table"}, params)
        Return ds
    End Function

    ''' <summary>
    ''' The first result set is filled under tableNames(0); each further name is registered as the
    ''' mapping of the adapter's source tables Table1, Table2 and so on.
    ''' </summary>
    Public Sub FillDataset(ByVal sql As String, ByVal ds As DataSet, ByVal tableNames() As String, ByVal ParamArray params() As Object)
        SyncLock m_lock
            Try
                Using cmd As MySqlCommand = CreateCommand(sql, params)
                    Using adapter As New MySqlDataAdapter(cmd)
                        For i As Integer = 1 To tableNames.Length - 1
                            adapter.TableMappings.Add("Table" & i, tableNames(i))
                        Next
                        adapter.Fill(ds, tableNames(0))
                    End Using
                End Using
                ' Every table in ds goes through the conversion, including tables filled by
                ' earlier calls; those have no ULong columns left, so they stay as they are.
                For Each table As DataTable In ds.Tables
                    BitsAsBooleans(table)
                Next
            Catch ex As MySqlException
                Throw Translate(ex)
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' SQL Server's bit columns are BIT in MySQL, which comes back as a number: they are read as
    ''' Booleans, as SQL Server gives them.
    ''' </summary>
    Private Shared Sub BitsAsBooleans(ByVal table As DataTable)
        ' ToArray takes the columns up front because the loop changes the collection. Each bit
        ' column is renamed with ~ to free its name, copied into a Boolean column of that name
        ' (nonzero gives True, 0 False, NULL stays DBNull), moved to the old ordinal and removed;
        ' AcceptChanges keeps the copied rows from counting as modified.
        For Each bit As DataColumn In table.Columns.Cast(Of DataColumn)().Where(Function(c) c.DataType Is GetType(ULong)).ToArray()
            Dim flag As New DataColumn(bit.ColumnName, GetType(Boolean))
            bit.ColumnName &= "~"
            table.Columns.Add(flag)
            For Each row As DataRow In table.Rows
                row(flag) = If(row.IsNull(bit), CObj(DBNull.Value), CULng(row(bit)) <> 0)
            Next
            flag.SetOrdinal(bit.Ordinal)
            table.Columns.Remove(bit)
            table.AcceptChanges()
        Next
    End Sub

    ''' <summary>
    ''' The ID of the last row this connection inserted into the table.
    ''' </summary>
    Public Function Identity(ByVal tableName As String) As Integer
        ' LAST_INSERT_ID belongs to the connection, so this must follow the insert on the same
        ' Database object with no other insert between; CInt throws if the ID is beyond Integer's
        ' range.
        Return CInt(ExecuteScalar("SELECT LAST_INSERT_ID()"))
    End Function

    Public Sub ApplicationLog(ByVal message As String, ByVal userID As Integer)
        ' LogDate is the local clock time from Now, sent as a parameter.
        ExecuteNonQuery("INSERT INTO applicationlog (Message, UserID, LogDate) VALUES (?, ?, ?)", message, userID, Now)
    End Sub

    ''' <summary>
    ''' Makes a text safe inside a quoted SQL literal.
    ''' </summary>
    Public Function ParseInputParameter(ByVal value As String, ByVal isLike As Boolean) As String
        ' Quotes are doubled and, for MySQL, where a backslash escapes inside literals,
        ' backslashes are doubled too: a'b\c becomes a''b\\c.
        If value Is Nothing Then Return String.Empty
        Dim result As String = value.Replace("'", "''")
        If m_type = DatabaseTypes.MySQL Then result = result.Replace("\", "\\")
        Return result
    End Function
#End Region

#Region "Transactions"
    Public Sub BeginTransaction()
        SyncLock m_lock
            ' The transaction is kept on the object, and CreateCommand attaches it to every
            ' command until commit or rollback; CommitTransaction needs one open, while
            ' RollBackTransaction also accepts none.
            m_transaction = Connection().BeginTransaction()
        End SyncLock
    End Sub

    Public Sub CommitTransaction()
        SyncLock m_lock
            m_transaction.Commit()
            ' Cleared so later commands run outside a transaction.
            m_transaction = Nothing
        End SyncLock
    End Sub

    Public Sub RollBackTransaction()
        SyncLock m_lock
            If m_transaction IsNot Nothing Then m_transaction.Rollback()
            m_transaction = Nothing
        End SyncLock
    End Sub
#End Region

End Class
