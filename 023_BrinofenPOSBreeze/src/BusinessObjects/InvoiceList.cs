using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using Brinofen.Common.Collections;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    /// <summary>
    /// 	This is a type-safe version of  <see cref="List{Invoice}" />.
    /// </summary>
    [Serializable]
    public class InvoiceList : ValidatableList<Invoice>
    {
        /// <summary>
        /// 	This is a default constructor of <see cref="InvoiceList" />.
        /// </summary>
        public InvoiceList()
        {
        }

        /// <summary>
        /// 	This is a constructor of <see cref="InvoiceList" />.
        /// </summary>
        public InvoiceList(IEnumerable<Invoice> collection)
            : base(collection) { }

        /// <summary>
        /// 	This is a constructor of <see cref="InvoiceList" /> that reads
        ///     data from a <see cref="IDataReader" />.
        /// </summary>
        public InvoiceList(IDataReader reader, Boolean closeAfterRead)
        {
            // Each Read moves to the next row. An empty result set leaves the list empty.
            while (reader.Read())
            {
                // Passing false keeps the reader open, so the loop can go on to the next row.
                Add(new Invoice(reader, false));
            }

            // The single & evaluates both operands. The reader is closed only when it is still
            // open and the caller asked for it to be closed.
            if ((!reader.IsClosed) & closeAfterRead)
            {
                reader.Close();
            }
        }

        /// <summary>
        /// 	This is a constructor of <see cref="InvoiceList" /> that reads
        ///     data from a <see cref="IDataReader" />.
        /// </summary>
        public InvoiceList(IDataReader reader)
            : this(reader, true) { }

        /// <summary>
        /// 	Decodes the contents of this list into a new
        /// 	<see cref="List{Brinofen.Common.Domain.EntityBase}" /> containing the
        /// 	decoded business objects.
        /// </summary>
        public List<EntityBase> ToBusinessObjectList()
        {
            // This builds a new list of references to the same items. Adding to or removing from
            // the result does not change this list.
            return new List<EntityBase>(this.ToArray());
        }

        public MxBusinessObjectDataReader<Invoice> CreateReader()
        {
            // The reader is built over this list and Invoice's fixed property order. Its columns
            // follow ReaderPropertyInformation.
            return new MxBusinessObjectDataReader<Invoice>(this, Invoice.ReaderPropertyInformation());
        }
    }
}
