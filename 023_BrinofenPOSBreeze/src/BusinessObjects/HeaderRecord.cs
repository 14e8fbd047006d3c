using System;
using System.Collections;
using System.Diagnostics;
using System.Reflection;
using System.Xml.Serialization;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;

using RENVATEC.Utilities;
using System.Data;
using System.Collections.Generic;

#pragma warning disable 1591

namespace Brinofen.POS.Breeze.BusinessObjects
{
	/// <summary>
	/// The header record of a polled point-of-sale transaction.
	/// </summary>
	[Serializable]
	public class HeaderRecord : EntityBase
	{
		#region HeaderRecordType

		public string RecordType
		{
			get { return _recordType; }
		}
		
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _recordType = "H";
		#endregion

		#region Constructors
		/// <summary>
		/// A Header object which is used for Balancing invoices
		/// </summary>
		/// <param name="invoice"></param>
		public HeaderRecord(Invoice invoice)
		{
			ClerkID = invoice.OperatorID;
			ClerkName = String.Empty;
			RegisterID = invoice.POSId;
			POSTransactionID = invoice.Docket;
			TransactionID = invoice.Docket;
			// An invoice header counts as one polled item carrying the invoice value. Every other
			// source constructor sets the count to zero and the amount to zero, unless the caller
			// passes an amount explicitly.
			PollCount = 1;
			PollAmount = invoice.Value;
			// Combines the calendar day of Date with the time of day of Time, so any time part on
			// Date and any date part on Time are dropped. For example, Date 2020-03-04 10:00 and
			// Time 1900-01-01 14:30 give 2020-03-04 14:30.
			PollDate = invoice.Date.Date + invoice.Time.TimeOfDay;
			Synced = 0;
			Flag = 0;
			// A null or empty customer code becomes String.Empty, and any other code is trimmed,
			// so CustomerID is never null when built from an invoice.
			CustomerID = String.IsNullOrEmpty(invoice.CustomerCode) ? String.Empty : invoice.CustomerCode.Trim();
			// UnitTaxPayClaim is converted to decimal here. Convert.ToDecimal throws if the value
			// is not numeric or is outside the decimal range.
			TotalTax = Convert.ToDecimal(invoice.UnitTaxPayClaim);
			Shift = invoice.Shift;
		}

		/// <summary>
		/// Create a header record from a tender
		/// </summary>
		/// <param name="tender"></param>
		public HeaderRecord(Tender tender)
		{
			ClerkID = tender.OperatorID;
			ClerkName = String.Empty;
			RegisterID = tender.POSId;
			POSTransactionID = tender.Docket;
			TransactionID = tender.Docket;
			PollCount = 0;
			PollAmount = Decimal.Zero;
			PollDate = tender.Date.Date + tender.Time.TimeOfDay;
			Synced = 0;
			Flag = 0;
			CustomerID = String.Empty;
			TotalTax = Decimal.Zero;
			Shift = tender.Shift;
		}

		/// <summary>
		/// Create a header record from a cash drop
		/// </summary>
		/// <param name="cashDrop"></param>
		public HeaderRecord(CashDrop cashDrop)
		{
			Shift = cashDrop.Shift;
			ClerkID = cashDrop.OperatorID;
			RegisterID = cashDrop.POSId;
			TransactionID = cashDrop.SequenceNumber;
			POSTransactionID = cashDrop.SequenceNumber;
			PollAmount = Decimal.Zero;
			PollCount = 0;
			PollDate = cashDrop.Date.Date + cashDrop.Time.TimeOfDay;
			Synced = 0;
			Flag = 0;
			CustomerID = String.Empty;
			// PollDateHistory is set only when both the history date and the history time are
			// present. Otherwise it keeps its previous value, which is null on a new instance.
			if (cashDrop.HistoryDate.HasValue) {
				if (cashDrop.HistoryTime.HasValue) {
					// Unlike PollDate, this adds the full HistoryDate value without taking .Date
					// first, so a time part already on HistoryDate is added to the time of day
					// from HistoryTime.
					PollDateHistory = cashDrop.HistoryDate.Value + cashDrop.HistoryTime.Value.TimeOfDay;
				}
			}
		}

