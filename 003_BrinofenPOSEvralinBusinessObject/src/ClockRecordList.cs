/*
 * Keeps ClockRecord objects in a validatable list and converts them for consumers that expect
 * either base entities or a data reader.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;
using Brinofen.Common.Collections;

namespace Brinofen.POS.Evralin.BusinessObjects
{
    /// <summary>
    /// ClockRecord Business Object List
    /// </summary>
    [Serializable]
    public class ClockRecordList : ValidatableList<ClockRecord>
    {
        #region Constructor
        /// <summary>
        /// default constructor
        /// </summary>
        public ClockRecordList()
            : base()
        {
        }
        /// <summary>
        /// constructor taking initial list
        /// </summary>
        /// <param name="collection"></param>
        public ClockRecordList(IEnumerable<ClockRecord> collection) : base(collection)
        { }
        #endregion


        #region Interface Member Functions

        public List<EntityBase> ToBusinessObjectList()
        {
            // The result is a new List, so adding or removing items on either list afterwards does
            // not affect the other.
            return new List<EntityBase>(this.ToArray());
        }

        public MxBusinessObjectDataReader<ClockRecord> CreateReader()
        {
            // The reader walks this list using ClockRecord.ReaderPropertyInformation, so its
            // columns follow whatever that method returns.
            return new MxBusinessObjectDataReader<ClockRecord>(this, ClockRecord.ReaderPropertyInformation());
        }
        #endregion
    }
}
