namespace Telbebex.DeliveryPro.Common.Enums
{
    /// <summary>
    /// An order's stage in OrdersInfo; its records only grow, so the highest one holds. The
    /// kitchen shows orders up to Preparing, ready orders wait for a courier at ReadyForDelivery,
    /// and orders below 5 are still open.
    /// </summary>
    public enum OrderStatus
    {
        Preparing = 1,
        ReadyForDelivery = 2
    }
}
