/*
 * Fills a list of SessionCommandResponse entities from a data reader, one entity per row, and
 * hands them on as a plain EntityBase list or as a reader over the entity type's reader property
 * set. Building each entity and naming its properties is left to SessionCommandResponse's
 * constructor and its ReaderPropertyInformation.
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
    /// Business List for Brinofen.BusinessObjects.LiveLink.SessionCommandResponse.
    /// </summary>
    [Serializable()]
    public class SessionCommandResponseList : ValidatableList<SessionCommandResponse>
    {
        public SessionCommandResponseList() : base()
        { }

        public SessionCommandResponseList(IEnumerable<SessionCommandResponse> collection)
            : base(collection)
        { }

        public SessionCommandResponseList(IDataReader reader, bool closeAfterRead) : base()
        {
            // Reads until no rows are left, so an empty result gives an empty list.
            while(reader.Read())
            {
                // False leaves the reader open for the next row.
                this.Add(new SessionCommandResponse(reader, false));
            }

            // Closes after the loop only if asked to and not already closed.
            if(!reader.IsClosed && closeAfterRead)
                reader.Close();
        }

        public SessionCommandResponseList(IDataReader reader) : this(reader, true)
        { }

        /// <summary>
        /// This method basically converts this instance into a BusinesList<EntityBase>
        /// </summary>
        public List<EntityBase> ToBusinessObjectList()
        {
            // The copy shares the entity objects but not this list's membership.
            return new List<EntityBase>(this.ToArray());
        }

        /// <summary>
        /// This method creates a MxBusinessObjectDataReader from this instance and 
        /// its propertyinformation
        /// </summary>
        /// <returns>MxBusinessObjectDataReader</returns>
        public MxBusinessObjectDataReader<SessionCommandResponse> CreateReader() 
        { 
            return new MxBusinessObjectDataReader<SessionCommandResponse>(this, SessionCommandResponse.ReaderPropertyInformation());
        }
    }
}
