Imports Telbebex.Data

Public Class DatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this database is dropped and recreated before
    ''' every test and dropped again in Dispose.
    ''' </summary>
    Private Const TestDatabase As String = "telbebex_test_data"
    Private ReadOnly db As Database

    Public Sub New()
        ' The connection names no database because the test database may not exist yet.
        Dim server As New Database("127.0.0.1", "root", "", String.Empty, Database.DatabaseTypes.MySQL)
        server.ExecuteNonQuery("DROP DATABASE IF EXISTS " & TestDatabase)
        server.ExecuteNonQuery("CREATE DATABASE " & TestDatabase)
        server.Dispose()
        db = New Database("127.0.0.1", "root", "", TestDatabase, Database.DatabaseTypes.MySQL)
        db.ExecuteNonQuery("CREATE TABLE goods (ID INT AUTO_INCREMENT PRIMARY KEY, Code VARCHAR(50), Name VARCHAR(255), PriceOut2 DOUBLE NULL, Deleted TINYINT(1) DEFAULT 0)")
        ' The three rows get IDs 1, 2 and 3 in this order; Pear's PriceOut2 is NULL.
        db.ExecuteNonQuery("INSERT INTO goods (Code, Name, PriceOut2) VALUES (?, ?, ?), (?, ?, ?), (?, ?, ?)", "1", "Apple", 1.5, "2", "Pear", Nothing, "3", "Plum", 3.0)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        db.ExecuteNonQuery("DROP DATABASE " & TestDatabase)
        db.Dispose()
    End Sub

    <Fact>
    Public Sub SqlServerFormsRunOnMySql()
        ' SQL Server forms (TOP, brackets, NOLOCK, ISNULL, IIF, LEN, N'') run here against MySQL.
        ' The rows with ID above 1 in descending order start with Plum, ID 3.
        Assert.Equal("Plum", db.ExecuteScalar("SELECT TOP 1 [Name] FROM goods WITH (NOLOCK) WHERE ID > ? ORDER BY ID DESC", 1))
        Assert.Equal(0.0, CDbl(db.ExecuteScalar("SELECT ISNULL(PriceOut2, 0) FROM goods WHERE Name = N'Pear'")))
        ' Apple's 1.5 is below 2, so the result is "cheap".
        Assert.Equal("cheap", db.ExecuteScalar("SELECT IIF(PriceOut2 < 2, 'cheap', 'dear') FROM goods WHERE Code = ?", New Object() {"1"}))
        ' Pear and Plum both have four letters; Apple has five. The lowest ID among them is Pear's
        ' 2.
        Assert.Equal("Pear", db.ExecuteScalar("SELECT Name FROM goods WHERE ID = (SELECT TOP 1 ID FROM goods WHERE LEN(Name) = 4 ORDER BY ID)"))
    End Sub

    <Fact>
    Public Sub DatasetAndReaderTakeParametersAndTableName()
        Dim ds As DataSet = db.ExecuteDataset("SELECT * FROM goods WHERE Deleted = ? ORDER BY Code", New List(Of Object) From {0})
        Assert.Equal(3, ds.Tables(0).Rows.Count)
        ' A string second argument is taken as the name of the result table.
        Assert.Equal("goods", db.ExecuteDataset("SELECT ID FROM goods", "goods").Tables(0).TableName)
        Using reader As IDataReader = db.ExecuteReader("SELECT Name FROM goods WHERE Code IN (?, ?) ORDER BY Code", "2", "3")
            Assert.True(reader.Read())
            Assert.Equal("Pear", reader.GetString(0))
        End Using
    End Sub

    <Fact>
    Public Sub ExecuteNonQueryCountsMatchedRowsAndIdentityTheNewRow()
        ' All three rows count even though none of their values changes, so the result is the
        ' number of matched rows.
        Assert.Equal(3, db.ExecuteNonQuery("UPDATE goods SET Deleted = 0"))
        db.ExecuteNonQuery("INSERT INTO goods (Code, Name) VALUES (?, ?)", "4", "Fig")
        Assert.Equal(4, db.Identity("goods"))
    End Sub

    <Fact>
    Public Sub UnreachableDatabaseRaisesDatabaseConnectionException()
        ' Constructing with a missing database doesn't fail; the exception comes with the first
        ' query.
        Dim missing As New Database("127.0.0.1", "root", "", "telbebex_no_such_db", Database.DatabaseTypes.MySQL)
        Assert.Throws(Of DatabaseConnectionException)(Function() missing.ExecuteScalar("SELECT 1"))
    End Sub

End Class
