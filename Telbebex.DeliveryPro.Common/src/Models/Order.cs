/*
 * An order entity with header data (account, dates, total, user, partner, object, VAT values,
 * timer, status, delivery address and notes) and its goods. PrintToSmartPrinter.InitReceipt reads
 * Goods, Acct and TotalPrice from it.
 */
using Telbebex.DeliveryPro.Common.Print;
using System;
using System.Collections.Generic;

namespace Telbebex.DeliveryPro.Common.Models
{
    public class Order : IEntity, IOrder
    {
        /// <summary>
        /// Starts empty, so a new order has zero goods and InitReceipt builds a receipt with no
        /// items but still copies TotalPrice as the total.
        /// </summary>
        public List<Good> Goods { get; set; } = new List<Good>();

        public int Id { get; set; }
        public int OperType { get; set; }
        public int Acct { get; set; }
        public DateTime Date { get; set; }
        public double TotalPrice { get; set; }
        public User User { get; set; }
        public string Note { get; set; }
        public Partner Partner { get; set; }
        public int ObjectID { get; set; }
        public string ObjectName { get; set; }
        public int OperatorID { get; set; }
        public double VATOut { get; set; }
        public double VATIn { get; set; }
        public int Timer { get; set; }
        public DateTime OrderTime { get; set; }
        public double ReadyPercent { get; set; }
        public Enums.OrderStatus OrderStatus { get; set; }

        public string DeliveryAddress { get; set; }
        public string OrderNote { get; set; }
        public string RefuseNote { get; set; }
    }
}
