using System;
using System.Collections.Generic;
using Telbebex.DeliveryPro.Common.Print.Models;

namespace Telbebex.WarehousePro
{
    /// <summary>
    /// The receipt document the smart printer takes, as XML.
    /// </summary>
    [Serializable]
    public class Receipt
    {
        public int ReceiptType { get; set; }
        public int Country { get; set; }
        public int OperType { get; set; }
        public int Acct { get; set; }
        public ReceiptOwner Owner { get; set; }
        public ReceiptLocation Location { get; set; }
        public ReceiptOperator ReceiptOperator { get; set; }
        public ReceiptPartner Partner { get; set; }
        public ScriptInfoData ScriptInfo { get; set; }
        public List<ReceiptItem> Items { get; set; } = new List<ReceiptItem>();
        public ReceiptPayment Payment { get; set; }
        public double TotalSum { get; set; }
    }

    /// <summary>
    /// The smart printer's answer to a receipt; Error is empty when it printed.
    /// </summary>
    [Serializable]
    public class ReceiptResult
    {
        public string Error { get; set; }
    }
}
