/*
 * Numbers cash-register receipts and records them in ECRReceipts. GetSaleNumber works out the next
 * receipt number for a device from the highest number stored for it. SaveEcrReceipt inserts one
 * row linking an order to its receipt data. Neither method catches exceptions, so database errors
 * reach the caller, and the other overrides throw NotSupportedException.
 */
using Telbebex.DeliveryPro.Common.Enums;
using Telbebex.DeliveryPro.Common.Helpers;
using Telbebex.DeliveryPro.Common.Models;
using System.Globalization;

namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    public class ECRReceiptsRepository : Repository<ECRData>
    {
        public ECRReceiptsRepository(Database database) : base(database)
        {
        }

        /// <summary>
        /// Only rows for this device with ReceiptType 8 and an OperType outside the listed codes
        /// are counted.
        /// </summary>
        public int GetSaleNumber(string cashDeviceSerialNumber)
        {
            string sql = string.Format(@"   
                                 SELECT MAX(ReceiptID)
                                 FROM [ECRReceipts]
                                 WHERE ECRID = '{0}' AND ReceiptType = 8 AND Opertype NOT IN (27, 2027, 3027, 34, 2034, 3034)",
                               EscapeSqlText(cashDeviceSerialNumber));
            
            int number;
            // If the highest ReceiptID is 41, the result is 42. With no matching rows, MAX gives
            // NULL, whose text does not parse, so numbering starts at 1.
            if (int.TryParse(Database.ExecuteScalar(sql).ToString(), out number))
            {
                return number + 1;
            }
            else
            {
                return 1;
            }
        }

        public void SaveEcrReceipt(Order order, ECRData ecrData)
        {
            // The invariant culture keeps decimal points as dots in the numbers, for example a
            // total of 12.50 rather than 12,50, and the receipt date is written as yyyy-MM-dd
            // HH:mm:ss. OperType is fixed at 2, UserRealTime takes the server's clock, and
            // order.User must not be null.
            var sql = string.Format(CultureInfo.InvariantCulture, @"INSERT INTO ecrreceipts (OperType, Acct, ReceiptID, ReceiptDate, ReceiptType, ECRID, [Description], [Total], UserID, UserRealTime) 
                          VALUES (2, {0}, {1}, '{2}', {3}, '{4}', '{5}', {6}, {7}, GETDATE())",
                                  order.Acct,
                                  ecrData.ReceiptID,
                                  ecrData.ReceiptDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture),
                                  (int)ecrData.ReceiptType,
                                  EscapeSqlText(ecrData.ECRID),
                                  EscapeSqlText(ecrData.Description),
                                  order.TotalPrice,
                                  order.User.Id);

            // The affected-row count is discarded, so nothing tells the caller whether a row was
            // written.
            Database.ExecuteNonQuery(sql);
        }

        /// <summary>
        /// Doubles single quotes so the text stays inside its quoted literal; null becomes an empty
        /// literal, not NULL.
        /// </summary>
        private static string EscapeSqlText(object value)
        {
            return value == null ? null : value.ToString().Replace("'", "''");
        }

        public override void Delete(ECRData entity)
        {
            throw new System.NotSupportedException();
        }

        public override ECRData Get(ECRData entity)
        {
            throw new System.NotSupportedException();
        }

        public override System.Collections.Generic.IList<ECRData> GetAllEntities()
        {
            throw new System.NotSupportedException();
        }

        public override ECRData GetById(int id)
        {
            throw new System.NotSupportedException();
        }

        public override void Update(ECRData entity)
        {
            throw new System.NotSupportedException();
        }
    }
}
