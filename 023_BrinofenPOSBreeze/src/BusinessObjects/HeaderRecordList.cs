using System;
using System.Collections;
using System.Collections.Generic;
using Brinofen.Common.Collections;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    /// <summary>
    /// 	This is a type-safe version of  <see cref="List{HeaderRecord}" />.
    /// </summary>
    [Serializable]
    public class HeaderRecordList : ValidatableList<HeaderRecord>
    {
        /// <summary>
        /// 	This is a default constructor of <see cref="HeaderRecordList" />.
        /// </summary>
        public HeaderRecordList()
        {
        }

        /// <summary>
        /// 	This is a constructor of <see cref="HeaderRecordList" />.
        /// </summary>
        public HeaderRecordList(IEnumerable<HeaderRecord> collection)
            : base(collection) { }

        /// <summary>
        /// 	Decodes the contents of this list into a new
        /// 	<see cref="List{Brinofen.Common.Domain.EntityBase}" /> containing the
        /// 	decoded business objects.
        /// </summary>
        public List<EntityBase> ToBusinessObjectList()
        {
            // This returns a new list holding the same item references. Later edits to either list
            // do not affect the other.
            return new List<EntityBase>(this.ToArray());
        }

        public MxBusinessObjectDataReader<HeaderRecord> CreateReader()
        {
            // Columns come from HeaderRecord.ReaderPropertyInformation, so their order and set
            // follow that method.
            return new MxBusinessObjectDataReader<HeaderRecord>(this, HeaderRecord.ReaderPropertyInformation());
        }
    }
}
