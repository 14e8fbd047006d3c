/*
 * Holds one record of seven values (site, date, time, POS id, shift, operator and sequence number)
 * and follows the same pattern as the eight-field record, without a batch number. It can be built
 * from explicit values, from the current reader row or from a dictionary. Setters raise
 * OnPropertyChanged and clear the cached Items dictionary only when the value differs. Missing
 * input falls back to the MinValue or MxConstants.DATETIME_NULL sentinels, which the shared Empty
 * instance also holds.
 */
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Xml.Serialization;
using System;
using System.Diagnostics;
using RENVATEC.Utilities;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;


namespace Brinofen.POS.Breeze.BusinessObjects
{
	[Serializable]
	public class EndShift : EntityBase
	{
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
		private static EndShift _empty;
		/// <summary>
		/// Lazily built snapshot of the seven fields; a null value tells Items to rebuild it.
		/// </summary>
		private Dictionary<string, object> _items;

		/// <summary>
		/// Gets the full date and time
		/// </summary>
		public virtual DateTime FullDate
		{
			// Only the day part of Date and only the time of day of Time are combined, e.g. Date
			// at day D 00:00 plus Time at 21:15 gives D at 21:15.
			get { return _date.Date + _time.TimeOfDay; }
		}


		public virtual short Site
		{
			get { return _site; }
			set
			{
				// Boxed value types are never null, so in practice only the Equals test decides.
				// An unchanged assignment is ignored.
				if ((object)_site == null && (object)value != null || ((object)value != null && !_site.Equals(value)) || ((object)value == null && (object)_site != null))
				{
					_site = value;
					OnPropertyChanged("Site");
					// Invalidates the snapshot so the next read of Items reflects the new value.
					_items = null;
				}
			}
		}
		
		public virtual DateTime Date
		{
			get { return _date; }
			set
			{
				if ((object)_date == null && (object)value != null || ((object)value != null && !_date.Equals(value)) || ((object)value == null && (object)_date != null))
				{
					_date = value;
					OnPropertyChanged("Date");
					_items = null;
				}
			}
		}
		
		public virtual DateTime Time
		{
			get { return _time; }
			set
			{
				if ((object)_time == null && (object)value != null || ((object)value != null && !_time.Equals(value)) || ((object)value == null && (object)_time != null))
				{
					_time = value;
					OnPropertyChanged("Time");
					_items = null;
				}
			}
		}
		
		public virtual int POSId
		{
			get { return _pOSId; }
			set
			{
				if ((object)_pOSId == null && (object)value != null || ((object)value != null && !_pOSId.Equals(value)) || ((object)value == null && (object)_pOSId != null))
				{
					_pOSId = value;
					OnPropertyChanged("POSId");
					_items = null;
				}
			}
		}
		
		public virtual short Shift
		{
			get { return _shift; }
			set
			{
				if ((object)_shift == null && (object)value != null || ((object)value != null && !_shift.Equals(value)) || ((object)value == null && (object)_shift != null))
				{
					_shift = value;
					OnPropertyChanged("Shift");
					_items = null;
				}
			}
		}
		
		public virtual short OperatorID
		{
			get { return _operatorID; }
			set
			{
				if ((object)_operatorID == null && (object)value != null || ((object)value != null && !_operatorID.Equals(value)) || ((object)value == null && (object)_operatorID != null))
				{
					_operatorID = value;
					OnPropertyChanged("OperatorID");
					_items = null;
				}
			}
		}

		public virtual int SequenceNumber
		{
			get { return _sequenceNumber; }
			set
			{
				if ((object)_sequenceNumber == null && (object)value != null || ((object)value != null && !_sequenceNumber.Equals(value)) || ((object)value == null && (object)_sequenceNumber != null))
				{
					_sequenceNumber = value;
					OnPropertyChanged("SequenceNumber");
					_items = null;
				}
			}
		}


		public EndShift()
		{
		}


		/// <summary>
		/// Sets the fields without passing through the setters, so no notifications are raised.
		/// </summary>
		public EndShift(short site, DateTime date, DateTime time, int pOSId, short shift, short operatorID, int sequenceNumber)
			:
			this()
		{
			_site = site;
			_date = date;
			_time = time;
			_pOSId = pOSId;
			_shift = shift;
			_operatorID = operatorID;
			_sequenceNumber = sequenceNumber;
		}

