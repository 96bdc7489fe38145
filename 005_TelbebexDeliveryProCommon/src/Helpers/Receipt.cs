using System.Collections.Generic;
using Telbebex.DeliveryPro.Common.Print;
using Telbebex.DeliveryPro.Common.Print.Models;

namespace Telbebex.DeliveryPro.Common.Helpers
{
    /// <summary>
    /// What PrintToDeviceManager hands the fiscal, kitchen or label device for one print.
    /// </summary>
    public class Receipt
    {
        public List<ReceiptItem> Items { get; set; } = new List<ReceiptItem>();
        public double TotalSum { get; set; }
        public ReceiptPartner Partner { get; set; }
        public ReceiptOperator ReceiptOperator { get; set; }
        public ReceiptPayment Payment { get; set; }
        public ReceiptLocation Location { get; set; }
        public ReceiptOwner Owner { get; set; }
        public ReceiptTypes ReceiptType { get; set; }
    }
}
