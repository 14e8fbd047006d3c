/*
 * Extends the framework KeyedCollection with bulk adding and in-place replacement by key;
 * subclasses still define each item's key through GetKeyForItem.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;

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

        public void AddRange(IEnumerable<TItem> items)
        {
            // Add rejects a duplicate key with ArgumentException, so items before the duplicate
            // stay added.
            foreach (TItem item in items)
                Add(item);
        }

        public virtual void UpdateItem(TItem item)
        {
            // The key must already be present, or the indexer throws KeyNotFoundException; the
            // replacement takes the old item's position.
            TKey key = GetKeyForItem(item);
            TItem existing = this[key];
            if (existing != null)
                SetItem(IndexOf(existing), item);
        }
    }
}
