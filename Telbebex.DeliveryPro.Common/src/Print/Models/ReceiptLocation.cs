/*
 * An XML-serializable receipt location; InitReceipt sets only Name, from the active object.
 */
using System;
using System.Xml.Serialization;

namespace Telbebex.DeliveryPro.Common.Print.Models
{
    [Serializable]
    [XmlType(AnonymousType = true)]
    public class ReceiptLocation
    {
        public string Group { get; set; }
        public string Name { get; set; }
        public string Code { get; set; }
    }
}
