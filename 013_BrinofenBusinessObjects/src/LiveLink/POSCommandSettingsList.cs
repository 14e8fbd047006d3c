/*
 * Keeps a list of POSCommandSettings, built from a sequence or from every remaining row of an
 * IDataReader. It can give them out as an EntityBase list or as a data reader over
 * POSCommandSettings.ReaderPropertyInformation.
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
	/// Description: List of POSCommandSettings class objects.
	/// </summary>
	[Serializable]
	public class POSCommandSettingsList : ValidatableList<POSCommandSettings> 
	{
		#region Constructors

		public POSCommandSettingsList() : base()
		{}

		public POSCommandSettingsList(IEnumerable<POSCommandSettings> collection) : base(collection)
		{}

		public POSCommandSettingsList(IDataReader reader, bool closeAfterRead)
		{
			// Read advances before each entity is built, so a reader positioned past its last row
			// gives an empty list.
			while(reader.Read())
			{
				// False leaves the reader open so the loop can keep calling Read.
				Add(new POSCommandSettings(reader, false));
			}

			// Closes only when asked to and only if the reader is not already closed.
			if(!reader.IsClosed && closeAfterRead)
			{
				reader.Close();
			}
		}

		public POSCommandSettingsList(IDataReader reader) : this(reader, true)
		{}

		#endregion
		
		#region Business object stuff

		// Converts to List<EntityBase>
		public List<EntityBase> ToBusinessObjectList()
		{
			// Array covariance allows the typed array to seed a List<EntityBase>; no entity is
			// copied.
			return new List<EntityBase>(ToArray());
		}
		
		public MxBusinessObjectDataReader<POSCommandSettings> CreateReader()
		{
			// The list itself is passed in, so the reader works over these same objects.
			return new MxBusinessObjectDataReader<POSCommandSettings>(this, POSCommandSettings.ReaderPropertyInformation());
		}
		#endregion
	}
}
