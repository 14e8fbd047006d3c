/*
 * Maps column names to ordinal positions, so that callers can find a column's index by name
 * without regard to case. Names are stored upper-cased with ToUpperInvariant, and each lookup
 * upper-cases its argument the same way.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace Brinofen.Common.Data
{
    public class DataRowCollectionColumnMapping
    {
        //<TableColumnName, OrdinalIndex>
        private Dictionary<string, int> _mapping;
        public Dictionary<string, int> Mapping
        {
            get { return _mapping; }
        }

        /// <summary>
        /// The keys are stored as given, so they must already be upper-case for ContainColumnName
        /// and GetOrdinalIndexForColumnName to find them.
        /// </summary>
        public DataRowCollectionColumnMapping(Dictionary<string, int> mapping)
        {
            _mapping = mapping;
        }

        public DataRowCollectionColumnMapping(DataRowCollection dataRowCollection)
        {
            GenerateColumnMapping(dataRowCollection);
        }

        /// <summary>
        /// Each row needs a string ColumnName and an int ColumnOrdinal, as in a schema table. When
        /// two names match ignoring case, the first ordinal is kept.
        /// </summary>
        public void GenerateColumnMapping(DataRowCollection dataRowCollection)
        {
            _mapping = new Dictionary<string, int>();
            foreach (DataRow row in dataRowCollection)
            {
                var colName = ((string)row["ColumnName"]).ToUpperInvariant();
                if (!_mapping.ContainsKey(colName))
                {
                    _mapping.Add(colName, (int)row["ColumnOrdinal"]);
                }
            }
        }

        public bool ContainColumnName(string columnName)
        {
            return _mapping.ContainsKey(columnName.ToUpperInvariant());
        }

        /// <summary>
        /// Throws KeyNotFoundException for an unknown name, so call ContainColumnName first when
        /// the column may be absent.
        /// </summary>
        public int GetOrdinalIndexForColumnName(string columnName)
        {
            return _mapping[columnName.ToUpperInvariant()];
        }
    }
}
