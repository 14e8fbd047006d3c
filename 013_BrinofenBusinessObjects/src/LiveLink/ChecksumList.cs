using System;
using System.Collections.Generic;
using System.Linq;

using Brinofen.Common.Domain;
using Brinofen.Common.Collections;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Data;
using RENVATEC.Utilities;

namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// A strongly typed collection of <see cref="Checksum"/> objects.
    /// </summary>
    [Serializable]
    public class ChecksumList : ValidatableList<Checksum>
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="ChecksumList"/> class.
        /// </summary>
        public ChecksumList() { }

        /// <summary>
        /// Initializes a new instance of the <see cref="ChecksumList"/> class with a <paramref name="collection"/>.
        /// </summary>
        /// <param name="collection">The collection of <see cref="Checksum"/> objects to be added to the collection.</param>
        public ChecksumList(IEnumerable<Checksum> collection) : base(collection) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="ChecksumList"/> class from the specified <paramref name="reader"/>.
        /// </summary>
        /// <param name="reader">The <see cref="IDataReader"/> to be read from.</param>
        /// <param name="closeAfterRead"><c>true</c> to close the reader after reading; otherwise <c>false</c>.</param>
        public ChecksumList(IDataReader reader, bool closeAfterRead)
        {
            // Reads every remaining row of the current result set, one Checksum per row. An empty
            // result adds nothing. Each Checksum is built with false, and the reader stays open
            // until the whole loop has run.
            while (reader.Read())
                Add(new Checksum(reader, false));

            // Uses the non-short-circuit '&', so IsClosed is always read, even when closeAfterRead
            // is false. The reader is closed only when the caller asked for it and it is still
            // open. With closeAfterRead false, the reader is left positioned after its last row
            // for the caller to handle.
            if (!reader.IsClosed & closeAfterRead)
                reader.Close();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ChecksumList"/> class from the specified <paramref name="reader"/>.
        /// </summary>
        /// <param name="reader">The <see cref="IDataReader"/> to be read from.</param>
        public ChecksumList(IDataReader reader) : this(reader, true)
        {

        }

        /// <summary>
        /// Converts the <see cref="ChecksumList"/> to a generic list of <see cref="EntityBase"/>.
        /// </summary>
        /// <returns>A <see cref="List{Brinofen.Common.Domain.EntityBase}"/>.</returns>
        public List<EntityBase> ToBusinessObjectList()
        {
            // Copies the items into a new array first, so later changes to this list do not change
            // the returned list.
            return new List<EntityBase>(this.ToArray());
        }

        /// <summary>
        /// Creates a <see cref="MxBusinessObjectDataReader{Checksum}"/> to be used enumerating the properties of the child type.
        /// </summary>
        /// <returns>A <see cref="MxBusinessObjectDataReader{Checksum}"/>.</returns>
        public MxBusinessObjectDataReader<Checksum> CreateReader()
        {
            // Pairs this list with the property metadata of Checksum, so the reader exposes one
            // row per item.
            return new MxBusinessObjectDataReader<Checksum>(this, Checksum.ReaderPropertyInformation());
        }
    }
}