		/// <summary>
		/// Create a header record from the minimum info required
		/// </summary>
		public HeaderRecord(int clerkID, int registerID, long pOSTransactionID, decimal pollAmount, DateTime pollDate, short shift)
		{
			Shift = shift;
			ClerkID = clerkID;
			RegisterID = registerID;
			// TransactionID and POSTransactionID both take the same value from the passed POS
			// transaction id.
			TransactionID = pOSTransactionID;
			POSTransactionID = pOSTransactionID;
			PollAmount = pollAmount;
			PollCount = 0;
			PollDate = pollDate;
			Synced = 0;
			Flag = 0;
			CustomerID = String.Empty;
		}

		/// <summary>
		/// Create a header record with explicit transaction, entity and amount values
		/// </summary>
		public HeaderRecord(long transactionID, long pOSTransactionID, long entityID, int registerID, int clerkID, DateTime pollDate, decimal pollAmount, short shift)
		{
			Shift = shift;
			TransactionID = transactionID;
			POSTransactionID = pOSTransactionID;
			EntityID = entityID;
			ClerkID = clerkID;
			ClerkName = String.Empty;
			RegisterID = registerID;
			PollAmount = pollAmount;
			PollCount = 0;
			PollDate = pollDate;
			Synced = 0;
			Flag = 0;
			CustomerID = String.Empty;
		}

		/// <summary>
		/// Create a header record from a new meter
		/// </summary>
		/// <param name="meter"></param>
		public HeaderRecord(NewMeters meter)
		{
			ClerkID = meter.OperatorID;
			ClerkName = String.Empty;
			RegisterID = meter.POSId;
			TransactionID = meter.SequenceNumber;
			POSTransactionID = meter.SequenceNumber;
			PollAmount = Decimal.Zero;
			PollCount = 0;
			PollDate = meter.Date.Date + meter.Time.TimeOfDay;
			Synced = 0;
			Flag = 0;
			CustomerID = String.Empty;
			Shift = meter.Shift;
		}
		#endregion

		#region Properties	

			#region TransactionID
			/// <summary>
			///		The transaction id.
			///		Max length: 20		
			/// </summary>
			public virtual long TransactionID 
			{
				get { return _transactionID; }
				
				set 
				{
					// For long, the Equals check always agrees with !=, so only the != comparison
					// decides whether the value changed. The same pattern appears in the other
					// value-type setters.
					if(_transactionID != value || !_transactionID.Equals(value))
					{
						_transactionID = value;
						OnPropertyChanged("TransactionID");
						// Clearing the cache makes the next read of Items rebuild it from the
						// current fields. Every setter in this class does this, so a property
						// added later must also reset _items, or Items will return stale values.
						_items = null;
					}
				}
			}
			#endregion
			
			#region POSTransactionID
			/// <summary>
			///		The pos transaction id.
			///		Max length: 20		
			/// </summary>
			public virtual long POSTransactionID 
			{
				get { return _pOSTransactionID; }
				
				set 
				{
					if(_pOSTransactionID != value || !_pOSTransactionID.Equals(value))
					{
						_pOSTransactionID = value;
						OnPropertyChanged("POSTransactionID");
						_items = null;
					}
				}
			}
			#endregion
			
			#region EntityID
			/// <summary>
			///		The entity id.
			///		Max length: 20		
			/// </summary>
			public virtual long EntityID 
			{
				get { return _entityID; }
				
				set 
				{
					if(_entityID != value || !_entityID.Equals(value))
					{
						_entityID = value;
						OnPropertyChanged("EntityID");
						_items = null;
					}
				}
			}
			#endregion
			
			#region RegisterID
			/// <summary>
			///		The register id.		
			///		Max length: 10		
			/// </summary>
			public virtual int RegisterID 
			{
				get { return _registerID; }
				
				set 
				{
					if(_registerID != value || !_registerID.Equals(value))
					{
						_registerID = value;
						OnPropertyChanged("RegisterID");
						_items = null;
					}
				}
			}
			#endregion
			
			#region Shift
			/// <summary>
			///		The shift.		
			///		Max length: 5		
			/// </summary>
			public virtual short Shift 
			{
				get { return _shift; }
				
				set 
				{
					if(_shift != value || !_shift.Equals(value))
					{
						_shift = value;
						OnPropertyChanged("Shift");
						_items = null;
					}
				}
			}
			#endregion
			
