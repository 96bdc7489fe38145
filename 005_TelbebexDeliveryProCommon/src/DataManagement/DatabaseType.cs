namespace Telbebex.DeliveryPro.Common.DataManagement
{
    /// <summary>
    /// The delivery files' names for the kinds of Telbebex.Data.Database.
    /// </summary>
    public static class DatabaseType
    {
        public const Database.DatabaseTypes MSSqlServer = Database.DatabaseTypes.SQLServer;
        public const Database.DatabaseTypes MSSql = Database.DatabaseTypes.SQLServer;
    }
}
