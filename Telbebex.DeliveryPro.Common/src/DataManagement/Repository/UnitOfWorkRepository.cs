/*
 * Groups six repositories built over one shared Database and releases a held handle, with both
 * Dispose and the finalizer routing into Dispose(bool).
 */
using System;
using Microsoft.Win32.SafeHandles;
using System.Runtime.InteropServices;

namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    public class UnitOfWorkRepository : IUnitOfWorkRepository, IDisposable
    {
        private bool isDisposed;
        SafeHandle handle = new SafeFileHandle(IntPtr.Zero, true);

        /// <summary>
        /// Each repository receives the same Database object passed in here.
        /// </summary>
        public UnitOfWorkRepository(Database database)
        {
            CallHistories = new CallHistoryRepository(database);
            Goods = new GoodsRepository(database);
            Objects = new ObjectRepository(database);
            Orders = new OrderRepository(database);
            Partners = new PartnerRepository(database);
            Users = new UserRepository(database);
        }


        /// <summary>
        /// Runs only if Dispose was never called; passing false leaves the handle untouched.
        /// </summary>
        ~UnitOfWorkRepository()
        {
            Dispose(false);
        }

        public CallHistoryRepository CallHistories { get; private set; }

        public GoodsRepository Goods { get; private set; }

        public ObjectRepository Objects { get; private set; }

        public OrderRepository Orders { get; private set; }

        public PartnerRepository Partners { get; private set; }

        public UserRepository Users { get; private set; }

        public void Dispose()
        {
            Dispose(true);
            // Cleanup is already done, so the finalizer need not run.
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            // Makes repeated Dispose calls return here without acting again.
            if (isDisposed)
                return;

            if (disposing)
            {
                handle.Dispose();
            }

            isDisposed = true;
        }
    }
}
