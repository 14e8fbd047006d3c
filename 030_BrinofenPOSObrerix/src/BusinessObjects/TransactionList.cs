namespace Brinofen.POS.Obrerix.BusinessObjects
{
    using System;
    using System.Collections.Generic;
    using System.Data.SqlTypes;
    using System.Data;
    using System.Xml.Serialization;
    using Brinofen.Common;
    using Brinofen.Common.Collections;
    using Brinofen.Common.Data;
    using Brinofen.Common.Domain;

    using RENVATEC.Utilities;
    
    /// <summary>List of Transaction objects, for use as a typed collection.</summary>
    [Serializable]
    public class TransactionList : ValidatableList<Transaction>
    {
        #region [ Constructors ]
        
        /// <summary>Constructs a new empty instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.TransactionList" /> object.</summary>
        public TransactionList() : base() {}
        
        /// <summary>Constructs an instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.TransactionList" /> object, populated from a supplied <see cref="System.Collections.Generic.IEnumerable{Transaction}">IEnumerable</see> type.</summary>
        public TransactionList(IEnumerable<Transaction> collection) : base(collection) {}
        
        /// <summary>Constructs an instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.TransactionList" /> object, populated from a supplied <see cref="System.Data.IDataReader">IDataReader</see> object.</summary>
        public TransactionList(IDataReader reader, bool closeAfterRead) 
        {
            // One Transaction per row; an empty result yields an empty list.
            while(reader.Read())
            {
                // Passing false keeps the reader open, so the loop can continue to the next row.
                this.Add(new Transaction(reader, false)); // Note that the passed reader's close is handled here, not by the instanced class in this list
            }
            // Skips the close when the reader was already closed elsewhere; with closeAfterRead
            // false the caller keeps ownership of the reader.
            if(reader.IsClosed == false && closeAfterRead == true)
            {
                reader.Close(); // Only close the reader if it's open and we are specified to close it here
            }
        }

        /// <summary>Constructs an instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.TransactionList" /> object, populated from a supplied <see cref="System.Data.IDataReader">IDataReader</see> object.</summary>
        /// <remarks>Calls TransactionList(IDataReader reader, bool closeAfterRead) with closeAfterRead = true.</remarks>
        public TransactionList(IDataReader reader) : this(reader, true) {}

        #endregion

        #region [ ToBusinessObjectList ]

        /// <summary>Returns the current <see cref="Brinofen.POS.Obrerix.BusinessObjects.TransactionList" /> object as a List of EntityBase objects.</summary>
        public List<EntityBase> ToBusinessObjectList()
        {
            // Copies the items into a new list, so adding or removing entries in the result leaves
            // this list unchanged, though both refer to the same Transaction objects.
            return new List<EntityBase>(this.ToArray());
        }

        #endregion

        #region [ CreateReader ]

        /// <summary>Returns the current <see cref="Brinofen.POS.Obrerix.BusinessObjects.TransactionList" /> object as a MxBusinessObjectDataReader object.</summary>
        public MxBusinessObjectDataReader<Transaction> CreateReader()
        {
            // Exposes the list's current contents as a data reader, with columns following the
            // order given by ReaderPropertyInformation.
            return new MxBusinessObjectDataReader<Transaction>(this, Transaction.ReaderPropertyInformation());
        }

        #endregion
    }
}
