using System;
using System.Data;
using System.Linq;
using Telbebex.Common;
using Telbebex.Data;
using Telbebex.Setup;

namespace Telbebex.Operations
{
    /// <summary>
    /// What becomes of the source documents once the sale made from them is saved.
    /// </summary>
    public enum TModifySourceDoc
    {
        None
    }

    /// <summary>
    /// The payment rows of a document, as the payments table keeps them: the amount due (Mode -1)
    /// and the amounts paid (Mode 1, Type the payment type).
    /// </summary>
    public class Payment
    {
        public Payment()
        {
            PaymentTable = new DataTable("Payments");
            PaymentTable.Columns.Add("Qtty", typeof(double));
            PaymentTable.Columns.Add("Mode", typeof(int));
            PaymentTable.Columns.Add("Type", typeof(int));
        }

        public DataTable PaymentTable { get; private set; }
    }

    /// <summary>
    /// A sale (operation type 2) made from source documents such as a restaurant order: their
    /// goods at the partner's price group, with VAT, saved as operations rows that take the goods
    /// out of the store, and paid through the payments table.
    /// </summary>
    public class Sale
    {
        private readonly Database dbApplication;
        private readonly Database dbReplication;
        private readonly Configuration config;
        private readonly CommonModule.TOperType operType;
        private DataTable details = new DataTable();
        private CommonModule.TOperType sourceOperType;
        private int partnerID;
        private int objectID;
        private int operatorID;
        private int userID;

        public Sale(Database dbApplication, Database dbReplication, Configuration config, CommonModule.TOperType operType)
        {
            this.dbApplication = dbApplication;
            this.dbReplication = dbReplication;
            this.config = config;
            this.operType = operType;
        }

        public int[] DocSourceNumber { get; set; }
        public TModifySourceDoc ModifySourceDoc { get; set; }
        public int DocNumber { get; set; }
        public DateTime DocDate { get; set; }
        public double TotalValue { get; private set; }
        public Payment Payment { get; private set; }

        /// <summary>
        /// The database keeps no price rules, so the lines keep the prices of their price group.
        /// </summary>
        public void LoadPriceRules()
        {
        }

        /// <summary>
        /// Takes the goods of document acct of the given type, each priced by the partner's price
        /// group (0 is PriceOut1, 1 is PriceOut2, ...), with the VAT of its tax group's percent.
        /// </summary>
        public void LoadOperationFromDatabase(CommonModule.TOperType sourceType, int acct)
        {
            sourceOperType = sourceType;
            details = dbReplication.ExecuteDataset("SELECT o.GoodID, o.Qtty, o.PartnerID, o.ObjectID, o.OperatorID, o.UserID, o.Note, p.PriceGroup, " +
                "g.PriceIn, g.PriceOut1, g.PriceOut2, g.PriceOut3, g.PriceOut4, g.PriceOut5, g.PriceOut6, g.PriceOut7, g.PriceOut8, g.PriceOut9, g.PriceOut10, " +
                "COALESCE(v.VATValue, 0) AS VATPercent FROM operations o INNER JOIN goods g ON g.ID = o.GoodID INNER JOIN partners p ON p.ID = o.PartnerID " +
                "LEFT JOIN vatgroups v ON v.Code = g.TaxGroup WHERE o.OperType = ? AND o.Acct = ? ORDER BY o.ID", (int)sourceType, acct).Tables[0];
            if (details.Rows.Count == 0) return;
            DataRow first = details.Rows[0];
            partnerID = Convert.ToInt32(first["PartnerID"]);
            objectID = Convert.ToInt32(first["ObjectID"]);
            operatorID = Convert.ToInt32(first["OperatorID"]);
            userID = Convert.ToInt32(first["UserID"]);
            int priceGroup = Convert.ToInt32(first["PriceGroup"]);
            if (priceGroup < 0 || priceGroup > 9) priceGroup = 0;
            details.Columns.Add("Price", typeof(double));
            details.Columns.Add("VAT", typeof(double));
            foreach (DataRow row in details.Rows)
            {
                double price = Convert.ToDouble(row["PriceOut" + (priceGroup + 1)]);
                double percent = Convert.ToDouble(row["VATPercent"]);
                row["Price"] = price;
                row["VAT"] = config.VATPrice ? price - price / (1 + percent / 100) : price * percent / 100;
            }
        }

