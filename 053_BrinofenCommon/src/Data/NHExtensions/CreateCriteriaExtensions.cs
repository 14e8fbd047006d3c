using System;
using NHibernate;
using NHibernate.Criterion;
using NHibernate.SqlCommand;
using System.Linq.Expressions;

namespace Brinofen.Common.Data.NHExtensions
{
    /// <summary>
    /// To fix the problem similar to: error: The expression passed to SelectList is not a valid property reference or expression.The expression passed to SelectList is not a valid property reference or expression
    /// need to create a criteria before (for example: var projction = Projections.ProjectionList().Add(Projections.Property<LabourPool>(p => p.Division.DisplayName));)
    /// </summary>
    public static class CreateCriteriaExtensions
    {
        /// <summary>
        /// Adds a join on the property the lambda names, so a later projection on a path through it
        /// can resolve. Only a plain member access counts; a boxed value-type member arrives as a
        /// Convert node and is silently ignored.
        /// </summary>
        public static QueryOver<T> CreateCriteria<T>(this QueryOver<T> queryOver, Expression<Func<T, object>> expression, JoinType joinType)
        {
            var body = expression.Body as MemberExpression;
            if (body != null) queryOver.DetachedCriteria.CreateCriteria(body.Member.Name, joinType);
            return queryOver;
        }

        /// <summary>
        /// Same as the QueryOver overload, but on a bare DetachedCriteria.
        /// </summary>
        public static DetachedCriteria CreateCriteria<T>(this DetachedCriteria detachedCriteria, Expression<Func<T, object>> expression, JoinType joinType)
        {
            var body = expression.Body as MemberExpression;
            if (body != null) detachedCriteria.CreateCriteria(body.Member.Name, joinType);
            return detachedCriteria;
        }
    }
}
