/*
 * Holds one pay-out record as an entity that raises property-change notifications. It has thirteen
 * stored fields, a combined timestamp and a dictionary view keyed by property name. Instances are
 * filled by the value constructor, or from a data reader or dictionary using the property names as
 * keys, with fallbacks of the type's MinValue, MxConstants.DATETIME_NULL or null. A setter raises
 * OnPropertyChanged and discards the cached Items dictionary only when the value actually changes,
 * so the next read of Items rebuilds it from the current fields. A shared Empty instance carries
 * the same fallback values, and PropertyInformation returns the properties through reflection in
 * the same order as Items.
 */
#pragma warning disable 1591


using System;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Reflection;
using System.Xml.Serialization;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;



namespace Brinofen.POS.Breeze.BusinessObjects
{
	[Serializable]
    public class PayOut : EntityBase
    {
        /// <summary>
        /// Backing field for PayOut.Site
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private short _site;
        /// <summary>
        /// Backing field for PayOut.Date
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _date;
        /// <summary>
        /// Backing field for PayOut.Time
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _time;
        /// <summary>
        /// Backing field for PayOut.POSId
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _pOSId;
        /// <summary>
        /// Backing field for PayOut.Shift
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private short _shift;
        /// <summary>
        /// Backing field for PayOut.OperatorID
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private short _operatorID;
        /// <summary>
        /// Backing field for PayOut.SequenceNumber
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _sequenceNumber;
        /// <summary>
        /// Backing field for PayOut.Code
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private short _code;
        /// <summary>
        /// Backing field for PayOut.Amount
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _amount;
        /// <summary>
        /// Backing field for PayOut.Description
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _description;
        /// <summary>
        /// Backing field for PayOut.Docket
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private short _docket;
        /// <summary>
        /// Backing field for PayOut.RealOperator
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private short _realOperator;
        /// <summary>
        /// Backing field for PayOut.ABN
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _aBN;
        
        /// <summary>
        /// Lazily built cache behind Items, where null means not yet built or out of date. Every
        /// setter resets it to null on a change, and the constructors write fields directly and
        /// leave it null, so the first read of Items after construction builds it.
        /// </summary>
        private Dictionary<string, object> _items;
        
        #region Derived Properties
        
        public virtual DateTime FullDate
		{
			get
			{
				// Uses only the calendar date from Date and only the time of day from Time. For
				// example, a Date holding 09:00 on one day and a Time holding 14:30 on another day
				// give the first day at 14:30, so a time on Date or a date on Time has no effect.
				return _date.Date + _time.TimeOfDay;
			}
		}
		
		#endregion
		
		/// <summary>
        /// This is the Site for the PayOut.
        /// </summary>
		public virtual short Site
        {
          	get { return _site; }   
          	set
          	{
          		// For a short value the Equals test decides the outcome, so assigning the current
          		// value again raises no event and keeps the cached Items.
          		if ( _site == null && value != null || value != null && !_site.Equals( value ) || value == null && _site != null)
				{
          			_site = value;
					OnPropertyChanged( "Site" );
					// The cache is cleared after the notification, so a handler that reads Items
					// while a cached dictionary exists still sees the old values; if no cache
					// existed, the handler's read builds one that is then discarded here.
					_items = null;
				}
			}
        }
		
		/// <summary>
        /// This is the Date for the PayOut.
        /// </summary>
		public virtual DateTime Date
        {
          	get { return _date; }   
          	set
          	{
          		if ( _date == null && value != null || value != null && !_date.Equals( value ) || value == null && _date != null)
				{
          			_date = value;
					OnPropertyChanged( "Date" );
					_items = null;
				}
			}
        }
		
		/// <summary>
        /// This is the Time for the PayOut.
        /// </summary>
		public virtual DateTime Time
        {
          	get { return _time; }   
          	set
          	{
          		if ( _time == null && value != null || value != null && !_time.Equals( value ) || value == null && _time != null)
				{
          			_time = value;
					OnPropertyChanged( "Time" );
					_items = null;
				}
			}
        }
		
		/// <summary>
        /// This is the POSId for the PayOut.
        /// </summary>
		public virtual int POSId
        {
          	get { return _pOSId; }   
          	set
          	{
          		if ( _pOSId == null && value != null || value != null && !_pOSId.Equals( value ) || value == null && _pOSId != null)
				{
          			_pOSId = value;
					OnPropertyChanged( "POSId" );
					_items = null;
				}
			}
        }
		
