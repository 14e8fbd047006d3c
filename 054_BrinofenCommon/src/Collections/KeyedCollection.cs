/*
 * Adds seeding from a sequence and AddRange to the framework KeyedCollection; subclasses still
 * supply GetKeyForItem.
 */
using System.Collections.Generic;

namespace Brinofen.Common.Collections
{
    public abstract class KeyedCollection<TKey, TItem> : System.Collections.ObjectModel.KeyedCollection<TKey, TItem>
    {
        public KeyedCollection()
        {
        }

        public KeyedCollection(IEnumerable<TItem> items)
        {
            AddRange(items);
        }

        /// <summary>
        /// Items go in one by one through Add, so a duplicate key throws midway and the items added
        /// before it stay.
        /// </summary>
        public void AddRange(IEnumerable<TItem> items)
        {
            foreach (var item in items)
                Add(item);
        }
    }
}
