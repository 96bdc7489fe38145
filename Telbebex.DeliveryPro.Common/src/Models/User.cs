/*
 * A user entity with login, group and level data, plus courier fields: the count and total price
 * of assigned orders and the delivery and free flags.
 */
namespace Telbebex.DeliveryPro.Common.Models
{
    public class User : IEntity
    {
        #region UsersColumns

        public int Id { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
        public string Name2 { get; set; }
        public int IsVeryUsed { get; set; }
        public int GroupID { get; set; }
        public string Password { get; set; }
        public int UserLevel { get; set; }
        public string CardNumber { get; set; }

        #endregion

        #region CourierColumns

        public int CountOfAssignedOrders { get; set; }
        public bool IsDeliveryGuy { get; set; }
        public bool IsFree { get; set; }
        public double AssignedOrdersTotalPrice { get; set; }

        #endregion

    }
}
