/*
 * Settings holder for the kitchen assistant, with the same connection, active delivery object,
 * culture, theme and accent fields as Configuration plus an active good group, but no printing,
 * country or fiscal-receipt settings.
 */
namespace Telbebex.DeliveryPro.Common.Configuration
{
    using Telbebex.DeliveryPro.Common.Models;

    public class KitchenAssistantConfiguration
    {
        public KitchenAssistantConfiguration()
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
        public string ActiveGoodGroup { get; set; }
    }
}
