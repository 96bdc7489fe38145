/*
 * Holds the outcome of one fiscal receipt print: receipt ID, date, type, device ID, description
 * and a success flag.
 */
using Telbebex.DeliveryPro.Common.Print;
using System;

namespace Telbebex.DeliveryPro.Common.Models
{
    public class ECRData : IEntity
    {
        /// <summary>
        /// IEntity requires Id, but reading or writing it here throws NotSupportedException, so
        /// code that accesses Id on any entity fails for this type.
        /// </summary>
        public int Id { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }
        public int ReceiptID { get; set; }
        public DateTime ReceiptDate { get; set; }
        public ReceiptTypes ReceiptType { get; set; }
        public string ECRID { get; set; }
        public string Description { get; set; }
        public bool IsPrintSuccessful { get; set; }
    }
}
