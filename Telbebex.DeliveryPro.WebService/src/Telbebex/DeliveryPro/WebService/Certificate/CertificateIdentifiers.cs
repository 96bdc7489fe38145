using System.IO;

namespace Telbebex.DeliveryPro.WebService.Certificate
{
    /// <summary>
    /// The certificate settings' defaults: a 2048-bit, SHA-256 signed certificate for this machine,
    /// valid 20 years, kept beside the delivery settings and bound to the HTTPS port.
    /// </summary>
    internal static class CertificateIdentifiers
    {
        public const string Localhost = "localhost";
        public const int DefaultServiceHostIPPortHttps = 443;
        public const int DefaultKeyStrength = 2048;
        public static readonly string DefaultOutputCertFileDir = Path.Combine("Telbebex", "DeliveryPro");
        public const string DefaultOutputCertFileName = "DeliveryProCertificate.pfx";
        public const string DefaultSignatureAlgorithm = "SHA256WithRSA";
        public const int DefaultCertValidYears = 20;
        public const string DefaultCertPFXPassword = "DeliveryPro";
        /// <summary>
        /// Matches no certificate, until one is made.
        /// </summary>
        public const string DefaultThumbprint = "0000000000000000000000000000000000000000";
    }
}
