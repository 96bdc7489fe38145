using System.Globalization;
using System.IO;
using System.Threading;
using Telbebex.Common;
using Telbebex.Setup;

namespace Telbebex.Delivery.Tests
{
    /// <summary>
    /// Databases made the way Settings' New base makes them, each with a settings file of its own.
    /// </summary>
    internal static class TestDatabase
    {
        public const string ServerName = "127.0.0.1";

        public static Database Create(string name)
        {
            CommonModule.SetMDIPercent = percent => { };
            Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US");
            Resources.Dictionary.Culture = Thread.CurrentThread.CurrentUICulture;
            using (var server = new Database(ServerName, "root", string.Empty, string.Empty, Database.DatabaseTypes.MySQL))
            {
                server.ExecuteNonQuery("DROP DATABASE IF EXISTS `" + name + "`");
                Settings(name, true).CreateServerDatabase(server, TDBAccessType.MySQL, name, string.Empty);
            }
            return new Database(ServerName, "root", string.Empty, name, Database.DatabaseTypes.MySQL);
        }

        /// <summary>
        /// The settings of the named database; fresh starts them anew.
        /// </summary>
        public static Configuration Settings(string name, bool fresh = false)
        {
            string file = Path.Combine(Path.GetTempPath(), name + ".config");
            if (fresh && File.Exists(file)) File.Delete(file);
            var config = new Configuration(file);
            if (fresh)
            {
                config.DatabaseType = TDBAccessType.MySQL;
                config.ServerName = ServerName;
                config.UserName = "root";
                config.DatabaseName = name;
            }
            return config;
        }

        /// <summary>
        /// The culture the delivery repositories set on their thread: dates read dd.MM.yyyy HH:mm:ss.
        /// </summary>
        public static void UseDeliveryCulture()
        {
            var culture = new CultureInfo("bg-BG");
            culture.NumberFormat.NumberDecimalSeparator = ".";
            culture.DateTimeFormat.DateSeparator = ".";
            culture.DateTimeFormat.ShortDatePattern = "dd.MM.yyyy";
            culture.DateTimeFormat.LongTimePattern = "HH:mm:ss";
            Thread.CurrentThread.CurrentCulture = culture;
        }
    }
}
