/*
 * Holds MeterReading entities in a validatable list, built either from an existing sequence or
 * from every remaining row of a data reader. It can copy itself into a new list typed as
 * EntityBase, or pass itself to a generic reader together with MeterReading's reader property set.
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
    public class MeterReadingList : ValidatableList<MeterReading>
    {
        #region Constructors
        public MeterReadingList() : base()
        {
        }

        public MeterReadingList(IEnumerable<MeterReading> collection)
            : base(collection)
        {
        }

        public MeterReadingList(IDataReader reader, bool closeAfterRead)
            : base()
        {
            // Each row passes false, so the item constructor leaves the reader open for the next
            // Read. The reader is closed once, after the last row, only if closeAfterRead is set
            // and it is still open.
            while (reader.Read())
            {
                Add(new MeterReading(reader, false));
            }
            if (!reader.IsClosed & closeAfterRead)
            {
                reader.Close();
            }
        }

        public MeterReadingList(IDataReader reader)
            : this(reader, true)
        {
        }
        #endregion

        #region Methods
        public List<EntityBase> ToBusinessObjectList()
        {
            // The returned list is a separate copy, so adding to or removing from it does not
            // change this list.
            return new List<EntityBase>(ToArray());
        }

        public MxBusinessObjectDataReader<MeterReading> CreateReader()
        {
            return new MxBusinessObjectDataReader<MeterReading>(this, MeterReading.ReaderPropertyInformation());
        }
        #endregion
    }
}
