/*
 * Collects LiveSync records, either from an existing sequence or by reading every remaining row of
 * an IDataReader. It can hand them on as an EntityBase list, or as a data reader whose columns
 * come from LiveSync.ReaderPropertyInformation.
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
	/// Description: List of LiveSync class objects.
	/// </summary>
	[Serializable]
	public class LiveSyncList : ValidatableList<LiveSync> 
	{
		#region Constructors

		public LiveSyncList() : base()
		{}

		public LiveSyncList(IEnumerable<LiveSync> collection) : base(collection)
		{}

		public LiveSyncList(IDataReader reader, bool closeAfterRead)
		{
			while(reader.Read())
			{
				// Passing false keeps the per-row constructor from closing the reader before the
				// loop's next Read.
				Add(new LiveSync(reader, false));
			}

			// The reader is closed at most once, and only when it is still open.
			if(!reader.IsClosed && closeAfterRead)
			{
				reader.Close();
			}
		}

		public LiveSyncList(IDataReader reader) : this(reader, true)
		{}

		#endregion
		
		#region Business object stuff

		// Converts to List<EntityBase>
		public List<EntityBase> ToBusinessObjectList()
		{
			// Array covariance lets the LiveSync array fill a List<EntityBase>; the list is new
			// but holds the same objects.
			return new List<EntityBase>(ToArray());
		}
		
		public MxBusinessObjectDataReader<LiveSync> CreateReader()
		{
			return new MxBusinessObjectDataReader<LiveSync>(this, LiveSync.ReaderPropertyInformation());
		}
		#endregion
	}
}
