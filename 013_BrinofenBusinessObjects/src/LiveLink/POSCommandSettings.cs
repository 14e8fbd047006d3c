using System;
using System.Diagnostics;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Reflection;
using System.Data;

using Brinofen.Common;

using RENVATEC.Utilities;
using Brinofen.Common.Domain;
using Brinofen.Common.Data;
using Brinofen.Common.Collections;



namespace Brinofen.BusinessObjects.LiveLink
{
	/// <summary>
	/// Description: POS Command Settings.
	/// Commands running against POS.
	/// </summary>
	[Serializable]
	public class POSCommandSettings : EntityBase
	{
		#region State

		#region Private/Protected

		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Int32 _pOSCommandSettingsID;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Int16 _pOSCommandTypeID;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.String _description;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.String _commandXML;

		[NonSerialized, DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static POSCommandSettings _empty;

		private new Dictionary<string, object> _items;
		#endregion

		#region Public/Protected Properties
		/// <summary>
		/// DB Column: POSCommandSettingsID Type: int(11)
		/// </summary>
		public virtual System.Int32 POSCommandSettingsID
		{
			// Unlike the other records, this ID is a plain int, so "no value" is Int32.MinValue
			// rather than null.
			get { return _pOSCommandSettingsID; }
			set
			{
				// Unchanged values raise no event and keep the cached Items.
				if ((_pOSCommandSettingsID != value))
				{
                    _pOSCommandSettingsID = value;
                    OnPropertyChanged("POSCommandSettingsID");
					// The cached Items is a copy, so it is cleared on every change.
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: POSCommandTypeID Type: smallint(5)
		/// </summary>
		public virtual System.Int16 POSCommandTypeID
		{
			get { return _pOSCommandTypeID; }
			set
			{
				if ((_pOSCommandTypeID != value))
				{
                    _pOSCommandTypeID = value;
                    OnPropertyChanged("POSCommandTypeID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: Description Type: varchar(255)
		/// </summary>
		public virtual System.String Description
		{
			get { return _description; }
			set
			{
				if ((_description != value))
				{
                    _description = value;
                    OnPropertyChanged("Description");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: CommandXML Type: longtext(2147483647)
		/// </summary>
		public virtual System.String CommandXML
		{
			get { return _commandXML; }
			set
			{
				if ((_commandXML != value))
				{
                    _commandXML = value;
                    OnPropertyChanged("CommandXML");
					_items = null;
				}
			}
		}
		#endregion

		#endregion

		#region Constructors

		/// <summary>
		/// Parameterless constructor.
		/// </summary>
		public POSCommandSettings()
		{}

		/// <summary>
		/// All fields constructor.
		/// </summary>
		public POSCommandSettings(System.Int32 pOSCommandSettingsID, System.Int16 pOSCommandTypeID, System.String description, System.String commandXML) : this()
		{
			_pOSCommandSettingsID = pOSCommandSettingsID;
			_pOSCommandTypeID = pOSCommandTypeID;
			_description = description;
			_commandXML = commandXML;
		}

		/// <summary>
		/// IDataReader constructor.
		/// </summary>
		/// <param name="reader">IDataReader to construct from.</param>
		/// <param name="closeAfterRead">Whether or not to close IDataReader after read.</param>
		public POSCommandSettings(IDataReader reader, bool closeAfterRead) : this()
		{
			// Missing columns default to MinValue for both numeric IDs and null for the text
			// fields.
			_pOSCommandSettingsID = DataHelper.TryGetValueFromReader<System.Int32>(reader, "POSCommandSettingsID", System.Int32.MinValue);
			_pOSCommandTypeID = DataHelper.TryGetValueFromReader<System.Int16>(reader, "POSCommandTypeID", System.Int16.MinValue);
			_description = DataHelper.TryGetValueFromReader<System.String>(reader, "Description", (System.String)null);
			_commandXML = DataHelper.TryGetValueFromReader<System.String>(reader, "CommandXML", (System.String)null);
			// Only one row is read; the list loader passes false and closes the reader itself.
			if(closeAfterRead)
			{
				reader.Close();
			}
		}

		/// <summary>
		/// IDataReader constructor.
		/// </summary>
		public POSCommandSettings(IDataReader reader) : this(reader, true)
		{}

        /// <summary>
        /// Constructor from an IDictionary.
        /// </summary>
        /// <param name="dictionary">IDictionary to construct from.</param>
        public POSCommandSettings(System.Collections.IDictionary dictionary) : this()
		{
			// The dictionary keys match the property names and take the same defaults as the
			// reader constructor.
			_pOSCommandSettingsID = DataHelper.TryGetValueFromDictionary<System.Int32>(dictionary, "POSCommandSettingsID", System.Int32.MinValue);
			_pOSCommandTypeID = DataHelper.TryGetValueFromDictionary<System.Int16>(dictionary, "POSCommandTypeID", System.Int16.MinValue);
			_description = DataHelper.TryGetValueFromDictionary<System.String>(dictionary, "Description", (System.String)null);
			_commandXML = DataHelper.TryGetValueFromDictionary<System.String>(dictionary, "CommandXML", (System.String)null);
		}
		#endregion
		
		#region Business Object stuff
		/// <summary>
		/// Used for enumerating over object properties.
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				// Built lazily on first read and reused until a setter clears it.
				if(_items == null)
				{
					_items = new Dictionary<string, object>();
					_items.Add("POSCommandSettingsID", _pOSCommandSettingsID);
					_items.Add("POSCommandTypeID", _pOSCommandTypeID);
					_items.Add("Description", _description);
					_items.Add("CommandXML", _commandXML);
				}

				return _items;
			}
		}

		/// <summary>
		/// Returns an empty POSCommandSettings.
		/// </summary>
		public static POSCommandSettings Empty
		{
			get
			{
				// Empty is one shared instance; changes to it affect every caller.
				if(_empty == null)
				{
					_empty = new POSCommandSettings();
					// MinValue in both IDs marks the empty record, the same value a missing column
					// gives.
					_empty.POSCommandSettingsID = System.Int32.MinValue;
					_empty.POSCommandTypeID = System.Int16.MinValue;
					_empty.Description = null;
					_empty.CommandXML = null;
				}

				return _empty;
			}
		}

		/// <summary>
		/// Static method that returns a PropertyInfoCollection that describes the
		/// property information of this business object.
		/// </summary>
		/// <returns>PropertyInfoCollection</returns>
		public static PropertyInfoCollection PropertyInformation()
		{
			PropertyInfoCollection retVal = new PropertyInfoCollection();

			// GetProperty gives null for an unknown name, so each name must match a property
			// exactly.
			Type t = typeof(POSCommandSettings);
			retVal.Add(t.GetProperty("POSCommandSettingsID"));
			retVal.Add(t.GetProperty("POSCommandTypeID"));
			retVal.Add(t.GetProperty("Description"));
			retVal.Add(t.GetProperty("CommandXML"));

			return retVal;
		}

		/// <summary>
		/// Static method that returns a PropertyInfoCollection that describes the
		/// reader property information of this business object.
		/// </summary>
		/// <returns>PropertyInfoCollection</returns>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			return PropertyInformation();
		}
		#endregion
	}
}
