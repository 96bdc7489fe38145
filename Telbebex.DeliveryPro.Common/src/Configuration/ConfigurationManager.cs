using System.IO;
using Telbebex.DeliveryPro.Common.Cryptography;
using Telbebex.DeliveryPro.Common.Serialization;

namespace Telbebex.DeliveryPro.Common.Configuration
{
    /// <summary>
    /// Attempts to provide a singleton class of the ConfigurationManager
    /// That will hold all the logic related to working and validating the
    /// configuration and never pass the work on to the working classes
    /// </summary>
    public sealed class ConfigurationManager
    {
        /// <summary>
        /// Config Directory
        /// </summary>
        /// <remarks> C:/ProgramData/Telbebex/DeliveryPro</remarks>
        private static string configDirectory = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Telbebex", "DeliveryPro");
  
        /// <summary>
        /// Config File
        /// </summary>
        private static string configFile = Path.Combine(configDirectory, "DeliveryPro.config");
        
        /// <summary>
        /// Kitchen screen settings live in their own file in the same folder, with credentials
        /// stored encrypted the same way as the main file.
        /// </summary>
        private static string configKitchenFile = Path.Combine(configDirectory, "DeliveryProKitchenAssistant.config");
        
        /// <summary>
        /// Instance from the ConfigManager Class
        /// </summary>
        private static ConfigurationManager instance;

        /// <summary>
        /// Represents a Configuration class
        /// Will always return the Configuration object created in the 
        /// singleton class
        /// </summary>
        private static Configuration configuration;
        /// <summary>
        /// Cached apart from the main configuration and loaded only when
        /// KitchenAssistantConfiguration is first read.
        /// </summary>
        private static KitchenAssistantConfiguration kitchenAssistantConfiguration;
       
        /// <summary>
        /// Private constructor of the singleton
        /// </summary>
        private ConfigurationManager()
        {
        }

        /// <summary>
        /// Single instance of the ConfigurationManager.
        /// Always use it to alter the configuration values and save them
        /// </summary>
        public static ConfigurationManager Instance
        {
            get
            {
                // Created on first access and reused after that.
                if (instance == null)
                {
                    instance = new ConfigurationManager();
                }
                return instance;
            }
        }

        /// <summary>
        /// Configuration object containing the values that are
        /// used to connect to a database and application settings.
        /// Should not be directly modified always use the 
        /// ConfigurationManager to alter those values and save them
        /// </summary>
        public Configuration Configuration
        {
            get
            {
                // The file is read only once. Later reads return the same object, so a change made
                // by any caller is seen by all callers. Changes made to the file afterwards are
                // not picked up.
                if (configuration == null)
                {
                    configuration = GetConfiguration();
                }
                return configuration;
            }
        }
        
        public KitchenAssistantConfiguration KitchenAssistantConfiguration
        {
            get
            {
                if (kitchenAssistantConfiguration == null)
                {
                    kitchenAssistantConfiguration = GetKitchenAssistantConfiguration();
                }
                return kitchenAssistantConfiguration;
            }
        }

        public bool IsDarkTheme
        {
            get
            {
                // Theme must not be null here. The comparison is exact and case-sensitive, so any
                // value other than "BaseDark" counts as light.
                return Configuration.Theme.Equals("BaseDark");
            }
        }
        
        public bool IsDarkKitchen
        {
            get
            {
                return KitchenAssistantConfiguration.Theme.Equals("BaseDark");
            }
        }

        /// <summary>
        /// Gets the configuration file and if it exists
        /// creates a Cofiguration class from it and return.
        /// Otherwise it creates a Configuration with default values and returns it
        /// </summary>
        /// <returns>Configuration class</returns>
        private Configuration GetConfiguration()
        {
            // If the file is missing or empty, defaults are returned but not written to disk. Only
            // non-empty text is deserialized and decrypted.
            if (File.Exists(configFile))
            {
                string readText = File.ReadAllText(configFile);
                if (string.IsNullOrEmpty(readText))
                {
                    return NewConfiguration();
                }
                else
                {
                    Configuration config = Serializer.Deserialize<Configuration>(readText);
                    // Only the four credential fields are encrypted in the file. They are
                    // decrypted in place so callers see plain values. Theme, Accent and the other
                    // fields are read as stored.
                    DecryptConfiguration(config);
                    return config;
                }
            }
            else
            {
                return NewConfiguration();
            }
        }
        
        private KitchenAssistantConfiguration GetKitchenAssistantConfiguration()
        {
            if (File.Exists(configKitchenFile))
            {
                string readText = File.ReadAllText(configKitchenFile);
                if (string.IsNullOrEmpty(readText))
                {
                    return NewKitchenAssistantConfiguration();
                }
                else
                {
                    KitchenAssistantConfiguration config = Serializer.Deserialize<KitchenAssistantConfiguration>(readText);
                    DecryptKitchenAssistantConfiguration(config);
                    return config;
                }
            }
            else
            {
                return NewKitchenAssistantConfiguration();
            }
        }

