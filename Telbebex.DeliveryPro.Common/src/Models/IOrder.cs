using System;
using System.Collections.Generic;

namespace Telbebex.DeliveryPro.Common.Models
{
    /// <summary>
    /// What an Order and a KitchenOrder share: the order's document (OperType, Acct), its lines and
    /// its OrdersInfo status record.
    /// </summary>
    public interface IOrder
    {
        List<Good> Goods { get; set; }
        int OperType { get; set; }
        int Acct { get; set; }
        DateTime Date { get; set; }
        User User { get; set; }
        Partner Partner { get; set; }
        int OperatorID { get; set; }
        Enums.OrderStatus OrderStatus { get; set; }
        string OrderNote { get; set; }
        string RefuseNote { get; set; }
    }
}
