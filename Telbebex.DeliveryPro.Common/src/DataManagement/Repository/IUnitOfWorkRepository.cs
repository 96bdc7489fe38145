/*
 * Groups one repository per entity kind behind a single object, so callers reach each table's
 * repository through one reference.
 */
namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    public interface IUnitOfWorkRepository
    {
        CallHistoryRepository CallHistories { get; }
        GoodsRepository Goods { get; }
        ObjectRepository Objects { get; }
        OrderRepository Orders { get; }
        PartnerRepository Partners { get; }
        UserRepository Users { get; }
    }
}
