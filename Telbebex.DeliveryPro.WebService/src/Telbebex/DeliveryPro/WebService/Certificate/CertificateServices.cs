/*
 * Creates a self-signed RSA server certificate for this machine with Bouncy Castle and installs it
 * for HTTPS use. GnerateCert runs the steps in order. It gathers the machine name, the configured
 * localhost name and one IPv4 address, then builds, signs and converts the certificate to an
 * X509Certificate2. It then writes it as a password-protected PFX, adds it to the current user's
 * personal store, imports the same file with certutil, binds it to the HTTPS port with netsh and
 * saves its thumbprint. The import and binding steps read the PFX path and password from
 * CertificateConfiguration, so the file must be written before they run.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Security.Cryptography.X509Certificates;
using System.Text.RegularExpressions;
using System.Threading;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Prng;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.Utilities;
using Org.BouncyCastle.X509;
using System.Diagnostics;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Asn1.Cms;
using Org.BouncyCastle.Asn1;

namespace Telbebex.DeliveryPro.WebService.Certificate
{
    public class CertificateServices
    {
        #region Fields
        /// <summary>
        /// Passed through to AddBasicConstraints, which writes CA=false, so the generated
        /// certificate is an end-entity certificate.
        /// </summary>
        private const bool isCertificateAuthority = false;
        /// <summary>
        /// These static fields are filled by each constructor call and shared by all instances, so
        /// the last instance created sets them.
        /// </summary>
        private static Assembly thisasm;
        private static Module module;
        private static string version;
        #endregion

        /// <summary>
        /// FileVersionInfo reads the version from the assembly's file on disk, so this relies on
        /// the assembly having been loaded from a file path.
        /// </summary>
        public CertificateServices()
        {
            Thisasm = Assembly.GetExecutingAssembly();
            version = FileVersionInfo.GetVersionInfo(Thisasm.Location).ProductVersion;
            Module = typeof(CertificateServices).Assembly.GetModules()[0];
        }

        #region Properties

        /// <summary>
        /// The value is static, so setting it from one instance changes it for all; the equality
        /// check only skips a redundant assignment.
        /// </summary>
        public static System.Reflection.Assembly Thisasm
        {
            get
            {
                return thisasm;
            }
            set
            {
                if (thisasm == value)
                {
                    return;
                }

                thisasm = value;
            }
        }
        public static System.Reflection.Module Module
        {
            get
            {
                return module;
            }
            set
            {
                if (module == value)
                {
                    return;
                }

                module = value;
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Any exception not caught inside a step ends the sequence here and is only printed.
        /// Earlier steps stay done: the PFX may be written and stored while the port is unbound and
        /// the thumbprint unsaved. ImportPfx and AddCertToStore catch their own errors, so a
        /// failure there does not stop the later steps.
        /// </summary>
        public void GnerateCert()
        {
            try
            {
                var certName = GetComputerName();
                var subjectName = string.Format("CN={0}", certName);
                // Holds one IPv4 address or an empty string, and it becomes the third subject
                // alternative name.
                var subjectAlternativeNames = GetLocalIPAddresses();

                // The CN is the machine name, the SAN list is the machine name, the configured
                // localhost name and the IP, and server authentication is the only extended usage.
                var result = CreateSelfSignedCertificate(subjectName, new[] { certName, CertificateConfiguration.Instance.Settings.Localhost, subjectAlternativeNames }, new[] { KeyPurposeID.IdKPServerAuth });
                WriteCertificate(result, CertificateConfiguration.Instance.Settings.OutputCertFileName);
                AddCertToStore(result, StoreName.My, StoreLocation.CurrentUser);

                ImportPfx(CertificateConfiguration.Instance.Settings.OutputCertFileName, CertificateConfiguration.Instance.Settings.CertPFXPassword);

                BindSSLCertificateToPort(CertificateConfiguration.Instance.Settings.OutputCertFileName, CertificateConfiguration.Instance.Settings.CertPFXPassword);

                // Saving the thumbprint lets CheckForExistingCertificate find this certificate on
                // a later run.
                CertificateConfiguration.Instance.Settings.Thumbprint = result.Thumbprint;
                CertificateConfiguration.Instance.SaveConfiguration();

                Console.WriteLine("Изтриване на сертификата от директорията...");

                Console.WriteLine("Успешно създаден сертификат!");
            }
            catch (Exception ex)
            {
                Console.WriteLine("ERROR:{0}", ex.Message);
                Console.WriteLine("METHOD:{0}", ex.TargetSite);
            }

        }

        /// <summary>
        /// Looks only in the current user's personal store, where GnerateCert adds it. It matches the
        /// thumbprint exactly and also accepts invalid certificates, because validOnly is false.
        /// </summary>
        public bool CheckForExistingCertificate(string thumbprint)
        {
            X509Store store = new X509Store(StoreName.My, StoreLocation.CurrentUser);

            try
            {
                store.Open(OpenFlags.ReadOnly);
                X509Certificate2Collection certificates = store.Certificates.Find(X509FindType.FindByThumbprint, thumbprint, false);

                if (certificates.Count == 0 || certificates == null) { return false; }

                return true;
            }
            finally
            {
                // Closing in finally releases the store even when Open or Find throws; those
                // exceptions still reach the caller.
                store.Close();
            }
        }

        private void BindSSLCertificateToPort(string certPFXFilePath, string certPFXFilePathPassword)
        {
            int port = CertificateConfiguration.Instance.Settings.ServicePortHttps;
            // Reopens the PFX written by WriteCertificate only to read its thumbprint, so the path
            // and password must match that step.
            var cert = new X509Certificate2(certPFXFilePath, certPFXFilePathPassword);
            string deleteSSLCert = string.Format("http delete sslcert ipport=0.0.0.0:{0}", port);
            string deleteURLAcl = string.Format("http delete urlacl url=https://+:{0}/", port);
            string addURLACL = string.Format("http add urlacl url=https://+:{0}/ user=EVERYONE", port);
            string addSSLCert = string.Format("http add sslcert ipport=0.0.0.0:{0} certhash={1} appid={{{2}}}", port, cert.Thumbprint, Guid.NewGuid());

            List<string> commands = new List<string>();
            commands.Add(deleteSSLCert);    // In case one has already been assigned.
            commands.Add(deleteURLAcl);
            commands.Add(addURLACL);        // Assign the url to port.
            commands.Add(addSSLCert);       // Assign the ssl certificate.

            // One Process object is reused: each pass swaps Arguments and waits for exit before
            // the next start, so the commands run strictly in list order.
            Process fwProcess = new Process();
            fwProcess.StartInfo.FileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.SystemX86), "netsh");
            fwProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;

            foreach (var command in commands)
            {
                fwProcess.StartInfo.Arguments = command;
                fwProcess.Start();
                fwProcess.WaitForExit();
            }
            Thread.Sleep(1000);
        }

        /// <summary>
        /// Hands the PFX to certutil -importpfx, with -f forcing the import and -p supplying the
        /// password. Both values go through QuoteArgument, so paths with spaces stay one argument.
        /// Errors starting the tool are printed, not thrown, and certutil's exit code is not
        /// checked.
        /// </summary>
        private void ImportPfx(string certFileName, string certPFXPassword)
        {
            try
            {
                Console.WriteLine("Импортиране на сертификата...");

                string importArguments = string.Format("-f -p {0} -importpfx {1}", QuoteArgument(certPFXPassword), QuoteArgument(certFileName));

                Process importPfxProcess = new Process
                {
                    StartInfo =
                    {
                        FileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.SystemX86), "certutil.exe"),
                        WindowStyle = ProcessWindowStyle.Hidden,
                        Arguments = importArguments
                    }
                };

                importPfxProcess.Start();
                importPfxProcess.WaitForExit();
            }
            catch (Exception ex)
            {
                Console.WriteLine("ERROR:{0}", ex.Message);
                Console.WriteLine("METHOD:{0}", ex.TargetSite);
            }

            Thread.Sleep(700);
        }

        /// <summary>
        /// Runs an external import tool from a fixed path, passing the .p12 variant of the file
        /// name and asking for the current user's MY store. Unlike ImportPfx it catches nothing, so
        /// a start failure reaches the caller.
        /// </summary>
        private void ImportPfxIntoPersonalStore(string certFileName, string certPFXPassword)
        {
            Console.WriteLine("Импортиране на сертификата в Personal store...");

            // Only the extension changes: C:\certs\server.pfx becomes C:\certs\server.p12, so that
            // file has to exist on its own.
            certFileName = Path.ChangeExtension(certFileName, ".p12");

            string importArgument = string.Format("-f {0} -p {1} -t USER -s MY", QuoteArgument(certFileName), QuoteArgument(certPFXPassword));

            Process importPfxProcess = new Process
            {
                StartInfo =
                {
                    FileName = "C:\\ProgramData\\Telbebex\\Device Test Tool\\importpfx.exe",
                    WindowStyle = ProcessWindowStyle.Hidden,
                    Arguments = importArgument
                }
            };

            importPfxProcess.Start();
            importPfxProcess.WaitForExit();
        }

        /// <summary>
        /// Quotes a value for a Windows command line so the target process reads it back as one
        /// argument. Backslashes right before a quote are doubled and the quote is escaped.
        /// Trailing backslashes are doubled because the closing quote follows them. Examples: a\"b
        /// becomes "a\\\"b", C:\dir\ becomes "C:\dir\\", and null becomes "".
        /// </summary>
        private static string QuoteArgument(string value)
        {
            string escaped = Regex.Replace(value ?? string.Empty, @"(\\*)""", @"$1$1\""");
            escaped = Regex.Replace(escaped, @"(\\+)$", @"$1$1");
            return "\"" + escaped + "\"";
        }

        /// <summary>
        /// Returns one address. The loop overwrites on each IPv4 match, so the last IPv4 entry of
        /// the host lookup wins. IPv6 entries are skipped, and an empty string comes back when no
        /// IPv4 address exists.
        /// </summary>
        private string GetLocalIPAddresses()
        {
            Console.WriteLine("Взимане IP-то на компютъра...");

            string localIpAddr = string.Empty;

            var host = Dns.GetHostEntry(Dns.GetHostName());

            foreach (var address in host.AddressList)
            {
                if (address.AddressFamily == AddressFamily.InterNetwork)
                {
                    localIpAddr = address.ToString();
                }
            }

            Thread.Sleep(400);
            return localIpAddr;
        }

        /// <summary>
        /// Issuer name, key pair and serial number are all the subject's own, so the certificate is
        /// signed with its own private key. One random source feeds the key, the serial, the
        /// signature and the PFX encryption.
        /// </summary>
        private X509Certificate2 CreateSelfSignedCertificate(string subjectName, string[] subjectAlternativeNames, KeyPurposeID[] usages)
        {
            var issuerName = subjectName;
            var random = GetSecureRandom();
            var subjectKeyPair = GenerateKeyPair(random, 2048);
            var issuerKeyPair = subjectKeyPair;
            var subjectSerialNumber = GenerateSerialNumber(random);
            var issuerSerialNumber = subjectSerialNumber;

            Console.WriteLine("Подготвяне на допълнителни данни за създаването на сертификата...");
            var bouncyCastleCertificate = GenerateCertificate(random, subjectName, subjectKeyPair, subjectSerialNumber, subjectAlternativeNames, issuerName, issuerKeyPair, issuerSerialNumber, isCertificateAuthority, usages);

            return ConvertCertificate(bouncyCastleCertificate, subjectKeyPair, random);
        }

        private string GetComputerName()
        {
            Console.WriteLine("Взимане на името на компютъра...");
            Thread.Sleep(300);

            return Environment.MachineName;
        }

        /// <summary>
        /// Bouncy Castle's SecureRandom is backed here by CryptoApiRandomGenerator, which draws on
        /// the .NET cryptographic random number generator.
        /// </summary>
        private SecureRandom GetSecureRandom()
        {
            return new SecureRandom(new CryptoApiRandomGenerator());
        }

        /// <summary>
        /// The range is inclusive of both ends, so the serial is always positive and fits in 63
        /// bits.
        /// </summary>
        private BigInteger GenerateSerialNumber(SecureRandom random)
        {
            return BigIntegers.CreateRandomInRange(BigInteger.One, BigInteger.ValueOf(Int64.MaxValue), random);
        }

        private Org.BouncyCastle.X509.X509Certificate GenerateCertificate(SecureRandom random, string subjectName, AsymmetricCipherKeyPair subjectKeyPair, BigInteger subjectSerialNumber, string[] subjectAlternativeNames, string issuerName, AsymmetricCipherKeyPair issuerKeyPair, BigInteger issuerSerialNumber, bool isCertificateAuthority, KeyPurposeID[] usages)
        {
            //The Certificate Generator
            var certificateGenerator = new X509V3CertificateGenerator();

            // Serial Number
            certificateGenerator.SetSerialNumber(subjectSerialNumber);

            // Signature Algorithm
            certificateGenerator.SetSignatureAlgorithm(CertificateConfiguration.Instance.Settings.SignatureAlgorithm);

            // Issuer and Subject Name
            var issuerDN = new X509Name(issuerName);
            certificateGenerator.SetIssuerDN(issuerDN);
            var subjectDN = new X509Name(subjectName);
            certificateGenerator.SetSubjectDN(subjectDN);

            // Valid For
            var notBefore = DateTime.UtcNow.Date;
            // notBefore is midnight UTC of the current day, so a certificate made in the afternoon
            // is already valid from that morning. notAfter is the same month and day 20 years
            // later.
            var notAfter = notBefore.AddYears(20);

            certificateGenerator.SetNotBefore(notBefore);
            certificateGenerator.SetNotAfter(notAfter);

            // Subject Public Key
            certificateGenerator.SetPublicKey(subjectKeyPair.Public);

            // AKI and SKI are both derived from the same public key here, so their key identifiers
            // match, which identifies the certificate as its own issuer.
            AddAuthorityKeyIdentifier(certificateGenerator, issuerDN, issuerKeyPair, issuerSerialNumber);
            AddSubjectKeyIdentifier(certificateGenerator, subjectKeyPair);
            AddBasicConstraints(certificateGenerator, isCertificateAuthority);

            // A null or empty usages or names array simply leaves that extension out.
            if (usages != null && usages.Any())
            {
                AddExtendedKeyUsages(certificateGenerator, usages);
            }

            if (subjectAlternativeNames != null && subjectAlternativeNames.Any())
            {
                AddSubjectAlternativeNames(certificateGenerator, subjectAlternativeNames);
            }

            Console.WriteLine("Подписване на сертификата...");
            Thread.Sleep(1000);

            // self-sign certificate
            var certificate = certificateGenerator.Generate(issuerKeyPair.Private, random);
            // Generate signed this with issuerKeyPair.Private, which is the subject key when
            // called from CreateSelfSignedCertificate, using the algorithm name from the settings.
            return certificate;
        }

        /// <summary>
        /// The extension identifies the signer three ways: a key identifier derived from the issuer
        /// public key, the issuer's directory name and its serial number. It is added as
        /// non-critical.
        /// </summary>
        private void AddAuthorityKeyIdentifier(X509V3CertificateGenerator certificateGenerator, X509Name issuerDN, AsymmetricCipherKeyPair issuerKeyPair, BigInteger issuerSerialNumber)
        {
            Console.WriteLine("Добавяне на Authority Key Identifier...");

            var authorityKeyIdentifierExtension =
                new AuthorityKeyIdentifier(
                SubjectPublicKeyInfoFactory.CreateSubjectPublicKeyInfo(issuerKeyPair.Public),
                new GeneralNames(new GeneralName(Org.BouncyCastle.Asn1.X509.GeneralName.DirectoryName, issuerDN)),
                issuerSerialNumber);
            certificateGenerator.AddExtension(X509Extensions.AuthorityKeyIdentifier.Id, false, authorityKeyIdentifierExtension);
            Thread.Sleep(400);
        }

        private void AddSubjectKeyIdentifier(X509V3CertificateGenerator certificateGenerator, AsymmetricCipherKeyPair subjectKeyPair)
        {
            Console.WriteLine("Добавяне на Subject Key Identifier...");
            var subjectKeyIdentifierExtension = new SubjectKeyIdentifier(SubjectPublicKeyInfoFactory.CreateSubjectPublicKeyInfo(subjectKeyPair.Public));
            certificateGenerator.AddExtension(X509Extensions.SubjectKeyIdentifier.Id, false, subjectKeyIdentifierExtension);
            Thread.Sleep(400);
        }

        /// <summary>
        /// Marked critical, so a client that cannot process Basic Constraints must reject the
        /// certificate; with false it states the certificate is not a CA.
        /// </summary>
        private void AddBasicConstraints(X509V3CertificateGenerator certificateGenerator, bool isCertificateAuthority)
        {
            Console.WriteLine("Добавяне на Basic Constraints...");
            certificateGenerator.AddExtension(X509Extensions.BasicConstraints.Id, true, new BasicConstraints(isCertificateAuthority));
            Thread.Sleep(400);
        }


        private void AddExtendedKeyUsages(X509V3CertificateGenerator certificateGenerator, KeyPurposeID[] usages)
        {
            Console.WriteLine("Добавяне на Exteded Key Usages...");
            certificateGenerator.AddExtension(X509Extensions.ExtendedKeyUsage.Id, false, new Org.BouncyCastle.Asn1.X509.ExtendedKeyUsage(usages));
            Thread.Sleep(400);
        }

        private void AddSubjectAlternativeNames(X509V3CertificateGenerator certificateGenerator, IEnumerable<string> subjectAlternativeNames)
        {
            Console.WriteLine("Добавяне на Subject Alternative Names...");

            var asn1EncodableVector = new Asn1EncodableVector();

            // If building the list or adding the extension throws, this catch prints the error and
            // the certificate is generated without a SAN extension.
            try
            {
                if (subjectAlternativeNames != null)
                {
                    foreach (var subjectAlternativeName in subjectAlternativeNames)
                    {
                        if (subjectAlternativeName.Contains(" "))
                        {
                            subjectAlternativeName.Replace(" ", "");
                        }

                        if (subjectAlternativeName.Any(c => char.IsDigit(c)))
                        {
                            try
                            {
                                asn1EncodableVector.Add(new Org.BouncyCastle.Asn1.X509.GeneralName(Org.BouncyCastle.Asn1.X509.GeneralName.IPAddress, subjectAlternativeName)); //IPAddress
                            }
                            catch (Exception ex)
                            {
                                Console.WriteLine("ERROR:{0}", ex.Message);
                                Console.WriteLine("METHOD:{0}", ex.TargetSite);
                            }
                            asn1EncodableVector.Add(new Org.BouncyCastle.Asn1.X509.GeneralName(Org.BouncyCastle.Asn1.X509.GeneralName.DnsName, subjectAlternativeName)); //DnsName
                        }
                        else
                        {
                            asn1EncodableVector.Add(new Org.BouncyCastle.Asn1.X509.GeneralName(Org.BouncyCastle.Asn1.X509.GeneralName.DnsName, subjectAlternativeName)); //DnsName
                        }

                    }
                }

                // The general names are wrapped in a DER sequence, the GeneralNames encoding the
                // SAN extension carries.
                var subjectAlternativeNamesExtension = new DerSequence(asn1EncodableVector);

                certificateGenerator.AddExtension(X509Extensions.SubjectAlternativeName.Id, false, subjectAlternativeNamesExtension);
                Thread.Sleep(700);
            }
            catch (Exception ex)
            {
                Console.WriteLine("ERROR:{0}", ex.Message);
                Console.WriteLine("METHOD:{0}", ex.TargetSite);
            }

        }

        /// <summary>
        /// Moves a Bouncy Castle certificate and key into an X509Certificate2 via PKCS#12. Both go
        /// into an in-memory store under the subject DN as alias, and the store is saved with the
        /// configured password and loaded back.
        /// </summary>
        private X509Certificate2 ConvertCertificate(Org.BouncyCastle.X509.X509Certificate certificate, AsymmetricCipherKeyPair subjectKeyPair, SecureRandom random)
        {
            Console.WriteLine("Създаване на X50Certificat2...");

            var store = new Pkcs12Store();

            string friendlyName = certificate.SubjectDN.ToString();
            var certificateEntry = new X509CertificateEntry(certificate);
            store.SetCertificateEntry(friendlyName, certificateEntry);
            store.SetKeyEntry(friendlyName, new AsymmetricKeyEntry(subjectKeyPair.Private), new[] { certificateEntry });

            var stream = new System.IO.MemoryStream();
            store.Save(stream, CertificateConfiguration.Instance.Settings.CertPFXPassword.ToCharArray(), random);

            // Exportable is needed because WriteCertificate exports the private key as PFX.
            // PersistKeySet keeps the key container after this object is gone, so the copy added
            // to the certificate store keeps its private key.
            var convertedCertificate =
                new X509Certificate2(stream.ToArray(),
                    CertificateConfiguration.Instance.Settings.CertPFXPassword,
                    X509KeyStorageFlags.Exportable |
                    X509KeyStorageFlags.PersistKeySet);

            Thread.Sleep(1300);
            return convertedCertificate;
        }

        /// <summary>
        /// Overwrites any existing file. The directory must already exist, otherwise WriteAllBytes
        /// throws and GnerateCert stops before the store and binding steps. ImportPfx and
        /// BindSSLCertificateToPort reopen the file with the same configured password.
        /// </summary>
        private void WriteCertificate(X509Certificate2 certificate, string outputFileName)
        {
            Console.WriteLine("Записване на сертификата в директория...");
            var certData = certificate.Export(X509ContentType.Pfx, CertificateConfiguration.Instance.Settings.CertPFXPassword);
            File.WriteAllBytes(outputFileName, certData);
        }

        /// <summary>
        /// strength is the RSA modulus size in bits; CreateSelfSignedCertificate passes 2048.
        /// </summary>
        private AsymmetricCipherKeyPair GenerateKeyPair(SecureRandom random, int strength)
        {
            var keyGenerationParameters = new KeyGenerationParameters(random, strength);

            var keyPairGenerator = new RsaKeyPairGenerator();
            keyPairGenerator.Init(keyGenerationParameters);

            return keyPairGenerator.GenerateKeyPair();
        }

        /// <summary>
        /// Errors opening or writing the store are printed and swallowed, so GnerateCert goes on to
        /// ImportPfx even when this fails.
        /// </summary>
        private void AddCertToStore(X509Certificate2 cert, StoreName sn, StoreLocation sl)
        {
            try
            {
                X509Store store = new X509Store(sn, sl);
                store.Open(OpenFlags.ReadWrite);
                store.Add(cert);
                store.Close();
            }
            catch (Exception ex)
            {
                Console.WriteLine("ERROR:{0}", ex.Message);
                Console.WriteLine("METHOD:{0}", ex.TargetSite);
            }
        }
        
        #endregion
    }
}
