/*
 * Declares the create, read, update and delete operations of a repository for one IEntity type,
 * whose integer Id keys GetById.
 */
using System.Collections.Generic;
using Telbebex.DeliveryPro.Common.Models;

namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    public interface IRepository<T> where T : IEntity
    {
        bool Add(T newEntity);
        IList<T> GetAllEntities();
        void Delete(T entity);
        T GetById(int id);
        T Get(T entity);
        void Update(T entity);
    }
}
