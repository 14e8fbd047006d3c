/*
 * Represents one record of site, point-of-sale, shift, operator, pump, grade, tank, hose and
 * meter/tote counter fields as a serializable entity. It can be filled from explicit constructor
 * arguments, from the current row of a data reader, or from a dictionary keyed by column name.
 * Each property setter raises a change notification only when the value differs, and clears the
 * cached Items dictionary so the next read of Items is rebuilt from the current fields. The reader
 * and dictionary constructors use MinValue, MxConstants.DATETIME_NULL or null as fallback values,
 * the same values the shared Empty instance is given. PropertyInformation lists the same sixteen
 * properties, in the same order, for reflection-based callers.
 */
using System;
using System.Collections.Generic;
using RENVATEC.Utilities;
using Brinofen.Configuration;
using Brinofen.Common.Data;
using Brinofen.Common.Utils;
using Brinofen.Common.Domain;
using System.Data;
using System.Collections;
using Brinofen.Configuration;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Brinofen.POS.Breeze.BusinessObjects
{
	/// <summary>
	/// Marked serializable, so runtime serialization writes every field, including the cached
	/// _items dictionary; XmlSerializer skips Items because of its XmlIgnore attribute.
	/// </summary>
	[Serializable()]
	public class NewMeters
		:EntityBase
	{
		
		#region Implementation

		/// <summary>
		/// Backing fields are hidden from debugger variable windows, so the debugger shows the
		/// public properties instead.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _site;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _date;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _time;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _pOSId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _shift;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _operatorID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _sequenceNumber;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _tradeDate;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _pump;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _group;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _grade;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _tank;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _hose;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _meter;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _tote;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _type;
		/// <summary>
		/// Lazily created instance returned by Empty; it is one object shared by every caller, so
		/// setting a property on it changes it for all of them.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static NewMeters _empty;
		
		/// <summary>
		/// Names the two counter kinds that match the Meter and Tote fields; the Type property
		/// itself holds a string, not a value of this enum.
		/// </summary>
		public enum NewMetersType
		{
			Meter,
			Tote,
		}
		public virtual DateTime FullDate
		{
			get
			{
				// Takes only the calendar day from Date and only the time of day from Time, so the
				// two can come from separate columns. For example, Date at midnight plus a Time
				// holding 14:30 gives that day at 14:30; whatever day Time carries and whatever
				// time Date carries are dropped.
				return _date.Date + _time.TimeOfDay;
			}
		}
		
		public virtual short Site
		{
			get
			{
				return _site;
			}
			set
			{
				// Because short is a value type the null comparisons never hold, so the test
				// reduces to Equals. Only a different value raises the notification and clears
				// _items.
				if ((_site == null && value != null) || (value != null && !_site.Equals(value)) || (value == null && _site != null) ) 
				{
					_site = value;
					OnPropertyChanged("Site");
					// Clearing the cache makes the next read of Items rebuild it with the new
					// value; without this, Items would keep reporting the old one.
					_items = null;
				}
			}
		}
		
		public virtual DateTime Date
		{
			get
			{
				return _date;
			}
			set
			{
				// DateTime.Equals compares ticks only, so two values with the same ticks but a
				// different Kind count as unchanged and raise no notification.
				if ((_date == null && value != null) || (value != null && !_date.Equals(value)) || (value == null && _date != null) ) 
				{
					_date = value;
					OnPropertyChanged("Date");
					_items = null;
				}
			}
		}
		
		public virtual DateTime Time
		{
			get
			{
				return _time;
			}
			set
			{
				if ((_time == null && value != null) || (value != null && !_time.Equals(value)) || (value == null && _time != null) ) 
				{
					_time = value;
					OnPropertyChanged("Time");
					_items = null;
				}
			}
		}
		
		public virtual int POSId
		{
			get
			{
				return _pOSId;
			}
			set
			{
				if ((_pOSId == null && value != null) || (value != null && !_pOSId.Equals(value)) || (value == null && _pOSId != null) ) 
				{
					_pOSId = value;
					OnPropertyChanged("POSId");
					_items = null;
				}
			}
		}
		
		public virtual short Shift
		{
			get
			{
				return _shift;
			}
			set
			{
				if ((_shift == null && value != null) || (value != null && !_shift.Equals(value)) || (value == null && _shift != null) ) 
				{
					_shift = value;
					OnPropertyChanged("Shift");
					_items = null;
				}
			}
		}
		
		public virtual short OperatorID
		{
			get
			{
				return _operatorID;
			}
			set
			{
				if ((_operatorID == null && value != null) || (value != null && !_operatorID.Equals(value)) || (value == null && _operatorID != null) ) 
				{
					_operatorID = value;
					OnPropertyChanged("OperatorID");
					_items = null;
				}
			}
		}
		
		public virtual int SequenceNumber
		{
			get
			{
				return _sequenceNumber;
			}
			set
			{
				if ((_sequenceNumber == null && value != null) || (value != null && !_sequenceNumber.Equals(value)) || (value == null && _sequenceNumber != null) ) 
				{
					_sequenceNumber = value;
					OnPropertyChanged("SequenceNumber");
					_items = null;
				}
			}
		}
		
		public virtual DateTime TradeDate
		{
			get
			{
				return _tradeDate;
			}
			set
			{
				if ((_tradeDate == null && value != null) || (value != null && !_tradeDate.Equals(value)) || (value == null && _tradeDate != null) ) 
				{
					_tradeDate = value;
					OnPropertyChanged("TradeDate");
					_items = null;
				}
			}
		}
		
		public virtual short Pump
		{
			get
			{
				return _pump;
			}
			set
			{
				if ((_pump == null && value != null) || (value != null && !_pump.Equals(value)) || (value == null && _pump != null) ) 
				{
					_pump = value;
					OnPropertyChanged("Pump");
					_items = null;
				}
			}
		}
		
		public virtual string Group
		{
			get
			{
				return _group;
			}
			set
			{
				// For a string all three clauses matter: null to text, text to different text, and
				// text to null each count as a change. Null to null, or text equal under the
				// ordinal, case-sensitive string.Equals, is skipped.
				if ((_group == null && value != null) || (value != null && !_group.Equals(value)) || (value == null && _group != null) ) 
				{
					_group = value;
					OnPropertyChanged("Group");
					_items = null;
				}
			}
		}
		
		public virtual short Grade
		{
			get
			{
				return _grade;
			}
			set
			{
				if ((_grade == null && value != null) || (value != null && !_grade.Equals(value)) || (value == null && _grade != null) ) 
				{
					_grade = value;
					OnPropertyChanged("Grade");
					_items = null;
				}
			}
		}
		
		public virtual short Tank
		{
			get
			{
				return _tank;
			}
			set
			{
				if ((_tank == null && value != null) || (value != null && !_tank.Equals(value)) || (value == null && _tank != null) ) 
				{
					_tank = value;
					OnPropertyChanged("Tank");
					_items = null;
				}
			}
		}
		
		public virtual short Hose
		{
			get
			{
				return _hose;
			}
			set
			{
				if ((_hose == null && value != null) || (value != null && !_hose.Equals(value)) || (value == null && _hose != null) ) 
				{
					_hose = value;
					OnPropertyChanged("Hose");
					_items = null;
				}
			}
		}
		
		public virtual int Meter
		{
			get
			{
				return _meter;
			}
			set
			{
				if ((_meter == null && value != null) || (value != null && !_meter.Equals(value)) || (value == null && _meter != null) ) 
				{
					_meter = value;
					OnPropertyChanged("Meter");
					_items = null;
				}
			}
		}
		
		public virtual int Tote
		{
			get
			{
				return _tote;
			}
			set
			{
				if ((_tote == null && value != null) || (value != null && !_tote.Equals(value)) || (value == null && _tote != null) ) 
				{
					_tote = value;
					OnPropertyChanged("Tote");
					_items = null;
				}
			}
		}
		
		public virtual string Type
		{
			get
			{
				return _type;
			}
			set
			{
				// Same string rules as Group: a change to or from null, or to different text,
				// notifies and clears _items.
				if ((_type == null && value != null) || (value != null && !_type.Equals(value)) || (value == null && _type != null) ) 
				{
					_type = value;
					OnPropertyChanged("Type");
					_items = null;
				}
			}
		}
		
		public NewMeters()
		: base()
		{
		}
		/// <summary>
		/// Assigns fields directly rather than through the setters, so no change notifications are
		/// raised during construction and _items stays null until first read.
		/// </summary>
		public NewMeters(short site, DateTime date, DateTime time, int pOSId, short shift, short operatorID, int sequenceNumber, DateTime tradeDate, short pump, string group, short grade, short tank, short hose, int meter, int tote, string type)
		:this()
		{
			_site = site;
			_date = date;
			_time = time;
			_pOSId = pOSId;
			_shift = shift;
			_operatorID = operatorID;
			_sequenceNumber = sequenceNumber;
			_tradeDate = tradeDate;
			_pump = pump;
			_group = group;
			_grade = grade;
			_tank = tank;
			_hose = hose;
			_meter = meter;
			_tote = tote;
			_type = type;
		}
		public NewMeters(IDataReader reader, bool closeAfterRead)
		:this()
		{
			// Each field is read by the same column name that Items uses as its key. The third
			// argument is the fallback handed to DataHelper; here that is short.MinValue, matching
			// the value Empty assigns to Site.
			_site = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<short>(reader, "Site", short.MinValue);
			_date = (DateTime)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<DateTime>(reader, "Date", MxConstants.DATETIME_NULL);
			_time = (DateTime)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<DateTime>(reader, "Time", MxConstants.DATETIME_NULL);
			_pOSId = (int)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<int>(reader, "POSId", int.MinValue);
			_shift = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<short>(reader, "Shift", short.MinValue);
			_operatorID = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<short>(reader, "OperatorID", short.MinValue);
			_sequenceNumber = (int)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<int>(reader, "SequenceNumber", int.MinValue);
			_tradeDate = (DateTime)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<DateTime>(reader, "TradeDate", MxConstants.DATETIME_NULL);
			_pump = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<short>(reader, "Pump", short.MinValue);
			// String columns fall back to null rather than to a numeric sentinel.
			_group = (string)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<string>(reader, "Group", null);
			_grade = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<short>(reader, "Grade", short.MinValue);
			_tank = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<short>(reader, "Tank", short.MinValue);
			_hose = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<short>(reader, "Hose", short.MinValue);
			_meter = (int)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<int>(reader, "Meter", int.MinValue);
			_tote = (int)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<int>(reader, "Tote", int.MinValue);
			_type = (string)Brinofen.Common.Data.DataHelper.TryGetValueFromReader<string>(reader, "Type", null);
			// Closing here ends the reader after this one row has been copied into the object.
			// Code that loops over several rows must pass false and close the reader itself.
			if (closeAfterRead)
			{
				reader.Close();
			}
		}
		
		/// <summary>
		/// Defaults closeAfterRead to true, which suits only a reader whose current row is the
		/// single one wanted.
		/// </summary>
		public NewMeters(IDataReader reader)
		: this(reader, true)
		{
		}
		
		public NewMeters(IDictionary dictionary)
		:this()
		{
			// Uses the same keys and fallback values as the reader constructor, so a row copied
			// into a dictionary under its column names yields an object with the same field
			// values.
			_site = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<short>(dictionary, "Site", short.MinValue);
			_date = (DateTime)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "Date", MxConstants.DATETIME_NULL);
			_time = (DateTime)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "Time", MxConstants.DATETIME_NULL);
			_pOSId = (int)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<int>(dictionary, "POSId", int.MinValue);
			_shift = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<short>(dictionary, "Shift", short.MinValue);
			_operatorID = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<short>(dictionary, "OperatorID", short.MinValue);
			_sequenceNumber = (int)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<int>(dictionary, "SequenceNumber", int.MinValue);
			_tradeDate = (DateTime)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "TradeDate", MxConstants.DATETIME_NULL);
			_pump = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<short>(dictionary, "Pump", short.MinValue);
			_group = (string)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<string>(dictionary, "Group", null);
			_grade = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<short>(dictionary, "Grade", short.MinValue);
			_tank = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<short>(dictionary, "Tank", short.MinValue);
			_hose = (short)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<short>(dictionary, "Hose", short.MinValue);
			_meter = (int)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<int>(dictionary, "Meter", int.MinValue);
			_tote = (int)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<int>(dictionary, "Tote", int.MinValue);
			_type = (string)Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<string>(dictionary, "Type", null);
		}
		
		#endregion

		/// <summary>
		/// Cache behind Items; null means it must be rebuilt, and every setter sets it back to
		/// null.
		/// </summary>
		private Dictionary<string, object> _items;
		[XmlIgnore()]
		public override Dictionary<string, object> Items
		{
			get
			{
				// Built on first read and reused until a setter clears it. Callers all receive the
				// same dictionary object, and edits made to it are not written back to the fields.
				if (_items == null)
				{
					_items = new Dictionary<string, object>();
					// Dictionary.Add throws on a repeated key, so each column name may appear only
					// once in this list.
					_items.Add("Site", _site);
					_items.Add("Date", _date);
					_items.Add("Time", _time);
					_items.Add("POSId", _pOSId);
					_items.Add("Shift", _shift);
					_items.Add("OperatorID", _operatorID);
					_items.Add("SequenceNumber", _sequenceNumber);
					_items.Add("TradeDate", _tradeDate);
					_items.Add("Pump", _pump);
					_items.Add("Group", _group);
					_items.Add("Grade", _grade);
					_items.Add("Tank", _tank);
					_items.Add("Hose", _hose);
					_items.Add("Meter", _meter);
					_items.Add("Tote", _tote);
					_items.Add("Type", _type);
				}
				return _items;
			}
		}

		/// <summary>
		///An instance of empty NewMeters parameters(ParameterSpec).
		/// </summary>
		public static NewMeters Empty
		{
			get
			{
				// Created once, on first access, through the setters. On the fresh instance the
				// numeric fields start at zero, so assigning MinValue counts as a change; Group =
				// null and Type = null find the field already null and do nothing.
				if(_empty == null)
				{
					_empty = new NewMeters();
				   _empty.Site = short.MinValue;
				   _empty.Date = MxConstants.DATETIME_NULL;
				   _empty.Time = MxConstants.DATETIME_NULL;
				   _empty.POSId = int.MinValue;
				   _empty.Shift = short.MinValue;
				   _empty.OperatorID = short.MinValue;
				   _empty.SequenceNumber = int.MinValue;
				   _empty.TradeDate = MxConstants.DATETIME_NULL;
				   _empty.Pump = short.MinValue;
				   _empty.Group = null;
				   _empty.Grade = short.MinValue;
				   _empty.Tank = short.MinValue;
				   _empty.Hose = short.MinValue;
				   _empty.Meter = int.MinValue;
				   _empty.Tote = int.MinValue;
				   _empty.Type = null;
				}
				return _empty;
			}
		}

        /// <summary>
        /// NewMeters _PropertyInformation.
        /// </summary>
        /// <returns></returns>
        public static RENVATEC.Utilities.PropertyInfoCollection PropertyInformation()
        {
            // Type.GetProperty returns null for a name that matches no public property, so a
            // renamed property must also be renamed here or its lookup yields null.
            RENVATEC.Utilities.PropertyInfoCollection pic = new RENVATEC.Utilities.PropertyInfoCollection();
            Type entityType = typeof(global::Brinofen.POS.Breeze.BusinessObjects.NewMeters);
            pic.Add(entityType.GetProperty("Site"));
            pic.Add(entityType.GetProperty("Date"));
            pic.Add(entityType.GetProperty("Time"));
            pic.Add(entityType.GetProperty("POSId"));
            pic.Add(entityType.GetProperty("Shift"));
            pic.Add(entityType.GetProperty("OperatorID"));
            pic.Add(entityType.GetProperty("SequenceNumber"));
            pic.Add(entityType.GetProperty("TradeDate"));
            pic.Add(entityType.GetProperty("Pump"));
            pic.Add(entityType.GetProperty("Group"));
            pic.Add(entityType.GetProperty("Grade"));
            pic.Add(entityType.GetProperty("Tank"));
            pic.Add(entityType.GetProperty("Hose"));
            pic.Add(entityType.GetProperty("Meter"));
            pic.Add(entityType.GetProperty("Tote"));
            pic.Add(entityType.GetProperty("Type"));
            return pic;
        }

        /// <summary>
        /// NewMeters _PropertyInformation.
        /// </summary>
        /// <returns></returns>
        public static RENVATEC.Utilities.PropertyInfoCollection ReaderPropertyInformation()
        {
            // Builds a fresh collection with the same sixteen properties, since the reader column
            // names match the property names one to one.
            return PropertyInformation();
        }
	}
}
