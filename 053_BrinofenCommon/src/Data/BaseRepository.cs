using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using NHibernate;
using NHibernate.Metadata;

namespace Brinofen.Common.Data
{
    /// <summary>
    /// Base repository class for entities.
    /// </summary>
    /// <typeparam name="TEntity">Entity type.</typeparam>
    /// <typeparam name="TId">Entity identifier property type.</typeparam>
    public class BaseRepository<TEntity, TId> where TEntity : class
    {
        /// <summary>
        /// Upper bound for batch sizes passed to BatchProjection.
        /// </summary>
        protected const int MaximumBatchSize = 1000;

        /// <summary>
        /// Provides access to the Session.
        /// </summary>
        protected ISession Session { get; set; }

        public BaseRepository(ISession session)
        {
            Session = session;
        }

        /// <summary>
        /// Gets an entity with the specified id from the database.
        /// </summary>
        /// <param name="id">Id of the entity to get.</param>
        /// <returns>Instance with matching id, null otherwise.</returns>
        /// <remarks>If an instance with the specified id can not be located null will be returned.</remarks>
        public virtual TEntity GetById(TId id)
        {
            return Session.Get<TEntity>(id);
        }

        /// <summary>
        /// Loads an entity with the specified id from the database.
        /// </summary>
        /// <param name="id">Id of the entity to load.</param>
        /// <returns>Instance or proxy with matching id.</returns>
        public virtual TEntity LoadById(TId id)
        {
            // The database may not be hit until the proxy is used, and a missing row shows up as
            // an exception then.
            return Session.Load<TEntity>(id);
        }

        /// <summary>
        /// Saves the specified entity to database.
        /// </summary>
        /// <param name="entity">Entity to be saved.</param>
        /// <remarks>If entity does not exist in database, it will be inserted.</remarks>
        public virtual void Save(TEntity entity)
        {
            // Each save runs in its own ReadCommitted transaction. If SaveOrUpdate throws, Commit
            // is skipped and disposing the transaction rolls it back.
            using (ITransaction trans = Session.BeginTransaction(IsolationLevel.ReadCommitted))
            {
                Session.SaveOrUpdate(entity);
                trans.Commit();
            }
        }

        /// <summary>
        /// Deletes the specified entity from database.
        /// </summary>
        /// <param name="entity">Entity to be deleted.</param>
        public virtual void Delete(TEntity entity)
        {
            // Same transaction rule as Save.
            using (ITransaction trans = Session.BeginTransaction(IsolationLevel.ReadCommitted))
            {
                Session.Delete(entity);
                trans.Commit();
            }
        }

        protected void ConfigureFetchingStrategy<T>(IFetchingStrategy<T> fetchingStrategy, ICriteria criteria)
        {
            // A null strategy leaves the criteria unchanged. Each key is an association path with
            // its fetch mode.
            if (fetchingStrategy == null)
                return;
            foreach (var fetch in fetchingStrategy.GetPropertiesToFetch())
            {
                criteria.SetFetchMode(fetch.Key, fetch.Value);
            }
        }

        protected void ConfigureFetchingStrategy<T>(IFetchingStrategy<T> fetchingStrategy, IQueryOver<T> queryOver)
        {
            // QueryOver goes through its underlying criteria, so both overloads apply the same
            // fetch rules.
            ConfigureFetchingStrategy(fetchingStrategy, queryOver.UnderlyingCriteria);
        }

        public void ClearCache<T>(string cacheRegion) where T : class
        {
            using (NHibernate.ITransaction trans = Session.BeginTransaction())
            {
                foreach (T entity in Session.GetSessionImplementation().PersistenceContext.EntitiesByKey.Values.OfType<T>().ToList())
                {
                    Session.Evict(entity);
                }
                if (!string.IsNullOrEmpty(cacheRegion))
                {
                    // Matching is case-insensitive. The trimmed, lowercased text is the query
                    // cache region name and also a substring searched in collection roles and
                    // entity names. For example, "order" matches both "Ns.Order" and
                    // "Ns.Customer.Orders".
                    cacheRegion = cacheRegion.Trim().ToLower();
                    Session.SessionFactory.EvictQueries(cacheRegion);
                    foreach (KeyValuePair<string, ICollectionMetadata> colletion in Session.SessionFactory.GetAllCollectionMetadata().Where(x => x.Key.ToLower().Contains(cacheRegion)))
                    {
                        Session.SessionFactory.EvictCollection(colletion.Key);
                    }
                    foreach (KeyValuePair<string, IClassMetadata> entityClass in Session.SessionFactory.GetAllClassMetadata().Where(x => x.Key.ToLower().Contains(cacheRegion)))
                    {
                        Session.SessionFactory.EvictEntity(entityClass.Key);
                    }
                }
                trans.Commit();
            }
        }

        /// <summary>
        /// Static, so it uses the container's session rather than this repository's Session.
        /// </summary>
        public static void Evict(TEntity entity)
        {
            IocContainer.Resolve<ISession>().Evict(entity);
        }

        /// <summary>
        /// Uses the Func delegate to project lists where max batchsize is limited to 1000, 
        /// it is up to the caller to decide if the projection will be default IList or a different List type.
        /// </summary>
        /// <typeparam name="TCollectionType">The type of elements in the collection</typeparam>
        /// <typeparam name="TProjectionType">The type of elements to project</typeparam>
        /// <param name="collection">The batch collection to project</param>
        /// <param name="query">Query to execute on the batch</param>
        /// <param name="batchSize">The size of each sub list to pass to the query</param>
        protected IEnumerable<TProjectionType> BatchProjection<TCollectionType, TProjectionType>(IEnumerable<TCollectionType> collection, Func<IEnumerable<TCollectionType>, IEnumerable<TProjectionType>> query, int batchSize = 1000)
        {
            // Larger requests are capped at 1000.
            if (batchSize > MaximumBatchSize)
            {
                batchSize = MaximumBatchSize;
            }

            // Materialized once so the source is enumerated only once, and Count and Skip run over
            // the list.
            collection = collection.ToList();

            List<TProjectionType> returnValue = new List<TProjectionType>();
            // For example, 2500 items with batch size 1000 give 3 pages of 1000, 1000 and 500. An
            // empty collection never calls query. A batch size of zero throws
            // DivideByZeroException, and a negative one returns an empty result.
            var pageCount = Convert.ToInt32(Math.Ceiling((decimal)collection.Count() / (decimal)batchSize));
            for (int i = 0; i < pageCount; i++)
            {
                var subCollection = collection.Skip(i * batchSize).Take(batchSize);
                // Results are appended in batch order.
                returnValue.AddRange(query(subCollection));
            }

            return returnValue;
        }

        protected IEnumerable<TEntity> BatchQuery<TCollectionType>(IEnumerable<TCollectionType> collection, Func<IEnumerable<TCollectionType>, IEnumerable<TEntity>> query, int batchSize = 1000)
        {
            // Same batching, with results typed as the repository's entity.
            return BatchProjection(collection, query, batchSize);
        }
    }
}
