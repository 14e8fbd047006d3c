using System.Collections.Generic;
using System.Data;
using RENVATEC.Utilities;
using RENVATEC.Utilities;
using Brinofen.Common.Collections;
using Brinofen.Common.Domain;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    /// <summary>
    /// List of tenders, either built from given tenders or filled row by row from a database
    /// reader.
    /// </summary>
    [System.Serializable]
    public class TenderList : ValidatableList<Tender>
    {
        /// <summary> Initialize an instance with an empty list </summary>
        public TenderList() { }

        /// <summary> Initialize an instance with a list of the given items. </summary>
        /// <param name="collection">A list of objects to collect in this value-object</param>
        public TenderList(IEnumerable<Tender> collection) : base(collection) { }

        /// <summary> Initialize an instance using the given reader.</summary>
        public TenderList(IDataReader reader, bool closeAfterRead)
        {
            // Cycle all records, create and add a business object for each as we go...
            while (reader.Read()) Add(new Tender(reader, false));
            // The non-short-circuit & evaluates both operands, so IsClosed is still read when
            // closeAfterRead is false. The reader is closed only when it is open and the caller
            // asked for it.
            if (!reader.IsClosed & closeAfterRead == true) reader.Close();
        }

        /// <summary> Initialize an instance using the given reader.</summary>
        public TenderList(IDataReader reader) : this(reader, true) { }

        /// <summary>Converts to simple list of business objects.</summary>
        public List<EntityBase> ToBusinessObjectList()
        {
            // Copies the current tenders into a new list, so later changes to this collection do
            // not affect the returned list.
            return new List<EntityBase>(ToArray());
        }

        /// <summary>Creates the reader.</summary>
        public MxBusinessObjectDataReader<Tender> CreateReader()
        {
            // The reader walks this list's current contents using the column layout that Tender
            // supplies.
            return new MxBusinessObjectDataReader<Tender>(this, Tender.ReaderPropertyInformation());
        }
    }
}
