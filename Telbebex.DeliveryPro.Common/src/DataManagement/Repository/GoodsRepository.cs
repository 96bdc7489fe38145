/*
 * Reads goods through one private query method, GetGoods. With an id of 0 it lists every good
 * whose GroupID is not -1. With any other id it selects that one good. Either way, rows whose
 * DELETED is -1 are excluded. The write overrides and Get throw NotSupportedException.
 */
using Telbebex.DeliveryPro.Common.Helpers;
using Telbebex.DeliveryPro.Common.Models;
using System.Collections.Generic;

namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    public class GoodsRepository : Repository<Good>
    {
        public GoodsRepository(Database database) : base(database)
        {
        }

        public override IList<Good> GetAllEntities()
        {
            // Errors give null, not an empty list.
            return GetGoods();
        }

        /// <summary>
        /// The lookup queries the database once. If the query fails or returns no rows, null is
        /// returned.
        /// </summary>
        public override Good GetById(int id)
        {
            var goods = GetGoods(id);
            if (goods == null || goods.Count == 0)
                return null;
            return goods[0];
        }

        /// <summary>
        /// Zero selects the full list, so GetById(0) returns the first good in that list rather
        /// than a good whose ID is 0.
        /// </summary>
        private IList<Good> GetGoods(int id = 0)
        {
            var sql = id == 0 ? "SELECT * FROM Goods WHERE GroupID != -1 AND DELETED !=-1" : string.Format(@"SELECT * FROM Goods WHERE ID = {0} AND DELETED !=-1", id);

            try
            {
                var dt = Database.ExecuteDataset(sql).Tables[0];
                return DeliveryCommonDataHelper.ParseGoodsData(dt);
            }
            catch (System.Exception)
            {
                // Exceptions are swallowed without logging and reported only as null.
                return null;
            }
        }

        public override bool Add(Good newGood)
        {
            throw new System.NotSupportedException();
        }

        public override void Delete(Good good)
        {
            throw new System.NotSupportedException();
        }

        public override Good Get(Good good)
        {
            throw new System.NotSupportedException();
        }

        public override void Update(Good entity)
        {
            throw new System.NotSupportedException();
        }
    }
}
