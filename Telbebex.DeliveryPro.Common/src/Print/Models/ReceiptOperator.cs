/*
 * An XML-serializable receipt operator; InitReceipt sets only Name, from the user.
 */
using System;
using System.Xml.Serialization;

namespace Telbebex.DeliveryPro.Common.Print.Models
{
    [Serializable]
    [XmlType(AnonymousType = true)]
    public class ReceiptOperator
    {

        public string Group { get; set; }
        public string Name { get; set; }
        public string Code { get; set; }
    }
}