			#region ClerkID
			/// <summary>
			///		The clerk id.		
			///		Max length: 10		
			/// </summary>
			public virtual int ClerkID 
			{
				get { return _clerkID; }
				
				set 
				{
					if(_clerkID != value || !_clerkID.Equals(value))
					{
						_clerkID = value;
						OnPropertyChanged("ClerkID");
						_items = null;
					}
				}
			}
			#endregion
			
			#region ClerkName
			/// <summary>
			///		The clerk name.		
			///		Max length: 20		
			/// </summary>
			public virtual string ClerkName 
			{
				get { return _clerkName; }
				
				set 
				{
					// This is string equality, so setting the same text again raises no change
					// notification.
					if(_clerkName != value)
					{
						_clerkName = value;
						OnPropertyChanged("ClerkName");
						_items = null;
					}
				}
			}
			#endregion
			
			#region PollDate
			/// <summary>
			///		The poll date.
			///		Max length: 20		
			/// </summary>
			public virtual DateTime PollDate 
			{
				get { return _pollDate; }
				
				set 
				{
					if(_pollDate != value || !_pollDate.Equals(value))
					{
						_pollDate = value;
						OnPropertyChanged("PollDate");
						_items = null;
					}
				}
			}
			#endregion
			
			#region PollDateHistory
			/// <summary>
			///		The poll date history.
			///		Max length: 20		
			/// </summary>
			public virtual DateTime? PollDateHistory 
			{
				get { return _pollDateHistory; }
				
				set 
				{
					// The nullable comparison treats null and null as equal, and any null compared
					// with a value as different.
					if(_pollDateHistory != value)
					{
						_pollDateHistory = value;
						OnPropertyChanged("PollDateHistory");
						_items = null;
					}
				}
			}
			#endregion
			
			#region Synced
			/// <summary>
			///		The synced.		
			///		Max length: 5		
			/// </summary>
			public virtual int Synced 
			{
				get { return _synced; }
				
				set 
				{
					if(_synced != value || !_synced.Equals(value))
					{
						_synced = value;
						OnPropertyChanged("Synced");
						_items = null;
					}
				}
			}
			#endregion
			
			#region Flag
			/// <summary>
			///		The flag.
			///		Max length: 10		
			/// </summary>
			public virtual int Flag 
			{
				get { return _flag; }
				
				set 
				{
					if(_flag != value || !_flag.Equals(value))
					{
						_flag = value;
						OnPropertyChanged("Flag");
						_items = null;
					}
				}
			}
			#endregion
			
			#region CustomerID
			/// <summary>
			///		The customer id.		
			///		Max length: 20		
			/// </summary>
			public virtual string CustomerID 
			{
				get { return _customerID; }
				
				set 
				{
					if(_customerID != value)
					{
						_customerID = value;
						OnPropertyChanged("CustomerID");
						_items = null;
					}
				}
			}
			#endregion
			
			#region PollAmount
			/// <summary>
			///		The poll amount.		
			/// </summary>
			public virtual decimal PollAmount 
			{
				get { return _pollAmount; }
				
				set 
				{
					if(_pollAmount != value || !_pollAmount.Equals(value))
					{
						_pollAmount = value;
						OnPropertyChanged("PollAmount");
						_items = null;
					}
				}
			}
			#endregion
			
			#region PollCount
			/// <summary>
			///		The poll count.		
			///		Max length: 17		
			/// </summary>
			public virtual double PollCount 
			{
				get { return _pollCount; }
				
				set 
				{
					// The setter uses only Equals so that NaN compares equal to NaN and does not
					// raise a notification each time it is set. The != operator would report NaN
					// as unequal to itself.
					if(!_pollCount.Equals(value))
					{
						_pollCount = value;
						OnPropertyChanged("PollCount");
						_items = null;
					}
				}
			}
			#endregion
			
			#region TotalTax
			/// <summary>
			///		The total tax.		
			/// </summary>
			public virtual decimal TotalTax 
			{
				get { return _totalTax; }
				
				set 
				{
					if(_totalTax != value || !_totalTax.Equals(value))
					{
						_totalTax = value;
						OnPropertyChanged("TotalTax");
						_items = null;
					}
				}
			}
			#endregion
		
