/*
 * Holds one sales record as a change-tracking entity with 28 fields covering record type,
 * transaction, register, clerk, PLU, tax, discount, sync and business-day values. Instances come
 * from four sources: the full-argument constructor, a data reader row, a dictionary keyed by
 * column name, or the shared Empty instance. The reader and dictionary paths pass the same
 * fallback values that Empty assigns. Each property setter compares the new value with the stored
 * one. On a difference it raises OnPropertyChanged and drops the cached Items dictionary, which
 * the Items getter rebuilds from the fields on its next read. PropertyInformation returns the same
 * properties through reflection, in the same order as Items.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;
using System.Diagnostics;
using System.Xml.Serialization;

namespace Brinofen.POS.SUS.BusinessObjects
{
	/// <summary>
	/// One sales record as a flat set of 28 values, with change notification inherited from
	/// EntityBase and a lazily built name-to-value dictionary exposed through Items.
	/// </summary>
	[Serializable]
	public class SalesMain : EntityBase
	{
		/// <summary>
		/// Every backing field is hidden from the debugger, so a watch window shows only the public
		/// properties and not each value twice.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private long _salesMainId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _recordType;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private long _transactionId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _recordSubType;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _entityId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _registerId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _pollDate;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private double _pollCount;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal _pollAmount;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _clerkId;
		/// <summary>
		/// Starts as String.Empty rather than null, so a default-constructed instance already
		/// matches the reader and dictionary fallback and the value Empty assigns.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _clerkName = String.Empty;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _customerId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _synced;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private long? _pluCodeId;
		/// <summary>
		/// Like _clerkName, this starts as String.Empty to match the String.Empty fallback used by
		/// the reader and dictionary constructors.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _pluCode = String.Empty;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int? _sequenceNo;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _flag;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int _applyTax;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal? _itemTax;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private decimal? _itemDiscount;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _priceLevel;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _dateAdded;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _subTypeDescription;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private long? _posTransactionId;
		/// <summary>
		/// Starts at 0 rather than null, so a default-constructed instance agrees with the (int?)0
		/// fallback the reader and dictionary constructors pass.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private int? _transactionVersion = 0;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private string _syncToken;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private long? _parentId;
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private DateTime _businessDay;
		/// <summary>
		/// Lazily created shared instance returned by Empty; one object serves every caller, so any
		/// change made through one reference is seen through all of them.
		/// </summary>
		[DebuggerBrowsable(DebuggerBrowsableState.Never)]
		private static SalesMain _empty;
		/// <summary>
		/// Cache behind Items. It is null until first read and set back to null by any setter that
		/// actually changes a value, which forces a rebuild.
		/// </summary>
		private Dictionary<string, object> _items;


		public SalesMain()
		{
		}

		/// <summary>
		/// Writes all 28 fields directly instead of going through the setters, so no
		/// OnPropertyChanged call is made and _items stays null until Items is first read.
		/// </summary>
		public SalesMain(long salesMainId, string recordType, long transactionId, string recordSubType, int entityId, int registerId, string pollDate, double pollCount, decimal pollAmount, int clerkId, string clerkName, string customerId, int synced, long? pluCodeId, string pluCode, int? sequenceNo, int flag, int applyTax, decimal? itemTax, decimal? itemDiscount, string priceLevel, DateTime dateAdded, string subTypeDescription, long? posTransactionId, int? transactionVersion, string syncToken, long? parentId, DateTime businessDay) : this()
		{
			_salesMainId = salesMainId;
			_recordType = recordType;
			_transactionId = transactionId;
			_recordSubType = recordSubType;
			_entityId = entityId;
			_registerId = registerId;
			_pollDate = pollDate;
			_pollCount = pollCount;
			_pollAmount = pollAmount;
			_clerkId = clerkId;
			_clerkName = clerkName;
			_customerId = customerId;
			_synced = synced;
			_pluCodeId = pluCodeId;
			_pluCode = pluCode;
			_sequenceNo = sequenceNo;
			_flag = flag;
			_applyTax = applyTax;
			_itemTax = itemTax;
			_itemDiscount = itemDiscount;
			_priceLevel = priceLevel;
			_dateAdded = dateAdded;
			_subTypeDescription = subTypeDescription;
			_posTransactionId = posTransactionId;
			_transactionVersion = transactionVersion;
			_syncToken = syncToken;
			_parentId = parentId;
			_businessDay = businessDay;
		}

		/// <summary>
		/// Fills every field from the reader's current row by column name, passing the field's
		/// fallback value as the third argument. No Read() call happens here, so positioning the
		/// reader on a row is left to the caller.
		/// </summary>
		public SalesMain(IDataReader reader, bool closeAfterRead) : this()
		{
			// Identifier-like columns (SalesMainId, TransactionId, EntityId, ClerkId, Flag) fall
			// back to their type's MinValue, while counts, amounts and integer switches such as
			// RegisterId, Synced and ApplyTax fall back to zero.
			_salesMainId = DataHelper.TryGetValueFromReader(reader, "SalesMainId", Int64.MinValue);
			_recordType = DataHelper.TryGetValueFromReader(reader, "RecordType", (string)null);
			_transactionId = DataHelper.TryGetValueFromReader(reader, "TransactionId", Int64.MinValue);
			_recordSubType = DataHelper.TryGetValueFromReader(reader, "RecordSubType", (string)null);
			_entityId = DataHelper.TryGetValueFromReader(reader, "EntityId", Int32.MinValue);
			_registerId = DataHelper.TryGetValueFromReader(reader, "RegisterId", 0);
			_pollDate = DataHelper.TryGetValueFromReader(reader, "PollDate", (string)null);
			_pollCount = DataHelper.TryGetValueFromReader(reader, "PollCount", 0d);
			_pollAmount = DataHelper.TryGetValueFromReader(reader, "PollAmount", Decimal.Zero);
			_clerkId = DataHelper.TryGetValueFromReader(reader, "ClerkId", Int32.MinValue);
			_clerkName = DataHelper.TryGetValueFromReader(reader, "ClerkName", String.Empty);
			_customerId = DataHelper.TryGetValueFromReader(reader, "CustomerId", (string)null);
			_synced = DataHelper.TryGetValueFromReader(reader, "Synced", 0);
			_pluCodeId = DataHelper.TryGetValueFromReader(reader, "PluCodeId", (long?)null);
			_pluCode = DataHelper.TryGetValueFromReader(reader, "PluCode", String.Empty);
			_sequenceNo = DataHelper.TryGetValueFromReader(reader, "SequenceNo", (int?)null);
			_flag = DataHelper.TryGetValueFromReader(reader, "Flag", Int32.MinValue);
			_applyTax = DataHelper.TryGetValueFromReader(reader, "ApplyTax", 0);
			_itemTax = DataHelper.TryGetValueFromReader(reader, "ItemTax", (decimal?)null);
			_itemDiscount = DataHelper.TryGetValueFromReader(reader, "ItemDiscount", (decimal?)null);
			_priceLevel = DataHelper.TryGetValueFromReader(reader, "PriceLevel", (string)null);
			// Both DateTime fields fall back to MxConstants.DATETIME_NULL instead of a nullable
			// type, so an absent date is recognised by comparing against that constant.
			_dateAdded = DataHelper.TryGetValueFromReader(reader, "DateAdded", MxConstants.DATETIME_NULL);
			_subTypeDescription = DataHelper.TryGetValueFromReader(reader, "SubTypeDescription", (string)null);
			_posTransactionId = DataHelper.TryGetValueFromReader(reader, "PosTransactionId", (long?)null);
			// The fallback is a boxed (int?)0 and not null, which keeps a reader-built instance
			// consistent with the field initializer and with Empty.
			_transactionVersion = DataHelper.TryGetValueFromReader(reader, "TransactionVersion", (int?)0);
			_syncToken = DataHelper.TryGetValueFromReader(reader, "SyncToken", (string)null);
			_parentId = DataHelper.TryGetValueFromReader(reader, "ParentId", (long?)null);
			_businessDay = DataHelper.TryGetValueFromReader(reader, "BusinessDay", MxConstants.DATETIME_NULL);

			// With closeAfterRead set, the reader is closed after this single row, so the caller
			// cannot move on to further rows; pass false to build one object per row in a loop.
			if (closeAfterRead)
				reader.Close();
		}

		/// <summary>
		/// Convenience overload that always closes the reader, suited to queries that return a
		/// single row.
		/// </summary>
		public SalesMain(IDataReader reader) : this(reader, true)
		{
		}

		/// <summary>
		/// Same field mapping and fallbacks as the reader constructor, but reading from a
		/// non-generic IDictionary. Its keys are exactly the names Items writes, so an Items
		/// dictionary has the shape this constructor reads.
		/// </summary>
		public SalesMain(IDictionary dictionary) : this()
		{
			_salesMainId = DataHelper.TryGetValueFromDictionary(dictionary, "SalesMainId", Int64.MinValue);
			_recordType = DataHelper.TryGetValueFromDictionary(dictionary, "RecordType", (string)null);
			_transactionId = DataHelper.TryGetValueFromDictionary(dictionary, "TransactionId", Int64.MinValue);
			_recordSubType = DataHelper.TryGetValueFromDictionary(dictionary, "RecordSubType", (string)null);
			_entityId = DataHelper.TryGetValueFromDictionary(dictionary, "EntityId", Int32.MinValue);
			_registerId = DataHelper.TryGetValueFromDictionary(dictionary, "RegisterId", 0);
			_pollDate = DataHelper.TryGetValueFromDictionary(dictionary, "PollDate", (string)null);
			_pollCount = DataHelper.TryGetValueFromDictionary(dictionary, "PollCount", 0d);
			_pollAmount = DataHelper.TryGetValueFromDictionary(dictionary, "PollAmount", Decimal.Zero);
			_clerkId = DataHelper.TryGetValueFromDictionary(dictionary, "ClerkId", Int32.MinValue);
			_clerkName = DataHelper.TryGetValueFromDictionary(dictionary, "ClerkName", String.Empty);
			_customerId = DataHelper.TryGetValueFromDictionary(dictionary, "CustomerId", (string)null);
			_synced = DataHelper.TryGetValueFromDictionary(dictionary, "Synced", 0);
			_pluCodeId = DataHelper.TryGetValueFromDictionary(dictionary, "PluCodeId", (long?)null);
			_pluCode = DataHelper.TryGetValueFromDictionary(dictionary, "PluCode", String.Empty);
			_sequenceNo = DataHelper.TryGetValueFromDictionary(dictionary, "SequenceNo", (int?)null);
			_flag = DataHelper.TryGetValueFromDictionary(dictionary, "Flag", Int32.MinValue);
			_applyTax = DataHelper.TryGetValueFromDictionary(dictionary, "ApplyTax", 0);
			_itemTax = DataHelper.TryGetValueFromDictionary(dictionary, "ItemTax", (decimal?)null);
			_itemDiscount = DataHelper.TryGetValueFromDictionary(dictionary, "ItemDiscount", (decimal?)null);
			_priceLevel = DataHelper.TryGetValueFromDictionary(dictionary, "PriceLevel", (string)null);
			_dateAdded = DataHelper.TryGetValueFromDictionary(dictionary, "DateAdded", MxConstants.DATETIME_NULL);
			_subTypeDescription = DataHelper.TryGetValueFromDictionary(dictionary, "SubTypeDescription", (string)null);
			_posTransactionId = DataHelper.TryGetValueFromDictionary(dictionary, "PosTransactionId", (long?)null);
			_transactionVersion = DataHelper.TryGetValueFromDictionary(dictionary, "TransactionVersion", (int?)0);
			_syncToken = DataHelper.TryGetValueFromDictionary(dictionary, "SyncToken", (string)null);
			_parentId = DataHelper.TryGetValueFromDictionary(dictionary, "ParentId", (long?)null);
			_businessDay = DataHelper.TryGetValueFromDictionary(dictionary, "BusinessDay", MxConstants.DATETIME_NULL);
		}

		/// <summary>
		/// Every property follows one pattern: the getter returns the field, and the setter acts
		/// only when the value differs. It then stores the value, raises OnPropertyChanged with the
		/// property name and clears _items. Assigning an equal value therefore produces no
		/// notification and keeps the cache.
		/// </summary>
		public virtual long SalesMainId
		{
			get { return _salesMainId; }
			set 
			{ 
				if (_salesMainId != value)
				{
					_salesMainId = value; 
					OnPropertyChanged("SalesMainId");
					_items = null;
				}
			}
		}

		/// <summary>
		/// String comparison with != is by value, so assigning a different string instance with the
		/// same characters counts as no change.
		/// </summary>
		public virtual string RecordType
		{
			get { return _recordType; }
			set 
			{ 
				if (_recordType != value)
				{
					_recordType = value; 
					OnPropertyChanged("RecordType");
					_items = null;
				}
			}
		}

		public virtual long TransactionId
		{
			get { return _transactionId; }
			set 
			{ 
				if (_transactionId != value)
				{
					_transactionId = value; 
					OnPropertyChanged("TransactionId");
					_items = null;
				}
			}
		}

		public virtual string RecordSubType
		{
			get { return _recordSubType; }
			set 
			{ 
				if (_recordSubType != value)
				{
					_recordSubType = value; 
					OnPropertyChanged("RecordSubType");
					_items = null;
				}
			}
		}

		public virtual int EntityId
		{
			get { return _entityId; }
			set 
			{ 
				if (_entityId != value)
				{
					_entityId = value; 
					OnPropertyChanged("EntityId");
					_items = null;
				}
			}
		}

		public virtual int RegisterId
		{
			get { return _registerId; }
			set 
			{ 
				if (_registerId != value)
				{
					_registerId = value; 
					OnPropertyChanged("RegisterId");
					_items = null;
				}
			}
		}

		public virtual string PollDate
		{
			get { return _pollDate; }
			set 
			{ 
				if (_pollDate != value)
				{
					_pollDate = value; 
					OnPropertyChanged("PollDate");
					_items = null;
				}
			}
		}

		public virtual double PollCount
		{
			get { return _pollCount; }
			set 
			{ 
				// Uses Equals instead of != because a double NaN is never != itself; with !=,
				// assigning NaN over NaN would raise a notification every time. With Equals, NaN
				// equals NaN and the second assignment is ignored.
				if (!_pollCount.Equals(value))
				{
					_pollCount = value; 
					OnPropertyChanged("PollCount");
					_items = null;
				}
			}
		}

		public virtual decimal PollAmount
		{
			get { return _pollAmount; }
			set 
			{ 
				if (_pollAmount != value)
				{
					_pollAmount = value; 
					OnPropertyChanged("PollAmount");
					_items = null;
				}
			}
		}

		public virtual int ClerkId
		{
			get { return _clerkId; }
			set 
			{ 
				if (_clerkId != value)
				{
					_clerkId = value; 
					OnPropertyChanged("ClerkId");
					_items = null;
				}
			}
		}

		public virtual string ClerkName
		{
			get { return _clerkName; }
			set 
			{ 
				if (_clerkName != value)
				{
					_clerkName = value; 
					OnPropertyChanged("ClerkName");
					_items = null;
				}
			}
		}

		public virtual string CustomerId
		{
			get { return _customerId; }
			set 
			{ 
				if (_customerId != value)
				{
					_customerId = value; 
					OnPropertyChanged("CustomerId");
					_items = null;
				}
			}
		}

		public virtual int Synced
		{
			get { return _synced; }
			set 
			{ 
				if (_synced != value)
				{
					_synced = value; 
					OnPropertyChanged("Synced");
					_items = null;
				}
			}
		}

		/// <summary>
		/// Lifted != on nullables treats null and null as equal and null and any number as
		/// different, so going from null to 0 raises a notification but null to null does not.
		/// </summary>
		public virtual long? PluCodeId
		{
			get { return _pluCodeId; }
			set 
			{ 
				if (_pluCodeId != value)
				{
					_pluCodeId = value; 
					OnPropertyChanged("PluCodeId");
					_items = null;
				}
			}
		}

		public virtual string PluCode
		{
			get { return _pluCode; }
			set 
			{ 
				if (_pluCode != value)
				{
					_pluCode = value; 
					OnPropertyChanged("PluCode");
					_items = null;
				}
			}
		}

		public virtual int? SequenceNo
		{
			get { return _sequenceNo; }
			set 
			{ 
				if (_sequenceNo != value)
				{
					_sequenceNo = value; 
					OnPropertyChanged("SequenceNo");
					_items = null;
				}
			}
		}

		public virtual int Flag
		{
			get { return _flag; }
			set 
			{ 
				if (_flag != value)
				{
					_flag = value; 
					OnPropertyChanged("Flag");
					_items = null;
				}
			}
		}

		public virtual int ApplyTax
		{
			get { return _applyTax; }
			set 
			{ 
				if (_applyTax != value)
				{
					_applyTax = value; 
					OnPropertyChanged("ApplyTax");
					_items = null;
				}
			}
		}

		public virtual decimal? ItemTax
		{
			get { return _itemTax; }
			set 
			{ 
				if (_itemTax != value)
				{
					_itemTax = value; 
					OnPropertyChanged("ItemTax");
					_items = null;
				}
			}
		}

		public virtual decimal? ItemDiscount
		{
			get { return _itemDiscount; }
			set 
			{ 
				if (_itemDiscount != value)
				{
					_itemDiscount = value; 
					OnPropertyChanged("ItemDiscount");
					_items = null;
				}
			}
		}

		public virtual string PriceLevel
		{
			get { return _priceLevel; }
			set 
			{ 
				if (_priceLevel != value)
				{
					_priceLevel = value; 
					OnPropertyChanged("PriceLevel");
					_items = null;
				}
			}
		}

		/// <summary>
		/// DateTime comparison covers the full tick value, so two times a fraction of a second
		/// apart count as a change.
		/// </summary>
		public virtual DateTime DateAdded
		{
			get { return _dateAdded; }
			set 
			{ 
				if (_dateAdded != value)
				{
					_dateAdded = value; 
					OnPropertyChanged("DateAdded");
					_items = null;
				}
			}
		}

		public virtual string SubTypeDescription
		{
			get { return _subTypeDescription; }
			set 
			{ 
				if (_subTypeDescription != value)
				{
					_subTypeDescription = value; 
					OnPropertyChanged("SubTypeDescription");
					_items = null;
				}
			}
		}

		public virtual long? PosTransactionId
		{
			get { return _posTransactionId; }
			set 
			{ 
				if (_posTransactionId != value)
				{
					_posTransactionId = value; 
					OnPropertyChanged("PosTransactionId");
					_items = null;
				}
			}
		}

		public virtual int? TransactionVersion
		{
			get { return _transactionVersion; }
			set 
			{ 
				if (_transactionVersion != value)
				{
					_transactionVersion = value; 
					OnPropertyChanged("TransactionVersion");
					_items = null;
				}
			}
		}

		public virtual string SyncToken
		{
			get { return _syncToken; }
			set 
			{ 
				if (_syncToken != value)
				{
					_syncToken = value; 
					OnPropertyChanged("SyncToken");
					_items = null;
				}
			}
		}

		public virtual long? ParentId
		{
			get { return _parentId; }
			set 
			{ 
				if (_parentId != value)
				{
					_parentId = value; 
					OnPropertyChanged("ParentId");
					_items = null;
				}
			}
		}

		public virtual DateTime BusinessDay
		{
			get { return _businessDay; }
			set 
			{ 
				if (_businessDay != value)
				{
					_businessDay = value; 
					OnPropertyChanged("BusinessDay");
					_items = null;
				}
			}
		}

        /// <summary>
        /// Excluded from XML serialization because the dictionary only mirrors the fields already
        /// serialized through the properties.
        /// </summary>
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Built on first read after construction or after any setter change, then returned
                // by reference on later reads until the next change clears it.
                if (_items == null)
                {
                    _items = new Dictionary<string, object>();

                    // Values are boxed copies taken at build time. Editing the returned dictionary
                    // does not write back to the fields, and such edits are lost when a setter
                    // clears the cache.
                    _items.Add("SalesMainId", _salesMainId);
                    _items.Add("RecordType", _recordType);
                    _items.Add("TransactionId", _transactionId);
                    _items.Add("RecordSubType", _recordSubType);
                    _items.Add("EntityId", _entityId);
                    _items.Add("RegisterId", _registerId);
                    _items.Add("PollDate", _pollDate);
                    _items.Add("PollCount", _pollCount);
                    _items.Add("PollAmount", _pollAmount);
                    _items.Add("ClerkId", _clerkId);
                    _items.Add("ClerkName", _clerkName);
                    _items.Add("CustomerId", _customerId);
                    _items.Add("Synced", _synced);
                    _items.Add("PluCodeId", _pluCodeId);
                    _items.Add("PluCode", _pluCode);
                    _items.Add("SequenceNo", _sequenceNo);
                    _items.Add("Flag", _flag);
                    _items.Add("ApplyTax", _applyTax);
                    _items.Add("ItemTax", _itemTax);
                    _items.Add("ItemDiscount", _itemDiscount);
                    _items.Add("PriceLevel", _priceLevel);
                    _items.Add("DateAdded", _dateAdded);
                    _items.Add("SubTypeDescription", _subTypeDescription);
                    _items.Add("PosTransactionId", _posTransactionId);
                    _items.Add("TransactionVersion", _transactionVersion);
                    _items.Add("SyncToken", _syncToken);
                    _items.Add("ParentId", _parentId);
                    _items.Add("BusinessDay", _businessDay);

                }

                // Key order and names match PropertyInformation and the constructor column names,
                // so the three stay aligned when a field is added.
                return _items;
            }
        }
		/// <summary>
		/// Builds the shared placeholder on first access and returns that same object afterwards.
		/// </summary>
		public static SalesMain Empty
		{
			get
			{
				// The null check carries no locking, so two threads reaching it together can each
				// build an instance; the last one stored is the one kept.
				if (_empty == null)
				{
					_empty = new SalesMain();

                    // Values go through the setters, so only those that differ from the defaults
                    // raise OnPropertyChanged. For example, SalesMainId goes from 0 to
                    // Int64.MinValue and notifies, while RecordType stays null and ClerkName stays
                    // String.Empty, so neither notifies.
                    _empty.SalesMainId = Int64.MinValue;
                    _empty.RecordType = null;
                    _empty.TransactionId = Int64.MinValue;
                    _empty.RecordSubType = null;
                    _empty.EntityId = Int32.MinValue;
                    _empty.RegisterId = 0;
                    _empty.PollDate = null;
                    _empty.PollCount = 0;
                    _empty.PollAmount = 0;
                    _empty.ClerkId = Int32.MinValue;
                    _empty.ClerkName = String.Empty;
                    _empty.CustomerId = null;
                    _empty.Synced = 0;
                    _empty.PluCodeId = null;
                    _empty.PluCode = String.Empty;
                    _empty.SequenceNo = null;
                    _empty.Flag = Int32.MinValue;
                    _empty.ApplyTax = 0;
                    _empty.ItemTax = null;
                    _empty.ItemDiscount = null;
                    _empty.PriceLevel = null;
                    _empty.DateAdded = MxConstants.DATETIME_NULL;
                    _empty.SubTypeDescription = null;
                    _empty.PosTransactionId = null;
                    _empty.TransactionVersion = 0;
                    _empty.SyncToken = null;
                    _empty.ParentId = null;
                    // These values are the same fallbacks the reader and dictionary constructors
                    // pass, so an instance built from a row with none of these columns would hold
                    // the same values as Empty.
                    _empty.BusinessDay = MxConstants.DATETIME_NULL;
				}

				return _empty;			
			}
		}

		/// <summary>
		/// Looks up each public property by name through reflection and returns a new collection on
		/// every call, in the same order as Items.
		/// </summary>
		public static PropertyInfoCollection PropertyInformation()
		{
			PropertyInfoCollection propertyInformation = new PropertyInfoCollection();
			Type thisType = typeof(SalesMain);

			// Type.GetProperty returns null for a name that does not exist, so renaming a property
			// without updating its string here would put a null entry into the collection.
			propertyInformation.Add(thisType.GetProperty("SalesMainId"));
			propertyInformation.Add(thisType.GetProperty("RecordType"));
			propertyInformation.Add(thisType.GetProperty("TransactionId"));
			propertyInformation.Add(thisType.GetProperty("RecordSubType"));
			propertyInformation.Add(thisType.GetProperty("EntityId"));
			propertyInformation.Add(thisType.GetProperty("RegisterId"));
			propertyInformation.Add(thisType.GetProperty("PollDate"));
			propertyInformation.Add(thisType.GetProperty("PollCount"));
			propertyInformation.Add(thisType.GetProperty("PollAmount"));
			propertyInformation.Add(thisType.GetProperty("ClerkId"));
			propertyInformation.Add(thisType.GetProperty("ClerkName"));
			propertyInformation.Add(thisType.GetProperty("CustomerId"));
			propertyInformation.Add(thisType.GetProperty("Synced"));
			propertyInformation.Add(thisType.GetProperty("PluCodeId"));
			propertyInformation.Add(thisType.GetProperty("PluCode"));
			propertyInformation.Add(thisType.GetProperty("SequenceNo"));
			propertyInformation.Add(thisType.GetProperty("Flag"));
			propertyInformation.Add(thisType.GetProperty("ApplyTax"));
			propertyInformation.Add(thisType.GetProperty("ItemTax"));
			propertyInformation.Add(thisType.GetProperty("ItemDiscount"));
			propertyInformation.Add(thisType.GetProperty("PriceLevel"));
			propertyInformation.Add(thisType.GetProperty("DateAdded"));
			propertyInformation.Add(thisType.GetProperty("SubTypeDescription"));
			propertyInformation.Add(thisType.GetProperty("PosTransactionId"));
			propertyInformation.Add(thisType.GetProperty("TransactionVersion"));
			propertyInformation.Add(thisType.GetProperty("SyncToken"));
			propertyInformation.Add(thisType.GetProperty("ParentId"));
			propertyInformation.Add(thisType.GetProperty("BusinessDay"));

			return propertyInformation;
		}

		/// <summary>
		/// Returns the full PropertyInformation list, so reader-based mapping uses the same 28
		/// properties as every other path.
		/// </summary>
		public static PropertyInfoCollection ReaderPropertyInformation()
		{
			return SalesMain.PropertyInformation();
		}
	}
}