        /// <summary>
        /// With VATPrice the prices hold their VAT, else it is added to them, as the documents read
        /// the operations rows.
        /// </summary>
        public void CalculateTotal()
        {
            TotalValue = Math.Round(details.Rows.Cast<DataRow>().Sum(r => Convert.ToDouble(r["Qtty"]) * ((double)r["Price"] + (config.VATPrice ? 0 : (double)r["VAT"]))), 2);
        }

        public void Validate()
        {
            if (details.Rows.Count == 0)
                throw new InvalidOperationException("The sale has no goods.");
        }

        public int GetSupposedNextAcct()
        {
            object last = dbApplication.ExecuteScalar("SELECT MAX(Acct) FROM operations WHERE OperType = ?", (int)operType);
            return last == null || last == DBNull.Value ? 1 : Convert.ToInt32(last) + 1;
        }

        /// <summary>
        /// The amount due, and with paid a cash payment of it, for document acct.
        /// </summary>
        public void InitPayment(bool paid, int acct)
        {
            Payment = new Payment();
            Payment.PaymentTable.Rows.Add(TotalValue, -1, 1);
            if (paid)
                Payment.PaymentTable.Rows.Add(TotalValue, 1, 1);
        }

        public void Save()
        {
            dbApplication.BeginTransaction();
            try
            {
                DateTime now = DateTime.Now;
                foreach (DataRow row in details.Rows)
                {
                    dbApplication.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATOut, [Date], Note, UserID, UserRealTime) " +
                        "VALUES (?, ?, ?, ?, ?, ?, ?, -1, ?, ?, ?, ?, ?, ?, ?)",
                        (int)operType, DocNumber, row["GoodID"], partnerID, objectID, operatorID, row["Qtty"], row["PriceIn"], row["Price"], row["VAT"], DocDate, row["Note"], userID, now);
                    if (dbApplication.ExecuteNonQuery("UPDATE store SET Qtty = Qtty - ? WHERE ObjectID = ? AND GoodID = ?", row["Qtty"], objectID, row["GoodID"]) == 0)
                        dbApplication.ExecuteNonQuery("INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID) VALUES (?, ?, ?, ?, ' ', 1)", objectID, row["GoodID"], -Convert.ToDouble(row["Qtty"]), row["PriceIn"]);
                }
                foreach (DataRow payment in Payment.PaymentTable.Rows)
                {
                    dbApplication.ExecuteNonQuery("INSERT INTO payments (OperType, Acct, PartnerID, Qtty, Mode, Sign, [Date], EndDate, Type, ObjectID, UserID, UserRealTime) VALUES (?, ?, ?, ?, ?, 1, ?, ?, ?, ?, ?, ?)",
                        (int)operType, DocNumber, partnerID, payment["Qtty"], payment["Mode"], DocDate, DocDate, payment["Type"], objectID, userID, now);
                }
                dbApplication.CommitTransaction();
            }
            catch
            {
                dbApplication.RollBackTransaction();
                throw;
            }
        }

        /// <summary>
        /// Notes in the application log which source documents went into this sale.
        /// </summary>
        public void TrackSourceDocumentChanges()
        {
            foreach (int acct in DocSourceNumber ?? new int[0])
                dbApplication.ApplicationLog(string.Format("Operation {0} document {1} -> operation {2} document {3}", (int)sourceOperType, acct, (int)operType, DocNumber), userID);
        }
    }
}
