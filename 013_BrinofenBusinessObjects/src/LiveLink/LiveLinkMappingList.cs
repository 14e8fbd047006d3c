/*
 * Collects LiveLinkMapping objects in a ValidatableList, loading them from every row of a data
 * reader. It can return them as a plain EntityBase list or expose them through a business-object
 * data reader.
 */
using System;
using System.Collections.Generic;
using System.Data;

using Brinofen.Common.Domain;
using Brinofen.Common.Data;
using Brinofen.Common.Collections;

namespace Brinofen.BusinessObjects.LiveLink
{
	#region LiveLinkMappingList class

	[Serializable]
	public class LiveLinkMappingList : ValidatableList<LiveLinkMapping>
	{
		#region Constructors

		public LiveLinkMappingList()
			: base()
		{
		}

		public LiveLinkMappingList(IEnumerable<LiveLinkMapping> collection)
			: base(collection)
		{
		}

		public LiveLinkMappingList(IDataReader reader, bool closeAfterRead)
		{
			// Each element leaves the reader open so the loop can continue; an empty result gives
			// an empty list. The reader is closed afterwards only if asked and still open.
			while (reader.Read())
				Add(new LiveLinkMapping(reader, false));

			if (!reader.IsClosed & closeAfterRead)
				reader.Close();
		}

		public LiveLinkMappingList(IDataReader reader)
			: this(reader, true)
		{
		}

		#endregion

#region 			
		/// <summary>
		/// Diğer üretilen fonksiyonların bulunduğu bölgedir.
		/// </summary>		

		public List<EntityBase> ToBusinessObjectList()
		{
			// A new list upcast to EntityBase; adding or removing there leaves this list
			// unchanged.
			return new List<EntityBase>(ToArray());
		}

		//LiveLinkMapping icin
		public RENVATEC.Utilities.MxBusinessObjectDataReader<LiveLinkMapping> CreateReader()
		{
			// Uses LiveLinkMapping.ReaderPropertyInformation as the reader's property set.
			return new RENVATEC.Utilities.MxBusinessObjectDataReader<LiveLinkMapping>(this, LiveLinkMapping.ReaderPropertyInformation());
		}
		#endregion 
	}
	#endregion

}
