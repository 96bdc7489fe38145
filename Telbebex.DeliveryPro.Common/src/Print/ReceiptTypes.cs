namespace Telbebex.DeliveryPro.Common.Print
{
    /// <summary>
    /// The kind of a printed receipt, as ECRReceipts keeps it; fiscal receipts are type 8, the
    /// ones GetSaleNumber counts.
    /// </summary>
    public enum ReceiptTypes
    {
        KitchenReceipt,
        Label,
        FiscalReceipt = 8
    }
}
