/*
 * Holds one record of eight values (site, date, time, POS id, shift, operator, sequence number and
 * batch number) as an EntityBase entity that can be built from explicit values, from the current
 * row of a data reader or from a dictionary. Each property setter acts only when the value really
 * changes: it raises OnPropertyChanged and drops the cached Items dictionary, so the next read of
 * Items rebuilds it from the fields. Values the reader or dictionary cannot supply are filled with
 * MinValue or MxConstants.DATETIME_NULL sentinels. The shared Empty instance carries those same
 * sentinels. PropertyInformation lists the properties in the same order that Items uses.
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
	public class EndDay : EntityBase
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
		private long _batchNumber;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static EndDay _empty;
		/// <summary>
		/// Cached name-to-value snapshot of the fields; null means it must be rebuilt, and every
		/// setter sets it back to null after a change.
		/// </summary>
		private Dictionary<string, object> _items;

		/// <summary>
		/// Gets the full date and time
		/// </summary>
		public virtual DateTime FullDate
		{
			// Takes the day from Date and the clock time from Time, e.g. Date holding day D at
			// 08:00 and Time holding 14:30 on any day gives D at 14:30.
			get { return _date.Date + _time.TimeOfDay; }
		}


		public virtual short Site
		{
			get { return _site; }
			set
			{
				// A boxed short is never null, so this test comes down to the Equals comparison:
				// assigning the current value raises no notification and keeps the cache.
				if ((object)_site == null && (object)value != null || ((object)value != null && !_site.Equals(value)) || ((object)value == null && (object)_site != null))
				{
					_site = value;
					OnPropertyChanged("Site");
					// Clearing the cache after the change keeps Items from returning the old
					// value.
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
				// The whole DateTime is stored, but FullDate uses only its TimeOfDay part.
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

		public virtual long BatchNumber
		{
			get { return _batchNumber; }
			set
			{
				if ((object)_batchNumber == null && (object)value != null || ((object)value != null && !_batchNumber.Equals(value)) || ((object)value == null && (object)_batchNumber != null))
				{
					_batchNumber = value;
					OnPropertyChanged("BatchNumber");
					_items = null;
				}
			}
		}

		public EndDay()
		{
		}


		/// <summary>
		/// Assigns the fields directly, so no change notifications fire, and _items is still null
		/// until Items is first read.
		/// </summary>
		public EndDay(short site, DateTime date, DateTime time, int pOSId, short shift, short operatorID, int sequenceNumber, long batchNumber)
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
			_batchNumber = batchNumber;
		}

		/// <summary>
		/// Reads the row the reader is already positioned on; nothing here calls Read, so the
		/// caller must advance the reader first.
		/// </summary>
		public EndDay(IDataReader reader, Boolean closeAfterRead)
			:
			this()
		{
			// The fallback values are the same sentinels that Empty uses, which lets callers
			// compare a field against them.
			_site = reader.TryGetValueFromReader<short>("Site", short.MinValue);
			_date = reader.TryGetValueFromReader<DateTime>("Date", MxConstants.DATETIME_NULL);
			_time = reader.TryGetValueFromReader<DateTime>("Time", MxConstants.DATETIME_NULL);
			_pOSId = reader.TryGetValueFromReader<int>("POSId", int.MinValue);
			_shift = reader.TryGetValueFromReader<short>("Shift", short.MinValue);
			_operatorID = reader.TryGetValueFromReader<short>("OperatorID", short.MinValue);
			_sequenceNumber = reader.TryGetValueFromReader<int>("SequenceNumber", int.MinValue);
			_batchNumber = reader.TryGetValueFromReader<long>("BatchNumber", long.MinValue);
			// Once the reader is closed it can yield no further rows, so pass false when building
			// one object per row in a loop.
			if (closeAfterRead)
			{
				reader.Close();
			}
		}

		/// <summary>
		/// Closes the reader after the single row is read.
		/// </summary>
		public EndDay(IDataReader reader)
			:
			this(reader, true)
		{
		}

		/// <summary>
		/// The keys are the same names that Items writes.
		/// </summary>
		public EndDay(IDictionary dictionary)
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
			_batchNumber = dictionary.TryGetValueFromDictionary<long>("BatchNumber", long.MinValue);
		}

		/// <summary>
		/// Kept out of XML serialization because it only mirrors the serialized properties.
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				// Built on first read after construction or after any property change. The values
				// are boxed copies taken at that moment.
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
					_items.Add("BatchNumber", _batchNumber);
				}
			
				return _items;
			}
		}

		/// <summary>
		/// The one shared instance is created on first access, and later calls return that same
		/// object, so any change made to it is seen by every caller.
		/// </summary>
		public static EndDay Empty
		{
			get
			{
				if (_empty == null)
				{
					_empty = new EndDay();
 					// Goes through the setters, so each differing sentinel raises
 					// OnPropertyChanged on the new instance.
 					_empty.Site = short.MinValue;
 					_empty.Date = MxConstants.DATETIME_NULL;
 					_empty.Time = MxConstants.DATETIME_NULL;
 					_empty.POSId = int.MinValue;
 					_empty.Shift = short.MinValue;
 					_empty.OperatorID = short.MinValue;
 					_empty.SequenceNumber = int.MinValue;
 					_empty.BatchNumber = long.MinValue;
				}
				return _empty;
			}
		}

		/// <summary>
		/// Type.GetProperty returns null for a name it cannot find, so renaming a property without
		/// updating its string here adds a null entry.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			PropertyInfoCollection piCol = new PropertyInfoCollection();
			Type classType = typeof(EndDay);
			piCol.Add(classType.GetProperty("Site"));
			piCol.Add(classType.GetProperty("Date"));
			piCol.Add(classType.GetProperty("Time"));
			piCol.Add(classType.GetProperty("POSId"));
			piCol.Add(classType.GetProperty("Shift"));
			piCol.Add(classType.GetProperty("OperatorID"));
			piCol.Add(classType.GetProperty("SequenceNumber"));
			piCol.Add(classType.GetProperty("BatchNumber"));
		
			return piCol;
		}
		
		/// <summary>
		/// Returns the same list as PropertyInformation.
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			return PropertyInformation();
		}
	}
}