        /// <summary>
        /// Creates a new Configuration with
        /// Default values
        /// "Server" = "";
        /// "DatabaseName" = "";,
        /// "Password" = "";
        /// "Username" = "";
        /// "ActiveDeliveryObject" = null;
        /// "Theme" = "BaseLight";
        /// "Accent" = "Blue";
        /// "IsPrintingFiscalReceiptsEnabled" = true;
        /// </summary>
        /// <returns>Configuration instance</returns>
        private Configuration NewConfiguration()
        {
            Configuration config = new Configuration()
            {
                Server = "",
                DatabaseName = "",
                Password = "",
                Username = "",
                ActiveDeliveryObject = null,
                Theme = "BaseLight",
                Accent = "Blue",
                IsPrintingFiscalReceiptsEnabled = true
            };
            return config;
        }
        
        /// <summary>
        /// Unlike the main defaults, there is no ActiveDeliveryObject and no fiscal receipt flag
        /// here.
        /// </summary>
        private KitchenAssistantConfiguration NewKitchenAssistantConfiguration()
        {
            KitchenAssistantConfiguration config = new KitchenAssistantConfiguration()
            {
                Server = "",
                DatabaseName = "",
                Password = "",
                Username = "",
                Theme = "BaseLight",
                Accent = "Blue"
            };
            return config;
        }

        /// <summary>
        /// Decoding the values in the Configuration class
        /// </summary>
        /// <param name="config">Config to be decoded</param>
        /// <returns>Decoded Config</returns>
        private Configuration DecryptConfiguration(Configuration config)
        {
            // This changes the passed object in place and returns that same instance.
            config.Password = Crypto.DecryptText(config.Password);
            config.DatabaseName = Crypto.DecryptText(config.DatabaseName);
            config.Server = Crypto.DecryptText(config.Server);
            config.Username = Crypto.DecryptText(config.Username);
            return config;
        }
        
        private KitchenAssistantConfiguration DecryptKitchenAssistantConfiguration(KitchenAssistantConfiguration config)
        {
            config.Password = Crypto.DecryptText(config.Password);
            config.DatabaseName = Crypto.DecryptText(config.DatabaseName);
            config.Server = Crypto.DecryptText(config.Server);
            config.Username = Crypto.DecryptText(config.Username);
            return config;
        }

        /// <summary>
        /// Encoding the values in the Configuration class
        /// </summary>
        /// <param name="config">Configuration class containing the values to be encoded</param>
        /// <returns>Returns the encoded configuration</returns>
        public Configuration CryptConfiguration(Configuration config)
        {
            // This changes the passed object in place. If the cached Configuration is passed, it
            // holds encrypted values from then on, until it is loaded again.
            config.Password = Crypto.EncryptText(config.Password);
            config.DatabaseName = Crypto.EncryptText(config.DatabaseName);
            config.Server = Crypto.EncryptText(config.Server);
            config.Username = Crypto.EncryptText(config.Username);
            return config;
        }
        
        public KitchenAssistantConfiguration CryptKitchenAssistantConfiguration(KitchenAssistantConfiguration config)
        {
            config.Password = Crypto.EncryptText(config.Password);
            config.DatabaseName = Crypto.EncryptText(config.DatabaseName);
            config.Server = Crypto.EncryptText(config.Server);
            config.Username = Crypto.EncryptText(config.Username);
            return config;
        }

        /// <summary>
        /// Save the configuration class
        /// </summary>
        /// <param name="value">Value to be saved</param>
        public void SaveConfiguration(Configuration value)
        {
            // The value is written exactly as given. Callers must encrypt it first with
            // CryptConfiguration so the file matches what GetConfiguration decrypts.
            string xml = Serializer.Serialize<Configuration>(value);
            // WriteAllText does not create missing folders, so the directory is created first.
            if (!Directory.Exists(configDirectory))
            {
                Directory.CreateDirectory(configDirectory);
            }
            // The whole file is replaced. The cached configuration is not updated.
            File.WriteAllText(configFile, xml);
        }
        
        public void SaveKitchenAssistantConfiguration(KitchenAssistantConfiguration value)
        {
            // Callers must pass a value already encrypted with CryptKitchenAssistantConfiguration.
            string xml = Serializer.Serialize<KitchenAssistantConfiguration>(value);
            if (!Directory.Exists(configDirectory))
            {
                Directory.CreateDirectory(configDirectory);
            }
            File.WriteAllText(configKitchenFile, xml);
        }

        /// <summary>
        /// Check if the configuration file exists
        /// </summary>
        /// <returns>returns false if the file doesnt exist, otherwise returns a true</returns>
        public bool HasConfigurationFile()
        {
            // configFile is already a full path, so Path.Combine returns it unchanged.
            if (!File.Exists(Path.Combine(configDirectory, configFile)))
            {
                return false;
            }
            return true;
        }
        
        public bool HasKitchenAssistantConfigurationFile()
        {
            if (!File.Exists(Path.Combine(configDirectory, configKitchenFile)))
            {
                return false;
            }
            return true;
        }

    }
}
