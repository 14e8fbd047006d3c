/*
 * Extends IDao with a Save overload that takes an ADO.NET transaction.
 */
using System.Collections;
using System.Data;

namespace Brinofen.Common.Data 
{
  public interface ITransactionalDao<T, TCol, TId> : IDao<T, TCol, TId> where TCol : IList 
  {
    int Save(T entity, IDbTransaction trans);
  }
}
