/*
 * Holds one pay-in record of thirteen fields (site, date, time, POS, shift, operator, sequence,
 * code, amount, description, docket, real operator and ABN). It can be built from an argument
 * list, from the current row of an IDataReader, or from an IDictionary, and the last two look up
 * the same column names. Each property setter writes its field only when the new value differs. It
 * then raises OnPropertyChanged and drops the cached Items dictionary, so the next read of Items
 * rebuilds it from the fields. Items, the dictionary constructor and PropertyInformation all use
 * the same thirteen names in the same order, which lets a dictionary taken from Items be fed back
 * into the dictionary constructor. Empty supplies one shared instance that holds the same fallback
 * values the reader and dictionary constructors pass for each column.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using Brinofen.Configuration;
using RENVATEC.Utilities;
using System.ComponentModel;


namespace Brinofen.POS.Breeze.BusinessObjects
{
    #region Partial Class
    #region Usings
    
    using System.Collections.Generic;
		using System.Data;
		using System.Xml.Serialization;
    
    #endregion
   /// <summary>
   /// Each instance keeps its own lazily built Items cache next to the thirteen data fields, while
   /// the static Empty instance is shared by the whole type.
   /// </summary>
   [Serializable()]
    public class PayIn : EntityBase
    {
        #region Private Fields
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Int16 _site;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.DateTime _date;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.DateTime _time;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Int32 _pOSId;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Int16 _shift;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Int16 _operatorID;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Int32 _sequenceNumber;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Int16 _code;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Decimal _amount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.String _description = null;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Int16 _docket;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.Int16 _realOperator;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private System.String _aBN = null;
        [DebuggerBrowsable(DebuggerBrowsableState.Never),NonSerialized]
        private static PayIn _empty;
        /// <summary>
        /// Lazy cache behind Items. It is null after construction and after any setter that changes
        /// a value; constructors write fields directly and never build it.
        /// </summary>
        private Dictionary<string, object> _items;
        #endregion
        #region Constructors
        public PayIn()
        {
        }
        /// <summary>
        /// Assigns each argument straight to its field, bypassing the setters, so no change
        /// notification fires and Items is built only on its first read.
        /// </summary>
        public PayIn(System.Int16 site, System.DateTime date, System.DateTime time, System.Int32 pOSId, System.Int16 shift, System.Int16 operatorID, System.Int32 sequenceNumber, System.Int16 code, System.Decimal amount, System.String description, System.Int16 docket, System.Int16 realOperator, System.String aBN):this()
        {
            this._site = site;
            this._date = date;
            this._time = time;
            this._pOSId = pOSId;
            this._shift = shift;
            this._operatorID = operatorID;
            this._sequenceNumber = sequenceNumber;
            this._code = code;
            this._amount = amount;
            this._description = description;
            this._docket = docket;
            this._realOperator = realOperator;
            this._aBN = aBN;
        }
        public PayIn(IDataReader reader, bool closeAfterRead):this()
        {
            // The constructor never calls Read, so values come from whatever row the reader is
            // positioned on. Each third argument is the fallback handed to DataHelper for that
            // column, and every one matches the value Empty assigns, e.g. decimal.MinValue for
            // Amount.
            this._site = DataHelper.TryGetValueFromReader<short>(reader, "Site", short.MinValue);
            this._date = DataHelper.TryGetValueFromReader<DateTime>(reader, "Date", MxConstants.DATETIME_NULL);
            this._time = DataHelper.TryGetValueFromReader<DateTime>(reader, "Time", MxConstants.DATETIME_NULL);
            this._pOSId = DataHelper.TryGetValueFromReader<int>(reader, "POSId", int.MinValue);
            this._shift = DataHelper.TryGetValueFromReader<short>(reader, "Shift", short.MinValue);
            this._operatorID = DataHelper.TryGetValueFromReader<short>(reader, "OperatorID", short.MinValue);
            this._sequenceNumber = DataHelper.TryGetValueFromReader<int>(reader, "SequenceNumber", int.MinValue);
            this._code = DataHelper.TryGetValueFromReader<short>(reader, "Code", short.MinValue);
            this._amount = DataHelper.TryGetValueFromReader<decimal>(reader, "Amount", decimal.MinValue);
            this._description = DataHelper.TryGetValueFromReader<string>(reader, "Description", null);
            this._docket = DataHelper.TryGetValueFromReader<short>(reader, "Docket", short.MinValue);
            this._realOperator = DataHelper.TryGetValueFromReader<short>(reader, "RealOperator", short.MinValue);
            this._aBN = DataHelper.TryGetValueFromReader<string>(reader, "ABN", null);
            // Once closed, the reader cannot supply further rows, so a caller looping over many
            // rows must pass false and close it itself.
            if (closeAfterRead)
            {
                reader.Close();
            }
        }
        /// <summary>
        /// Closes the reader after the one row is copied; use the two-argument overload to keep it
        /// open.
        /// </summary>
        public PayIn(IDataReader reader):this(reader, true)
        {
        }
        /// <summary>
        /// The keys here are exactly the keys Items produces, and Dictionary&lt;string, object&gt;
        /// implements IDictionary, so passing another instance's Items builds an equal copy.
        /// </summary>
        public PayIn(IDictionary dictionary):this()
        {
            this._site = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Site", short.MinValue);
            this._date = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "Date", MxConstants.DATETIME_NULL);
            this._time = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "Time", MxConstants.DATETIME_NULL);
            this._pOSId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "POSId", int.MinValue);
            this._shift = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Shift", short.MinValue);
            this._operatorID = DataHelper.TryGetValueFromDictionary<short>(dictionary, "OperatorID", short.MinValue);
            this._sequenceNumber = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SequenceNumber", int.MinValue);
            this._code = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Code", short.MinValue);
            this._amount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Amount", decimal.MinValue);
            this._description = DataHelper.TryGetValueFromDictionary<string>(dictionary, "Description", null);
            this._docket = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Docket", short.MinValue);
            this._realOperator = DataHelper.TryGetValueFromDictionary<short>(dictionary, "RealOperator", short.MinValue);
            this._aBN = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ABN", null);
        }
        #endregion

        #region Instance Properties

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Built only on demand and rebuilt after any setter clears it, so repeated reads
                // without changes return the same dictionary object.
                if (_items == null)
                {
                    // Value-typed fields are boxed into the entries, so editing the returned
                    // dictionary changes no field, and a caller still holding an older dictionary
                    // keeps the older values.
                    _items = new Dictionary<string, object>();
                    _items.Add("Site", this._site);
                    _items.Add("Date", this._date);
                    _items.Add("Time", this._time);
                    _items.Add("POSId", this._pOSId);
                    _items.Add("Shift", this._shift);
                    _items.Add("OperatorID", this._operatorID);
                    _items.Add("SequenceNumber", this._sequenceNumber);
                    _items.Add("Code", this._code);
                    _items.Add("Amount", this._amount);
                    _items.Add("Description", this._description);
                    _items.Add("Docket", this._docket);
                    _items.Add("RealOperator", this._realOperator);
                    _items.Add("ABN", this._aBN);
                }
                return _items;
            }
        }
		
		/// <summary>
		/// Construct a date in full DateTime format from the separate date and time portions.
		/// </summary>
        public virtual DateTime FullDate
		{
            get {
                    // Takes the calendar day from Date and the time of day from Time and ignores
                    // the other part of each. For example, a Date whose time part is 09:00 and a
                    // Time of 14:30:15 on any day give Date's day at 14:30:15.
                    return _date.Date + _time.TimeOfDay;
                }
        }

        public virtual System.Int16 Site
        {
            get
            {
                return _site;
            }
            set
            {
                // Boxing a short never yields null, so every null test here is false and the
                // condition reduces to !_site.Equals(value). For example, with _site 3, setting 3
                // writes nothing and raises nothing, while setting 4 stores it, notifies "Site"
                // and clears _items. The other value-typed setters follow the same rule.
                if ((object)_site == null && (object)value != null || ((object)value != null && !_site.Equals(value) || (object)value == null && (object)_site != null))
                {
                    _site = value;
                    OnPropertyChanged("Site");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// The business date the pay-in detail was created.
        /// </summary>
        public virtual System.DateTime Date
        {
            get
            {
                return _date;
            }
            set
            {
                // DateTime.Equals compares ticks only, so a value that differs from the current
                // one only in Kind counts as unchanged and raises no notification.
                if ((object)_date == null && (object)value != null || ((object)value != null && !_date.Equals(value) || (object)value == null && (object)_date != null))
                {
                    _date = value;
                    OnPropertyChanged("Date");
                    _items = null;
                }
            }
        }
        /// <summary>
        /// The time the pay-in detail was created.
        /// </summary>
        public virtual System.DateTime Time
        {
            get
            {
                return _time;
            }
            set
            {
                if ((object)_time == null && (object)value != null || ((object)value != null && !_time.Equals(value) || (object)value == null && (object)_time != null))
                {
                    _time = value;
                    OnPropertyChanged("Time");
                    _items = null;
                }
            }
        }
        public virtual System.Int32 POSId
        {
            get
            {
                return _pOSId;
            }
            set
            {
                // Same reduction to an Equals test as Site, here on an int.
                if ((object)_pOSId == null && (object)value != null || ((object)value != null && !_pOSId.Equals(value) || (object)value == null && (object)_pOSId != null))
                {
                    _pOSId = value;
                    OnPropertyChanged("POSId");
                    _items = null;
                }
            }
        }
        public virtual System.Int16 Shift
        {
            get
            {
                return _shift;
            }
            set
            {
                if ((object)_shift == null && (object)value != null || ((object)value != null && !_shift.Equals(value) || (object)value == null && (object)_shift != null))
                {
                    _shift = value;
                    OnPropertyChanged("Shift");
                    _items = null;
                }
            }
        }
        public virtual System.Int16 OperatorID
        {
            get
            {
                return _operatorID;
            }
            set
            {
                if ((object)_operatorID == null && (object)value != null || ((object)value != null && !_operatorID.Equals(value) || (object)value == null && (object)_operatorID != null))
                {
                    _operatorID = value;
                    OnPropertyChanged("OperatorID");
                    _items = null;
                }
            }
        }
        public virtual System.Int32 SequenceNumber
        {
            get
            {
                return _sequenceNumber;
            }
            set
            {
                if ((object)_sequenceNumber == null && (object)value != null || ((object)value != null && !_sequenceNumber.Equals(value) || (object)value == null && (object)_sequenceNumber != null))
                {
                    _sequenceNumber = value;
                    OnPropertyChanged("SequenceNumber");
                    _items = null;
                }
            }
        }
        public virtual System.Int16 Code
        {
            get
            {
                return _code;
            }
            set
            {
                if ((object)_code == null && (object)value != null || ((object)value != null && !_code.Equals(value) || (object)value == null && (object)_code != null))
                {
                    _code = value;
                    OnPropertyChanged("Code");
                    _items = null;
                }
            }
        }
        public virtual System.Decimal Amount
        {
            get
            {
                return _amount;
            }
            set
            {
                // decimal.Equals compares numeric value, not scale, so changing 1.0 to 1.00 counts
                // as unchanged and neither notifies nor clears _items.
                if ((object)_amount == null && (object)value != null || ((object)value != null && !_amount.Equals(value) || (object)value == null && (object)_amount != null))
                {
                    _amount = value;
                    OnPropertyChanged("Amount");
                    _items = null;
                }
            }
        }
        public virtual System.String Description
        {
            get
            {
                return _description;
            }
            set
            {
                // The first clause handles a null current value before _description.Equals can
                // run, so Equals is only called on a non-null field, and null to null counts as
                // unchanged. The comparison is ordinal and case-sensitive, so "a" to "A" is a
                // change.
                if (_description == null && value != null || (value != null && !_description.Equals(value) || value == null && _description != null))
                {
                    _description = value;
                    OnPropertyChanged("Description");
                    _items = null;
                }
            }
        }
        public virtual System.Int16 Docket
        {
            get
            {
                return _docket;
            }
            set
            {
                if ((object)_docket == null && (object)value != null || ((object)value != null && !_docket.Equals(value) || (object)value == null && (object)_docket != null))
                {
                    _docket = value;
                    OnPropertyChanged("Docket");
                    _items = null;
                }
            }
        }
        public virtual System.Int16 RealOperator
        {
            get
            {
                return _realOperator;
            }
            set
            {
                if ((object)_realOperator == null && (object)value != null || ((object)value != null && !_realOperator.Equals(value) || (object)value == null && (object)_realOperator != null))
                {
                    _realOperator = value;
                    OnPropertyChanged("RealOperator");
                    _items = null;
                }
            }
        }
        public virtual System.String ABN
        {
            get
            {
                return _aBN;
            }
            set
            {
                // Same null handling and ordinal comparison as Description.
                if (_aBN == null && value != null || (value != null && !_aBN.Equals(value) || value == null && _aBN != null))
                {
                    _aBN = value;
                    OnPropertyChanged("ABN");
                    _items = null;
                }
            }
        }
        #endregion

        #region Class properties
        public static PayIn Empty
        {
            get {
                // Both operands are typed as EntityBase, so whatever equality operator EntityBase
                // declares is the one that decides whether the sentinel already exists.
                if ((EntityBase)_empty == (EntityBase)null)
                {
                    // The same object is returned on every later call, so a change made through
                    // Empty is seen by every caller that reads it afterwards.
                    _empty = new PayIn();
                    // Each value goes through its property setter. Description and ABN are already
                    // null, so those two assignments register no change and raise no notification.
                    _empty.Site = short.MinValue;
                    _empty.Date = MxConstants.DATETIME_NULL;
                    _empty.Time = MxConstants.DATETIME_NULL;
                    _empty.POSId = int.MinValue;
                    _empty.Shift = short.MinValue;
                    _empty.OperatorID = short.MinValue;
                    _empty.SequenceNumber = int.MinValue;
                    _empty.Code = short.MinValue;
                    _empty.Amount = decimal.MinValue;
                    _empty.Description = null;
                    _empty.Docket = short.MinValue;
                    _empty.RealOperator = short.MinValue;
                    _empty.ABN = null;
                }
                return _empty;
            }
        }
        #endregion
		
		/// <summary>
		/// Looks each property up by name through reflection in the same order as Items, so
		/// renaming a property without updating its string here adds a null entry instead of
		/// failing at compile time.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection pic = new PropertyInfoCollection();
            
            Type thisType = typeof(PayIn);
            pic.Add(thisType.GetProperty("Site"));
            pic.Add(thisType.GetProperty("Date"));
            pic.Add(thisType.GetProperty("Time"));
            pic.Add(thisType.GetProperty("POSId"));
            pic.Add(thisType.GetProperty("Shift"));
            pic.Add(thisType.GetProperty("OperatorID"));
            pic.Add(thisType.GetProperty("SequenceNumber"));
            pic.Add(thisType.GetProperty("Code"));
            pic.Add(thisType.GetProperty("Amount"));
            pic.Add(thisType.GetProperty("Description"));
            pic.Add(thisType.GetProperty("Docket"));
            pic.Add(thisType.GetProperty("RealOperator"));
            pic.Add(thisType.GetProperty("ABN"));

            return pic;
        }
		
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            // Returns the same list as PropertyInformation, since the reader constructor reads
            // exactly the thirteen columns that match those properties.
            return PayIn.PropertyInformation();
        }
    }
    #endregion
}
