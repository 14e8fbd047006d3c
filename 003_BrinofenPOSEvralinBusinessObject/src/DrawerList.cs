using System;
using System.Collections.Generic;
using Brinofen.Common.Collections;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;


namespace Brinofen.POS.Evralin.BusinessObjects
{
	/// <summary>
	/// Collection of Drawer objects.
	/// </summary>
	[Serializable]
	public class DrawerList : ValidatableList<Drawer>
	{
		/// <summary>
		/// Creates an empty instance of DrawerList.
		/// </summary>
		public DrawerList()
			: base()
		{
		}

		public DrawerList(IEnumerable<Drawer> collection)
			: base(collection)
		{
		}

		/// <summary>
		/// Returns the list as an IEnumerable.  This is for use to persist
		/// state & data to the database.
		/// </summary>
		public List<EntityBase> ToBusinessObjectList()
		{
			// This is a new list holding the same Drawer instances, so changes to the list itself
			// do not affect this collection.
			List<EntityBase> retVal = new List<EntityBase>(this.ToArray());
			return retVal;
		}

		/// <summary>
		/// Returns an IDataReader based on the business objects contained in the collection.
		/// </summary>
		public MxBusinessObjectDataReader<Drawer> CreateReader()
		{
			// The reader exposes the columns listed by Drawer.ReaderPropertyInformation, one row
			// per drawer in list order.
			MxBusinessObjectDataReader<Drawer> retVal = new MxBusinessObjectDataReader<Drawer>(this, Drawer.ReaderPropertyInformation());
			return retVal;
		}
	}
}
