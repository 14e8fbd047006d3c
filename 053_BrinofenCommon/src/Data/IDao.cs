/*
 * Generic data access: fetch by id, fetch all, or fetch by example into the list type TCol, and
 * save or delete with an int result.
 */
using System.Collections;

namespace Brinofen.Common.Data
{
    public interface IDao<T, TCol, TId> where TCol : IList
    {
        T GetById(TId id);
        TCol GetAll();
        TCol GetByExample(T exampleInstance);
        int Save(T entity);
        int Delete(T entity);
    }
}
