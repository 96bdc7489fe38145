/*
 * Holds the client's name, city, two addresses, two phones and e-mail for the receipt's client
 * block, serialized as an anonymous XML type.
 */
using System;
using System.Xml.Serialization;

namespace Telbebex.DeliveryPro.Common.Print.Models
{
    /// <summary>
    /// The client block of the receipt.
    /// </summary>
    [Serializable]
    [XmlType(AnonymousType = true)]
    public class ReceiptPartner
    {
        public string Name { get; set; }
        public string City { get; set; }
        public string Address { get; set; }
        public string Address2 { get; set; }
        public string Phone { get; set; }
        public string Phone2 { get; set; }
        public string EMail { get; set; }
    }
}
