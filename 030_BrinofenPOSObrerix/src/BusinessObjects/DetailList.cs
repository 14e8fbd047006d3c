/*
 * Holds Detail records in a ValidatableList and can fill one from every remaining row of an
 * IDataReader. Each Detail is built with closeAfterRead false, so only the list decides whether to
 * close the reader. CreateReader wraps the list in an MxBusinessObjectDataReader using Detail's
 * property list. Copy makes a list of fresh Detail copies.
 */
using System;
using System.Data;
using System.Collections.Generic;

using Brinofen.Common.Domain;
using Brinofen.Common.Collections;
using RENVATEC.Utilities;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
	[Serializable()]
	public class DetailList : ValidatableList<Detail>
	{
		public DetailList()
			: base()
		{ }

		public DetailList(IEnumerable<Detail> collection)
			: base(collection)
		{ }

		public DetailList(IDataReader reader, bool closeAfterRead)
			: base()
		{
			while (reader.Read()) {
				this.Add(new Detail(reader, false));
			}

			if (!reader.IsClosed
				&& closeAfterRead) {
				reader.Close();
			}
		}

		public DetailList(IDataReader reader)
			: this(reader, true)
		{ }

		public List<EntityBase> ToBusinessObjectList()
		{
			return new List<EntityBase>(this.ToArray());
		}

		public MxBusinessObjectDataReader<Detail> CreateReader()
		{
			return new MxBusinessObjectDataReader<Detail>(this, Detail.ReaderPropertyInformation());
		}

		public DetailList Copy()
		{
			DetailList coll = new DetailList();
			foreach (Detail item in this) {
				coll.Add(new Detail(item));
			}
			return coll;
		}
	}
}
