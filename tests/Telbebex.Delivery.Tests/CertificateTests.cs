using System;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Security.Cryptography.X509Certificates;
using System.Web.Http.Controllers;
using Telbebex.DeliveryPro.WebService.Certificate;

namespace Telbebex.Delivery.Tests
{
    public class CertificateTests
    {
        /// <summary>
        /// netsh and certutil are the stand-ins in stubs/.
        /// </summary>
        [Fact]
        public void TheServiceGetsACertificateOfThisMachineBoundToItsHttpsPort()
        {
            string stubs = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs"));
            Environment.SetEnvironmentVariable("PATH", Path.Combine(stubs, "netsh") + ":" + Path.Combine(stubs, "certutil") + ":" + Environment.GetEnvironmentVariable("PATH"));
            CertificateSettings settings = CertificateConfiguration.Instance.Settings;
            Directory.CreateDirectory(Path.GetDirectoryName(settings.OutputCertFileName));

            new CertificateServices().GnerateCert();

            var certificate = new X509Certificate2(settings.OutputCertFileName, settings.CertPFXPassword);
            Assert.Equal("CN=" + Environment.MachineName, certificate.Subject);
            Assert.True(certificate.HasPrivateKey);
            Assert.Equal(certificate.Thumbprint, settings.Thumbprint);
            Assert.Contains("sslcert ipport=0.0.0.0:443 certhash=" + certificate.Thumbprint, File.ReadAllText("/tmp/telbebex-netsh"));
        }

        [Fact]
        public void OnlyHttpsCallsReachTheService()
        {
            var filter = new RequireHttpsAttribute();
            HttpActionContext http = Call("http://localhost/api/orders");
            HttpActionContext https = Call("https://localhost/api/orders");
            filter.OnAuthorization(http);
            filter.OnAuthorization(https);
            Assert.Equal(HttpStatusCode.Forbidden, http.Response.StatusCode);
            Assert.Null(https.Response);
        }

        private static HttpActionContext Call(string address)
        {
            return new HttpActionContext { ControllerContext = new HttpControllerContext { Request = new HttpRequestMessage(HttpMethod.Get, address) } };
        }
    }
}
