/*
 * Tests whether a QueryOver matches any row. It runs a copy of the query's criteria that selects
 * only the id and is capped at one row.
 */
using System;
using System.Linq;
using System.Linq.Expressions;
using NHibernate;
using NHibernate.Impl;
using NHibernate.Criterion;

namespace Brinofen.Common.Data.NHExtensions
{
    public static class QueryOverExtensions
    {
        public static bool Any<T>(this IQueryOver<T, T> query, Expression<Func<T, bool>> filter = null)
        {
            if (filter != null)
            {
                // The filter is added to the caller's query, so it remains there after this call.
                query.Where(filter);
            }

            //get an ISession from IQueryOver
            var queryOver = (QueryOver<T, T>)query;
            var detachedCriteria = queryOver.DetachedCriteria;            
            // The session comes from the underlying CriteriaImpl, so the query must be a
            // session-bound QueryOver<T, T>; otherwise these casts fail.
            var criteriaImpl = (CriteriaImpl)query.UnderlyingCriteria;
            var session = (ISession)criteriaImpl.Session;

            // Cloning keeps the id projection and the one-row limit off the caller's query.
            var anyCriteria = CriteriaTransformer.Clone(detachedCriteria);
            anyCriteria.SetProjection(Projections.Id());
            var result = anyCriteria.GetExecutableCriteria(session).SetMaxResults(1).UniqueResult();

            return result != null;
        }
    }
}
