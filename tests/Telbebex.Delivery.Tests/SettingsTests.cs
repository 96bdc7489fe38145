/*
 * Tests the delivery add-on's settings, database setup and texts. The settings test runs both
 * configurations through the crypt methods, saves them to the common application data folder and
 * reads them back through the same ConfigurationManager singleton. KeptFiles restores or removes
 * both files after each test. The database test checks the server's database list and that a table
 * script can run again over tables that exist. The translation test checks a known key, a missing
 * key and how each enum value is shown.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using Telbebex.DeliveryPro.Common.Configuration;
using Telbebex.DeliveryPro.Common.DataManagement;
using Telbebex.DeliveryPro.Common.Helpers;
using Telbebex.Framework.Translation.Resources;

namespace Telbebex.Delivery.Tests
{
    public class SettingsTests : IDisposable
    {
        /// <summary>
        /// The folder the configuration manager writes to; the test reads the saved file from it
        /// directly.
        /// </summary>
        private static readonly string Folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Telbebex", "DeliveryPro");
        private readonly KeptFiles kept = new KeptFiles(Path.Combine(Folder, "DeliveryPro.config"), Path.Combine(Folder, "DeliveryProKitchenAssistant.config"));

        public void Dispose() => kept.Dispose();

        /// <summary>
        /// One value's description key exists in the dictionary and the other's does not, so both
        /// paths of the converter are exercised.
        /// </summary>
        public enum Kind
        {
            [Description("warningDialogTitle")]
            Warning,
            [Description("noSuchKey")]
            Unknown
        }

        [Fact]
        public void BothSettingsFilesAreSavedWithTheConnectionEncryptedAndLoadedBack()
        {
            ConfigurationManager manager = ConfigurationManager.Instance;
            var saved = new Configuration { Server = "127.0.0.1", Username = "root", Password = "pa'ss", DatabaseName = "shop", Theme = "BaseDark", Accent = "Red" };
            // CryptConfiguration runs before saving, so the file holds the password encrypted: the
            // plain text is absent while the theme stays readable.
            manager.SaveConfiguration(manager.CryptConfiguration(saved));

            Assert.True(manager.HasConfigurationFile());
            string file = File.ReadAllText(Path.Combine(Folder, "DeliveryPro.config"));
            Assert.DoesNotContain("pa'ss", file);
            Assert.Contains("BaseDark", file);
            // Reading Configuration back gives the password decrypted again.
            Configuration loaded = manager.Configuration;
            Assert.Equal("pa'ss", loaded.Password);
            Assert.Equal("shop", loaded.DatabaseName);
            // BaseDark counts as a dark theme; BaseLight below does not.
            Assert.True(manager.IsDarkTheme);

            manager.SaveKitchenAssistantConfiguration(manager.CryptKitchenAssistantConfiguration(
                new KitchenAssistantConfiguration { Server = "127.0.0.1", Username = "cook", Password = "x", DatabaseName = "shop", Theme = "BaseLight", ActiveGoodGroup = "K" }));
            Assert.True(manager.HasKitchenAssistantConfigurationFile());
            Assert.Equal("cook", manager.KitchenAssistantConfiguration.Username);
            Assert.False(manager.IsDarkKitchen);
        }

        [Fact]
        public void TheServerListsTheNewBaseAndTheTableScriptsMakeTheDeliveryTables()
        {
            using (Database db = TestDatabase.Create("telbebex_delivery_tables"))
            {
                Configuration delivery = TestDatabase.Delivery("telbebex_delivery_tables");
                // GetDatabases lists the new database but leaves out the server's own mysql
                // schema.
                Assert.Contains("telbebex_delivery_tables", DatabaseManager.GetDatabases(delivery));
                Assert.DoesNotContain("mysql", DatabaseManager.GetDatabases(delivery));
                // The scripts run again on a database that has the tables.
                DatabaseManager.CreateTable(delivery, "OrdersInfo", typeof(DatabaseManager).Assembly.FullName);
                // information_schema gives the names in lower case, so the expected names are
                // lowered and sorted to match the ORDER BY; the query asks only for the four
                // delivery tables.
                Assert.Equal(TestDatabase.DeliveryTables.Select(t => t.ToLowerInvariant()).OrderBy(t => t),
                    db.ExecuteDataset("SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = 'telbebex_delivery_tables' AND TABLE_NAME IN ('ordersinfo', 'callhistory', 'deliveryprosuppliers', 'ecrreceipts') ORDER BY TABLE_NAME")
                        .Tables[0].Rows.Cast<System.Data.DataRow>().Select(r => r[0].ToString()));
            }
        }

        /// <summary>
        /// The texts come from the Dictionary.xml beside the program, in the delivery's culture; a
        /// key it lacks reads empty, and an enum value then shows its own name.
        /// </summary>
        [Fact]
        public void TextsAreTranslatedAndAMissingKeyFallsBack()
        {
            // The translator is set to English, so the known key yields the English text Warning.
            Translator.Culture = "EN";
            Assert.Equal("Warning", Translator.GetString("warningDialogTitle"));
            Assert.Equal(string.Empty, Translator.GetString("noSuchKey"));
            // Warning shows its translated description, while Unknown, whose key reads empty,
            // falls back to its own name.
            var converter = new EnumDescriptionTypeConverter(typeof(Kind));
            Assert.Equal("Warning", converter.ConvertToString(Kind.Warning));
            Assert.Equal("Unknown", converter.ConvertToString(Kind.Unknown));
        }
    }
}
