namespace Telbebex.DeliveryPro.Common.DataManagement
{
    /// <summary>
    /// The delivery parts' names for the kind of the warehouse program's database server.
    /// </summary>
    public static class DatabaseType
    {
        public const Database.DatabaseTypes MSSqlServer = Database.DatabaseTypes.SQLServer;
        public const Database.DatabaseTypes MSSql = Database.DatabaseTypes.SQLServer;
    }

    /// <summary>
    /// The delivery parts' connection to the warehouse program's database: a Telbebex.Data.Database,
    /// so it can be handed to the program's own classes. The delivery code names that database's
    /// server SQL Server; here the program's database is on MySQL/MariaDB, the one server the data
    /// layer reaches, so the connection is made to it whatever kind is named.
    /// </summary>
    public class Database : Telbebex.Data.Database
    {
        public Database(string server, string user, string password, string dbName, DatabaseTypes dbType)
            : base(server, user, password, dbName, DatabaseTypes.MySQL)
        {
        }
    }
}
