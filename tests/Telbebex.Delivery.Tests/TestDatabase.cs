using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using Telbebex.Common;
using Telbebex.DeliveryPro.Common.DataManagement;
using DeliveryConfiguration = Telbebex.DeliveryPro.Common.Configuration.Configuration;
using ProgramConfiguration = Telbebex.Setup.Configuration;

namespace Telbebex.Delivery.Tests
{
    /// <summary>
    /// Databases made the way the program's Settings (New base) makes them, with the delivery
    /// tables made by the add-on's table scripts.
    /// </summary>
    internal static class TestDatabase
    {
        public const string ServerName = "127.0.0.1";
        public static readonly string[] DeliveryTables = { "OrdersInfo", "CallHistory", "DeliveryProSuppliers", "ECRReceipts" };

        public static Database Create(string name)
        {
            CommonModule.SetMDIPercent = percent => { };
            Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US");
            Resources.Dictionary.Culture = Thread.CurrentThread.CurrentUICulture;
            DeliveryConfiguration delivery = Delivery(name);
            using (var server = new Database(ServerName, "root", string.Empty, string.Empty, DatabaseType.MSSqlServer))
            {
                server.ExecuteNonQuery("DROP DATABASE IF EXISTS `" + name + "`");
                Settings(name, true).CreateServerDatabase(server, TDBAccessType.MySQL, name, string.Empty);
            }
            foreach (string table in DeliveryTables)
                DatabaseManager.CreateTable(delivery, table, typeof(DatabaseManager).Assembly.FullName);
            return new Database(ServerName, "root", string.Empty, name, DatabaseType.MSSqlServer);
        }

        /// <summary>
        /// The delivery add-on's settings for the named database.
        /// </summary>
        public static DeliveryConfiguration Delivery(string name)
        {
            return new DeliveryConfiguration { Server = ServerName, Username = "root", Password = string.Empty, DatabaseName = name };
        }

        /// <summary>
        /// The program's settings of the named database; fresh starts them anew.
        /// </summary>
        public static ProgramConfiguration Settings(string name, bool fresh = false)
        {
            string file = Path.Combine(Path.GetTempPath(), name + ".config");
            if (fresh && File.Exists(file)) File.Delete(file);
            var config = new ProgramConfiguration(file);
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

    /// <summary>
    /// Keeps the given files of the application data folder as a test finds them; disposing it puts
    /// them back, or deletes the ones the test made, so the program keeps the user's settings.
    /// </summary>
    internal sealed class KeptFiles : IDisposable
    {
        private readonly Dictionary<string, byte[]> found;

        public KeptFiles(params string[] files)
        {
            found = files.ToDictionary(f => f, f => File.Exists(f) ? File.ReadAllBytes(f) : null);
        }

        public void Dispose()
        {
            foreach (KeyValuePair<string, byte[]> file in found)
            {
                if (file.Value != null) File.WriteAllBytes(file.Key, file.Value);
                else if (File.Exists(file.Key)) File.Delete(file.Key);
            }
        }
    }
}
