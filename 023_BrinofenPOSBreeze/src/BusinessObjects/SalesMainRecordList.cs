/*
 * Holds SalesMainRecord entities in a validatable list, built from an existing sequence or by
 * consuming every remaining row of a data reader. It can copy its items into a new list typed as
 * EntityBase, or pair itself with SalesMainRecord's reader property set in a generic business
 * object reader.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Brinofen.Common.Collections;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;
using Brinofen.POS.Breeze.BusinessObjects;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    [Serializable]
    public class SalesMainRecordList : ValidatableList<SalesMainRecord>
    {
        #region Constructors
        public SalesMainRecordList() : base()
        {
        }

        public SalesMainRecordList(IEnumerable<SalesMainRecord> collection)
            : base(collection)
        {
        }

        public SalesMainRecordList(IDataReader reader, bool closeAfterRead)
            : base()
        {
            // Each record is built with false so it does not close the shared reader between rows.
            // After the loop the reader is closed only if closeAfterRead is true and it is not
            // already closed.
            while (reader.Read())
            {
                Add(new SalesMainRecord(reader, false));
            }
            if (!reader.IsClosed & closeAfterRead)
            {
                reader.Close();
            }
        }

        /// <summary>
        /// The one-argument form always asks for the reader to be closed after the last row.
        /// </summary>
        public SalesMainRecordList(IDataReader reader)
            : this(reader, true)
        {
        }
        #endregion

        #region Methods
        public List<EntityBase> ToBusinessObjectList()
        {
            return new List<EntityBase>(ToArray());
        }

        public MxBusinessObjectDataReader<SalesMainRecord> CreateReader()
        {
            return new MxBusinessObjectDataReader<SalesMainRecord>(this, SalesMainRecord.ReaderPropertyInformation());
        }
        #endregion
    }
}