		/// <summary>
		/// Reads the reader's current row without calling Read; the reader must already be on a
		/// row.
		/// </summary>
		public EndShift(IDataReader reader, Boolean closeAfterRead)
			:
			this()
		{
			_site = reader.TryGetValueFromReader<short>("Site", short.MinValue);
			_date = reader.TryGetValueFromReader<DateTime>("Date", MxConstants.DATETIME_NULL);
			_time = reader.TryGetValueFromReader<DateTime>("Time", MxConstants.DATETIME_NULL);
			_pOSId = reader.TryGetValueFromReader<int>("POSId", int.MinValue);
			_shift = reader.TryGetValueFromReader<short>("Shift", short.MinValue);
			_operatorID = reader.TryGetValueFromReader<short>("OperatorID", short.MinValue);
			_sequenceNumber = reader.TryGetValueFromReader<int>("SequenceNumber", int.MinValue);
			// Close only when this is the last row needed; pass false to keep iterating.
			if (closeAfterRead)
			{
				reader.Close();
			}
		}

		/// <summary>
		/// Convenience form that closes the reader after one row.
		/// </summary>
		public EndShift(IDataReader reader)
			:
			this(reader, true)
		{
		}

		/// <summary>
		/// Uses the same key names and sentinel defaults as the reader constructor.
		/// </summary>
		public EndShift(IDictionary dictionary)
			:
			this()
		{
			_site = dictionary.TryGetValueFromDictionary<short>("Site", short.MinValue);
			_date = dictionary.TryGetValueFromDictionary<DateTime>("Date", MxConstants.DATETIME_NULL);
			_time = dictionary.TryGetValueFromDictionary<DateTime>("Time", MxConstants.DATETIME_NULL);
			_pOSId = dictionary.TryGetValueFromDictionary<int>("POSId", int.MinValue);
			_shift = dictionary.TryGetValueFromDictionary<short>("Shift", short.MinValue);
			_operatorID = dictionary.TryGetValueFromDictionary<short>("OperatorID", short.MinValue);
			_sequenceNumber = dictionary.TryGetValueFromDictionary<int>("SequenceNumber", int.MinValue);
		}

		/// <summary>
		/// Excluded from XML output because it is derived from the properties.
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				// Rebuilt only after construction or after a setter has cleared it; the entries
				// are added in the same order PropertyInformation uses.
				if (_items == null)
				{
					_items = new Dictionary<string, object>();
					_items.Add("Site", _site);
					_items.Add("Date", _date);
					_items.Add("Time", _time);
					_items.Add("POSId", _pOSId);
					_items.Add("Shift", _shift);
					_items.Add("OperatorID", _operatorID);
					_items.Add("SequenceNumber", _sequenceNumber);
				}
			
				return _items;
			}
		}

		public static EndShift Empty
		{
			get
			{
				// Created on first access and reused afterwards; every caller receives this same
				// object.
				if (_empty == null)
				{
					_empty = new EndShift();
 					// Sets through the properties, so the sentinels raise change notifications on
 					// the fresh instance.
 					_empty.Site = short.MinValue;
 					_empty.Date = MxConstants.DATETIME_NULL;
 					_empty.Time = MxConstants.DATETIME_NULL;
 					_empty.POSId = int.MinValue;
 					_empty.Shift = short.MinValue;
 					_empty.OperatorID = short.MinValue;
 					_empty.SequenceNumber = int.MinValue;
				}
				return _empty;
			}
		}

		/// <summary>
		/// A property name missing from the class makes GetProperty return null, and that null is
		/// added to the collection.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			PropertyInfoCollection piCol = new PropertyInfoCollection();
			Type classType = typeof(EndShift);
			piCol.Add(classType.GetProperty("Site"));
			piCol.Add(classType.GetProperty("Date"));
			piCol.Add(classType.GetProperty("Time"));
			piCol.Add(classType.GetProperty("POSId"));
			piCol.Add(classType.GetProperty("Shift"));
			piCol.Add(classType.GetProperty("OperatorID"));
			piCol.Add(classType.GetProperty("SequenceNumber"));
		
			return piCol;
		}
		
		/// <summary>
		/// Returns the same collection that PropertyInformation builds.
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			return PropertyInformation();
		}
	}
}
