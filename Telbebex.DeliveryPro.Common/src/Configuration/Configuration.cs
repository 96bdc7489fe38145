/*
 * Plain settings holder with no logic of its own: database server, login and database name, the
 * active delivery object, display culture, theme and accent, printing mode, country, and a switch
 * for printing fiscal receipts.
 */
namespace Telbebex.DeliveryPro.Common.Configuration
{
    using Telbebex.DeliveryPro.Common.Enums;
    using Telbebex.DeliveryPro.Common.Models;

    public class Configuration
    {
        public Configuration()
        {

        }

        public string Server { get; set; }
        public string Username { get; set; }
        public string Password { get; set; }
        public string DatabaseName { get; set; }
        public Object ActiveDeliveryObject { get; set; }
        public string Culture { get; set; }
        public string Theme { get; set; }
        public string Accent { get; set; }
        public string PrintingMode { get; set; }
        public CountryEnum Country { get; set; }

        public bool IsPrintingFiscalReceiptsEnabled { get; set; }
    }
}