		/// <summary>
        /// This is the Shift for the PayOut.
        /// </summary>
		public virtual short Shift
        {
          	get { return _shift; }   
          	set
          	{
          		if ( _shift == null && value != null || value != null && !_shift.Equals( value ) || value == null && _shift != null)
				{
          			_shift = value;
					OnPropertyChanged( "Shift" );
					_items = null;
				}
			}
        }
		
		/// <summary>
        /// This is the OperatorID for the PayOut.
        /// </summary>
		public virtual short OperatorID
        {
          	get { return _operatorID; }   
          	set
          	{
          		if ( _operatorID == null && value != null || value != null && !_operatorID.Equals( value ) || value == null && _operatorID != null)
				{
          			_operatorID = value;
					OnPropertyChanged( "OperatorID" );
					_items = null;
				}
			}
        }
		
		/// <summary>
        /// This is the SequenceNumber for the PayOut.
        /// </summary>
		public virtual int SequenceNumber
        {
          	get { return _sequenceNumber; }   
          	set
          	{
          		if ( _sequenceNumber == null && value != null || value != null && !_sequenceNumber.Equals( value ) || value == null && _sequenceNumber != null)
				{
          			_sequenceNumber = value;
					OnPropertyChanged( "SequenceNumber" );
					_items = null;
				}
			}
        }
		
		/// <summary>
        /// This is the Code for the PayOut.
        /// </summary>
		public virtual short Code
        {
          	get { return _code; }   
          	set
          	{
          		if ( _code == null && value != null || value != null && !_code.Equals( value ) || value == null && _code != null)
				{
          			_code = value;
					OnPropertyChanged( "Code" );
					_items = null;
				}
			}
        }
		
		/// <summary>
        /// This is the Amount for the PayOut.
        /// </summary>
		public virtual decimal Amount
        {
          	get { return _amount; }   
          	set
          	{
          		if ( _amount == null && value != null || value != null && !_amount.Equals( value ) || value == null && _amount != null)
				{
          			_amount = value;
					OnPropertyChanged( "Amount" );
					_items = null;
				}
			}
        }
		
		/// <summary>
        /// This is the Description for the PayOut.
        /// </summary>
		public virtual string Description
        {
          	get { return _description; }   
          	set
          	{
          		// For strings the combined test treats null to text, text to different text, and
          		// text to null as changes, treats null to null as no change, and never calls
          		// Equals on a null field.
          		if ( _description == null && value != null || value != null && !_description.Equals( value ) || value == null && _description != null)
				{
          			_description = value;
					OnPropertyChanged( "Description" );
					_items = null;
				}
			}
        }
		
		/// <summary>
        /// This is the Docket for the PayOut.
        /// </summary>
		public virtual short Docket
        {
          	get { return _docket; }   
          	set
          	{
          		if ( _docket == null && value != null || value != null && !_docket.Equals( value ) || value == null && _docket != null)
				{
          			_docket = value;
					OnPropertyChanged( "Docket" );
					_items = null;
				}
			}
        }
		
		/// <summary>
        /// This is the RealOperator for the PayOut.
        /// </summary>
		public virtual short RealOperator
        {
          	get { return _realOperator; }   
          	set
          	{
          		if ( _realOperator == null && value != null || value != null && !_realOperator.Equals( value ) || value == null && _realOperator != null)
				{
          			_realOperator = value;
					OnPropertyChanged( "RealOperator" );
					_items = null;
				}
			}
        }
		
		/// <summary>
        /// This is the ABN for the PayOut.
        /// </summary>
		public virtual string ABN
        {
          	get { return _aBN; }   
          	set
          	{
          		// Same null-aware comparison as Description, so clearing ABN to null from a set
          		// value raises the event and resets Items.
          		if ( _aBN == null && value != null || value != null && !_aBN.Equals( value ) || value == null && _aBN != null)
				{
          			_aBN = value;
					OnPropertyChanged( "ABN" );
					_items = null;
				}
			}
        }
		
