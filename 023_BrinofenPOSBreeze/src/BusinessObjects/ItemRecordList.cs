using System.Collections.Generic;
using Brinofen.Common.Collections;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    /// <summary>
    /// List of item records that can be copied into a plain entity list or exposed through a data
    /// reader for bulk export.
    /// </summary>
    [System.Serializable]
    public class ItemRecordList : ValidatableList<ItemRecord>
    {
        /// <summary> Initialize an instance with an empty list </summary>
        public ItemRecordList() { }

        /// <summary> Initialize an instance with a list of the given items. </summary>
        /// <param name="collection">A list of objects to collect in this value-object</param>
        public ItemRecordList(IEnumerable<ItemRecord> collection) : base(collection) { }

        /// <summary>Converts to simple list of business objects.</summary>
        public List<EntityBase> ToBusinessObjectList()
        {
            // Copies the current items into a new list, so later changes to this collection do not
            // affect the returned list.
            return new List<EntityBase>(ToArray());
        }

        /// <summary>Creates the reader.</summary>
        public MxBusinessObjectDataReader<ItemRecord> CreateReader()
        {
            // The reader walks this list's current contents using the column layout that
            // ItemRecord supplies.
            return new MxBusinessObjectDataReader<ItemRecord>(this, ItemRecord.ReaderPropertyInformation());
        }
    }
}
