/*
 * Collects ExtendedPOSData objects in a ValidatableList, loading them from every row of a data
 * reader. It can return them as a plain EntityBase list, expose them through a business-object
 * data reader, or produce a copy with a new object per element.
 */
using System;
using System.Collections.Generic;
using System.Data;

using Brinofen.Common.Domain;
using Brinofen.Common.Data;
using Brinofen.Common.Collections;

namespace Brinofen.BusinessObjects.LiveLink
{
	#region ExtendedPOSDataList class

	[Serializable]
	public class ExtendedPOSDataList : ValidatableList<ExtendedPOSData>
	{
		#region Constructors

		public ExtendedPOSDataList()
			: base()
		{
		}

		public ExtendedPOSDataList(IEnumerable<ExtendedPOSData> collection)
			: base(collection)
		{
		}

		public ExtendedPOSDataList(IDataReader reader, bool closeAfterRead)
		{
			// Elements are built with closeAfterRead false so the loop's reader is not closed
			// mid-iteration; the reader is closed afterwards only when requested and still open.
			while (reader.Read())
				Add(new ExtendedPOSData(reader, false));

			if (!reader.IsClosed & closeAfterRead)
				reader.Close();
		}

		public ExtendedPOSDataList(IDataReader reader)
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
			// Returns a new list upcast to EntityBase; adding to or removing from it leaves this
			// list unchanged.
			return new List<EntityBase>(ToArray());
		}

		//ExtendedPOSData icin
		public RENVATEC.Utilities.MxBusinessObjectDataReader<ExtendedPOSData> CreateReader()
		{
			return new RENVATEC.Utilities.MxBusinessObjectDataReader<ExtendedPOSData>(this, ExtendedPOSData.ReaderPropertyInformation());
		}
		#endregion 

#region 			
		/// <summary>
		/// Verilen list'in kopyasını döndürür.
		/// </summary>
		/// <returns>ExtendedPOSDataList Veri Nesnesi</returns>
		#region Copy Metodu

		public ExtendedPOSDataList Copy()
		{
			// Each element is passed to a new ExtendedPOSData, so the copy holds new objects in
			// the same order rather than the original references.
			ExtendedPOSDataList newList = new ExtendedPOSDataList();
			foreach (ExtendedPOSData var in this)
				newList.Add(new ExtendedPOSData(var));
			return newList;
		}

		#endregion
#endregion 
	}
	#endregion

}