		#region Constructors
        public PayOut() { }
        public PayOut( short site, DateTime date, DateTime time, int pOSId, short shift, short operatorID, int sequenceNumber,
                       short code, decimal amount, string description, short docket, short realOperator, string aBN
            ) : this()
        {
         	// Fields are assigned directly rather than through the setters, so building an
         	// instance raises no change notifications.
         	_site = site;
			_date = date;
			_time = time;
			_pOSId = pOSId;
			_shift = shift;
			_operatorID = operatorID;
			_sequenceNumber = sequenceNumber;
			_code = code;
			_amount = amount;
			_description = description;
			_docket = docket;
			_realOperator = realOperator;
			_aBN = aBN;
		}
		
		/// <summary>
		/// Reads one record's columns by name from the reader's current position into the fields,
		/// without going through the setters.
		/// </summary>
		public PayOut( IDataReader reader, bool closeAfterRead ) : this()
        {
		    // Each lookup passes its own fallback: MinValue for the numeric types,
		    // MxConstants.DATETIME_NULL for the two DateTime fields and null for the strings,
		    // matching the values used by Empty.
		    _site = DataHelper.TryGetValueFromReader<short>( reader, "Site", short.MinValue);
			_date = DataHelper.TryGetValueFromReader<DateTime>( reader, "Date", MxConstants.DATETIME_NULL);
			_time = DataHelper.TryGetValueFromReader<DateTime>( reader, "Time", MxConstants.DATETIME_NULL);
			_pOSId = DataHelper.TryGetValueFromReader<int>( reader, "POSId", int.MinValue);
			_shift = DataHelper.TryGetValueFromReader<short>( reader, "Shift", short.MinValue);
			_operatorID = DataHelper.TryGetValueFromReader<short>( reader, "OperatorID", short.MinValue);
			_sequenceNumber = DataHelper.TryGetValueFromReader<int>( reader, "SequenceNumber", int.MinValue);
			_code = DataHelper.TryGetValueFromReader<short>( reader, "Code", short.MinValue);
			_amount = DataHelper.TryGetValueFromReader<decimal>( reader, "Amount", decimal.MinValue);
			_description = DataHelper.TryGetValueFromReader<string>( reader, "Description", null);
			_docket = DataHelper.TryGetValueFromReader<short>( reader, "Docket", short.MinValue);
			_realOperator = DataHelper.TryGetValueFromReader<short>( reader, "RealOperator", short.MinValue);
			_aBN = DataHelper.TryGetValueFromReader<string>( reader, "ABN", null);
			// The reader is closed only when the caller asks for it, which ends any further
			// reading from it.
			if (closeAfterRead) reader.Close();
		}
		
		/// <summary>
		/// This overload always closes the reader after the one record, so a caller reading several
		/// rows from one reader must use the two-argument constructor with false.
		/// </summary>
		public PayOut( IDataReader reader ) : this( reader, true ) {}
		
		/// <summary>
		/// Looks up the same key strings that Items uses, with the same fallbacks as the reader
		/// constructor.
		/// </summary>
		public PayOut( IDictionary dictionary ) : this()
        {
		    _site = DataHelper.TryGetValueFromDictionary<short>( dictionary, "Site", short.MinValue);
			_date = DataHelper.TryGetValueFromDictionary<DateTime>( dictionary, "Date", MxConstants.DATETIME_NULL);
			_time = DataHelper.TryGetValueFromDictionary<DateTime>( dictionary, "Time", MxConstants.DATETIME_NULL);
			_pOSId = DataHelper.TryGetValueFromDictionary<int>( dictionary, "POSId", int.MinValue);
			_shift = DataHelper.TryGetValueFromDictionary<short>( dictionary, "Shift", short.MinValue);
			_operatorID = DataHelper.TryGetValueFromDictionary<short>( dictionary, "OperatorID", short.MinValue);
			_sequenceNumber = DataHelper.TryGetValueFromDictionary<int>( dictionary, "SequenceNumber", int.MinValue);
			_code = DataHelper.TryGetValueFromDictionary<short>( dictionary, "Code", short.MinValue);
			_amount = DataHelper.TryGetValueFromDictionary<decimal>( dictionary, "Amount", decimal.MinValue);
			_description = DataHelper.TryGetValueFromDictionary<string>( dictionary, "Description", null);
			_docket = DataHelper.TryGetValueFromDictionary<short>( dictionary, "Docket", short.MinValue);
			_realOperator = DataHelper.TryGetValueFromDictionary<short>( dictionary, "RealOperator", short.MinValue);
			_aBN = DataHelper.TryGetValueFromDictionary<string>( dictionary, "ABN", null);
		}
		#endregion
		
