/*
 * A cash receipt payload: item lines, device number, amounts per payment type, total, a
 * single-payment flag and a printer command.
 */
using System.Collections.Generic;

namespace Telbebex.DeliveryPro.Common.Print
{
    public class CashReceipt
    {
        /// <summary>
        /// Lines start as an empty list and DeviceNo starts as the string "0" rather than null.
        /// </summary>
        public CashReceipt()
        {
            this.ReceiptLines = new List<ReceiptLine>();
            this.DeviceNo = "0";
        }

        public List<ReceiptLine> ReceiptLines { get; set; }
        public string DeviceNo { get; set; }
        public double PaidCash { get; set; }
        public double PaidBank { get; set; }
        public double PaidCard { get; set; }
        public double PaidOther { get; set; }
        public double PaidAdvanced { get; set; }
        public double Total { get; set; }
        public bool IsSinglePayment { get; set; }

        public FPCommands Command { get; set; }

        /// <summary>
        /// Only ReceiptLines is emptied; payments, Total, DeviceNo and Command keep their values.
        /// </summary>
        public void Clear()
        {
            this.ReceiptLines.Clear();
        }
    }
}
