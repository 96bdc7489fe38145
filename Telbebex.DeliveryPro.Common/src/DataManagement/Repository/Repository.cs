/*
 * Abstract base for the repositories. It keeps the Database passed to its constructor and exposes
 * it to subclasses, supplies SQL text helpers, and declares the read, update and delete members
 * that each subclass implements.
 */
using Telbebex.DeliveryPro.Common.Models;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.CompilerServices;
using Telbebex.DeliveryPro.Common.Helpers;

namespace Telbebex.DeliveryPro.Common.DataManagement.Repository
{
    public abstract class Repository<T> : IRepository<T> where T : IEntity
    {

        private Database database;

        public Repository(Database database)
        {
            this.database = database;
        }


        protected Database Database { get { return database; } }

        /// <summary>
        /// By default this reports that nothing was added; subclasses override it.
        /// </summary>
        public virtual bool Add(T newEntity)
        {
            return false;
        }

        /// <summary>
        /// Doubles single quotes so the value stays one quoted SQL literal: it's becomes it''s.
        /// Null stays null, which string.Format writes as an empty string.
        /// </summary>
        protected static string EscapeSqlValue(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Writes a date as day.month.year hours:minutes:seconds, the order that SET dateformat dmy
        /// reads, whatever the thread's culture.
        /// </summary>
        protected static string ToSqlDateTime(DateTime value)
        {
            return value.ToString("dd.MM.yyyy HH:mm:ss", CultureInfo.InvariantCulture);
        }

        public abstract IList<T> GetAllEntities();
        public abstract void Delete(T entity);
        public abstract T GetById(int id);
        public abstract T Get(T entity);
        public abstract void Update(T entity);
    }
}