		#region IDataItem Members
        
        /// <summary>
        /// Kept out of XML serialization, since it only repeats the values of the serialized
        /// properties.
        /// </summary>
        [XmlIgnore()]
		public override Dictionary<string, object> Items
		{
			get
			{
				// Rebuilt from the current fields on the first read after construction or after
				// any setter has changed a value.
				if ( _items == null )
				{
					_items = new Dictionary<string, object>();
				    _items.Add( "Site", _site );
					_items.Add( "Date", _date );
					_items.Add( "Time", _time );
					_items.Add( "POSId", _pOSId );
					_items.Add( "Shift", _shift );
					_items.Add( "OperatorID", _operatorID );
					_items.Add( "SequenceNumber", _sequenceNumber );
					_items.Add( "Code", _code );
					_items.Add( "Amount", _amount );
					_items.Add( "Description", _description );
					_items.Add( "Docket", _docket );
					_items.Add( "RealOperator", _realOperator );
					_items.Add( "ABN", _aBN );
				}
				// The same dictionary object is returned until a setter changes a value. Adding to
				// or editing it changes this cache but not the fields, and a caller keeping a
				// reference holds the old values after a change.
				return _items;
			}
		}
		#endregion
		
		#region Empty Property
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static PayOut _empty;

        /// <summary>
        /// Hides the base Empty with a PayOut-typed instance whose fields hold the same fallback
        /// values the reader and dictionary constructors use for absent data.
        /// </summary>
        public static new PayOut Empty
        {
            get
            {
                // Created once on first access and then shared, so setting a property on the
                // returned object changes it for every later caller of Empty.
                if ( _empty == null )
                {
                    _empty = new PayOut();
					_empty.Site = short.MinValue;
					_empty.Date = MxConstants.DATETIME_NULL;
					_empty.Time = MxConstants.DATETIME_NULL;
					_empty.POSId = int.MinValue;
					_empty.Shift = short.MinValue;
					_empty.OperatorID = short.MinValue;
					_empty.SequenceNumber = int.MinValue;
					_empty.Code = short.MinValue;
					_empty.Amount = decimal.MinValue;
					// The field is already null on a new instance, so this assignment and the one
					// to ABN raise no event. The numeric and DateTime assignments above do raise
					// events, but nothing is subscribed yet.
					_empty.Description = null;
					_empty.Docket = short.MinValue;
					_empty.RealOperator = short.MinValue;
					_empty.ABN = null;
                }
                return _empty;
            }
        }
		#endregion
		
		#region PropertyInformation
		/// <summary>
		/// Builds a new collection on each call, with entries in the same order as the keys in
		/// Items. Type.GetProperty returns null for a name that does not exist, so renaming a
		/// property requires changing its string here.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			PropertyInfoCollection piCol = new PropertyInfoCollection();
			Type type = typeof( PayOut );
			piCol.Add( type.GetProperty( "Site" ) );
			piCol.Add( type.GetProperty( "Date" ) );
			piCol.Add( type.GetProperty( "Time" ) );
			piCol.Add( type.GetProperty( "POSId" ) );
			piCol.Add( type.GetProperty( "Shift" ) );
			piCol.Add( type.GetProperty( "OperatorID" ) );
			piCol.Add( type.GetProperty( "SequenceNumber" ) );
			piCol.Add( type.GetProperty( "Code" ) );
			piCol.Add( type.GetProperty( "Amount" ) );
			piCol.Add( type.GetProperty( "Description" ) );
			piCol.Add( type.GetProperty( "Docket" ) );
			piCol.Add( type.GetProperty( "RealOperator" ) );
			piCol.Add( type.GetProperty( "ABN" ) );
			return piCol;
		}
		
		/// <summary>
		/// Returns exactly the same list as PropertyInformation, since the reader constructor uses
		/// the same names as the properties.
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation() { return PropertyInformation(); }
		#endregion
    }
}

#pragma warning restore 1591
