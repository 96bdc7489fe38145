/*
 * Takes one delivery order through the add-on, against the server and database named by the two
 * command-line arguments. It saves the encrypted settings, creates the database only when it is
 * absent, then creates the four delivery tables. It seeds two goods and, when there is none, a
 * courier, then adds an order and moves it through ready, assignment and sale. Last it sends the
 * receipt to the smart printer, prints one translated string and makes a certificate. Each step
 * uses what an earlier one made: the order needs the client found by phone, and the sale and
 * receipt need the assigned order.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using Telbebex.Common;
using Telbebex.DeliveryPro.Common.Configuration;
using Telbebex.DeliveryPro.Common.DataManagement;
using Telbebex.DeliveryPro.Common.DataManagement.Repository;
using Telbebex.DeliveryPro.Common.Enums;
using Telbebex.DeliveryPro.Common.Models;
using Telbebex.DeliveryPro.Common.Print;
using Telbebex.DeliveryPro.WebService.Certificate;
using Telbebex.Framework.Translation.Resources;
using Object = Telbebex.DeliveryPro.Common.Models.Object;

namespace DeliveryExample
{
    /// <summary>
    /// The delivery add-on's caller, for one order: its settings and tables on the warehouse
    /// program's database, the order from the call to the sale and its receipt, one translated
    /// text and the web service's certificate.
    ///   DeliveryExample SERVER DATABASE
    /// </summary>
    internal static class Program
    {
        /// <summary>
        /// Expects the server in args[0] and the database name in args[1]; with fewer arguments the
        /// indexing throws IndexOutOfRangeException before any setting is saved.
        /// </summary>
        private static void Main(string[] args)
        {
            // The configuration goes through CryptConfiguration before SaveConfiguration, and the
            // rest of Main reads settings.Configuration, not the object built here.
            ConfigurationManager settings = ConfigurationManager.Instance;
            settings.SaveConfiguration(settings.CryptConfiguration(new Configuration
            {
                Server = args[0], Username = "root", Password = string.Empty, DatabaseName = args[1], Theme = "BaseLight", Accent = "Blue"
            }));
            Configuration config = settings.Configuration;
            Console.WriteLine("Settings: database {0} on {1}", config.DatabaseName, config.Server);

            // The warehouse program makes the database (Settings, New base); the add-on its tables.
            if (!DatabaseManager.GetDatabases(config).Contains(config.DatabaseName))
            {
                // The progress callback is replaced by a lambda that ignores the percent, and the
                // thread's English UI culture is copied to Dictionary.Culture before the database
                // is created.
                CommonModule.SetMDIPercent = percent => { };
                Thread.CurrentThread.CurrentUICulture = new CultureInfo("en-US");
                Telbebex.Resources.Dictionary.Culture = Thread.CurrentThread.CurrentUICulture;
                // Connects with an empty database name, because the named database does not exist
                // yet; the connection is disposed right after CreateServerDatabase.
                using (var server = new Database(config.Server, config.Username, config.Password, string.Empty, DatabaseType.MSSqlServer))
                    new Telbebex.Setup.Configuration().CreateServerDatabase(server, TDBAccessType.MySQL, config.DatabaseName, config.Password);
                Console.WriteLine("New base: {0}", config.DatabaseName);
            }
            // CreateTable runs for all four tables on every run, not only when the database was
            // just created.
            string[] tables = { "OrdersInfo", "CallHistory", "DeliveryProSuppliers", "ECRReceipts" };
            foreach (string table in tables)
                DatabaseManager.CreateTable(config, table, typeof(DatabaseManager).Assembly.FullName);
            Console.WriteLine("Delivery tables: {0}", string.Join(", ", tables));

            // db runs the raw SQL below with ? placeholders, and work builds its repositories on
            // that same connection; both are disposed when the block ends.
            using (var db = new Database(config.Server, config.Username, config.Password, config.DatabaseName, DatabaseType.MSSqlServer))
            using (var work = new UnitOfWorkRepository(db))
            {
                // Good returns the existing ID when the code is already there, so later runs reuse
                // P1 and L1 at the price stored the first time.
                int pizza = Good(db, "P1", "Pizza Margherita", 12.5);
                int lemonade = Good(db, "L1", "Lemonade", 3.5);
                // A users row is inserted only when GetAllCouriers returns none, and its new
                // identity is passed to SaveUserSetting.
                if (!work.Users.GetAllCouriers().Any())
                {
                    // A user of the program's Users screen, made a courier.
                    db.ExecuteNonQuery("INSERT INTO users (Code, Name, Password, UserLevel) VALUES ('C1', 'Ivan', ?, 0)", Crypto.EncryptText("secret"));
                    work.Users.SaveUserSetting(new User { Id = db.Identity("users") });
                }

                work.Partners.CreateNewPartnersGroup("Delivery");
                Console.WriteLine("Partner added: {0}", work.Partners.Add(new Partner { Name = "Maria Petrova", City = "Sofia", Address = "1 Vitosha Blvd", PhoneNumber = "0888123456", UserID = 1 }));
                // The client is read back by phone, so the Id given to Orders.Add comes from the
                // database.
                Partner client = work.Partners.GetByPhone("0888123456");

                var order = new Order { OperType = 33, ObjectID = 1, OperatorID = 1, User = new User { Id = 1 }, Partner = client, OrderTime = DateTime.Now, OrderNote = "Ring twice", OrderStatus = OrderStatus.Preparing };
                // Goods carry only Id and Qtty; no price is set on them here.
                order.Goods.Add(new Good { Id = pizza, Qtty = 2 });
                order.Goods.Add(new Good { Id = lemonade, Qtty = 1 });
                Console.WriteLine("Order added: {0}", work.Orders.Add(order, client.Id));

                foreach (Order open in work.Orders.GetAllOrders(0))
                    Console.WriteLine("  open order {0}: {1}, {2} goods, {3:F2}", open.Acct, open.Partner.Name, open.Goods.Count, open.TotalPrice);
                // Last() throws InvalidOperationException when GetAllOrders(0) returns no order.
                Order current = work.Orders.GetAllOrders(0).Last();

                // The status is changed in memory after MakeOrderReadyForDelivery, then written by
                // ChangeOrderStatus; without the assignment, ChangeOrderStatus would save the
                // Preparing status.
                work.Orders.MakeOrderReadyForDelivery(current, false);
                current.OrderStatus = OrderStatus.ReadyForDelivery;
                work.Orders.ChangeOrderStatus(current);
                Console.WriteLine("Ready for a courier: {0}", string.Join(", ", work.Orders.GetAllReadyUnassignedOrders(0).Select(o => o.Acct)));

                // First() throws when there is still no courier.
                User courier = work.Users.GetAllCouriers().First();
                Console.WriteLine("Assigned to {0}: {1}", courier.Name, work.Orders.AssigneOrderToSupplier(current, courier.Id));

                work.Orders.AddSaleOperation(current);
                // Looks in today's sales, from midnight today to midnight tomorrow, and takes the
                // first one returned; the query then sums Qtty of the payments rows for that
                // sale's Acct.
                Order sale = work.Orders.FilterSales(DateTime.Today, DateTime.Today.AddDays(1), 0).First();
                Console.WriteLine("Sale {0}: {1} goods, {2:F2} and VAT, paid in cash {3:F2}", sale.Acct, sale.Goods.Count, sale.TotalPrice,
                    db.ExecuteScalar("SELECT SUM(Qtty) FROM payments WHERE OperType = 2 AND Acct = ? AND Mode = 1", sale.Acct));

                // InitReceipt must run before PrintReceipt; it gets the first entity of Objects as
                // the delivery object.
                var printer = new PrintToSmartPrinter(new Telbebex.Setup.Configuration().SmartPrinterAddress);
                printer.InitReceipt(current, courier, work.Objects.GetAllEntities().First());
                Console.WriteLine("Receipt sent to the smart printer: {0}", printer.PrintReceipt());
            }

            // Falls back to "EN" when the saved culture is null or empty.
            Translator.Culture = string.IsNullOrEmpty(config.Culture) ? "EN" : config.Culture;
            Console.WriteLine("Translated: {0}", Translator.GetString("warningDialogTitle"));

            // Thumbprints are recorded before GnerateCert, so the made certificate is the first
            // whose thumbprint is new; when none is new, made is null.
            string[] before = Certificates().Select(c => c.Thumbprint).ToArray();
            new CertificateServices().GnerateCert();
            X509Certificate2 made = Certificates().FirstOrDefault(c => !before.Contains(c.Thumbprint));
            Console.WriteLine(made == null ? "No certificate was made." : "Certificate in the user's store: " + made.Subject + ", " + made.Thumbprint +
                " (certutil's import and netsh's HTTPS binding are Windows programs, missing here)");
        }

        /// <summary>
        /// Opens the current user's personal store read-only and copies its certificates into an
        /// array, so they can still be used after Close.
        /// </summary>
        private static X509Certificate2[] Certificates()
        {
            var store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            store.Open(OpenFlags.ReadOnly);
            X509Certificate2[] certificates = store.Certificates.Cast<X509Certificate2>().ToArray();
            store.Close();
            return certificates;
        }

        /// <summary>
        /// A good as the warehouse program's Goods screen keeps it, added when the code is new.
        /// </summary>
        private static int Good(Database db, string code, string name, double price)
        {
            // Looks the good up by Code first, and returns its ID when found, so an existing good
            // keeps its name and price. Otherwise it inserts the good with PriceOut1 and PriceOut2
            // both set to price and TaxGroup and GroupID set to 1. It then returns the new
            // identity; for example, Good(db, "P1", "Pizza Margherita", 12.5) on a table without
            // P1 inserts it at 12.5 on both prices.
            object id = db.ExecuteScalar("SELECT ID FROM goods WHERE Code = ?", code);
            if (id != null)
                return Convert.ToInt32(id);
            db.ExecuteNonQuery("INSERT INTO goods (Code, Name, PriceOut1, PriceOut2, TaxGroup, GroupID) VALUES (?, ?, ?, ?, 1, 1)", code, name, price, price);
            return db.Identity("goods");
        }
    }
}
