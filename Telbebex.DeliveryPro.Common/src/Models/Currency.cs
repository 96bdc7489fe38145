/*
 * A currency entity; CurrencyConverter fills only Id, CurrencyName and Description from the
 * database, so ExchangeRate and Deleted stay 0.
 */
namespace Telbebex.DeliveryPro.Common.Models
{
    public class Currency : IEntity
    {
        public int Id { get; set; }
        public string CurrencyName { get; set; }
        public string Description { get; set; }
        public double ExchangeRate { get; set; }
        public int Deleted { get; set; }
    }
}
