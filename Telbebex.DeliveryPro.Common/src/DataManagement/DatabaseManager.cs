/*
 * Lists the user databases on a SQL Server instance and runs table-creation scripts that are
 * embedded in an assembly. Each public method copies the user, password and server from a
 * configuration object into the shared SqlConnection builder. It then opens a Database from those
 * three values. GetDatabases connects with no database name and reads the server catalogue.
 * CreateTable connects to the configured database and executes a script found by a naming
 * convention. Because the builder is static, it keeps whatever the most recent call wrote, and
 * concurrent callers work on the same instance.
 */
using Telbebex.DeliveryPro.Common.Configuration;
using Telbebex.DeliveryPro.Common.Helpers;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

namespace Telbebex.DeliveryPro.Common.DataManagement
{
    /// <summary>
    /// Holds one shared connection-string builder for the whole process; every call below
    /// overwrites its user, password and server before opening a connection with them, through
    /// the delivery parts' Database.
    /// </summary>
    public static class DatabaseManager
    {
        /// <summary>
        /// Backing field for SqlConnection; it stays null until the getter is first read.
        /// </summary>
        static SqlConnectionStringBuilder sqlConnection;
        /// <summary>
        /// Gets or sets the database's information
        /// </summary>
        public static SqlConnectionStringBuilder SqlConnection
        {
            get
            {
                // The builder is created lazily on first read, so the getter does not hand back
                // null. After the setter stores null, the next read replaces it with a fresh,
                // empty builder.
                if (sqlConnection == null)
                {
                    sqlConnection = new SqlConnectionStringBuilder();
                }
                return sqlConnection;
            }
            set
            {
                // Assigning the instance already held returns early; any other value, null
                // included, replaces the field.
                if (sqlConnection == value)
                {
                    return;
                }
                sqlConnection = value;
            }
        }

        /// <summary>
        /// Gets the list of all databases on current server
        /// </summary>
        /// <returns></returns>
        public static List<string> GetDatabases(Configuration.Configuration config)
        {
            List<string> databaseList = new List<string>();
            try
            {
                // Only these three keys are overwritten on each call; any other settings already
                // on the shared builder stay as they were.
                SqlConnection.UserID = config.Username;
                SqlConnection.Password = config.Password;
                SqlConnection.DataSource = config.Server;
                // With no server name, no connection is attempted and the empty list is returned.
                if (!string.IsNullOrEmpty(SqlConnection.DataSource))
                {
                    // An empty database name is passed, so the query names master explicitly
                    // instead of relying on the connection's default database.
                    using (Database connection = new Database(SqlConnection.DataSource, SqlConnection.UserID, SqlConnection.Password, string.Empty, DatabaseType.MSSqlServer))
                    {
                        // The four system databases are excluded, so only user databases come
                        // back.
                        IDataReader result = connection.ExecuteReader("SELECT name FROM master.dbo.sysdatabases WHERE name NOT IN('master', 'tempdb', 'model', 'msdb')");

                        while (result.Read())
                        {
                            // Rows whose name is not a string, such as DBNull, are skipped rather
                            // than added as null.
                            if (result["name"] is string)
                            {
                                databaseList.Add(result["name"] as string);
                            }
                        }
                    }

                    return databaseList;
                }

                return databaseList;
            }
            catch
            {
                // Any failure (connection, login or query) is swallowed and returns whatever names
                // were gathered so far, possibly none, so callers cannot tell a failure from a
                // server with no user databases.
                return databaseList;
            }
        }

        /// <summary>
        /// Same steps as the overload above, for a kitchen assistant configuration; it writes into
        /// the same shared builder.
        /// </summary>
        public static List<string> GetDatabases(KitchenAssistantConfiguration config)
        {
            List<string> databaseList = new List<string>();
            try
            {
                SqlConnection.UserID = config.Username;
                SqlConnection.Password = config.Password;
                SqlConnection.DataSource = config.Server;
                if (!string.IsNullOrEmpty(SqlConnection.DataSource))
                {
                    using (Database connection = new Database(SqlConnection.DataSource, SqlConnection.UserID, SqlConnection.Password, string.Empty, DatabaseType.MSSqlServer))
                    {
                        IDataReader result = connection.ExecuteReader("SELECT name FROM master.dbo.sysdatabases WHERE name NOT IN('master', 'tempdb', 'model', 'msdb')");

                        while (result.Read())
                        {
                            if (result["name"] is string)
                            {
                                databaseList.Add(result["name"] as string);
                            }
                        }
                    }

                    return databaseList;
                }

                return databaseList;
            }
            catch
            {
                return databaseList;
            }
        }

        /// <summary>
        /// Unlike GetDatabases, this method has no catch, so a failed connection, a missing
        /// resource or a script error reaches the caller.
        /// </summary>
        public static void CreateTable(Configuration.Configuration config, string tableName, string targetAssembly)
        {
            SqlConnection.UserID = config.Username;
            SqlConnection.Password = config.Password;
            SqlConnection.DataSource = config.Server;
            using (Database connection = new Database(SqlConnection.DataSource, SqlConnection.UserID, SqlConnection.Password, config.DatabaseName, DatabaseType.MSSqlServer))
            {
                // The assembly's simple name is taken from before the first comma. For example,
                // targetAssembly "Shop.Data, Culture=neutral" with tableName "Orders" gives
                // "Shop.Data.Resources.OrdersTableScript.sql".
                string resourceName = targetAssembly.Split(',')[0] + ".Resources." + tableName + "TableScript" + ".sql";
                string scriptText = Utilities.GetEmbeddedResource(targetAssembly, resourceName);

                // The whole script text is sent as a single command against config.DatabaseName.
                connection.ExecuteNonQuery(scriptText);
            }
        }

        /// <summary>
        /// Determines whether table with given name exists in database
        /// </summary>
        /// <param name="database"></param>
        /// <param name="tableName"></param>
        /// <returns>True if table/view exists, False otherwise</returns>
        private static bool TableExists(SqlConnection connection, string database, string tableName)
        {
            string querySource = "SELECT CASE WHEN EXISTS((SELECT TABLE_NAME FROM [" + (database ?? string.Empty).Replace("]", "]]") +
                                 "].INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE @tableName)) THEN 1 ELSE 0 END";


            try
            {
                using (var sqlCommand = new SqlCommand(querySource, connection))
                {
                    sqlCommand.Parameters.AddWithValue("@tableName", (object)tableName ?? string.Empty);
                    return ((int)sqlCommand.ExecuteScalar()) == 1;                    
                }
            }
            catch
            {
                return false;
            }
        }
    }
}
