/*
 * Holds the certificate and service settings with lazy defaults. Each getter checks its backing
 * field and, when it is unset, stores the matching CertificateIdentifiers default in the field
 * before returning it. Strings count as unset when null or whitespace, except ServiceIP, which
 * only treats null or empty as unset. Numbers count as unset at zero. Assigning 0 or an empty
 * string therefore brings the default back on the next read.
 */
using System;
using System.IO;

namespace Telbebex.DeliveryPro.WebService.Certificate
{
    public class CertificateSettings
    {
        /// <summary>
        /// Backing fields start as null or 0, which the getters treat as not configured.
        /// </summary>
        private string serviceIP;
        private int servicePortHttps;
        private int servicePortHttp;
        private string addressType;
        private int strength;
        private string outputCertFileName;
        private string signatureAlgorithm;
        private int certValidYears;
        private string certPFXPassword;
        private string localhost;
        private string thumbprint;

        /// <summary>
        /// IsNullOrEmpty rather than IsNullOrWhiteSpace, so a value made of spaces is returned as
        /// it is.
        /// </summary>
        public string ServiceIP
        {
            get
            {
                if (string.IsNullOrEmpty(serviceIP))
                {
                    serviceIP = CertificateIdentifiers.Localhost;
                }

                return serviceIP;
            }
            set
            {
                serviceIP = value;
            }
        }

        /// <summary>
        /// Only 0 is replaced; a negative value passes through unchanged into the netsh commands
        /// built by CertificateServices.
        /// </summary>
        public int ServicePortHttps
        {
            get
            {
                if (servicePortHttps == 0)
                {
                    servicePortHttps = CertificateIdentifiers.DefaultServiceHostIPPortHttps;
                }

                return servicePortHttps;
            }
            set
            {
                servicePortHttps = value;
            }
        }

        public int Strength
        {
            get
            {
                if (strength == 0)
                {
                    strength = CertificateIdentifiers.DefaultKeyStrength;
                }

                return strength;
            }
            set
            {
                strength = value;
            }
        }

        public string OutputCertFileName
        {
            get
            {
                if (string.IsNullOrWhiteSpace(outputCertFileName))
                {
                    string commonDataFolderLocal = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
                    outputCertFileName = Path.Combine(commonDataFolderLocal, CertificateIdentifiers.DefaultOutputCertFileDir, CertificateIdentifiers.DefaultOutputCertFileName);
                }

                return outputCertFileName;
            }
            set
            {
                outputCertFileName = value;
            }
        }

        public string SignatureAlgorithm
        {
            get
            {
                if (string.IsNullOrWhiteSpace(signatureAlgorithm))
                {
                    signatureAlgorithm = CertificateIdentifiers.DefaultSignatureAlgorithm;
                }

                return signatureAlgorithm;
            }
            set
            {
                signatureAlgorithm = value;
            }
        }

        public int CertValidYears
        {
            get
            {
                if (certValidYears == 0)
                {
                    certValidYears = CertificateIdentifiers.DefaultCertValidYears;
                }

                return certValidYears;
            }
            set
            {
                certValidYears = value;
            }
        }

        /// <summary>
        /// The same value encrypts the PFX and is later used to reopen it and passed to certutil,
        /// so changing it after a file is written makes that file unreadable with the new value.
        /// </summary>
        public string CertPFXPassword
        {
            get
            {
                if (string.IsNullOrWhiteSpace(certPFXPassword))
                {
                    certPFXPassword = CertificateIdentifiers.DefaultCertPFXPassword;
                }

                return certPFXPassword;
            }
            set
            {
                certPFXPassword = value;
            }
        }

        public string Localhost
        {
            get
            {
                if (string.IsNullOrWhiteSpace(localhost))
                {
                    localhost = CertificateIdentifiers.Localhost;
                }

                return localhost;
            }
            set
            {
                localhost = value;
            }
        }

        /// <summary>
        /// GnerateCert overwrites this with the new certificate's thumbprint; until then a read
        /// returns the identifier default and caches it in the field.
        /// </summary>
        public string Thumbprint
        {
            get
            {
                if (string.IsNullOrWhiteSpace(thumbprint))
                {
                    thumbprint = CertificateIdentifiers.DefaultThumbprint;
                }

                return thumbprint;
            }
            set
            {
                thumbprint = value;
            }
        }     
    }
}
