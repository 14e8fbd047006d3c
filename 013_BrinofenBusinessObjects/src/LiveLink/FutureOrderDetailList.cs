/*
 * Collects FutureOrderDetail objects in a ValidatableList, loading them from every row of a data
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
	#region FutureOrderDetailList class

	[Serializable]
	public class FutureOrderDetailList : ValidatableList<FutureOrderDetail>
	{
		#region Constructors

		public FutureOrderDetailList()
			: base()
		{
		}

		public FutureOrderDetailList(IEnumerable<FutureOrderDetail> collection)
			: base(collection)
		{
		}

		public FutureOrderDetailList(IDataReader reader, bool closeAfterRead)
		{
			// Elements are built with closeAfterRead false so the shared reader stays open across
			// Read calls. Once rows run out, it is closed only if requested and not already
			// closed.
			while (reader.Read())
				Add(new FutureOrderDetail(reader, false));

			if (!reader.IsClosed & closeAfterRead)
				reader.Close();
		}

		public FutureOrderDetailList(IDataReader reader)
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
			// A new list upcast to EntityBase; changing its membership does not change this list.
			return new List<EntityBase>(ToArray());
		}

		//FutureOrderDetail icin
		public RENVATEC.Utilities.MxBusinessObjectDataReader<FutureOrderDetail> CreateReader()
		{
			return new RENVATEC.Utilities.MxBusinessObjectDataReader<FutureOrderDetail>(this, FutureOrderDetail.ReaderPropertyInformation());
		}
		#endregion 

#region 			
		/// <summary>
		/// Verilen list'in kopyasını döndürür.
		/// </summary>
		/// <returns>FutureOrderDetailList Veri Nesnesi</returns>
		#region Copy Metodu

		public FutureOrderDetailList Copy()
		{
			// Builds every element anew through the FutureOrderDetail constructor that takes an
			// existing detail, keeping the original order.
			FutureOrderDetailList newList = new FutureOrderDetailList();
			foreach (FutureOrderDetail var in this)
				newList.Add(new FutureOrderDetail(var));
			return newList;
		}

		#endregion
#endregion 
	}
	#endregion

}