		#endregion

		#region Source Based Properties
		
		#region _TransactionIDSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.TransactionID"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private long _transactionID;
		#endregion
		
		#region _POSTransactionIDSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.POSTransactionID"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private long _pOSTransactionID;
		#endregion
		
		#region _EntityIDSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.EntityID"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private long _entityID;
		#endregion
		
		#region _RegisterIDSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.RegisterID"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _registerID;
		#endregion
		
		#region _ShiftSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.Shift"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _shift;
		#endregion
		
		#region _ClerkIDSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.ClerkID"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _clerkID;
		#endregion
		
		#region _ClerkNameSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.ClerkName"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _clerkName;
		#endregion
		
		#region _PollDateSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.PollDate"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _pollDate;
		#endregion
		
		#region _PollDateHistorySource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.PollDateHistory"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private Nullable<DateTime> _pollDateHistory;
		#endregion
		
		#region _SyncedSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.Synced"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _synced;
		#endregion
		
		#region _FlagSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.Flag"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _flag;
		#endregion
		
		#region _CustomerIDSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.CustomerID"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _customerID;
		#endregion
		
		#region _PollAmountSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.PollAmount"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _pollAmount;
		#endregion
		
		#region _PollCountSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.PollCount"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private double _pollCount;
		#endregion
		
		#region _TotalTaxSource
		/// <summary>
		/// The source data used to generate <see cref="HeaderRecord.TotalTax"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _totalTax;
		#endregion

		#endregion
	
		#region Constructors

