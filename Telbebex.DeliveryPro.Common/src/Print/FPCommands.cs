namespace Telbebex.DeliveryPro.Common.Print
{
    /// <summary>
    /// The fiscal printer command a CashReceipt is meant for.
    /// </summary>
    public enum FPCommands
    {
    }
}
