/*
 * An XML-serializable split of a receipt's payment by type; InitReceipt puts the whole order total
 * into Cash and leaves the others at 0.
 */
using System;
using System.Xml.Serialization;

namespace Telbebex.DeliveryPro.Common.Print.Models
{
    [Serializable]
    [XmlType(AnonymousType = true)]
    public class ReceiptPayment
    {
        public double Cash { get; set; }
        public double Card { get; set; }
        public double Account { get; set; }
        public double Voucher { get; set; }
        public double Advanced { get; set; }
    }
}
