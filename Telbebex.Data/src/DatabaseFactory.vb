''' <summary>
''' What is needed to make a new database on a server.
''' </summary>
Public Class DatabaseInfo
    Public DatabaseType As Database.DatabaseTypes = Database.DatabaseTypes.MySQL
    Public ServerName As String
    Public UserName As String
    Public UserPassword As String
    Public DatabaseName As String
End Class

Public Class DatabaseFactory
    ''' <summary>
    ''' Creates the empty database on the server and returns a connection to it.
    ''' </summary>
    Public Shared Function CreateNewDatabase(ByVal details As DatabaseInfo) As Database
        Dim server As New Database(details.ServerName, details.UserName, details.UserPassword, String.Empty, details.DatabaseType)
        server.ExecuteNonQuery("CREATE DATABASE `" & details.DatabaseName.Replace("`", "``") & "`")
        server.Dispose()
        Return New Database(details.ServerName, details.UserName, details.UserPassword, details.DatabaseName, details.DatabaseType)
    End Function
End Class
