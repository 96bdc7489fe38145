/*
 * A source document entry of an ECRReceipt: operation type, account and total.
 */
namespace Telbebex.DeliveryPro.Common.Print
{
    public class ReceiptSource
    {
        public int OperType { get; set; }
        public int Acct { get; set; }
        public double Total { get; set; }

        public ReceiptSource() { }
    }
}
