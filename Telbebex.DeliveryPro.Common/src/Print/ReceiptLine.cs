/*
 * A line of a CashReceipt built from a Good by copying code, description, name, GoodPrice and the
 * clamped Qtty. PrintName, VATCode and VATValue are not set by the constructor, so they stay null
 * or 0.
 */
using Telbebex.DeliveryPro.Common.Models;

namespace Telbebex.DeliveryPro.Common.Print
{
    public class ReceiptLine
    {
        public string Code { get; set; }
        public string Name { get; set; }
        public string PrintName { get; set; }
        public double Quantity { get; set; }
        public double Price { get; set; }
        public string VATCode { get; set; }
        public double VATValue { get; set; }
        public string Description { get; set; }

        public ReceiptLine(Good good)
        {
            this.Code = good.Code;
            this.Description = good.Description;
            this.Name = good.Name;
            this.Price = good.GoodPrice;
            this.Quantity = good.Qtty;
        }
    }
}
