/*
 * Supplies kitchen view models with a shared theme flag, the UI culture and an MSSql database
 * built from the configuration singleton's connection settings. The constructor connects right
 * away, and the Database getter tries again whenever the field is still null, so settings filled
 * in later take effect on the next read.
 */
using Telbebex.DeliveryPro.Common.Configuration;
using Telbebex.DeliveryPro.Common.DataManagement;
using Telbebex.Framework.Translation.Resources;

namespace Telbebex.DeliveryPro.KitchenAssistant.ViewModels
{
    public abstract class BaseViewModel : PropertyChangedBase
    {
        private Database database;

        public abstract void InitializeImageSource();

        public Database Database
        {
            get
            {
                // With incomplete settings, every read repeats the configuration check and still
                // returns null, so callers must handle a null Database.
                if(this.database == null)
                {
                    this.InitializeDatabaseConnection();
                }

                return this.database;
            }
            set
            {
                this.SetField(ref this.database, value, "Database");
            }
        }

        /// <summary>
        /// Static, so one value is shared by all view models; each constructor resets it from the
        /// configuration, and the main window's theme switch overwrites it.
        /// </summary>
        public static bool IsDarkTheme { get; set; }

        public BaseViewModel()
        {
            IsDarkTheme = ConfigurationManager.Instance.IsDarkKitchen;
            // A null or empty culture setting falls back to "EN".
            Translator.Culture = string.IsNullOrEmpty(ConfigurationManager.Instance.KitchenAssistantConfiguration.Culture) ? "EN" : ConfigurationManager.Instance.KitchenAssistantConfiguration.Culture;
            this.InitializeDatabaseConnection();
        }

        protected void InitializeDatabaseConnection()
        {
            // If any one of the name, server, password or user settings is missing, the database
            // is cleared rather than built from a partial connection.
            if (string.IsNullOrEmpty(ConfigurationManager.Instance.KitchenAssistantConfiguration.DatabaseName) ||
                string.IsNullOrEmpty(ConfigurationManager.Instance.KitchenAssistantConfiguration.Server) ||
                string.IsNullOrEmpty(ConfigurationManager.Instance.KitchenAssistantConfiguration.Password) ||
                string.IsNullOrEmpty(ConfigurationManager.Instance.KitchenAssistantConfiguration.Username))
            {
                this.Database = null;
                return;
            }

            if (!string.IsNullOrEmpty(ConfigurationManager.Instance.KitchenAssistantConfiguration.Server) &&
                !string.IsNullOrEmpty(ConfigurationManager.Instance.KitchenAssistantConfiguration.Password) &&
                !string.IsNullOrEmpty(ConfigurationManager.Instance.KitchenAssistantConfiguration.Username) &&
                !string.IsNullOrEmpty(ConfigurationManager.Instance.KitchenAssistantConfiguration.DatabaseName))
            {
                this.Database = new Database(
                    ConfigurationManager.Instance.KitchenAssistantConfiguration.Server,
                    ConfigurationManager.Instance.KitchenAssistantConfiguration.Username,
                    ConfigurationManager.Instance.KitchenAssistantConfiguration.Password,
                    ConfigurationManager.Instance.KitchenAssistantConfiguration.DatabaseName,
                    DatabaseType.MSSql);
            }
        }
    }
}
