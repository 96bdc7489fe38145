/*
 * An XML-serializable owner block of a receipt with name, VAT and tax IDs, contact person, city,
 * address, phone and e-mail; InitReceipt fills only Name.
 */
using System;
using System.Xml.Serialization;

namespace Telbebex.DeliveryPro.Common.Print.Models
{
    [Serializable]
    [XmlType(AnonymousType = true)]
    public class ReceiptOwner
    {
        public string Code { get; set; }
        public string Name { get; set; }
        public string VATID { get; set; }
        public string TAXID { get; set; }
        public string MOL { get; set; }
        public string City { get; set; }
        public string Address { get; set; }
        public string Phone { get; set; }
        public string EMail { get; set; }
    }
}
