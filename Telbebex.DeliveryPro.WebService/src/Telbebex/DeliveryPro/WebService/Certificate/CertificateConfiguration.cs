using Telbebex.DeliveryPro.Common.Cryptography;
using Telbebex.DeliveryPro.Common.Serialization;
using System;
using System.IO;

namespace Telbebex.DeliveryPro.WebService.Certificate
{
    // A static singleton class used to store and operate certificate settings have been read from the config file
    internal class CertificateConfiguration
    {
        // Application Data folder path 
        private static string configDirectory = Path.Combine(
            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Telbebex", "DeliveryPro");

        private static string configFile = Path.Combine(configDirectory, "DeliveryProCertificate.config");

        private static CertificateConfiguration instance;

        private static CertificateSettings certificateSettings;

        public static CertificateConfiguration Instance
        {
            get
            {
                if (instance == null)
                {
                    instance = new CertificateConfiguration();
                }
                return instance;
            }
        }
        // defines the Settings property form this class
        public CertificateSettings Settings
        {
            get
            {
                // Loaded only once and cached in a static field, so later changes to the file are
                // not picked up.
                if (certificateSettings == null)
                {
                    certificateSettings = LoadSettings();
                }

                return certificateSettings;
            }
        }
        // This function is called on first access to the settings and loads config information from the XML config file
        private CertificateSettings LoadSettings()
        {
            if (File.Exists(configFile))
            {
                string configXML = File.ReadAllText(configFile);
                // An empty file yields default settings instead of being deserialized.
                if (String.IsNullOrEmpty(configXML))
                {
                    // Init default configuration.
                    return NewConfiguration();
                }
                CertificateSettings settings = Serializer.Deserialize<CertificateSettings>(configXML);
                // The file stores these fields encrypted; decrypting right after deserializing
                // keeps the cached object plaintext, which SaveConfiguration relies on when it
                // encrypts before writing.
                DecryptConfiguration(settings);
                return settings;
            }

            // A missing file also yields defaults; nothing is written until SaveConfiguration is
            // called.
            return NewConfiguration();
        }
        // This function is called when a setting needs to be saved to the config file
        public void SaveConfiguration()
        {
            // Encrypt selected string properties
            this.CryptConfiguration(Settings);

            // The cached settings are encrypted in place just above, so the finally block must
            // decrypt them even when serializing or writing fails; otherwise later readers of
            // Settings would get ciphertext.
            try
            {
                string configXML = Serializer.Serialize<CertificateSettings>(Settings);
                // File.WriteAllText does not create missing folders.
                if (!Directory.Exists(configDirectory))
                {
                    Directory.CreateDirectory(configDirectory);
                }

                File.WriteAllText(configFile, configXML);
            }
            finally
            {
                // Keep the settings in memory readable
                this.DecryptConfiguration(Settings);
            }
        }
        // This function inits the settings of the object with some default settings
        private CertificateSettings NewConfiguration()
        {
            return new CertificateSettings();
        }

        // This function encrypts the given settings
        public CertificateSettings CryptConfiguration(CertificateSettings config)
        {
            // This mutates the object passed in rather than a copy, so calling it on Settings
            // alone leaves the shared cached settings encrypted until DecryptConfiguration runs.
            config.CertPFXPassword = Crypto.EncryptText(config.CertPFXPassword);
            config.Localhost = Crypto.EncryptText(config.Localhost);
            config.OutputCertFileName = Crypto.EncryptText(config.OutputCertFileName);
            config.ServiceIP = Crypto.EncryptText(config.ServiceIP);
            config.SignatureAlgorithm = Crypto.EncryptText(config.SignatureAlgorithm);
            config.Thumbprint = Crypto.EncryptText(config.Thumbprint);
            return config;
        }

        // This function decrypts the given settings
        private CertificateSettings DecryptConfiguration(CertificateSettings config)
        {
            config.CertPFXPassword = Crypto.DecryptText(config.CertPFXPassword);
            config.Localhost = Crypto.DecryptText(config.Localhost);
            config.OutputCertFileName = Crypto.DecryptText(config.OutputCertFileName);
            config.ServiceIP = Crypto.DecryptText(config.ServiceIP);
            config.SignatureAlgorithm = Crypto.DecryptText(config.SignatureAlgorithm);
            config.Thumbprint = Crypto.DecryptText(config.Thumbprint);
            return config;
        }
    }
}
