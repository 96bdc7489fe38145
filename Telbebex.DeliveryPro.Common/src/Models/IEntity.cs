namespace Telbebex.DeliveryPro.Common.Models
{
    /// <summary>
    /// A row of one of the shared tables, known by its ID.
    /// </summary>
    public interface IEntity
    {
        int Id { get; set; }
    }
}
