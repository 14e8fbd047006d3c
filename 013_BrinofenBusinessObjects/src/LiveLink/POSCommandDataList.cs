/*
 * Gathers POSCommandData objects, filled from a sequence or by reading each remaining row of an
 * IDataReader. It can return them as a list of EntityBase, or wrap them in a data reader described
 * by POSCommandData.ReaderPropertyInformation.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Data;

using Brinofen.Common.Domain;
using Brinofen.Common.Collections;

using RENVATEC.Utilities;



namespace Brinofen.BusinessObjects.LiveLink
{
	/// <summary>
	/// Description: List of POSCommandData class objects.
	/// </summary>
	[Serializable]
	public class POSCommandDataList : ValidatableList<POSCommandData> 
	{
		#region Constructors

		public POSCommandDataList() : base()
		{}

		public POSCommandDataList(IEnumerable<POSCommandData> collection) : base(collection)
		{}

		public POSCommandDataList(IDataReader reader, bool closeAfterRead)
		{
			while(reader.Read())
			{
				// Each row gets its own object; false stops the entity constructor from closing
				// the reader mid-loop.
				Add(new POSCommandData(reader, false));
			}

			// The close is skipped when the reader is already closed or when the caller chose to
			// keep it open.
			if(!reader.IsClosed && closeAfterRead)
			{
				reader.Close();
			}
		}

		public POSCommandDataList(IDataReader reader) : this(reader, true)
		{}

		#endregion
		
		#region Business object stuff

		// Converts to List<EntityBase>
		public List<EntityBase> ToBusinessObjectList()
		{
			// The copy is a new list, but its items are the same POSCommandData references.
			return new List<EntityBase>(ToArray());
		}
		
		public MxBusinessObjectDataReader<POSCommandData> CreateReader()
		{
			return new MxBusinessObjectDataReader<POSCommandData>(this, POSCommandData.ReaderPropertyInformation());
		}
		#endregion
	}
}
