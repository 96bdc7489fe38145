/*
 * An XML-serializable set of text blocks sent with a receipt, one for each area such as caption,
 * partner, operator, totals, VAT or discount. InitReceipt sets only Operator, to its
 * pipe-separated line.
 */
using System;
using System.Xml.Serialization;

namespace Telbebex.DeliveryPro.Common.Print.Models
{
    [Serializable]
    [XmlType(AnonymousType = true)]
    public class ScriptInfoData
    {
        public string Caption { get; set; }
        public string Partner { get; set; }
        public string Object { get; set; }
        public string Operator { get; set; }
        public string Owner { get; set; }
        public string Item { get; set; }
        public string Total { get; set; }
        public string VAT { get; set; }
        public string Discount { get; set; }
        public string Invoice { get; set; }
        public string SDC { get; set; }
        public string UTM { get; set; }
        public string Common { get; set; }
    }
}
