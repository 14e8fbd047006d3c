using System;
using System.Data.SqlClient;
using Brinofen.Common.Collections;
using RENVATEC.Utilities;
using System.Data;
using System.Collections.Generic;
using Brinofen.Common.Domain;


namespace Brinofen.POS.SUS.BusinessObjects
{
    /// <summary>
    /// Serializable so the list can be copied or stored along with the SalesMain items it holds.
    /// </summary>
    [Serializable()]
    public class SalesMainList : ValidatableList<SalesMain>
    {

        #region Constructors

        /// <summary>
        /// parameterless constructor.
        /// </summary>
        public SalesMainList() : base() { }
        public SalesMainList(IEnumerable<SalesMain> collection) : base(collection) { }
        /// <summary>
        /// Constructor. Creates C#.NET objects from the SalesMain data reader.
        /// </summary>
        /// <param name="closeAfterRead">Indicates whether to close the reader after reading all the rows.</param>
        public SalesMainList(IDataReader reader, bool closeAfterRead)
        {
            while (reader.Read())
            {
                this.Add(new SalesMain(reader, false));
            }
            // Uses the non-short-circuit '&', so both sides are evaluated. The reader is closed
            // only when asked and only if it is still open.
            if (!reader.IsClosed & closeAfterRead)
            {
                reader.Close();
            }
        }
        /// <summary>
        /// Constructor. Creates C#.NET objects from the SalesMain data reader.
        /// </summary>
        public SalesMainList(IDataReader reader)
            : this(reader, true)
        {
        }

        /// <summary>
        /// Copies the items into a new list typed as EntityBase for callers that take the base
        /// type.
        /// </summary>
        public List<EntityBase> ToBusinessObjectList()
        {
            return new List<EntityBase>(ToArray());
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Creates a non database dependent reader that implements a connected SQL data reader style interface that returns SalesMain objects as entities. 
        /// Use this to populate the Entity Controls and other controls that are able to read from a SQL data reader.
        /// </summary>
        /// <returns>Returns MxBusinessObjectDataReader that can be passed to an EntityControl and bind to it.</returns>
        public MxBusinessObjectDataReader<SalesMain> CreateReader()
        {
            // The reader walks this list itself, so later changes to the list show through it.
            return new MxBusinessObjectDataReader<SalesMain>(this, SalesMain.ReaderPropertyInformation());
        }

        #endregion

    }
}
