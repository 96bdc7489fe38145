/*
 * An XML-serializable item line of the Receipt sent to the smart printer, usually filled by
 * copying a Good.
 */
using Telbebex.DeliveryPro.Common.Models;
using System;
using System.Xml.Serialization;

namespace Telbebex.DeliveryPro.Common.Print.Models
{
    [Serializable]
    [XmlType(AnonymousType = true)]
    public class ReceiptItem
    {
        public string Code { get; set; }
        public string Name { get; set; }
        public double Price { get; set; }
        public double Quantity { get; set; }
        public string TaxGroup { get; set; }
        public double TaxPercent { get; set; }
        public string Description { get; set; }
        public double Discount { get; set; }
        public string FreeText { get; set; }

        /// <summary>
        /// XmlSerializer needs a parameterless constructor to create instances when reading XML.
        /// </summary>
        public ReceiptItem()
        {
        }

        /// <summary>
        /// Price comes from GoodPrice and Quantity from the already clamped Qtty. TaxGroup becomes
        /// its decimal text, so 2 gives "2". TaxPercent and FreeText are not copied and stay 0 and
        /// null; a null good throws.
        /// </summary>
        public ReceiptItem(Good good) 
        {
            this.Code = good.Code;
            this.Description = good.Description;
            this.Name = good.Name;
            this.Price = good.GoodPrice;
            this.Quantity = good.Qtty;
            this.TaxGroup = good.TaxGroup.ToString();
            this.Discount = good.Discount;
        }
    }
}
