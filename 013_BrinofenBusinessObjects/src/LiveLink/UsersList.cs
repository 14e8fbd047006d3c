/*
 * Builds a list of Users entities from a data reader, one per row, and hands it on as an
 * EntityBase list or as a reader over the property set from Users.ReaderPropertyInformation.
 * Building each entity from a row is left to the Users constructor that takes a reader and a close
 * flag.
 */
using System;
using System.Data;
using System.Collections;
using System.Diagnostics.CodeAnalysis;
using System.Collections.Generic;
using System.Xml.Serialization;

using RENVATEC.Utilities;

using Brinofen.Common;
using Brinofen.Common.Collections;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;

namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// Business List for Brinofen.BusinessObjects.LiveLink.Users.
    /// </summary>
    [Serializable()]
    public class UsersList : ValidatableList<Users>
    {
        public UsersList() : base()
        { }

        public UsersList(IEnumerable<Users> collection)
            : base(collection)
        { }

        public UsersList(IDataReader reader, bool closeAfterRead) : base()
        {
            // Reads until the rows run out; an empty result gives an empty list.
            while(reader.Read())
            {
                // False keeps the reader open so the loop can reach the next row.
                this.Add(new Users(reader, false));
            }

            // Closes once after the loop, only if asked to and not already closed.
            if(!reader.IsClosed && closeAfterRead)
                reader.Close();
        }

        public UsersList(IDataReader reader) : this(reader, true)
        { }

        /// <summary>
        /// This method basically converts this instance into a BusinesList<EntityBase>
        /// </summary>
        public List<EntityBase> ToBusinessObjectList()
        {
            // The copy shares the Users objects but not this list's membership.
            return new List<EntityBase>(this.ToArray());
        }

        /// <summary>
        /// This method creates a MxBusinessObjectDataReader from this instance and 
        /// its propertyinformation
        /// </summary>
        /// <returns>MxBusinessObjectDataReader</returns>
        public MxBusinessObjectDataReader<Users> CreateReader() 
        { 
            return new MxBusinessObjectDataReader<Users>(this, Users.ReaderPropertyInformation());
        }
    }
}
