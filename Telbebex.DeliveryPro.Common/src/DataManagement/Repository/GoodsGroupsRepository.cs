/*
 * Lists goods groups, leaving out any row whose Code is '-1', and maps them through
 * DeliveryCommonDataHelper.ParseGoodGroupData. Adding, updating, deleting and single lookups throw
 * NotSupportedException.
 */
using Telbebex.DeliveryPro.Common.Helpers;
using Telbebex.DeliveryPro.Common.Models;
using System.Collections.Generic;
using System.Reflection;

namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    public class GoodsGroupsRepository : Repository<GoodGroup>
    {
        public GoodsGroupsRepository(Database database) : base(database)
        {
        }

        public override IList<GoodGroup> GetAllEntities()
        {
            // The filter compares Code with the text '-1'; string.Format has no arguments here, so
            // the query is used as written.
            var sql = string.Format(@"SELECT * FROM GoodsGroups WHERE Code != '-1'");

            try
            {
                var dt = Database.ExecuteDataset(sql).Tables[0];
                return DeliveryCommonDataHelper.ParseGoodGroupData(dt);
            }
            catch (System.Exception ex)
            {
                // A failure is logged with this assembly and turned into null, so callers must
                // check for null rather than for an empty list.
                ErrorLogger.Instance.Write(ex, Assembly.GetExecutingAssembly());
                return null;
            }
        }

        public override bool Add(GoodGroup newGoodGroup)
        {
            throw new System.NotSupportedException();
        }

        public override void Delete(GoodGroup entity)
        {
            throw new System.NotSupportedException();
        }

        public override void Update(GoodGroup goodGroup)
        {
            throw new System.NotSupportedException();
        }

        public override GoodGroup GetById(int id)
        {
            throw new System.NotSupportedException();
        }

        public override GoodGroup Get(GoodGroup goodGroup)
        {
            throw new System.NotSupportedException();
        }
    }
}
