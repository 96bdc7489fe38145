/*
 * Lists objects that are not marked deleted (DELETED -1) and maps their id and name through
 * DeliveryCommonDataHelper.ParseObjectData. Lookups by id or entity, updates and deletes throw
 * NotSupportedException.
 */
using Telbebex.DeliveryPro.Common.Helpers;
using Telbebex.DeliveryPro.Common.Models;
using System.Collections.Generic;

namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    public class ObjectRepository : Repository<Models.Object>
    {
        public ObjectRepository(Database database) : base(database)
        {
        }

        public override IList<Models.Object> GetAllEntities()
        {
            // Only the id and name columns are read, so the parser receives just those two.
            var sql = string.Format(@"SELECT id,name FROM Objects WHERE DELETED != -1");

            try
            {
                var dt = Database.ExecuteDataset(sql).Tables[0];
                return DeliveryCommonDataHelper.ParseObjectData(dt);
            }
            catch (System.Exception)
            {
                // A failure is not logged and comes back as null rather than as an empty list.
                return null;
            }
        }

        public override Models.Object GetById(int id)
        {
            throw new System.NotSupportedException();
        }

        public override void Update(Models.Object entity)
        {
            throw new System.NotSupportedException();
        }

        public override void Delete(Models.Object entity)
        {
            throw new System.NotSupportedException();
        }

        public override Models.Object Get(Models.Object entity)
        {
            throw new System.NotSupportedException();
        }
    }
}