		/// <summary> 
		/// Initializes a new instance of the <see cref="HeaderRecord"/> class.
		/// </summary>
		public HeaderRecord() : base()
		{			
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="HeaderRecord"/> class.
		/// </summary>
		/// <param name="transactionID">The transaction ID.</param>
		/// <param name="pOSTransactionID">The P o S transaction ID.</param>
		/// <param name="entityID">The entity ID.</param>
		/// <param name="registerID">The register ID.</param>
		/// <param name="shift">The shift.</param>
		/// <param name="clerkID">The clerk ID.</param>
		/// <param name="clerkName">Name of the clerk.</param>
		/// <param name="pollDate">The poll date.</param>
		/// <param name="pollDateHistory">The poll date history.</param>
		/// <param name="synced">The synced.</param>
		/// <param name="flag">The flag.</param>
		/// <param name="customerID">The customer ID.</param>
		/// <param name="pollAmount">The poll amount.</param>
		/// <param name="pollCount">The poll count.</param>
		/// <param name="totalTax">The total tax.</param>
		public HeaderRecord(long transactionID, long pOSTransactionID, long entityID, int registerID, short shift, int clerkID, string clerkName, DateTime pollDate, DateTime? pollDateHistory, int synced, int flag, string customerID, decimal pollAmount, double pollCount, decimal totalTax)
		{
			// The fields are written directly, so no change notification is raised and the Items
			// cache is not touched during construction.
			this._transactionID = transactionID;
			this._pOSTransactionID = pOSTransactionID;
			this._entityID = entityID;
			this._registerID = registerID;
			this._shift = shift;
			this._clerkID = clerkID;
			this._clerkName = clerkName;
			this._pollDate = pollDate;
			this._pollDateHistory = pollDateHistory;
			this._synced = synced;
			this._flag = flag;
			this._customerID = customerID;
			this._pollAmount = pollAmount;
			this._pollCount = pollCount;
			this._totalTax = totalTax;
		}

		/// <summary>
		/// Creates a new instance of the 
		///  class from a specified <see cref="IDictionary"/> containing
		///  value for each property.
		/// </summary>
		/// <param name="dictionary">An <see cref="IDictionary"/> containing
		///  key-value pairs that map to the class properties.</param>
		public HeaderRecord(IDictionary dictionary) : base()
		{
			// Every key that is missing falls back to the MinValue of its type, or to null for the
			// string and nullable fields. These are the same sentinels that Empty uses, so a
			// missing key reads the same as the Empty record.
			this._transactionID = DataHelper.TryGetValueFromDictionary<long>(dictionary, "TransactionID", Int64.MinValue);
			this._pOSTransactionID = DataHelper.TryGetValueFromDictionary<long>(dictionary, "POSTransactionID", Int64.MinValue);
			this._entityID = DataHelper.TryGetValueFromDictionary<long>(dictionary, "EntityID", Int64.MinValue);
			this._registerID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "RegisterID", Int32.MinValue);
			this._shift = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Shift", Int16.MinValue);
			this._clerkID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "ClerkID", Int32.MinValue);
			this._clerkName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ClerkName", null);
			this._pollDate = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "PollDate", MxConstants.DATETIME_NULL);
			this._pollDateHistory = DataHelper.TryGetValueFromDictionary<DateTime?>(dictionary, "PollDateHistory", null);
			this._synced = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Synced", Int32.MinValue);
			this._flag = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Flag", Int32.MinValue);
			this._customerID = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CustomerID", null);
			this._pollAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "PollAmount", Decimal.MinValue);
			this._pollCount = DataHelper.TryGetValueFromDictionary<double>(dictionary, "PollCount", Double.MinValue);
			this._totalTax = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "TotalTax", Decimal.MinValue);
		}

		#endregion

		#region Collections

		#region Items

		/// <summary>
		/// Gets a collection of properties and their corresponding values
		/// for the 
		///  class.
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				// The dictionary is built on first access and then reused until a setter clears
				// it. Callers receive the shared instance, so any change they make to it is seen
				// by later readers. Because the keys are added with Add, each name may appear only
				// once.
				if (_items == null)
				{
					_items = new Dictionary<string, object>();
					// The key names here must match the names read by the dictionary constructor,
					// so a record can be rebuilt from its own Items.
					_items.Add("TransactionID", _transactionID);
					_items.Add("POSTransactionID", _pOSTransactionID);
					_items.Add("EntityID", _entityID);
					_items.Add("RegisterID", _registerID);
					_items.Add("Shift", _shift);
					_items.Add("ClerkID", _clerkID);
					_items.Add("ClerkName", _clerkName);
					_items.Add("PollDate", _pollDate);
					_items.Add("PollDateHistory", _pollDateHistory);
					_items.Add("Synced", _synced);
					_items.Add("Flag", _flag);
					_items.Add("CustomerID", _customerID);
					_items.Add("PollAmount", _pollAmount);
					_items.Add("PollCount", _pollCount);
					_items.Add("TotalTax", _totalTax);
				}
				return _items;
			}
		}
		#endregion

		#endregion

		#region Methods		
		
		#region PropertyInformation
		/// <summary>
		/// Gets a collection containing meta information about
		/// properties found on this instance of the <see cref="HeaderRecord"/> class.
		/// </summary>
		/// <returns>A <see cref="PropertyInfoCollection"/> array containing 
		///   <see cref="PropertyInfo"/> property names and their corresponding data types.</returns>
		public static PropertyInfoCollection PropertyInformation()
		{
			var info = new PropertyInfoCollection();
			var objType = typeof(HeaderRecord);

			//reflect over the properties of the type and create collection
			info.Add(objType.GetProperty("TransactionID"));
			info.Add(objType.GetProperty("POSTransactionID"));
			info.Add(objType.GetProperty("EntityID"));
			info.Add(objType.GetProperty("RegisterID"));
			info.Add(objType.GetProperty("Shift"));
			info.Add(objType.GetProperty("ClerkID"));
			info.Add(objType.GetProperty("ClerkName"));
			info.Add(objType.GetProperty("PollDate"));
			info.Add(objType.GetProperty("PollDateHistory"));
			info.Add(objType.GetProperty("Synced"));
			info.Add(objType.GetProperty("Flag"));
			info.Add(objType.GetProperty("CustomerID"));
			info.Add(objType.GetProperty("PollAmount"));
			info.Add(objType.GetProperty("PollCount"));
			info.Add(objType.GetProperty("TotalTax"));
			
			return info;
		}
		
		///<summary>
		/// Gets a collection containing meta information about
		/// properties found on this instance of the <see cref="HeaderRecord"/> class.
		/// Alias of <see cref="PropertyInformation"/>.
		/// </summary>		
		/// <returns>A <see cref="PropertyInfoCollection"/> array containing 
		///   <see cref="PropertyInfo"/> property names and their corresponding data types.</returns>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			// This returns exactly the same list as PropertyInformation. There is no separate
			// reader list.
			return PropertyInformation();
		}
		#endregion		
		

		#endregion

		#region Source Based Properties
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static HeaderRecord _empty;
		/// <summary>
		///  Gets an instance of the <see cref="HeaderRecord"/> class
		///  where each property is set to it's corresponding
		///  default value.
		///</summary>
		public static HeaderRecord Empty
		{
			get
			{
				// The null check has no lock, so two threads reading Empty at the same time may
				// each create their own instance. Empty is a single shared mutable object, and a
				// caller that sets a property on it changes it for everyone.
				if(_empty == null)
				{
					// The parameterless constructor runs first, and then each setter assigns the
					// sentinel value and raises a change notification.
					_empty = new HeaderRecord();
					_empty.TransactionID = System.Int64.MinValue;
					_empty.POSTransactionID = System.Int64.MinValue;
					_empty.EntityID = System.Int64.MinValue;
					_empty.RegisterID = System.Int32.MinValue;
					_empty.Shift = System.Int16.MinValue;
					_empty.ClerkID = System.Int32.MinValue;
					// These values mark the record as having no data: MinValue for numbers, null
					// for strings, and MxConstants.DATETIME_NULL for dates.
					_empty.ClerkName = null;
					_empty.PollDate = MxConstants.DATETIME_NULL;
					_empty.PollDateHistory = null;
					_empty.Synced = System.Int32.MinValue;
					_empty.Flag = System.Int32.MinValue;
					_empty.CustomerID = null;
					_empty.PollAmount = System.Decimal.MinValue;
					_empty.PollCount = System.Double.MinValue;
					_empty.TotalTax = System.Decimal.MinValue;
				}
				return _empty;
			}
		}
		#endregion
		#region Items

		private Dictionary<string, object> _items;
		#endregion	
	}

	/// <summary>
	/// The start of a shift on a point-of-sale register.
	/// </summary>
	[Serializable]
	public class StartShift : EntityBase
	{
		#region Constructors

		/// <summary> 
		/// Initializes a new instance of the <see cref="StartShift"/> class.
		/// </summary>
		public StartShift() : base()
		{			
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="StartShift"/> class.
		/// </summary>
		/// <param name="site">The site.</param>
		/// <param name="date">The date.</param>
		/// <param name="time">The time.</param>
		/// <param name="pOSId">The P o S ID.</param>
		/// <param name="shift">The shift.</param>
		/// <param name="operatorID">The operator ID.</param>
		/// <param name="sequenceNumber">The sequence number.</param>
		public StartShift(short site, DateTime date, DateTime time, int pOSId, short shift, short operatorID, int sequenceNumber)
		{
			this._site = site;
			this._date = date;
			this._time = time;
			this._pOSId = pOSId;
			this._shift = shift;
			this._operatorID = operatorID;
			this._sequenceNumber = sequenceNumber;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="StartShift"/> class.
		/// </summary>
		/// <param name="reader">The reader.</param>
		/// <param name="closeAfterRead">if set to <c>true</c>. the reader will be closed after reading.</param>
		public StartShift(IDataReader reader, bool closeAfterRead) : base()
		{
			// Columns that are missing fall back to the same sentinels that Empty uses.
			this._site = DataHelper.TryGetValueFromReader<short>(reader, "Site", Int16.MinValue);
			this._date = DataHelper.TryGetValueFromReader<DateTime>(reader, "Date", MxConstants.DATETIME_NULL);
			this._time = DataHelper.TryGetValueFromReader<DateTime>(reader, "Time", MxConstants.DATETIME_NULL);
			this._pOSId = DataHelper.TryGetValueFromReader<int>(reader, "POSId", Int32.MinValue);
			this._shift = DataHelper.TryGetValueFromReader<short>(reader, "Shift", Int16.MinValue);
			this._operatorID = DataHelper.TryGetValueFromReader<short>(reader, "OperatorID", Int16.MinValue);
			this._sequenceNumber = DataHelper.TryGetValueFromReader<int>(reader, "SequenceNumber", Int32.MinValue);
			// The reader is closed only when the caller asks for it. The single-argument
			// constructor always closes it, so calling that one in a loop over rows ends the read
			// after the first row.
			if (closeAfterRead)
			{
				reader.Close();
			}			
		}
		
		/// <summary>
		/// Initializes a new instance of the <see cref="StartShift"/> class,
		///  closing the reader.
		/// </summary>
		/// <param name="reader">The reader.</param>
		public StartShift(IDataReader reader) : this(reader, true)
		{	    
		}
		
		/// <summary>
		/// Creates a new instance of the 
		///  class from a specified <see cref="IDictionary"/> containing
		///  value for each property.
		/// </summary>
		/// <param name="dictionary">An <see cref="IDictionary"/> containing
		///  key-value pairs that map to the class properties.</param>
		public StartShift(IDictionary dictionary) : base()
		{
			this._site = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Site", Int16.MinValue);
			this._date = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "Date", MxConstants.DATETIME_NULL);
			this._time = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "Time", MxConstants.DATETIME_NULL);
			this._pOSId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "POSId", Int32.MinValue);
			this._shift = DataHelper.TryGetValueFromDictionary<short>(dictionary, "Shift", Int16.MinValue);
			this._operatorID = DataHelper.TryGetValueFromDictionary<short>(dictionary, "OperatorID", Int16.MinValue);
			this._sequenceNumber = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SequenceNumber", Int32.MinValue);
		}

		#endregion

		#region Properties	

			#region Site
			/// <summary>
			///		The site.		
			///		Max length: 5		
			/// </summary>
			public virtual short Site 
			{
				get { return _site; }
				
				set 
				{
					if(_site != value || !_site.Equals(value))
					{
						_site = value;
						OnPropertyChanged("Site");
						_items = null;
					}
				}
			}
			#endregion
			
			#region Date
			/// <summary>
			///		The date.		
			///		Max length: 20		
			/// </summary>
			public virtual DateTime Date 
			{
				get { return _date; }
				
				set 
				{
					if(_date != value || !_date.Equals(value))
					{
						_date = value;
						OnPropertyChanged("Date");
						_items = null;
					}
				}
			}
			#endregion
			
			#region FullDate
			/// <summary>
			///		The full date.		
			///		Max length: 20		
			/// </summary>
			public virtual DateTime FullDate
			{
				// FullDate is computed each time it is read and has no setter. It is not included
				// in Items or in PropertyInformation.
				get { return _date.Date + _time.TimeOfDay; }		
			}
			#endregion
			
			#region Time
			/// <summary>
			///		The time.		
			///		Max length: 20		
			/// </summary>
			public virtual DateTime Time 
			{
				get { return _time; }
				
				set 
				{
					if(_time != value || !_time.Equals(value))
					{
						_time = value;
						OnPropertyChanged("Time");
						_items = null;
					}
				}
			}
			#endregion
			
			#region POSId
			/// <summary>
			///		The P o S id.		
			///		Max length: 10		
			/// </summary>
			public virtual int POSId 
			{
				get { return _pOSId; }
				
				set 
				{
					if(_pOSId != value || !_pOSId.Equals(value))
					{
						_pOSId = value;
						OnPropertyChanged("POSId");
						_items = null;
					}
				}
			}
			#endregion
			
			#region Shift
			/// <summary>
			///		The shift.		
			///		Max length: 5		
			/// </summary>
			public virtual short Shift 
			{
				get { return _shift; }
				
				set 
				{
					if(_shift != value || !_shift.Equals(value))
					{
						_shift = value;
						OnPropertyChanged("Shift");
						_items = null;
					}
				}
			}
			#endregion
			
			#region OperatorID
			/// <summary>
			///		The operator id.		
			///		Max length: 5		
			/// </summary>
			public virtual short OperatorID 
			{
				get { return _operatorID; }
				
				set 
				{
					if(_operatorID != value || !_operatorID.Equals(value))
					{
						_operatorID = value;
						OnPropertyChanged("OperatorID");
						_items = null;
					}
				}
			}
			#endregion
			
			#region SequenceNumber
			/// <summary>
			///		The sequence number.		
			///		Max length: 10		
			/// </summary>
			public virtual int SequenceNumber 
			{
				get { return _sequenceNumber; }
				
				set 
				{
					if(_sequenceNumber != value || !_sequenceNumber.Equals(value))
					{
						_sequenceNumber = value;
						OnPropertyChanged("SequenceNumber");
						_items = null;
					}
				}
			}
			#endregion
		
		#endregion

		#region Source Based Properties
				
		#region _SiteSource
		/// <summary>
		/// The source data used to generate <see cref="StartShift.Site"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _site;
		#endregion
		
		#region _DateSource
		/// <summary>
		/// The source data used to generate <see cref="StartShift.Date"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _date;
		#endregion
		
		#region _TimeSource
		/// <summary>
		/// The source data used to generate <see cref="StartShift.Time"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _time;
		#endregion
		
		#region _POSIdSource
		/// <summary>
		/// The source data used to generate <see cref="StartShift.POSId"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _pOSId;
		#endregion
		
		#region _ShiftSource
		/// <summary>
		/// The source data used to generate <see cref="StartShift.Shift"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _shift;
		#endregion
		
		#region _OperatorIDSource
		/// <summary>
		/// The source data used to generate <see cref="StartShift.OperatorID"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private short _operatorID;
		#endregion
		
		#region _SequenceNumberSource
		/// <summary>
		/// The source data used to generate <see cref="StartShift.SequenceNumber"/>.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _sequenceNumber;
		#endregion

		#endregion

		#region Methods		
		
		#region PropertyInformation
		/// <summary>
		/// Gets a collection containing meta information about
		/// properties found on this instance of the <see cref="StartShift"/> class.
		/// </summary>
		/// <returns>A <see cref="PropertyInfoCollection"/> array containing 
		///   <see cref="PropertyInfo"/> property names and their corresponding data types.</returns>
		public static PropertyInfoCollection PropertyInformation()
		{
			var info = new PropertyInfoCollection();
			var objType = typeof(StartShift);

			//reflect over the properties of the type and create collection
			info.Add(objType.GetProperty("Site"));
			info.Add(objType.GetProperty("Date"));
			info.Add(objType.GetProperty("Time"));
			info.Add(objType.GetProperty("POSId"));
			info.Add(objType.GetProperty("Shift"));
			info.Add(objType.GetProperty("OperatorID"));
			info.Add(objType.GetProperty("SequenceNumber"));
			
			return info;
		}
		
		///<summary>
		/// Gets a collection containing meta information about
		/// properties found on this instance of the <see cref="StartShift"/> class.
		/// Alias of <see cref="PropertyInformation"/>.
		/// </summary>		
		/// <returns>A <see cref="PropertyInfoCollection"/> array containing 
		///   <see cref="PropertyInfo"/> property names and their corresponding data types.</returns>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			return PropertyInformation();
		}
		#endregion		
		

		#endregion

		#region Source Based Properties
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static StartShift _empty;
		/// <summary>
		///  Gets an instance of the <see cref="StartShift"/> class
		///  where each property is set to it's corresponding
		///  default value.
		///</summary>
		public static StartShift Empty
		{
			get
			{
				// Like HeaderRecord.Empty, this shared instance is created lazily without a lock,
				// and it can still be changed through its setters.
				if(_empty == null)
				{
					_empty = new StartShift();
					_empty.Site = System.Int16.MinValue;
					_empty.Date = MxConstants.DATETIME_NULL;
					_empty.Time = MxConstants.DATETIME_NULL;
					_empty.POSId = System.Int32.MinValue;
					_empty.Shift = System.Int16.MinValue;
					_empty.OperatorID = System.Int16.MinValue;
					_empty.SequenceNumber = System.Int32.MinValue;
				}
				return _empty;
			}
		}
		#endregion
		#region Items

		private Dictionary<string, object> _items;
		
		/// <summary>
		/// Gets a collection of properties and their corresponding values
		/// for the 
		///  class.
		/// </summary>
		[XmlIgnore]
		public override Dictionary<string, object> Items
		{
			get
			{
				if (_items == null)
				{
					_items = new Dictionary<string, object>();
					// These key names match the ones read by the dictionary and reader
					// constructors.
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
		#endregion	
	}
}
#pragma warning restore 1591
