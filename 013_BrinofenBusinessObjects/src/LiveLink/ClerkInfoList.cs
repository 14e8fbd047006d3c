/*
 * Collects ClerkInfo objects in a ValidatableList, loading them from every row of a data reader.
 * The list can also hand them back as a plain EntityBase list or as a business-object data reader.
 */
using System;
using System.Collections.Generic;
using System.Data;

using Brinofen.Common.Domain;
using Brinofen.Common.Data;
using Brinofen.Common.Collections;

namespace Brinofen.BusinessObjects.LiveLink
{
	#region ClerkInfoList class

	[Serializable]
	public class ClerkInfoList : ValidatableList<ClerkInfo>
	{
		#region Constructors

		public ClerkInfoList()
			: base()
		{
		}

		public ClerkInfoList(IEnumerable<ClerkInfo> collection)
			: base(collection)
		{
		}

		public ClerkInfoList(IDataReader reader, bool closeAfterRead)
		{
			// Each row builds its element with closeAfterRead false so the shared reader stays
			// open for the next Read; an empty result gives an empty list.
			while (reader.Read())
				Add(new ClerkInfo(reader, false));

			if (!reader.IsClosed & closeAfterRead)
				reader.Close();
		}

		public ClerkInfoList(IDataReader reader)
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
			return new List<EntityBase>(ToArray());
		}

		//ClerkInfo icin
		public RENVATEC.Utilities.MxBusinessObjectDataReader<ClerkInfo> CreateReader()
		{
			// Passes ClerkInfo.ReaderPropertyInformation, so the reader exposes the properties
			// that method lists.
			return new RENVATEC.Utilities.MxBusinessObjectDataReader<ClerkInfo>(this, ClerkInfo.ReaderPropertyInformation());
		}
		#endregion 
	}
	#endregion

}
