/*
 * Reads a currency name from the Currencies row with ID 1. The lookup, update and delete overrides
 * it declares throw NotSupportedException.
 */
using Telbebex.DeliveryPro.Common.Models;
using System;
using System.Collections.Generic;
using System.Data;

namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    public class CurrenciesRepository : Repository<Currency>
    {
        public CurrenciesRepository(Database database) : base(database)
        {
        }

        public string GetCurrencyName()
        {

            try
            {
                // string.Format has no arguments here, so the text is used as written.
                var sql = string.Format(@"SELECT * FROM Currencies WHERE ID = 1");

                DataTable data = Database.ExecuteDataset(sql).Tables[0];
                string name = string.Empty;
                // If several rows match, the last one read wins; with no rows, the empty string is
                // returned. A DBNull value in the column also becomes an empty string.
                foreach (DataRow row in data.Rows)
                {
                    name = row["Currency"].ToString();
                }

                return name;
            }
            catch (Exception)
            {
                // Errors are not logged; null here is the only sign that the query failed, as
                // distinct from an empty name.
                return null;
            }

        }

        public override void Delete(Currency entity)
        {
            throw new NotSupportedException();
        }

        public override Currency Get(Currency entity)
        {
            throw new NotSupportedException();
        }

        public override IList<Currency> GetAllEntities()
        {
            throw new NotSupportedException();
        }

        public override Currency GetById(int id)
        {
            throw new NotSupportedException();
        }

        public override void Update(Currency entity)
        {
            throw new NotSupportedException();
        }
    }
}
