/*
 * Holds one POS command row as an entity with seven backing fields: a nullable key, four strings
 * and two dates. Every setter compares the new value with the old one; only on a change does it
 * raise OnPropertyChanged and clear the cached Items map. Instances come from explicit values,
 * from the current row of an IDataReader, or from an IDictionary. The last two use per-field
 * fallbacks that equal the values on the shared Empty instance. Items, the constructors and
 * PropertyInformation name the fields in one order, and POSCommandDataList.CreateReader relies on
 * that property list.
 */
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
	/// Description: POS Command Data.
	/// Execute object to run against POS.
	/// </summary>
	[Serializable]
	public class POSCommandData : EntityBase
	{
		#region State

		#region Private/Protected

		/// <summary>
		/// The only nullable field; a missing key becomes null, not a MinValue marker.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private System.Nullable<int> _pOSCommandDataID;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.String _type;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.String _options;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.String _commandData;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.String _filePath;

        /// <summary>
        /// Both dates are non-nullable, so a missing date is stored as MxConstants.DATETIME_NULL.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.DateTime _applyDate;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.DateTime _dateAdded;

		/// <summary>
		/// Static and filled lazily by Empty, so one instance is shared by all callers.
		/// </summary>
		[NonSerialized, DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static POSCommandData _empty;

		/// <summary>
		/// Hides the base member of the same name; the Items getter and the setters here use only
		/// this field.
		/// </summary>
		private new Dictionary<string, object> _items;
		#endregion

		#region Public/Protected Properties
		/// <summary>
		/// DB Column: POSCommandDataID Type: int(11)
		/// </summary>
		public virtual System.Nullable<int> POSCommandDataID
		{
			get { return _pOSCommandDataID; }
			set
			{
				// An unchanged assignment, including null to null, raises no event and leaves the
				// cached map in place.
				if ((_pOSCommandDataID != value))
				{
                    _pOSCommandDataID = value;
                    OnPropertyChanged("POSCommandDataID");
					// Nulling the cache makes the next Items read rebuild the map from the current
					// fields.
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: Type Type: varchar(50)
		/// </summary>
		public virtual System.String Type
		{
			get { return _type; }
			set
			{
				// Strings compare by content, so an equal string in a new instance is not seen as
				// a change.
				if ((_type != value))
				{
                    _type = value;
                    OnPropertyChanged("Type");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: Options Type: text(65535)
		/// </summary>
		public virtual System.String Options
		{
			get { return _options; }
			set
			{
				if ((_options != value))
				{
                    _options = value;
                    OnPropertyChanged("Options");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: CommandData Type: text(65535)
		/// </summary>
		public virtual System.String CommandData
		{
			get { return _commandData; }
			set
			{
				if ((_commandData != value))
				{
                    _commandData = value;
                    OnPropertyChanged("CommandData");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: FilePath Type: text(65535)
		/// </summary>
		public virtual System.String FilePath
		{
			get { return _filePath; }
			set
			{
				if ((_filePath != value))
				{
                    _filePath = value;
                    OnPropertyChanged("FilePath");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: ApplyDate Type: datetime(19)
		/// </summary>
		public virtual System.DateTime ApplyDate
		{
			get { return _applyDate; }
			set
			{
				if ((_applyDate != value))
				{
                    _applyDate = value;
                    OnPropertyChanged("ApplyDate");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DB Column: DateAdded Type: datetime(19)
		/// </summary>
		public virtual System.DateTime DateAdded
		{
			get { return _dateAdded; }
			set
			{
				if ((_dateAdded != value))
				{
                    _dateAdded = value;
                    OnPropertyChanged("DateAdded");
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
		public POSCommandData()
		{}

		/// <summary>
		/// All fields constructor.
		/// </summary>
		public POSCommandData(System.Nullable<int> pOSCommandDataID, System.String type, System.String options, System.String commandData, System.String filePath, System.DateTime applyDate, System.DateTime dateAdded) : this()
		{
			// Bypasses the setters, so building an object this way raises no property-change
			// notifications.
			_pOSCommandDataID = pOSCommandDataID;
			_type = type;
			_options = options;
			_commandData = commandData;
			_filePath = filePath;
			_applyDate = applyDate;
			_dateAdded = dateAdded;
		}

		/// <summary>
		/// IDataReader constructor.
		/// </summary>
		/// <param name="reader">IDataReader to construct from.</param>
		/// <param name="closeAfterRead">Whether or not to close IDataReader after read.</param>
		public POSCommandData(IDataReader reader, bool closeAfterRead) : this()
		{
			// Takes values from the reader's current row only; Read must already have been called.
			// A missing value falls back to the third argument, which matches what Empty sets.
			_pOSCommandDataID = DataHelper.TryGetValueFromReader<System.Nullable<int>>(reader, "POSCommandDataID", (System.Nullable<int>)null);
			_type = DataHelper.TryGetValueFromReader<System.String>(reader, "Type", (System.String)null);
			_options = DataHelper.TryGetValueFromReader<System.String>(reader, "Options", (System.String)null);
			_commandData = DataHelper.TryGetValueFromReader<System.String>(reader, "CommandData", (System.String)null);
			_filePath = DataHelper.TryGetValueFromReader<System.String>(reader, "FilePath", (System.String)null);
			_applyDate = DataHelper.TryGetValueFromReader<System.DateTime>(reader, "ApplyDate", MxConstants.DATETIME_NULL);
			_dateAdded = DataHelper.TryGetValueFromReader<System.DateTime>(reader, "DateAdded", MxConstants.DATETIME_NULL);
			// POSCommandDataList passes false here so it can read many rows through one reader.
			if(closeAfterRead)
			{
				reader.Close();
			}
		}

		/// <summary>
		/// IDataReader constructor.
		/// </summary>
		public POSCommandData(IDataReader reader) : this(reader, true)
		{}

        /// <summary>
        /// Constructor from an IDictionary.
        /// </summary>
        /// <param name="dictionary">IDictionary to construct from.</param>
        public POSCommandData(System.Collections.IDictionary dictionary) : this()
		{
			// Keys are the property names, the same ones Items uses for its entries.
			_pOSCommandDataID = DataHelper.TryGetValueFromDictionary<System.Nullable<int>>(dictionary, "POSCommandDataID", (System.Nullable<int>)null);
			_type = DataHelper.TryGetValueFromDictionary<System.String>(dictionary, "Type", (System.String)null);
			_options = DataHelper.TryGetValueFromDictionary<System.String>(dictionary, "Options", (System.String)null);
			_commandData = DataHelper.TryGetValueFromDictionary<System.String>(dictionary, "CommandData", (System.String)null);
			_filePath = DataHelper.TryGetValueFromDictionary<System.String>(dictionary, "FilePath", (System.String)null);
			_applyDate = DataHelper.TryGetValueFromDictionary<System.DateTime>(dictionary, "ApplyDate", MxConstants.DATETIME_NULL);
			_dateAdded = DataHelper.TryGetValueFromDictionary<System.DateTime>(dictionary, "DateAdded", MxConstants.DATETIME_NULL);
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
				// Built lazily and kept until a setter changes a value. Changes to fields made
				// inside the constructors need no reset, because _items starts out null.
				if(_items == null)
				{
					_items = new Dictionary<string, object>();
					_items.Add("POSCommandDataID", _pOSCommandDataID);
					_items.Add("Type", _type);
					_items.Add("Options", _options);
					_items.Add("CommandData", _commandData);
					_items.Add("FilePath", _filePath);
					_items.Add("ApplyDate", _applyDate);
					_items.Add("DateAdded", _dateAdded);
				}

				return _items;
			}
		}

		/// <summary>
		/// Returns an empty POSCommandData.
		/// </summary>
		public static POSCommandData Empty
		{
			get
			{
				// Only the first call builds the instance; every later call returns it, so a
				// change made through Empty is visible everywhere.
				if(_empty == null)
				{
					_empty = new POSCommandData();
					// These go through the setters. On the new object, the null assignments match
					// the defaults and raise nothing, while the two dates moving to
					// MxConstants.DATETIME_NULL do raise events.
					_empty.POSCommandDataID = (System.Nullable<int>)null;
					_empty.Type = null;
					_empty.Options = null;
					_empty.CommandData = null;
					_empty.FilePath = null;
					_empty.ApplyDate = MxConstants.DATETIME_NULL;
					_empty.DateAdded = MxConstants.DATETIME_NULL;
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

			// A property renamed without updating this list would make GetProperty return null in
			// its place.
			Type t = typeof(POSCommandData);
			retVal.Add(t.GetProperty("POSCommandDataID"));
			retVal.Add(t.GetProperty("Type"));
			retVal.Add(t.GetProperty("Options"));
			retVal.Add(t.GetProperty("CommandData"));
			retVal.Add(t.GetProperty("FilePath"));
			retVal.Add(t.GetProperty("ApplyDate"));
			retVal.Add(t.GetProperty("DateAdded"));

			return retVal;
		}

		/// <summary>
		/// Static method that returns a PropertyInfoCollection that describes the
		/// reader property information of this business object.
		/// </summary>
		/// <returns>PropertyInfoCollection</returns>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			// The reader columns are the same seven public properties in the same order.
			return PropertyInformation();
		}
		#endregion
	}
}
