/*
 * Gives NHibernate FetchMode values keyed by string for entity type T.
 */
using System.Collections.Generic;
using NHibernate;

namespace Brinofen.Common.Data
{
    public interface IFetchingStrategy<T>
    {
        IEnumerable<KeyValuePair<string, FetchMode>> GetPropertiesToFetch();
    }
}
