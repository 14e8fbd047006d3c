/*
 * Dictionary that must be disposed, with merge and remove operations by key alongside IDictionary.
 */
using System;
using System.Collections.Generic;

namespace Brinofen.Common
{
    public interface IThreadSafeDictionary<TKey, TValue> : IDictionary<TKey, TValue>, IDisposable
    {
        void MergeSafe(TKey key, TValue newValue);

        void RemoveSafe(TKey key);
    }
}
