/*
 * A plain holder for one call: the phone number, whether it was answered, its duration and a media
 * notification flag.
 */
namespace Telbebex.DeliveryPro.Common.Models
{
    public class CallDetails
    {
        public string PhoneNumber { get; set; }
        public bool IsAnswered { get; set; }
        public int CallDuration { get; set; }
        public bool MediaNotification { get; set; }
    }
}
