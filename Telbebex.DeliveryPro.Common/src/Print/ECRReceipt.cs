/*
 * A record of a fiscal receipt with its ID, date, type, device ID and description, plus a list of
 * ReceiptSource entries that starts empty.
 */
using System;
using System.Collections.Generic;

namespace Telbebex.DeliveryPro.Common.Print
{
    public class ECRReceipt
    {
        public ECRReceipt()
        {
            SourceDocs = new List<ReceiptSource>();
        }

        public List<ReceiptSource> SourceDocs { get; set; }

        public int ReceiptID { get; set; }
        public DateTime ReceiptDate { get; set; }
        public ReceiptTypes ReceiptType { get; set; }
        public string ECRID { get; set; }
        public string Description { get; set; }
    }
}
