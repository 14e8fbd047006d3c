/*
 * Holds one fuel delivery row as an entity. A row carries site, POS, shift and operator
 * identifiers, four slots of tank, compartment, fuel, cost and quantity, and invoice, docket,
 * supplier and tax details. Instances are filled from an IDataReader row, an IDictionary or a full
 * argument list, and each field gets its own default from DataHelper, such as Int32.MinValue,
 * Decimal.MinValue, MxConstants.DATETIME_NULL or null. Every property setter stores a changed
 * value, raises OnPropertyChanged from EntityBase and drops the cached Items dictionary, so the
 * next Items read rebuilds it from the fields. Empty hands out one shared instance holding the
 * same defaults, and PropertyInformation lists the properties by reflection in the same order as
 * the Items keys.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Reflection;
using System.Xml.Serialization;
using Brinofen.Common.Domain;
using Brinofen.Common.Data;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze.BusinessObjects
{
	/// <summary>
	/// Table: FuelDelivery
	/// </summary>
	[Serializable]
	public class FuelDelivery : EntityBase
	{
		#region members

		/// <summary>
		/// Each backing field carries this attribute, which hides it from debugger variable
		/// windows, so values are inspected through the public properties instead.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _site;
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
		private short _tank1;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _comp1;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _fuel1;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _cost1;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private float? _qty1;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _tank2;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _comp2;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _fuel2;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _cost2;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private float? _qty2;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _tank3;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _comp3;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _fuel3;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _cost3;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private float? _qty3;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _tank4;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _comp4;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _fuel4;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _cost4;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private float? _qty4;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _invoiceNum;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _docketNum;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _docketDate;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _supplier;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _taxCode;

		/// <summary>
		/// Backing store for the Empty property; it stays null until Empty is first read.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static FuelDelivery _empty;

		/// <summary>
		/// Cache built by the Items getter. Every setter sets it back to null, so the next Items
		/// read reflects the new value. Constructors write fields directly and leave it at its
		/// initial null.
		/// </summary>
		private Dictionary<string, object> _items;

		#endregion members
		#region properties

		/// <summary>
		/// Gets date plus time.
		/// </summary>
		public virtual DateTime FullDate
		{
			// Takes the calendar day from Date and the time of day from Time, discarding Date's
			// own clock time and Time's own day. For example, a Date at 23:15 on one day and a
			// Time of 06:40 on another day give 06:40 on Date's day. The result keeps Date's
			// DateTimeKind.
			get
			{
				return _date.Date + _time.TimeOfDay;
			}
		}

		/// <summary>
		/// Gets or sets Site.
		/// </summary>
		public virtual int Site
		{
			get { return _site; }
			set
			{
				// An int can never be null, so the null tests are always false and the condition
				// reduces to !_site.Equals(value). Assigning the current value stores nothing,
				// raises no event and keeps the Items cache; the other int, short, DateTime and
				// decimal setters behave the same way.
				if ((_site == null && value != null) || (value != null && !_site.Equals(value)) || (value == null && _site != null))
				{
					// The field is assigned before OnPropertyChanged so that anything reading Site
					// while handling the change sees the new value.
					_site = value;
					OnPropertyChanged("Site");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Date.
		/// </summary>
		public virtual DateTime Date
		{
			get { return _date; }
			set
			{
				// DateTime.Equals compares ticks only, so assigning the same instant with a
				// different DateTimeKind counts as no change and the stored Kind is kept.
				if ((_date == null && value != null) || (value != null && !_date.Equals(value)) || (value == null && _date != null))
				{
					_date = value;
					OnPropertyChanged("Date");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Time.
		/// </summary>
		public virtual DateTime Time
		{
			get { return _time; }
			set
			{
				// Only the time-of-day part of Time feeds FullDate, but here the full value, day
				// included, is compared and stored.
				if ((_time == null && value != null) || (value != null && !_time.Equals(value)) || (value == null && _time != null))
				{
					_time = value;
					OnPropertyChanged("Time");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets POSId.
		/// </summary>
		public virtual int POSId
		{
			get { return _pOSId; }
			set
			{
				if ((_pOSId == null && value != null) || (value != null && !_pOSId.Equals(value)) || (value == null && _pOSId != null))
				{
					_pOSId = value;
					OnPropertyChanged("POSId");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Shift.
		/// </summary>
		public virtual short Shift
		{
			get { return _shift; }
			set
			{
				// Shift and OperatorID are short, so the loaders and Empty give them
				// Int16.MinValue rather than Int32.MinValue.
				if ((_shift == null && value != null) || (value != null && !_shift.Equals(value)) || (value == null && _shift != null))
				{
					_shift = value;
					OnPropertyChanged("Shift");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets OperatorID.
		/// </summary>
		public virtual short OperatorID
		{
			get { return _operatorID; }
			set
			{
				if ((_operatorID == null && value != null) || (value != null && !_operatorID.Equals(value)) || (value == null && _operatorID != null))
				{
					_operatorID = value;
					OnPropertyChanged("OperatorID");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets SequenceNumber.
		/// </summary>
		public virtual int SequenceNumber
		{
			get { return _sequenceNumber; }
			set
			{
				if ((_sequenceNumber == null && value != null) || (value != null && !_sequenceNumber.Equals(value)) || (value == null && _sequenceNumber != null))
				{
					_sequenceNumber = value;
					OnPropertyChanged("SequenceNumber");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Tank1.
		/// </summary>
		public virtual short Tank1
		{
			// Tank1, Comp1, Fuel1, Cost1 and Qty1 form the first of four slots with identical
			// shapes; no code here ties the slots together or checks that a slot is filled
			// completely.
			get { return _tank1; }
			set
			{
				if ((_tank1 == null && value != null) || (value != null && !_tank1.Equals(value)) || (value == null && _tank1 != null))
				{
					_tank1 = value;
					OnPropertyChanged("Tank1");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Comp1.
		/// </summary>
		public virtual short Comp1
		{
			get { return _comp1; }
			set
			{
				if ((_comp1 == null && value != null) || (value != null && !_comp1.Equals(value)) || (value == null && _comp1 != null))
				{
					_comp1 = value;
					OnPropertyChanged("Comp1");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Fuel1.
		/// </summary>
		public virtual string Fuel1
		{
			get { return _fuel1; }
			set
			{
				// For strings, the first clause catches a change from null to non-null before
				// _fuel1.Equals is reached, so the middle clause only runs when _fuel1 is
				// non-null. string.Equals is ordinal and case-sensitive, so changing only letter
				// case counts as a change.
				if ((_fuel1 == null && value != null) || (value != null && !_fuel1.Equals(value)) || (value == null && _fuel1 != null))
				{
					_fuel1 = value;
					OnPropertyChanged("Fuel1");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Cost1.
		/// </summary>
		public virtual decimal Cost1
		{
			get { return _cost1; }
			set
			{
				// decimal.Equals compares numeric value and ignores scale, so assigning 1.5m over
				// a stored 1.50m raises no event and leaves 1.50m in place, whose two decimals
				// then show when formatted.
				if ((_cost1 == null && value != null) || (value != null && !_cost1.Equals(value)) || (value == null && _cost1 != null))
				{
					_cost1 = value;
					OnPropertyChanged("Cost1");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Qty1.
		/// </summary>
		public virtual float? Qty1
		{
			get { return _qty1; }
			set
			{
				// Nullable floats are compared by HasValue first, then by value: null to 3 and 3
				// to null both count as changes, while null to null does not. Because NaN != NaN
				// is true, assigning NaN over a stored NaN raises the event every time.
				if ((!_qty1.HasValue && value.HasValue) || (_qty1.HasValue && (!value.HasValue || _qty1.Value != value.GetValueOrDefault())))
				{
					_qty1 = value;
					OnPropertyChanged("Qty1");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Tank2.
		/// </summary>
		public virtual short Tank2
		{
			get { return _tank2; }
			set
			{
				if ((_tank2 == null && value != null) || (value != null && !_tank2.Equals(value)) || (value == null && _tank2 != null))
				{
					_tank2 = value;
					OnPropertyChanged("Tank2");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Comp2.
		/// </summary>
		public virtual short Comp2
		{
			get { return _comp2; }
			set
			{
				if ((_comp2 == null && value != null) || (value != null && !_comp2.Equals(value)) || (value == null && _comp2 != null))
				{
					_comp2 = value;
					OnPropertyChanged("Comp2");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Fuel2.
		/// </summary>
		public virtual string Fuel2
		{
			get { return _fuel2; }
			set
			{
				if ((_fuel2 == null && value != null) || (value != null && !_fuel2.Equals(value)) || (value == null && _fuel2 != null))
				{
					_fuel2 = value;
					OnPropertyChanged("Fuel2");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Cost2.
		/// </summary>
		public virtual decimal Cost2
		{
			get { return _cost2; }
			set
			{
				if ((_cost2 == null && value != null) || (value != null && !_cost2.Equals(value)) || (value == null && _cost2 != null))
				{
					_cost2 = value;
					OnPropertyChanged("Cost2");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Qty2.
		/// </summary>
		public virtual float? Qty2
		{
			get { return _qty2; }
			set
			{
				if ((!_qty2.HasValue && value.HasValue) || (_qty2.HasValue && (!value.HasValue || _qty2.Value != value.GetValueOrDefault())))
				{
					_qty2 = value;
					OnPropertyChanged("Qty2");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Tank3.
		/// </summary>
		public virtual short Tank3
		{
			get { return _tank3; }
			set
			{
				if ((_tank3 == null && value != null) || (value != null && !_tank3.Equals(value)) || (value == null && _tank3 != null))
				{
					_tank3 = value;
					OnPropertyChanged("Tank3");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Comp3.
		/// </summary>
		public virtual short Comp3
		{
			get { return _comp3; }
			set
			{
				if ((_comp3 == null && value != null) || (value != null && !_comp3.Equals(value)) || (value == null && _comp3 != null))
				{
					_comp3 = value;
					OnPropertyChanged("Comp3");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Fuel3.
		/// </summary>
		public virtual string Fuel3
		{
			get { return _fuel3; }
			set
			{
				if ((_fuel3 == null && value != null) || (value != null && !_fuel3.Equals(value)) || (value == null && _fuel3 != null))
				{
					_fuel3 = value;
					OnPropertyChanged("Fuel3");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Cost3.
		/// </summary>
		public virtual decimal Cost3
		{
			get { return _cost3; }
			set
			{
				if ((_cost3 == null && value != null) || (value != null && !_cost3.Equals(value)) || (value == null && _cost3 != null))
				{
					_cost3 = value;
					OnPropertyChanged("Cost3");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Qty3.
		/// </summary>
		public virtual float? Qty3
		{
			get { return _qty3; }
			set
			{
				if ((!_qty3.HasValue && value.HasValue) || (_qty3.HasValue && (!value.HasValue || _qty3.Value != value.GetValueOrDefault())))
				{
					_qty3 = value;
					OnPropertyChanged("Qty3");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Tank4.
		/// </summary>
		public virtual short Tank4
		{
			get { return _tank4; }
			set
			{
				if ((_tank4 == null && value != null) || (value != null && !_tank4.Equals(value)) || (value == null && _tank4 != null))
				{
					_tank4 = value;
					OnPropertyChanged("Tank4");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Comp4.
		/// </summary>
		public virtual short Comp4
		{
			get { return _comp4; }
			set
			{
				if ((_comp4 == null && value != null) || (value != null && !_comp4.Equals(value)) || (value == null && _comp4 != null))
				{
					_comp4 = value;
					OnPropertyChanged("Comp4");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Fuel4.
		/// </summary>
		public virtual string Fuel4
		{
			get { return _fuel4; }
			set
			{
				if ((_fuel4 == null && value != null) || (value != null && !_fuel4.Equals(value)) || (value == null && _fuel4 != null))
				{
					_fuel4 = value;
					OnPropertyChanged("Fuel4");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Cost4.
		/// </summary>
		public virtual decimal Cost4
		{
			get { return _cost4; }
			set
			{
				if ((_cost4 == null && value != null) || (value != null && !_cost4.Equals(value)) || (value == null && _cost4 != null))
				{
					_cost4 = value;
					OnPropertyChanged("Cost4");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Qty4.
		/// </summary>
		public virtual float? Qty4
		{
			get { return _qty4; }
			set
			{
				if ((!_qty4.HasValue && value.HasValue) || (_qty4.HasValue && (!value.HasValue || _qty4.Value != value.GetValueOrDefault())))
				{
					_qty4 = value;
					OnPropertyChanged("Qty4");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets InvoiceNum.
		/// </summary>
		public virtual string InvoiceNum
		{
			get { return _invoiceNum; }
			set
			{
				// InvoiceNum, DocketNum, Supplier and TaxCode use the same ordinal string test as
				// Fuel1, so a null and a non-null value always count as different.
				if ((_invoiceNum == null && value != null) || (value != null && !_invoiceNum.Equals(value)) || (value == null && _invoiceNum != null))
				{
					_invoiceNum = value;
					OnPropertyChanged("InvoiceNum");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets DocketNum.
		/// </summary>
		public virtual string DocketNum
		{
			get { return _docketNum; }
			set
			{
				if ((_docketNum == null && value != null) || (value != null && !_docketNum.Equals(value)) || (value == null && _docketNum != null))
				{
					_docketNum = value;
					OnPropertyChanged("DocketNum");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets DocketDate.
		/// </summary>
		public virtual DateTime DocketDate
		{
			get { return _docketDate; }
			set
			{
				// The setter does no range check, so MxConstants.DATETIME_NULL or any other
				// DateTime is stored like an ordinary value.
				if ((_docketDate == null && value != null) || (value != null && !_docketDate.Equals(value)) || (value == null && _docketDate != null))
				{
					_docketDate = value;
					OnPropertyChanged("DocketDate");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets Supplier.
		/// </summary>
		public virtual string Supplier
		{
			get { return _supplier; }
			set
			{
				if ((_supplier == null && value != null) || (value != null && !_supplier.Equals(value)) || (value == null && _supplier != null))
				{
					_supplier = value;
					OnPropertyChanged("Supplier");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Gets or sets TaxCode.
		/// </summary>
		public virtual string TaxCode
		{
			get { return _taxCode; }
			set
			{
				if ((_taxCode == null && value != null) || (value != null && !_taxCode.Equals(value)) || (value == null && _taxCode != null))
				{
					_taxCode = value;
					OnPropertyChanged("TaxCode");
					_items = null;
				}
			}
		}

		#endregion properties
        #region constructors

		/// <summary>
		/// Initializes a new instance of the FuelDelivery class.
		/// </summary>
		public FuelDelivery()
			: base()
		{
		}

		/// <summary>
		/// Initializes a new instance of the FuelDelivery class.
		/// </summary>
		public FuelDelivery(
			int site,
			DateTime date,
			DateTime time,
			int pOSId,
			short shift,
			short operatorID,
			int sequenceNumber,
			short tank1,
			short comp1,
			string fuel1,
			decimal cost1,
			float? qty1,
			short tank2,
			short comp2,
			string fuel2,
			decimal cost2,
			float? qty2,
			short tank3,
			short comp3,
			string fuel3,
			decimal cost3,
			float? qty3,
			short tank4,
			short comp4,
			string fuel4,
			decimal cost4,
			float? qty4,
			string invoiceNum,
			string docketNum,
			DateTime docketDate,
			string supplier,
			string taxCode)
			: this()
		{
			// Fields are written directly rather than through the setters, so construction raises
			// no property-changed events and leaves _items null until Items is first read.
			_site = site;
			_date = date;
			_time = time;
			_pOSId = pOSId;
			_shift = shift;
			_operatorID = operatorID;
			_sequenceNumber = sequenceNumber;
			_tank1 = tank1;
			_comp1 = comp1;
			_fuel1 = fuel1;
			_cost1 = cost1;
			_qty1 = qty1;
			_tank2 = tank2;
			_comp2 = comp2;
			_fuel2 = fuel2;
			_cost2 = cost2;
			_qty2 = qty2;
			_tank3 = tank3;
			_comp3 = comp3;
			_fuel3 = fuel3;
			_cost3 = cost3;
			_qty3 = qty3;
			_tank4 = tank4;
			_comp4 = comp4;
			_fuel4 = fuel4;
			_cost4 = cost4;
			_qty4 = qty4;
			_invoiceNum = invoiceNum;
			_docketNum = docketNum;
			_docketDate = docketDate;
			_supplier = supplier;
			_taxCode = taxCode;
		}

		/// <summary>
		/// Initializes a new instance of the FuelDelivery class.
		/// </summary>
		public FuelDelivery(IDataReader reader, bool closeAfterRead)
			: this()
		{
			// Each column is read by name from the reader as passed in, and nothing here advances
			// it, so the caller must have positioned it on the wanted row. The third argument is
			// the default passed for that field: Int32.MinValue, Int16.MinValue, Decimal.MinValue
			// or MxConstants.DATETIME_NULL for value types, and null for strings and quantities,
			// the same values Empty assigns.
			_site = DataHelper.TryGetValueFromReader<int>(reader, "Site", Int32.MinValue);
			// Date and Time come from separate columns; FullDate merges them when read.
			_date = DataHelper.TryGetValueFromReader<DateTime>(reader, "Date", MxConstants.DATETIME_NULL);
			_time = DataHelper.TryGetValueFromReader<DateTime>(reader, "Time", MxConstants.DATETIME_NULL);
			_pOSId = DataHelper.TryGetValueFromReader<int>(reader, "POSId", Int32.MinValue);
			_shift = DataHelper.TryGetValueFromReader<short>(reader, "Shift", Int16.MinValue);
			_operatorID = DataHelper.TryGetValueFromReader<short>(reader, "OperatorID", Int16.MinValue);
			_sequenceNumber = DataHelper.TryGetValueFromReader<int>(reader, "SequenceNumber", Int32.MinValue);
			_tank1 = DataHelper.TryGetValueFromReader<short>(reader, "Tank1", Int16.MinValue);
			_comp1 = DataHelper.TryGetValueFromReader<short>(reader, "Comp1", Int16.MinValue);
			_fuel1 = DataHelper.TryGetValueFromReader<string>(reader, "Fuel1", null);
			_cost1 = DataHelper.TryGetValueFromReader<decimal>(reader, "Cost1", Decimal.MinValue);
			// Qty columns are read as float? with a null default, so a quantity can be absent
			// instead of taking a numeric sentinel.
			_qty1 = DataHelper.TryGetValueFromReader<float?>(reader, "Qty1", null);
			_tank2 = DataHelper.TryGetValueFromReader<short>(reader, "Tank2", Int16.MinValue);
			_comp2 = DataHelper.TryGetValueFromReader<short>(reader, "Comp2", Int16.MinValue);
			_fuel2 = DataHelper.TryGetValueFromReader<string>(reader, "Fuel2", null);
			_cost2 = DataHelper.TryGetValueFromReader<decimal>(reader, "Cost2", Decimal.MinValue);
			_qty2 = DataHelper.TryGetValueFromReader<float?>(reader, "Qty2", null);
			_tank3 = DataHelper.TryGetValueFromReader<short>(reader, "Tank3", Int16.MinValue);
			_comp3 = DataHelper.TryGetValueFromReader<short>(reader, "Comp3", Int16.MinValue);
			_fuel3 = DataHelper.TryGetValueFromReader<string>(reader, "Fuel3", null);
			_cost3 = DataHelper.TryGetValueFromReader<decimal>(reader, "Cost3", Decimal.MinValue);
			_qty3 = DataHelper.TryGetValueFromReader<float?>(reader, "Qty3", null);
			_tank4 = DataHelper.TryGetValueFromReader<short>(reader, "Tank4", Int16.MinValue);
			_comp4 = DataHelper.TryGetValueFromReader<short>(reader, "Comp4", Int16.MinValue);
			_fuel4 = DataHelper.TryGetValueFromReader<string>(reader, "Fuel4", null);
			_cost4 = DataHelper.TryGetValueFromReader<decimal>(reader, "Cost4", Decimal.MinValue);
			_qty4 = DataHelper.TryGetValueFromReader<float?>(reader, "Qty4", null);
			_invoiceNum = DataHelper.TryGetValueFromReader<string>(reader, "InvoiceNum", null);
			_docketNum = DataHelper.TryGetValueFromReader<string>(reader, "DocketNum", null);
			_docketDate = DataHelper.TryGetValueFromReader<DateTime>(reader, "DocketDate", MxConstants.DATETIME_NULL);
			_supplier = DataHelper.TryGetValueFromReader<string>(reader, "Supplier", null);
			_taxCode = DataHelper.TryGetValueFromReader<string>(reader, "TaxCode", null);
			// Closing happens only after all columns are read. Passing false keeps the reader open
			// so the caller can go on to further rows, whereas the single-argument constructor
			// always closes it.
			if (closeAfterRead)
				reader.Close();
		}

		/// <summary>
		/// Initializes a new instance of the FuelDelivery class.
		/// </summary>
		public FuelDelivery(IDataReader reader)
			: this(reader, true)
		{
		}

		/// <summary>
		/// Initializes a new instance of the FuelDelivery class.
		/// </summary>
		public FuelDelivery(IDictionary dictionary)
			: this()
		{
			// Uses the same key names that Items produces and the same per-field defaults as the
			// reader constructor. The dictionary is only read here and isn't kept.
			_site = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Site", Int32.MinValue);
			_date = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "Date", MxConstants.DATETIME_NULL);
			_time = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "Time", MxConstants.DATETIME_NULL);
			_pOSId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "POSId", Int32.MinValue);
			_shift = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Shift", Int16.MinValue);
			_operatorID = DataHelper.TryGetValueFromDictionary<short>(dictionary, "OperatorID", Int16.MinValue);
			_sequenceNumber = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SequenceNumber", Int32.MinValue);
			_tank1 = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Tank1", Int16.MinValue);
			_comp1 = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Comp1", Int16.MinValue);
			_fuel1 = DataHelper.TryGetValueFromDictionary<string>(dictionary, "Fuel1", null);
			_cost1 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Cost1", Decimal.MinValue);
			_qty1 = DataHelper.TryGetValueFromDictionary<float?>(dictionary, "Qty1", null);
			_tank2 = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Tank2", Int16.MinValue);
			_comp2 = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Comp2", Int16.MinValue);
			_fuel2 = DataHelper.TryGetValueFromDictionary<string>(dictionary, "Fuel2", null);
			_cost2 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Cost2", Decimal.MinValue);
			_qty2 = DataHelper.TryGetValueFromDictionary<float?>(dictionary, "Qty2", null);
			_tank3 = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Tank3", Int16.MinValue);
			_comp3 = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Comp3", Int16.MinValue);
			_fuel3 = DataHelper.TryGetValueFromDictionary<string>(dictionary, "Fuel3", null);
			_cost3 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Cost3", Decimal.MinValue);
			_qty3 = DataHelper.TryGetValueFromDictionary<float?>(dictionary, "Qty3", null);
			_tank4 = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Tank4", Int16.MinValue);
			_comp4 = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Comp4", Int16.MinValue);
			_fuel4 = DataHelper.TryGetValueFromDictionary<string>(dictionary, "Fuel4", null);
			_cost4 = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Cost4", Decimal.MinValue);
			_qty4 = DataHelper.TryGetValueFromDictionary<float?>(dictionary, "Qty4", null);
			_invoiceNum = DataHelper.TryGetValueFromDictionary<string>(dictionary, "InvoiceNum", null);
			_docketNum = DataHelper.TryGetValueFromDictionary<string>(dictionary, "DocketNum", null);
			_docketDate = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "DocketDate", MxConstants.DATETIME_NULL);
			_supplier = DataHelper.TryGetValueFromDictionary<string>(dictionary, "Supplier", null);
			_taxCode = DataHelper.TryGetValueFromDictionary<string>(dictionary, "TaxCode", null);
		}

		#endregion constructors
		#region properties

		/// <summary>
		/// Gets a dictionary of the entity's properties and values.
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				// Built once on first read and reused until a setter clears _items. For example,
				// reading Items, setting Cost1 and reading Items again yields a new dictionary
				// with the new Cost1, while the first dictionary keeps the old value.
				if (_items == null)
				{
					_items = new Dictionary<string, object>();
					// Keys are the property names in declaration order, matching
					// PropertyInformation. Values are taken from the fields at build time, so
					// editing the returned dictionary changes no field but does stay in the cache
					// until the next setter call.
					_items.Add("Site", _site);
					_items.Add("Date", _date);
					_items.Add("Time", _time);
					_items.Add("POSId", _pOSId);
					_items.Add("Shift", _shift);
					_items.Add("OperatorID", _operatorID);
					_items.Add("SequenceNumber", _sequenceNumber);
					_items.Add("Tank1", _tank1);
					_items.Add("Comp1", _comp1);
					_items.Add("Fuel1", _fuel1);
					_items.Add("Cost1", _cost1);
					// A null quantity is added as a null entry rather than skipped, so the built
					// dictionary always has all 32 keys.
					_items.Add("Qty1", _qty1);
					_items.Add("Tank2", _tank2);
					_items.Add("Comp2", _comp2);
					_items.Add("Fuel2", _fuel2);
					_items.Add("Cost2", _cost2);
					_items.Add("Qty2", _qty2);
					_items.Add("Tank3", _tank3);
					_items.Add("Comp3", _comp3);
					_items.Add("Fuel3", _fuel3);
					_items.Add("Cost3", _cost3);
					_items.Add("Qty3", _qty3);
					_items.Add("Tank4", _tank4);
					_items.Add("Comp4", _comp4);
					_items.Add("Fuel4", _fuel4);
					_items.Add("Cost4", _cost4);
					_items.Add("Qty4", _qty4);
					_items.Add("InvoiceNum", _invoiceNum);
					_items.Add("DocketNum", _docketNum);
					_items.Add("DocketDate", _docketDate);
					_items.Add("Supplier", _supplier);
					_items.Add("TaxCode", _taxCode);
				}
				return _items;
			}
		}

		#endregion properties
		#region statics

		/// <summary>
		/// Gets an instance of the FuelDelivery class.
		/// </summary>
		public static FuelDelivery Empty
		{
			get
			{
				// Created on first read, after which the same instance is returned on every call,
				// so a change made through it is seen by every later caller.
				if (FuelDelivery._empty == null)
				{
					FuelDelivery._empty = new FuelDelivery();
					// Values go through the setters rather than the fields. A setter whose default
					// matches the fresh field, such as the null strings and quantities, raises no
					// event, while Site = Int32.MinValue differs from the fresh 0 and does.
					FuelDelivery._empty.Site = Int32.MinValue;
					FuelDelivery._empty.Date = MxConstants.DATETIME_NULL;
					FuelDelivery._empty.Time = MxConstants.DATETIME_NULL;
					FuelDelivery._empty.POSId = Int32.MinValue;
					FuelDelivery._empty.Shift = Int16.MinValue;
					FuelDelivery._empty.OperatorID = Int16.MinValue;
					FuelDelivery._empty.SequenceNumber = Int32.MinValue;
					FuelDelivery._empty.Tank1 = Int16.MinValue;
					FuelDelivery._empty.Comp1 = Int16.MinValue;
					FuelDelivery._empty.Fuel1 = null;
					FuelDelivery._empty.Cost1 = Decimal.MinValue;
					FuelDelivery._empty.Qty1 = null;
					FuelDelivery._empty.Tank2 = Int16.MinValue;
					FuelDelivery._empty.Comp2 = Int16.MinValue;
					FuelDelivery._empty.Fuel2 = null;
					FuelDelivery._empty.Cost2 = Decimal.MinValue;
					FuelDelivery._empty.Qty2 = null;
					FuelDelivery._empty.Tank3 = Int16.MinValue;
					FuelDelivery._empty.Comp3 = Int16.MinValue;
					FuelDelivery._empty.Fuel3 = null;
					FuelDelivery._empty.Cost3 = Decimal.MinValue;
					FuelDelivery._empty.Qty3 = null;
					FuelDelivery._empty.Tank4 = Int16.MinValue;
					FuelDelivery._empty.Comp4 = Int16.MinValue;
					FuelDelivery._empty.Fuel4 = null;
					FuelDelivery._empty.Cost4 = Decimal.MinValue;
					FuelDelivery._empty.Qty4 = null;
					FuelDelivery._empty.InvoiceNum = null;
					FuelDelivery._empty.DocketNum = null;
					FuelDelivery._empty.DocketDate = MxConstants.DATETIME_NULL;
					FuelDelivery._empty.Supplier = null;
					FuelDelivery._empty.TaxCode = null;
				}
				return FuelDelivery._empty;
			}
		}

		/// <summary>
		/// Get property information.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			// A new collection is built on every call, listing the 32 stored properties in the
			// Items key order; FullDate and Items are not listed. Type.GetProperty returns null
			// for a name it can't find, so renaming a property means updating its string here as
			// well.
			PropertyInfoCollection piColl = new PropertyInfoCollection();
			Type t = typeof(FuelDelivery);
			piColl.Add(t.GetProperty("Site"));
			piColl.Add(t.GetProperty("Date"));
			piColl.Add(t.GetProperty("Time"));
			piColl.Add(t.GetProperty("POSId"));
			piColl.Add(t.GetProperty("Shift"));
			piColl.Add(t.GetProperty("OperatorID"));
			piColl.Add(t.GetProperty("SequenceNumber"));
			piColl.Add(t.GetProperty("Tank1"));
			piColl.Add(t.GetProperty("Comp1"));
			piColl.Add(t.GetProperty("Fuel1"));
			piColl.Add(t.GetProperty("Cost1"));
			piColl.Add(t.GetProperty("Qty1"));
			piColl.Add(t.GetProperty("Tank2"));
			piColl.Add(t.GetProperty("Comp2"));
			piColl.Add(t.GetProperty("Fuel2"));
			piColl.Add(t.GetProperty("Cost2"));
			piColl.Add(t.GetProperty("Qty2"));
			piColl.Add(t.GetProperty("Tank3"));
			piColl.Add(t.GetProperty("Comp3"));
			piColl.Add(t.GetProperty("Fuel3"));
			piColl.Add(t.GetProperty("Cost3"));
			piColl.Add(t.GetProperty("Qty3"));
			piColl.Add(t.GetProperty("Tank4"));
			piColl.Add(t.GetProperty("Comp4"));
			piColl.Add(t.GetProperty("Fuel4"));
			piColl.Add(t.GetProperty("Cost4"));
			piColl.Add(t.GetProperty("Qty4"));
			piColl.Add(t.GetProperty("InvoiceNum"));
			piColl.Add(t.GetProperty("DocketNum"));
			piColl.Add(t.GetProperty("DocketDate"));
			piColl.Add(t.GetProperty("Supplier"));
			piColl.Add(t.GetProperty("TaxCode"));
			return piColl;
		}

		/// <summary>
		/// Get property information.
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			// Gives the same property list as PropertyInformation, freshly built on each call.
			return FuelDelivery.PropertyInformation();
		}

		#endregion statics
	}
}
