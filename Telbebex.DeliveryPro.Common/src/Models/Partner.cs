/*
 * A customer or company entity with code, contact person, phones, fax, e-mail, two addresses,
 * discount, type, card number, owning user ID, price group and its orders.
 */
using System;
using System.Collections.Generic;

namespace Telbebex.DeliveryPro.Common.Models
{
    public class Partner : IEntity
    {
        #region PartnersColumns 

        public int Id { get; set; }
        public string Code { get; set; }
        public string Company { get; set; }
        public string MOL { get; set; }
        public string City { get; set; }
        public string PhoneNumber { get; set; }
        public string PhoneNumber2 { get; set; }
        public string Fax { get; set; }
        public string eMail { get; set; }
        public double Discount { get; set; }
        public int Type { get; set; }
        public string CardNumber { get; set; }
        public string Name { get; set; }
        public int UserID { get; set; }
        public string Address { get; set; }
        public string Address2 { get; set; }
        public int PriceGroup { get; set; }

        /// <summary>
        /// Starts as an empty list; nothing here adds orders or sets each Order's Partner back to
        /// this instance.
        /// </summary>
        public List<Order> Orders { get; set; } = new List<Order>();
        #endregion
    }
}
