/*
 * Holds one flat record of twenty-six values and moves it between three forms: typed properties, a
 * dictionary keyed by property name, and a list of reflected properties that feeds a data reader.
 * Each setter stores a changed value, raises a change notice through the base class and clears the
 * cached dictionary, so the next Items read rebuilds it from the fields. Both value-taking
 * constructors write the fields directly and raise no notices. Empty lazily builds one shared
 * instance whose values match the fallbacks the dictionary constructor passes. SalesMainList
 * copies its members into a plain entity list, or hands itself to a reader driven by
 * ReaderPropertyInformation.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;

using Brinofen.Common.Collections;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;

using RENVATEC.Utilities;

namespace Brinofen.POS.Evralin.BusinessObjects
{
	/// <summary>
	/// Sales info
	/// </summary>
	[Serializable]
	public class SalesMain: EntityBase
	{
		// private attributes
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private long? _salesMainID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private string _recordType;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private long? _transactionID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private string _recordSubType;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private int? _entityID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private int? _registerID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private DateTime? _pollDate;
		/// <summary>
		/// PollCount and PollAmount are non-nullable, so they have no null state; Empty and the
		/// dictionary constructor give them fixed fallback values instead of null.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private double _pollCount;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private decimal _pollAmount;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private int? _clerkID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private string _clerkName;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private string _customerID;
		/// <summary>
		/// Synced, Flag and ApplyTax are plain ints that fall back to Int32.MinValue in Empty and
		/// the dictionary constructor. PLUCodeID and SequenceNo fall back to 0, which a new
		/// instance already holds.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private int _synced;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private long _pLUCodeID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private string _pLUCode;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private int _sequenceNo;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private int _flag;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private int _applyTax;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private decimal? _itemTax;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private string _priceLevel;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private DateTime? _dateAdded;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private string _subTypeDescription;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private long? _pOSTransactionID;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private int? _transactionVersion;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private long? _parentId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)] private DateTime? _businessDay;
		/// <summary>
		/// Cache of the name-to-value map that Items returns; null means it must be rebuilt. Every
		/// setter clears it when it changes a value, so a rebuilt map never holds values older than
		/// the fields.
		/// </summary>
		private Dictionary<string, object> _items;
		
		/// <summary><see cref="SalesMain.SalesMainID"/></summary>
		public virtual long? SalesMainID
		{
		    get { return _salesMainID; }
			set
			{
				// Nullable comparison is lifted: null against null counts as equal and skips the
				// update, while null against any value counts as a change. The same
				// guard-set-notify-clear pattern repeats in every setter below.
				if((_salesMainID != value))
				{
				    _salesMainID = value;
					// The notice is raised after the field holds the new value, so a handler that
					// reads the property sees the new value.
					OnPropertyChanged("SalesMainID");
					// Clearing the cache here is what keeps Items current. A dictionary a caller
					// already got from Items is a separate object and keeps the old values.
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.RecordType"/></summary>
		public virtual string RecordType
		{
		    get { return _recordType; }
			set
			{
				// String inequality compares contents, so assigning an equal string that is a
				// different instance is treated as no change and raises no notice.
				if((_recordType != value))
				{
				    _recordType = value;
					OnPropertyChanged("RecordType");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.TransactionID"/></summary>
		public virtual long? TransactionID
		{
		    get { return _transactionID; }
			set
			{
				if((_transactionID != value))
				{
				    _transactionID = value;
					OnPropertyChanged("TransactionID");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.RecordSubType"/></summary>
		public virtual string RecordSubType
		{
		    get { return _recordSubType; }
			set
			{
				if((_recordSubType != value))
				{
				    _recordSubType = value;
					OnPropertyChanged("RecordSubType");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.EntityID"/></summary>
		public virtual int? EntityID
		{
		    get { return _entityID; }
			set
			{
				if((_entityID != value))
				{
				    _entityID = value;
					OnPropertyChanged("EntityID");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.RegisterID"/></summary>
		public virtual int? RegisterID
		{
		    get { return _registerID; }
			set
			{
				if((_registerID != value))
				{
				    _registerID = value;
					OnPropertyChanged("RegisterID");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.PollDate"/></summary>
		public virtual DateTime? PollDate
		{
		    get { return _pollDate; }
			set
			{
				// DateTime equality compares ticks only, so a value that differs from the stored
				// one only in Kind is treated as unchanged and the old Kind is kept.
				if((_pollDate != value))
				{
				    _pollDate = value;
					OnPropertyChanged("PollDate");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.PollCount"/></summary>
		public virtual double PollCount
		{
		    get { return _pollCount; }
			set
			{
				// Equals is used rather than != because for double it treats NaN as equal to NaN.
				// Assigning NaN when the field already holds NaN is then no change, whereas NaN !=
				// NaN is true and would raise a notice on every assignment.
				if((!_pollCount.Equals(value)))
				{
				    _pollCount = value;
					OnPropertyChanged("PollCount");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.PollAmount"/></summary>
		public virtual decimal PollAmount
		{
		    get { return _pollAmount; }
			set
			{
				// Decimal equality ignores scale, so setting 1.00m when 1.0m is stored counts as
				// no change; the field keeps 1.0m and no notice is raised.
				if((_pollAmount != value))
				{
				    _pollAmount = value;
					OnPropertyChanged("PollAmount");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.ClerkID"/></summary>
		public virtual int? ClerkID
		{
		    get { return _clerkID; }
			set
			{
				if((_clerkID != value))
				{
				    _clerkID = value;
					OnPropertyChanged("ClerkID");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.ClerkName"/></summary>
		public virtual string ClerkName
		{
		    get { return _clerkName; }
			set
			{
				if((_clerkName != value))
				{
				    _clerkName = value;
					OnPropertyChanged("ClerkName");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.CustomerID"/></summary>
		public virtual string CustomerID
		{
		    get { return _customerID; }
			set
			{
				if((_customerID != value))
				{
				    _customerID = value;
					OnPropertyChanged("CustomerID");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.Synced"/></summary>
		public virtual int Synced
		{
		    get { return _synced; }
			set
			{
				if((_synced != value))
				{
				    _synced = value;
					OnPropertyChanged("Synced");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.PLUCodeID"/></summary>
		public virtual long PLUCodeID
		{
		    get { return _pLUCodeID; }
			set
			{
				if((_pLUCodeID != value))
				{
				    _pLUCodeID = value;
					OnPropertyChanged("PLUCodeID");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.PLUCode"/></summary>
		public virtual string PLUCode
		{
		    get { return _pLUCode; }
			set
			{
				if((_pLUCode != value))
				{
				    _pLUCode = value;
					OnPropertyChanged("PLUCode");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.SequenceNo"/></summary>
		public virtual int SequenceNo
		{
		    get { return _sequenceNo; }
			set
			{
				if((_sequenceNo != value))
				{
				    _sequenceNo = value;
					OnPropertyChanged("SequenceNo");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.Flag"/></summary>
		public virtual int Flag
		{
		    get { return _flag; }
			set
			{
				if((_flag != value))
				{
				    _flag = value;
					OnPropertyChanged("Flag");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.ApplyTax"/></summary>
		public virtual int ApplyTax
		{
		    get { return _applyTax; }
			set
			{
				if((_applyTax != value))
				{
				    _applyTax = value;
					OnPropertyChanged("ApplyTax");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.ItemTax"/></summary>
		public virtual decimal? ItemTax
		{
		    get { return _itemTax; }
			set
			{
				if((_itemTax != value))
				{
				    _itemTax = value;
					OnPropertyChanged("ItemTax");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.PriceLevel"/></summary>
		public virtual string PriceLevel
		{
		    get { return _priceLevel; }
			set
			{
				if((_priceLevel != value))
				{
				    _priceLevel = value;
					OnPropertyChanged("PriceLevel");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.DateAdded"/></summary>
		public virtual DateTime? DateAdded
		{
		    get { return _dateAdded; }
			set
			{
				if((_dateAdded != value))
				{
				    _dateAdded = value;
					OnPropertyChanged("DateAdded");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.SubTypeDescription"/></summary>
		public virtual string SubTypeDescription
		{
		    get { return _subTypeDescription; }
			set
			{
				if((_subTypeDescription != value))
				{
				    _subTypeDescription = value;
					OnPropertyChanged("SubTypeDescription");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.POSTransactionID"/></summary>
		public virtual long? POSTransactionID
		{
		    get { return _pOSTransactionID; }
			set
			{
				if((_pOSTransactionID != value))
				{
				    _pOSTransactionID = value;
					OnPropertyChanged("POSTransactionID");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.TransactionVersion"/></summary>
		public virtual int? TransactionVersion
		{
		    get { return _transactionVersion; }
			set
			{
				if((_transactionVersion != value))
				{
				    _transactionVersion = value;
					OnPropertyChanged("TransactionVersion");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.ParentId"/></summary>
		public virtual long? ParentId
		{
		    get { return _parentId; }
			set
			{
				if((_parentId != value))
				{
				    _parentId = value;
					OnPropertyChanged("ParentId");
					_items = null;
				}
			}
		}
		
		/// <summary><see cref="SalesMain.BusinessDay"/></summary>
		public virtual DateTime? BusinessDay
		{
		    get { return _businessDay; }
			set
			{
				if((_businessDay != value))
				{
				    _businessDay = value;
					OnPropertyChanged("BusinessDay");
					_items = null;
				}
			}
		}
		
		#region Constructors
		/// <summary>Initializes a new instance of the <see cref="SalesMain"/> class.</summary>
		public SalesMain() {}
		
		/// <summary>Initializes a new instance of the <see cref="SalesMain"/> class.</summary>
		/// <param name="salesMainID">Initial <see cref="SalesMain.SalesMainID"/>.</param>
		/// <param name="recordType">Initial <see cref="SalesMain.RecordType"/>.</param>
		/// <param name="transactionID">Initial <see cref="SalesMain.TransactionID"/>.</param>
		/// <param name="recordSubType">Initial <see cref="SalesMain.RecordSubType"/>.</param>
		/// <param name="entityID">Initial <see cref="SalesMain.EntityID"/>.</param>
		/// <param name="registerID">Initial <see cref="SalesMain.RegisterID"/>.</param>
		/// <param name="pollDate">Initial <see cref="SalesMain.PollDate"/>.</param>
		/// <param name="pollCount">Initial <see cref="SalesMain.PollCount"/>.</param>
		/// <param name="pollAmount">Initial <see cref="SalesMain.PollAmount"/>.</param>
		/// <param name="clerkID">Initial <see cref="SalesMain.ClerkID"/>.</param>
		/// <param name="clerkName">Initial <see cref="SalesMain.ClerkName"/>.</param>
		/// <param name="customerID">Initial <see cref="SalesMain.CustomerID"/>.</param>
		/// <param name="synced">Initial <see cref="SalesMain.Synced"/>.</param>
		/// <param name="pLUCodeID">Initial <see cref="SalesMain.PLUCodeID"/>.</param>
		/// <param name="pLUCode">Initial <see cref="SalesMain.PLUCode"/>.</param>
		/// <param name="sequenceNo">Initial <see cref="SalesMain.SequenceNo"/>.</param>
		/// <param name="flag">Initial <see cref="SalesMain.Flag"/>.</param>
		/// <param name="applyTax">Initial <see cref="SalesMain.ApplyTax"/>.</param>
		/// <param name="itemTax">Initial <see cref="SalesMain.ItemTax"/>.</param>
		/// <param name="priceLevel">Initial <see cref="SalesMain.PriceLevel"/>.</param>
		/// <param name="dateAdded">Initial <see cref="SalesMain.DateAdded"/>.</param>
		/// <param name="subTypeDescription">Initial <see cref="SalesMain.SubTypeDescription"/>.</param>
		/// <param name="pOSTransactionID">Initial <see cref="SalesMain.POSTransactionID"/>.</param>
		/// <param name="transactionVersion">Initial <see cref="SalesMain.TransactionVersion"/>.</param>
		/// <param name="parentId">Initial <see cref="SalesMain.ParentId"/>.</param>
		/// <param name="businessDay">Initial <see cref="SalesMain.BusinessDay"/>.</param>
		public SalesMain(
			  long? salesMainID
			, string recordType
			, long? transactionID
			, string recordSubType
			, int? entityID
			, int? registerID
			, DateTime? pollDate
			, double pollCount
			, decimal pollAmount
			, int? clerkID
			, string clerkName
			, string customerID
			, int synced
			, long pLUCodeID
			, string pLUCode
			, int sequenceNo
			, int flag
			, int applyTax
			, decimal? itemTax
			, string priceLevel
			, DateTime? dateAdded
			, string subTypeDescription
			, long? pOSTransactionID
			, int? transactionVersion
			, long? parentId
			, DateTime? businessDay
): this()
		{
		    // Fields are assigned directly rather than through the setters, so construction raises
		    // no change notices. The Items cache stays null until its first read.
		    _salesMainID = salesMainID;
			_recordType = recordType;
			_transactionID = transactionID;
			_recordSubType = recordSubType;
			_entityID = entityID;
			_registerID = registerID;
			_pollDate = pollDate;
			_pollCount = pollCount;
			_pollAmount = pollAmount;
			_clerkID = clerkID;
			_clerkName = clerkName;
			_customerID = customerID;
			_synced = synced;
			_pLUCodeID = pLUCodeID;
			_pLUCode = pLUCode;
			_sequenceNo = sequenceNo;
			_flag = flag;
			_applyTax = applyTax;
			_itemTax = itemTax;
			_priceLevel = priceLevel;
			_dateAdded = dateAdded;
			_subTypeDescription = subTypeDescription;
			_pOSTransactionID = pOSTransactionID;
			_transactionVersion = transactionVersion;
			_parentId = parentId;
			_businessDay = businessDay;
		}
		
		/// <summary>Initializes a new instance of the <see cref="SalesMain"/> class.</summary>
		/// <param name="dictionary">Optional initial <see cref="IDictionary"/> to set fields in the object, keyed by property name.</param>
		public SalesMain(IDictionary dictionary): this()
		{
		    // Each call passes the property name as key and a fallback as third argument. The
		    // fallbacks are null for nullable and string fields, and for the other fields they
		    // match, one by one, the values Empty assigns to the same properties.
		    _salesMainID = DataHelper.TryGetValueFromDictionary<long?>(dictionary, "SalesMainID", null);
			_recordType = DataHelper.TryGetValueFromDictionary<string>(dictionary, "RecordType", null);
			_transactionID = DataHelper.TryGetValueFromDictionary<long?>(dictionary, "TransactionID", null);
			_recordSubType = DataHelper.TryGetValueFromDictionary<string>(dictionary, "RecordSubType", null);
			_entityID = DataHelper.TryGetValueFromDictionary<int?>(dictionary, "EntityID", null);
			_registerID = DataHelper.TryGetValueFromDictionary<int?>(dictionary, "RegisterID", null);
			_pollDate = DataHelper.TryGetValueFromDictionary<DateTime?>(dictionary, "PollDate", null);
			_pollCount = DataHelper.TryGetValueFromDictionary<double>(dictionary, "PollCount", Double.MinValue);
			// This constructed decimal is the same one Empty assigns to PollAmount, keeping the
			// two sets of fallbacks in step.
			_pollAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "PollAmount", new decimal(-1, -1, -1, true, 0));
			_clerkID = DataHelper.TryGetValueFromDictionary<int?>(dictionary, "ClerkID", null);
			_clerkName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ClerkName", null);
			_customerID = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CustomerID", null);
			_synced = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Synced", Int32.MinValue);
			// PLUCodeID and SequenceNo take 0 here, unlike the other non-nullable ints, which take
			// Int32.MinValue.
			_pLUCodeID = DataHelper.TryGetValueFromDictionary<long>(dictionary, "PLUCodeID", 0);
			_pLUCode = DataHelper.TryGetValueFromDictionary<string>(dictionary, "PLUCode", null);
			_sequenceNo = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SequenceNo", 0);
			_flag = DataHelper.TryGetValueFromDictionary<int>(dictionary, "Flag", Int32.MinValue);
			_applyTax = DataHelper.TryGetValueFromDictionary<int>(dictionary, "ApplyTax", Int32.MinValue);
			_itemTax = DataHelper.TryGetValueFromDictionary<decimal?>(dictionary, "ItemTax", null);
			_priceLevel = DataHelper.TryGetValueFromDictionary<string>(dictionary, "PriceLevel", null);
			_dateAdded = DataHelper.TryGetValueFromDictionary<DateTime?>(dictionary, "DateAdded", null);
			_subTypeDescription = DataHelper.TryGetValueFromDictionary<string>(dictionary, "SubTypeDescription", null);
			_pOSTransactionID = DataHelper.TryGetValueFromDictionary<long?>(dictionary, "POSTransactionID", null);
			_transactionVersion = DataHelper.TryGetValueFromDictionary<int?>(dictionary, "TransactionVersion", null);
			_parentId = DataHelper.TryGetValueFromDictionary<long?>(dictionary, "ParentId", null);
			_businessDay = DataHelper.TryGetValueFromDictionary<DateTime?>(dictionary, "BusinessDay", null);
}
		#endregion
        #region Dictionary
		/// <summary>
		/// Gets a dictionary representing the current instance.
		/// </summary>
		[System.Xml.Serialization.XmlIgnore]
		public override Dictionary<string, object> Items
		{
			// XmlIgnore keeps this computed map out of XmlSerializer output.
			get
			{
				// The map is built only when the cache is null, which happens on the first read or
				// after a setter changed a value. Repeated reads with no change in between return
				// the same dictionary instance.
				if(_items == null)
				{
					// Keys are the property names, the same strings the dictionary constructor
					// reads. Dictionary.Add throws on a repeated key, so each name may appear only
					// once.
					_items = new Dictionary<string, object>();
					// Value-type fields are boxed as copies at build time, and a nullable field
					// that holds null is stored as a plain null value.
					_items.Add("SalesMainID", _salesMainID);
					_items.Add("RecordType", _recordType);
					_items.Add("TransactionID", _transactionID);
					_items.Add("RecordSubType", _recordSubType);
					_items.Add("EntityID", _entityID);
					_items.Add("RegisterID", _registerID);
					_items.Add("PollDate", _pollDate);
					_items.Add("PollCount", _pollCount);
					_items.Add("PollAmount", _pollAmount);
					_items.Add("ClerkID", _clerkID);
					_items.Add("ClerkName", _clerkName);
					_items.Add("CustomerID", _customerID);
					_items.Add("Synced", _synced);
					_items.Add("PLUCodeID", _pLUCodeID);
					_items.Add("PLUCode", _pLUCode);
					_items.Add("SequenceNo", _sequenceNo);
					_items.Add("Flag", _flag);
					_items.Add("ApplyTax", _applyTax);
					_items.Add("ItemTax", _itemTax);
					_items.Add("PriceLevel", _priceLevel);
					_items.Add("DateAdded", _dateAdded);
					_items.Add("SubTypeDescription", _subTypeDescription);
					_items.Add("POSTransactionID", _pOSTransactionID);
					_items.Add("TransactionVersion", _transactionVersion);
					_items.Add("ParentId", _parentId);
					_items.Add("BusinessDay", _businessDay);
				}
				return _items;
			}
		}
		#endregion
	    #region Empty
		/// <summary>
		/// Hides the shared instance from debugger variable windows, as the attribute does on the
		/// instance fields.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static SalesMain _empty;

		/// <summary>
		/// Gets an empty version of this object.
		/// </summary>
		public static SalesMain Empty
		{
			get
			{
				// The instance is built once on first read and then shared by every caller. It is
				// mutable, so a property set on it changes what later readers of Empty see.
				if(_empty == null)
				{
					_empty = new SalesMain();
					// These assignments go through the setters, so only values that differ from a
					// new instance's defaults change anything. SalesMainID = null on a new object
					// leaves the field null and raises no notice, while PollCount moving from 0 to
					// Double.MinValue raises one.
					_empty.SalesMainID = null;
					_empty.RecordType = null;
					_empty.TransactionID = null;
					_empty.RecordSubType = null;
					_empty.EntityID = null;
					_empty.RegisterID = null;
					_empty.PollDate = null;
					_empty.PollCount = Double.MinValue;
					_empty.PollAmount = new decimal(-1, -1, -1, true, 0);
					_empty.ClerkID = null;
					_empty.ClerkName = null;
					_empty.CustomerID = null;
					_empty.Synced = Int32.MinValue;
					// 0 equals the field default, so this line and SequenceNo below change nothing
					// on a new object.
					_empty.PLUCodeID = 0;
					_empty.PLUCode = null;
					_empty.SequenceNo = 0;
					_empty.Flag = Int32.MinValue;
					_empty.ApplyTax = Int32.MinValue;
					_empty.ItemTax = null;
					_empty.PriceLevel = null;
					_empty.DateAdded = null;
					_empty.SubTypeDescription = null;
					_empty.POSTransactionID = null;
					_empty.TransactionVersion = null;
					_empty.ParentId = null;
					_empty.BusinessDay = null;
				}
				return _empty;
			}
		}
		#endregion
        #region Property information
		/// <summary>
		/// Gets the property information for manually accessing the object properties (for readers).
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			// A new collection is built on each call, and properties are added in the same order
			// as the Items keys.
			PropertyInfoCollection propertyInfoCollection = new PropertyInfoCollection();
			Type type = typeof(SalesMain);
			// Type.GetProperty returns null when no public property has the given name. Renaming a
			// property without updating its string here passes null to Add, and the compiler does
			// not catch it.
			propertyInfoCollection.Add(type.GetProperty("SalesMainID"));
			propertyInfoCollection.Add(type.GetProperty("RecordType"));
			propertyInfoCollection.Add(type.GetProperty("TransactionID"));
			propertyInfoCollection.Add(type.GetProperty("RecordSubType"));
			propertyInfoCollection.Add(type.GetProperty("EntityID"));
			propertyInfoCollection.Add(type.GetProperty("RegisterID"));
			propertyInfoCollection.Add(type.GetProperty("PollDate"));
			propertyInfoCollection.Add(type.GetProperty("PollCount"));
			propertyInfoCollection.Add(type.GetProperty("PollAmount"));
			propertyInfoCollection.Add(type.GetProperty("ClerkID"));
			propertyInfoCollection.Add(type.GetProperty("ClerkName"));
			propertyInfoCollection.Add(type.GetProperty("CustomerID"));
			propertyInfoCollection.Add(type.GetProperty("Synced"));
			propertyInfoCollection.Add(type.GetProperty("PLUCodeID"));
			propertyInfoCollection.Add(type.GetProperty("PLUCode"));
			propertyInfoCollection.Add(type.GetProperty("SequenceNo"));
			propertyInfoCollection.Add(type.GetProperty("Flag"));
			propertyInfoCollection.Add(type.GetProperty("ApplyTax"));
			propertyInfoCollection.Add(type.GetProperty("ItemTax"));
			propertyInfoCollection.Add(type.GetProperty("PriceLevel"));
			propertyInfoCollection.Add(type.GetProperty("DateAdded"));
			propertyInfoCollection.Add(type.GetProperty("SubTypeDescription"));
			propertyInfoCollection.Add(type.GetProperty("POSTransactionID"));
			propertyInfoCollection.Add(type.GetProperty("TransactionVersion"));
			propertyInfoCollection.Add(type.GetProperty("ParentId"));
			propertyInfoCollection.Add(type.GetProperty("BusinessDay"));
			return propertyInfoCollection;
		}

		/// <summary>
		/// Gets the property information for manually accessing the object properties (for readers).
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			// Returns the full property list unchanged. CreateReader calls this method rather than
			// PropertyInformation, so narrowing what the reader receives needs a change only here.
			return PropertyInformation();
		}
		#endregion
	}
	
	/// <summary>
	/// A list of <see cref="SalesMain"/> objects.
	/// </summary>
	[Serializable]
	public class SalesMainList : ValidatableList<SalesMain>
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="SalesMainList"/> class.
		/// </summary>
		public SalesMainList() {}

		/// <summary>
		/// Initializes a new instance of the <see cref="SalesMainList"/> class.
		/// </summary>
		/// <param name="collection">Collection of <see cref="SalesMain"/> with which to initialize this instance.</param>
		public SalesMainList(IEnumerable<SalesMain> collection) : base(collection) {}

		/// <summary>
		/// Returns a generic list of business objects.
		/// </summary>
		public List<EntityBase> ToBusinessObjectList()
		{
			// ToArray copies the members into an array, and the new list copies them again, so
			// adding or removing items in the result leaves this list unchanged. The elements are
			// the same SalesMain objects, so edits to them show in both.
			return new List<EntityBase>(this.ToArray());
		}
		
		/// <summary>
		/// Creates a data reader for this instance.
		/// </summary>
		/// <returns>See <see cref="MxBusinessObjectDataReader{E}"/>.</returns>
		public MxBusinessObjectDataReader<SalesMain> CreateReader()
		{
			// The reader receives a reference to this list itself, not a copy, together with the
			// property list from ReaderPropertyInformation.
			return new MxBusinessObjectDataReader<SalesMain>(this, SalesMain.ReaderPropertyInformation());
		}
	}
}
