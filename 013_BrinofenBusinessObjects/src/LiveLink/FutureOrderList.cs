/*
 * Collects FutureOrder objects in a ValidatableList, loading them from every row of a data reader.
 * It can return them as a plain EntityBase list, expose them through a business-object data
 * reader, or produce a copy with a new object per element.
 */
using System;
using System.Collections.Generic;
using System.Data;

using Brinofen.Common.Domain;
using Brinofen.Common.Data;
using Brinofen.Common.Collections;

namespace Brinofen.BusinessObjects.LiveLink
{
	#region FutureOrderList class

	[Serializable]
	public class FutureOrderList : ValidatableList<FutureOrder>
	{
		#region Constructors

		public FutureOrderList()
			: base()
		{
		}

		public FutureOrderList(IEnumerable<FutureOrder> collection)
			: base(collection)
		{
		}

		public FutureOrderList(IDataReader reader, bool closeAfterRead)
		{
			// Passing false keeps each element from closing the reader the loop still needs;
			// closing happens once, after the last row, if requested.
			while (reader.Read())
				Add(new FutureOrder(reader, false));

			if (!reader.IsClosed & closeAfterRead)
				reader.Close();
		}

		public FutureOrderList(IDataReader reader)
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

		//FutureOrder icin
		public RENVATEC.Utilities.MxBusinessObjectDataReader<FutureOrder> CreateReader()
		{
			// The reader's property set comes from FutureOrder.ReaderPropertyInformation.
			return new RENVATEC.Utilities.MxBusinessObjectDataReader<FutureOrder>(this, FutureOrder.ReaderPropertyInformation());
		}
		#endregion 

#region 			
		/// <summary>
		/// Verilen list'in kopyasını döndürür.
		/// </summary>
		/// <returns>FutureOrderList Veri Nesnesi</returns>
		#region Copy Metodu

		public FutureOrderList Copy()
		{
			// Each element is passed to a new FutureOrder, so the copy holds new objects in the
			// same order rather than shared references.
			FutureOrderList newList = new FutureOrderList();
			foreach (FutureOrder var in this)
				newList.Add(new FutureOrder(var));
			return newList;
		}

		#endregion
#endregion 
	}
	#endregion

}
