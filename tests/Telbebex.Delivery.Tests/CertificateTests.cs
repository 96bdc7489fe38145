/*
 * Tests that the web service's certificate generator writes a PFX naming this machine in its
 * subject and alternative names and registers it in the current user's personal store. It also
 * tests that the service's HTTPS filter turns away plain HTTP requests. Each test instance builds
 * a KeptFiles for the configured output PFX and disposes it afterwards, so any file a test writes
 * there is restored or removed. The certificate test clears the output file first, so the
 * assertions read only what GnerateCert wrote.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Security.Cryptography.X509Certificates;
using System.Web.Http.Controllers;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.X509;
using Org.BouncyCastle.X509.Extension;
using Telbebex.DeliveryPro.WebService.Certificate;

namespace Telbebex.Delivery.Tests
{
    public class CertificateTests : IDisposable
    {
        /// <summary>
        /// Snapshots the configured output PFX when the test instance is built; Dispose writes the
        /// earlier bytes back, or deletes the file if none existed before.
        /// </summary>
        private readonly KeptFiles kept = new KeptFiles(CertificateConfiguration.Instance.Settings.OutputCertFileName);

        public void Dispose() => kept.Dispose();

        /// <summary>
        /// The certificate is made and kept as a PFX and in the user's store; importing it with
        /// certutil and binding it with netsh are Windows programs, missing here.
        /// </summary>
        [Fact]
        public void TheServiceGetsACertificateNamingThisMachine()
        {
            CertificateSettings settings = CertificateConfiguration.Instance.Settings;
            // The folder must exist and the old PFX must be gone, so the file read below is the
            // one GnerateCert writes; File.Delete does nothing when the file is absent.
            Directory.CreateDirectory(Path.GetDirectoryName(settings.OutputCertFileName));
            File.Delete(settings.OutputCertFileName);

            new CertificateServices().GnerateCert();

            // Loading with the configured password reads the PFX and also proves the password
            // matches; HasPrivateKey then shows the key was stored with the certificate.
            var certificate = new X509Certificate2(settings.OutputCertFileName, settings.CertPFXPassword);
            Assert.Equal("CN=" + Environment.MachineName, certificate.Subject);
            Assert.True(certificate.HasPrivateKey);
            // The BouncyCastle parser gives each subject alternative name as a list of a
            // GeneralName tag and a value, joined here as "tag value"; tag 2 is a DNS name and tag
            // 7 an IP address.
            Org.BouncyCastle.X509.X509Certificate parsed = new X509CertificateParser().ReadCertificate(certificate.RawData);
            var names = parsed.GetSubjectAlternativeNames()
                .Cast<System.Collections.IList>().Select(n => n[0] + " " + n[1]).ToArray();
            Assert.Contains("2 " + Environment.MachineName, names);
            Assert.Contains("2 localhost", names);
            // This machine's address, as an IP address (its bytes in hex) and as a DNS name.
            Assert.Contains(Dns.GetHostEntry(Dns.GetHostName()).AddressList, a =>
                names.Contains("7 #" + string.Concat(a.GetAddressBytes().Select(b => b.ToString("x2")))) && names.Contains("2 " + a));
            // The authority key identifier names the issuer by its distinguished name.
            var authority = AuthorityKeyIdentifier.GetInstance(X509ExtensionUtilities.FromExtensionValue(parsed.GetExtensionValue(X509Extensions.AuthorityKeyIdentifier)));
            // Exactly one issuer general name is expected, and it must carry the directory-name
            // tag.
            Assert.Equal(GeneralName.DirectoryName, authority.AuthorityCertIssuer.GetNames().Single().TagNo);
            var store = new X509Store(StoreName.My, StoreLocation.CurrentUser);
            store.Open(OpenFlags.ReadOnly);
            // validOnly is false, so a certificate that does not chain to a trusted root is still
            // found by its thumbprint.
            Assert.Single(store.Certificates.Find(X509FindType.FindByThumbprint, certificate.Thumbprint, false));
            store.Close();
            // The service's own lookup must agree with the store for the same thumbprint.
            Assert.True(new CertificateServices().CheckForExistingCertificate(certificate.Thumbprint));
        }

        [Fact]
        public void OnlyHttpsCallsReachTheService()
        {
            // One filter instance judges both requests: it sets a 403 response on the HTTP one and
            // leaves the HTTPS one's response null, which lets the action run.
            var filter = new RequireHttpsAttribute();
            HttpActionContext http = Call("http://localhost/api/orders");
            HttpActionContext https = Call("https://localhost/api/orders");
            filter.OnAuthorization(http);
            filter.OnAuthorization(https);
            Assert.Equal(HttpStatusCode.Forbidden, http.Response.StatusCode);
            Assert.Null(https.Response);
        }

        /// <summary>
        /// Builds the smallest action context the filter reads, a controller context carrying a GET
        /// request to the address.
        /// </summary>
        private static HttpActionContext Call(string address)
        {
            return new HttpActionContext { ControllerContext = new HttpControllerContext { Request = new HttpRequestMessage(HttpMethod.Get, address) } };
        }
    }
}
