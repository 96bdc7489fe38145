namespace Telbebex.DeliveryPro.Common.Enums
{
    /// <summary>
    /// The Partners column a client search looks in; each name is the column's.
    /// </summary>
    public enum ClientFilterEnum
    {
        Company,
        Phone,
        eMail
    }
}
