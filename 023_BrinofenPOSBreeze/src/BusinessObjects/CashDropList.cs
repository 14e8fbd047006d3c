/*
 * Holds a validatable list of CashDrop items, built from a collection or from every remaining row
 * of an IDataReader, and exposes them as an EntityBase list or as a data reader over the list that
 * uses CashDrop's reader property metadata.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Brinofen.Common.Collections;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    [Serializable]
    public class CashDropList : ValidatableList<CashDrop>
    {
        #region "Constructors"
        
        public CashDropList()
        {             
        }

        public CashDropList(IEnumerable<CashDrop> collection) : base(collection)
        {
        }

        public CashDropList(IDataReader reader, bool closeAfterRead)
            : base()
        { 
                while (reader.Read())
                {
                    // Each row is passed with false. The reader is closed once, after the loop,
                    // and only when closeAfterRead is true, as the one-argument constructor asks.
                    this.Add(new CashDrop(reader, false));
                }

                if (!reader.IsClosed & closeAfterRead)
                { 
                    reader.Close();
                }
        }

        public CashDropList(IDataReader reader)
            : this(reader, true)
        {            
        }

        #endregion
        #region "Methods"

        public List<EntityBase> ToBusinessObjectList()
        {
            return new List<EntityBase>(this.ToArray());
        }

        public MxBusinessObjectDataReader<CashDrop> CreateReader()
{
	return new RENVATEC.Utilities.MxBusinessObjectDataReader<CashDrop>(this, CashDrop.ReaderPropertyInformation());
}
        #endregion
    }
}
