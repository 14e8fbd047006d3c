namespace Brinofen.POS.TimePunchImport.BusinessObjects
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Data;
	using System.Data.SqlClient;
	using System.Diagnostics;
	using System.Linq;
	using System.Reflection;
	using System.Xml.Serialization;
	
	using Brinofen.Common.Collections;
	using Brinofen.Common.Data;
	using Brinofen.Common.Domain;
	using RENVATEC.Utilities;

	/// <summary>
	/// The SalesMain class implements <see cref="Brinofen.Common.Domain.EntityBase"/> and 
	/// represents the persistent object for the Sales Main table.
	/// </summary>
	[Serializable]
	public class SalesMain : EntityBase
	{
    #region Constructors
		/// <overloads>Supports instantiation of the object.</overloads>
		/// <summary>
		/// The default constructor - creates an empty instance of the object.
		/// </summary>
    public SalesMain() : base() { }

    /// <summary>
    /// Constructor that initializes the values in the business object.
    /// </summary>
    public SalesMain(Int64? salesMainId, String recordType, Int64? transactionId, String recordSubType, Int32 entityId, Int32 registerId, DateTime pollDate, Double pollCount, Decimal pollAmount, Int32 clerkId, String clerkName, String customerId, Int32 synced, Int64? pluCodeId, String pluCode, Int32? sequenceNo, Int32? flag, Int32 applyTax, Decimal? itemTax, Decimal? itemDiscount, String priceLevel, DateTime dateAdded, String subTypeDescription, Int64? posTransactionId, Int32? transactionVersion, Int64? parentId, DateTime? businessDay) : this()
    {
      this._salesMainId = salesMainId;
      this._recordType = recordType;
      this._transactionId = transactionId;
      this._recordSubType = recordSubType;
      this._entityId = entityId;
      this._registerId = registerId;
      this._pollDate = pollDate;
      this._pollCount = pollCount;
      this._pollAmount = pollAmount;
      this._clerkId = clerkId;
      this._clerkName = clerkName;
      this._customerId = customerId;
      this._synced = synced;
      this._pluCodeId = pluCodeId;
      this._pluCode = pluCode;
      this._sequenceNo = sequenceNo;
      this._flag = flag;
      this._applyTax = applyTax;
      this._itemTax = itemTax;
      this._itemDiscount = itemDiscount;
      this._priceLevel = priceLevel;
      this._dateAdded = dateAdded;
      this._subTypeDescription = subTypeDescription;
      this._posTransactionId = posTransactionId;
      this._transactionVersion = transactionVersion;
      this._parentId = parentId;
      this._businessDay = businessDay;
    }
/// <summary>
		/// Initializes the data from a data dictionary.
		/// </summary>
		public SalesMain(IDictionary dictionary) : this()
		{
      _salesMainId = DataHelper.TryGetValueFromDictionary<Int64?>(dictionary, "SalesMainId", null);
      _recordType = DataHelper.TryGetValueFromDictionary(dictionary, "RecordType", "T");
      _transactionId = DataHelper.TryGetValueFromDictionary<Int64?>(dictionary, "TransactionId", 0L);
      _recordSubType = DataHelper.TryGetValueFromDictionary<String>(dictionary, "RecordSubType", null);
      _entityId = DataHelper.TryGetValueFromDictionary(dictionary, "EntityId", int.MinValue);
      _registerId = DataHelper.TryGetValueFromDictionary(dictionary, "RegisterId", 0);
      _pollDate = DataHelper.TryGetValueFromDictionary(dictionary, "PollDate", MxConstants.DATETIME_NULL);
      _pollCount = DataHelper.TryGetValueFromDictionary(dictionary, "PollCount", 0.0);
      _pollAmount = DataHelper.TryGetValueFromDictionary(dictionary, "PollAmount", 0.0M);
      _clerkId = DataHelper.TryGetValueFromDictionary(dictionary, "ClerkId", int.MinValue);
      _clerkName = DataHelper.TryGetValueFromDictionary(dictionary, "ClerkName", string.Empty);
      _customerId = DataHelper.TryGetValueFromDictionary<String>(dictionary, "CustomerId", null);
      _synced = DataHelper.TryGetValueFromDictionary(dictionary, "Synced", 0);
      _pluCodeId = DataHelper.TryGetValueFromDictionary<Int64?>(dictionary, "PluCodeId", null);
      _pluCode = DataHelper.TryGetValueFromDictionary(dictionary, "PluCode", string.Empty);
      _sequenceNo = DataHelper.TryGetValueFromDictionary<Int32?>(dictionary, "SequenceNo", null);
      _flag = DataHelper.TryGetValueFromDictionary<Int32?>(dictionary, "Flag", null);
      _applyTax = DataHelper.TryGetValueFromDictionary(dictionary, "ApplyTax", 0);
      _itemTax = DataHelper.TryGetValueFromDictionary<Decimal?>(dictionary, "ItemTax", null);
      _itemDiscount = DataHelper.TryGetValueFromDictionary<Decimal?>(dictionary, "ItemDiscount", null);
      _priceLevel = DataHelper.TryGetValueFromDictionary<String>(dictionary, "PriceLevel", null);
      _dateAdded = DataHelper.TryGetValueFromDictionary(dictionary, "DateAdded", MxConstants.DATETIME_NULL);
      _subTypeDescription = DataHelper.TryGetValueFromDictionary<String>(dictionary, "SubTypeDescription", null);
      _posTransactionId = DataHelper.TryGetValueFromDictionary<Int64?>(dictionary, "PosTransactionId", null);
      _transactionVersion = DataHelper.TryGetValueFromDictionary<Int32?>(dictionary, "TransactionVersion", 0);
      _parentId = DataHelper.TryGetValueFromDictionary<Int64?>(dictionary, "ParentId", null);
      _businessDay = DataHelper.TryGetValueFromDictionary<DateTime?>(dictionary, "BusinessDay", null);
		}
		#endregion

    #region Properties
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int64? _salesMainId;
    /// <summary>
    /// The SalesMainId property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int64? SalesMainId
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
    } // SalesMainId
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _recordType = "T";
    /// <summary>
    /// The RecordType property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual String RecordType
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
    } // RecordType
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int64? _transactionId = 0;
    /// <summary>
    /// The TransactionId property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int64? TransactionId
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
    } // TransactionId
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _recordSubType;
    /// <summary>
    /// The RecordSubType property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual String RecordSubType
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
    } // RecordSubType
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _entityId;
    /// <summary>
    /// The EntityId property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int32 EntityId
    {
      get { return _entityId; }
      set
      {
        if ((object)_entityId == null && (object)value != null ||
          ((object)value != null && !_entityId.Equals(value)))
        {
          _entityId = value;
          OnPropertyChanged("EntityId");
          _items = null;
        }
      }
    } // EntityId
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _registerId;
    /// <summary>
    /// The RegisterId property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int32 RegisterId
    {
      get { return _registerId; }
      set
      {
        if ((object)_registerId == null && (object)value != null ||
          ((object)value != null && !_registerId.Equals(value)))
        {
          _registerId = value;
          OnPropertyChanged("RegisterId");
          _items = null;
        }
      }
    } // RegisterId
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private DateTime _pollDate;
    /// <summary>
    /// The PollDate property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual DateTime PollDate
    {
      get { return _pollDate; }
      set
      {
        if ((object)_pollDate == null && (object)value != null ||
          ((object)value != null && !_pollDate.Equals(value)))
        {
          _pollDate = value;
          OnPropertyChanged("PollDate");
          _items = null;
        }
      }
    } // PollDate
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Double _pollCount;
    /// <summary>
    /// The PollCount property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Double PollCount
    {
      get { return _pollCount; }
      set
      {
        if ((object)_pollCount == null && (object)value != null ||
          ((object)value != null && !_pollCount.Equals(value)))
        {
          _pollCount = value;
          OnPropertyChanged("PollCount");
          _items = null;
        }
      }
    } // PollCount
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Decimal _pollAmount;
    /// <summary>
    /// The PollAmount property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Decimal PollAmount
    {
      get { return _pollAmount; }
      set
      {
        if ((object)_pollAmount == null && (object)value != null ||
          ((object)value != null && !_pollAmount.Equals(value)))
        {
          _pollAmount = value;
          OnPropertyChanged("PollAmount");
          _items = null;
        }
      }
    } // PollAmount
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _clerkId;
    /// <summary>
    /// The ClerkId property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int32 ClerkId
    {
      get { return _clerkId; }
      set
      {
        if ((object)_clerkId == null && (object)value != null ||
          ((object)value != null && !_clerkId.Equals(value)))
        {
          _clerkId = value;
          OnPropertyChanged("ClerkId");
          _items = null;
        }
      }
    } // ClerkId
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _clerkName = string.Empty;
    /// <summary>
    /// The ClerkName property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual String ClerkName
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
    } // ClerkName
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _customerId;
    /// <summary>
    /// The CustomerId property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual String CustomerId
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
    } // CustomerId
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _synced;
    /// <summary>
    /// The Synced property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int32 Synced
    {
      get { return _synced; }
      set
      {
        if ((object)_synced == null && (object)value != null ||
          ((object)value != null && !_synced.Equals(value)))
        {
          _synced = value;
          OnPropertyChanged("Synced");
          _items = null;
        }
      }
    } // Synced
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int64? _pluCodeId;
    /// <summary>
    /// The PluCodeId property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int64? PluCodeId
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
    } // PluCodeId
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _pluCode = string.Empty;
    /// <summary>
    /// The PluCode property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual String PluCode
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
    } // PluCode
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32? _sequenceNo;
    /// <summary>
    /// The SequenceNo property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int32? SequenceNo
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
    } // SequenceNo
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32? _flag;
    /// <summary>
    /// The Flag property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int32? Flag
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
    } // Flag
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32 _applyTax;
    /// <summary>
    /// The ApplyTax property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int32 ApplyTax
    {
      get { return _applyTax; }
      set
      {
        if ((object)_applyTax == null && (object)value != null ||
          ((object)value != null && !_applyTax.Equals(value)))
        {
          _applyTax = value;
          OnPropertyChanged("ApplyTax");
          _items = null;
        }
      }
    } // ApplyTax
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Decimal? _itemTax;
    /// <summary>
    /// The ItemTax property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Decimal? ItemTax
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
    } // ItemTax
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Decimal? _itemDiscount;
    /// <summary>
    /// The ItemDiscount property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Decimal? ItemDiscount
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
    } // ItemDiscount
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _priceLevel;
    /// <summary>
    /// The PriceLevel property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual String PriceLevel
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
    } // PriceLevel
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private DateTime _dateAdded;
    /// <summary>
    /// The DateAdded property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual DateTime DateAdded
    {
      get { return _dateAdded; }
      set
      {
        if ((object)_dateAdded == null && (object)value != null ||
          ((object)value != null && !_dateAdded.Equals(value)))
        {
          _dateAdded = value;
          OnPropertyChanged("DateAdded");
          _items = null;
        }
      }
    } // DateAdded
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private String _subTypeDescription;
    /// <summary>
    /// The SubTypeDescription property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual String SubTypeDescription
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
    } // SubTypeDescription
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int64? _posTransactionId;
    /// <summary>
    /// The PosTransactionId property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int64? PosTransactionId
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
    } // PosTransactionId
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int32? _transactionVersion = 0;
    /// <summary>
    /// The TransactionVersion property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int32? TransactionVersion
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
    } // TransactionVersion
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private Int64? _parentId;
    /// <summary>
    /// The ParentId property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual Int64? ParentId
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
    } // ParentId
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private DateTime? _businessDay;
    /// <summary>
    /// The BusinessDay property gets/sets the value of the corresponding data field in the data row.
    /// </summary>
    public virtual DateTime? BusinessDay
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
    } // BusinessDay
    
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private static SalesMain _empty;

    private Dictionary<String, object> _items;

    /// <summary>
    /// The Items command returns an dictionary containing all
    /// the fields and values in the business object instance.
    /// </summary>
    [XmlIgnore]
    public override Dictionary<String, object> Items
    {
      get
      {
        if (_items == null)
        {
          _items = new Dictionary<string, object>();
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
          _items.Add("ParentId", _parentId);
          _items.Add("BusinessDay", _businessDay);
        }
        return _items;
      }
    } // Items
    
    /// <summary>
    /// The Empty property returns a version of the business object in a
    /// new and empty state - a property cannot be used for
    /// reference parameters.
    /// </summary>
    public new static SalesMain Empty
    {
      get
      {
        if (_empty == null)
        {
          _empty = new SalesMain();
          _empty.SalesMainId = null;
          _empty.RecordType = "T";
          _empty.TransactionId = 0;
          _empty.RecordSubType = null;
          _empty.EntityId = int.MinValue;
          _empty.RegisterId = 0;
          _empty.PollDate = MxConstants.DATETIME_NULL;
          _empty.PollCount = 0.0;
          _empty.PollAmount = 0.0M;
          _empty.ClerkId = int.MinValue;
          _empty.ClerkName = string.Empty;
          _empty.CustomerId = null;
          _empty.Synced = 0;
          _empty.PluCodeId = null;
          _empty.PluCode = string.Empty;
          _empty.SequenceNo = null;
          _empty.Flag = null;
          _empty.ApplyTax = 0;
          _empty.ItemTax = null;
          _empty.ItemDiscount = null;
          _empty.PriceLevel = null;
          _empty.DateAdded = MxConstants.DATETIME_NULL;
          _empty.SubTypeDescription = null;
          _empty.PosTransactionId = null;
          _empty.TransactionVersion = 0;
          _empty.ParentId = null;
          _empty.BusinessDay = null;
        }
        return _empty;
      }
    } // Empty
    #endregion
    #region Schema related Definition
    /// <summary>
    /// Provides a description of the business object properties.
    /// </summary>
    public new static PropertyInfoCollection PropertyInformation()
    {
      PropertyInfoCollection info = new PropertyInfoCollection();
      Type type = typeof(SalesMain);

      info.Add(type.GetProperty("SalesMainId"));
      info.Add(type.GetProperty("RecordType"));
      info.Add(type.GetProperty("TransactionId"));
      info.Add(type.GetProperty("RecordSubType"));
      info.Add(type.GetProperty("EntityId"));
      info.Add(type.GetProperty("RegisterId"));
      info.Add(type.GetProperty("PollDate"));
      info.Add(type.GetProperty("PollCount"));
      info.Add(type.GetProperty("PollAmount"));
      info.Add(type.GetProperty("ClerkId"));
      info.Add(type.GetProperty("ClerkName"));
      info.Add(type.GetProperty("CustomerId"));
      info.Add(type.GetProperty("Synced"));
      info.Add(type.GetProperty("PluCodeId"));
      info.Add(type.GetProperty("PluCode"));
      info.Add(type.GetProperty("SequenceNo"));
      info.Add(type.GetProperty("Flag"));
      info.Add(type.GetProperty("ApplyTax"));
      info.Add(type.GetProperty("ItemTax"));
      info.Add(type.GetProperty("ItemDiscount"));
      info.Add(type.GetProperty("PriceLevel"));
      info.Add(type.GetProperty("DateAdded"));
      info.Add(type.GetProperty("SubTypeDescription"));
      info.Add(type.GetProperty("PosTransactionId"));
      info.Add(type.GetProperty("TransactionVersion"));
      info.Add(type.GetProperty("ParentId"));
      info.Add(type.GetProperty("BusinessDay"));
      return info;
    } // PropertyInformation

    /// <summary>
    /// Retrieves the list of properties that should be included in the IDataReader
    /// operations when this class is passed to them.
    /// </summary>
    public new static PropertyInfoCollection ReaderPropertyInformation()
    {
      return PropertyInformation();
    }
    #endregion
    
    #region Enumerators
    /// <summary>
    /// An enumerator that defines the clock types.
    /// </summary>
    public enum ClockType : int
    {
      ClockIn = 1,
      ClockOut = 2,
      BreakIn = 3,
      BreakOut = 4
    }
    #endregion
  } // SalesMain
  
  /// <summary>
  /// Implements a specialized business object list.
  /// </summary>
  [Serializable]
  public class SalesMainList : ValidatableList<SalesMain>
  {
    #region Constructors ...
    /// <summary>
    /// Default constructor.
    /// </summary>
    public SalesMainList() : base() { }

    /// <summary>
    /// Initializes a list from a list of another type.
    /// </summary>
    public SalesMainList(IEnumerable<SalesMain> collection) : base(collection) { }
    #endregion

    #region Exposed methods ...
    /// <summary>
    /// Converts the list to a list of business objects.  This can be used
    /// when working with methods that need a list of business objects.
    /// </summary>
    public List<EntityBase> ToBusinessObjectList()
    {
      return new List<EntityBase>(this.ToArray());
    }

    /// <summary>
    /// Creates a reader for the data in the list.
    /// </summary>
    public MxBusinessObjectDataReader<SalesMain> CreateReader()
    {
      return new MxBusinessObjectDataReader<SalesMain>(this, SalesMain.ReaderPropertyInformation());
    }
    #endregion
  } // SalesMainList
} // Brinofen.POS.TimePunchImport.BusinessObjects
