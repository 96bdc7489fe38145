using Telbebex.DeliveryPro.Common.Models;
using Object = Telbebex.DeliveryPro.Common.Models.Object;

namespace Telbebex.DeliveryPro.Common.Print
{
    /// <summary>
    /// A receipt printer: the fiscal device through DeviceManager, or the smart printer over HTTP.
    /// </summary>
    public interface IBasePrint
    {
        string DeviceSerialNumber { get; }
        bool PrintKitchenReceipt(Order newOrder, User currentUser, Object activeDeliveryObject);
        ECRData PrintFiscalBon(Order newOrder, User currentUser, Object activeDeliveryObject, string uniqueSaleNumber);
        void PrintLabel(Order order, Good good, User selectedCourier);
    }
}
