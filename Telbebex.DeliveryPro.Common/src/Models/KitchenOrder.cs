/*
 * An order as the kitchen sees it, with the same header fields as Order, two goods lists that
 * start empty, and a status with a derived flag for views.
 */
using Telbebex.DeliveryPro.Common.Enums;
using System;
using System.Collections.Generic;

namespace Telbebex.DeliveryPro.Common.Models
{
    public class KitchenOrder : IOrder
    {
        /// <summary>
        /// KitchenGoodsToShow and Goods are separate lists, and nothing in this class keeps them in
        /// step.
        /// </summary>
        public List<Good> KitchenGoodsToShow { get; set; } = new List<Good>();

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
        /// <summary>
        /// True for any OrderStatus other than Preparing.
        /// </summary>
        public bool IsNotPreraring
        {
            get
            {
                if (this.OrderStatus != OrderStatus.Preparing)
                    return true;

                return false;
            }
        }
    }
}
