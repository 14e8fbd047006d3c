/*
 * Builds and holds a typed list of MenuItem objects: one per XML node, an empty list, or a copy of
 * an existing sequence. It can hand them out as a general entity list or wrap them in a data
 * reader that uses MenuItem's reader property set.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using Brinofen.Common.Collections;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Evralin.BusinessObjects
{
	[Serializable()] 
	public class MenuItemList : ValidatableList<MenuItem>
	{
		/// <summary>
		/// Adds one MenuItem per node in node order; each item's missing elements get the XML
		/// constructor's MinValue fallbacks.
		/// </summary>
		public MenuItemList(XmlNodeList nodeList)
		{
			foreach (XmlNode node in nodeList)
			{
				this.Add(new MenuItem(node));
			}
		}
		
		public MenuItemList() : base() {}

		public MenuItemList(IEnumerable<MenuItem> collection) : base(collection) {}

		/// <summary>
		/// The new list is a separate container holding the same MenuItem objects, not copies of
		/// them.
		/// </summary>
		public List<EntityBase> ToBusinessObjectList()
		{
			return new List<EntityBase>(this.ToArray());
		}

		/// <summary>
		/// The reader is given this list itself and MenuItem's reader property set.
		/// </summary>
		public MxBusinessObjectDataReader<MenuItem> CreateReader()
		{
			return new MxBusinessObjectDataReader<MenuItem>(this, MenuItem.ReaderPropertyInformation());
		}


	}
}
