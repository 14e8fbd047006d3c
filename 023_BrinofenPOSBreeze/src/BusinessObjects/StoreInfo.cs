/*
 * Holds one row of two Int16 values, two Int64 values and a DateTime as a change-notifying entity.
 * Each setter raises OnPropertyChanged and discards the cached Items dictionary only when the new
 * value differs. An instance can come from explicit values, the current IDataReader row or an
 * IDictionary. The reader and dictionary paths fall back to each type's MinValue or DATETIME_NULL,
 * matching the shared Empty instance. PropertyInformation supplies the reflected property list
 * that StoreInfoList hands to its data-reader wrapper.
 */
namespace Brinofen.POS.Breeze.BusinessObjects
{
  using System;
  using System.Collections;
  using System.Collections.Generic;
  using System.Data;
  using System.Diagnostics;
  using System.Reflection;
  using System.Xml.Serialization;
  using Brinofen.Common;
  using Brinofen.Common.Data;
  using Brinofen.Common.Domain;
  using Brinofen.Common.Collections;
  using RENVATEC.Utilities;
  [Serializable]
  public class StoreInfo : EntityBase
  {
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private System.Int16 _storeID;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private System.Int16 _registerID;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private System.Int64 _uniqueIDCount;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private System.DateTime _lastDate;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private System.Int64 _lastTransaction;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private static StoreInfo _empty;

    /// <summary>
    /// Items cache: null until Items is read, and reset to null by any setter that changes a value.
    /// </summary>
    private Dictionary<System.String, System.Object> _items;

    public virtual System.Int16 StoreID
    {
        get
        {
            return _storeID;
        }
    
        set
        {
            if((_storeID == null && value != null) || (value != null && !_storeID.Equals(value)) || (value == null && _storeID != null))
            {
                _storeID = value;
                OnPropertyChanged("StoreID");
                _items = null;
            }
        }
    }

    public virtual System.Int16 RegisterID
    {
        get
        {
            return _registerID;
        }
    
        set
        {
            if((_registerID == null && value != null) || (value != null && !_registerID.Equals(value)) || (value == null && _registerID != null))
            {
                _registerID = value;
                OnPropertyChanged("RegisterID");
                _items = null;
            }
        }
    }

    /// <summary>
    /// This name begins in lower case and is used with that exact casing in the notification, the
    /// Items key, the reader column, the dictionary key and the reflection lookup. GetProperty
    /// matches case-sensitively by default, so all these spellings must stay in step.
    /// </summary>
    public virtual System.Int64 uniqueIDCount
    {
        get
        {
            return _uniqueIDCount;
        }
    
        set
        {
            // Int64.Equals is a plain value compare. Setting 7 over 7 is silent, while 7 to 8
            // raises "uniqueIDCount" and clears Items.
            if((_uniqueIDCount == null && value != null) || (value != null && !_uniqueIDCount.Equals(value)) || (value == null && _uniqueIDCount != null))
            {
                _uniqueIDCount = value;
                OnPropertyChanged("uniqueIDCount");
                _items = null;
            }
        }
    }

    public virtual System.DateTime LastDate
    {
        get
        {
            return _lastDate;
        }
    
        set
        {
            // As with any DateTime here, a value that differs only in Kind compares equal and is
            // not treated as a change.
            if((_lastDate == null && value != null) || (value != null && !_lastDate.Equals(value)) || (value == null && _lastDate != null))
            {
                _lastDate = value;
                OnPropertyChanged("LastDate");
                _items = null;
            }
        }
    }

    public virtual System.Int64 LastTransaction
    {
        get
        {
            return _lastTransaction;
        }
    
        set
        {
            if((_lastTransaction == null && value != null) || (value != null && !_lastTransaction.Equals(value)) || (value == null && _lastTransaction != null))
            {
                _lastTransaction = value;
                OnPropertyChanged("LastTransaction");
                _items = null;
            }
        }
    }

    /// <summary>
    /// Leaves fields at CLR defaults (0 and DateTime.MinValue), not at the sentinels used by Empty.
    /// </summary>
    public StoreInfo()
    {
    }
    
    public StoreInfo(System.Int16 storeID, System.Int16 registerID, System.Int64 uniqueIDCount, System.DateTime lastDate, System.Int64 lastTransaction) : this()
    {
        _storeID = storeID;
        _registerID = registerID;
        _uniqueIDCount = uniqueIDCount;
        _lastDate = lastDate;
        _lastTransaction = lastTransaction;
    }
    /// <summary>
    /// Reads only the current row. The fallbacks are Int16.MinValue (-32768), Int64.MinValue
    /// (-9223372036854775808) and DATETIME_NULL. The literal -9223372036854775808 compiles as a
    /// long because C# treats the minus sign and that literal as one value.
    /// </summary>
    public StoreInfo(IDataReader reader, bool closeAfterRead): this()
    {
        _storeID = DataHelper.TryGetValueFromReader<System.Int16>(reader, "StoreID", -32768);
        _registerID = DataHelper.TryGetValueFromReader<System.Int16>(reader, "RegisterID", -32768);
        _uniqueIDCount = DataHelper.TryGetValueFromReader<System.Int64>(reader, "uniqueIDCount", -9223372036854775808);
        _lastDate = DataHelper.TryGetValueFromReader<System.DateTime>(reader, "LastDate", (System.DateTime) MxConstants.DATETIME_NULL);
        _lastTransaction = DataHelper.TryGetValueFromReader<System.Int64>(reader, "LastTransaction", -9223372036854775808);

        // Closing here ends use of the reader after one row, so StoreInfoList passes false while
        // it loops.
        if(closeAfterRead)
        {
            reader.Close();
        }
    }
    public StoreInfo(IDataReader reader): this(reader, true) {}
    
    public StoreInfo(IDictionary dictionary) : this()
    {
        _storeID = DataHelper.TryGetValueFromDictionary<System.Int16>(dictionary, "StoreID", -32768);
        _registerID = DataHelper.TryGetValueFromDictionary<System.Int16>(dictionary, "RegisterID", -32768);
        _uniqueIDCount = DataHelper.TryGetValueFromDictionary<System.Int64>(dictionary, "uniqueIDCount", -9223372036854775808);
        _lastDate = DataHelper.TryGetValueFromDictionary<System.DateTime>(dictionary, "LastDate", (System.DateTime) MxConstants.DATETIME_NULL);
        _lastTransaction = DataHelper.TryGetValueFromDictionary<System.Int64>(dictionary, "LastTransaction", -9223372036854775808);
    }

    /// <summary>
    /// Built on demand from the five fields and kept until a setter changes a value. XmlIgnore
    /// keeps it out of XML serialization.
    /// </summary>
    [XmlIgnore]
    public override Dictionary<System.String, System.Object> Items
    {
        get
        {
            if(_items == null)
            {
                _items = new Dictionary<System.String, System.Object>();
                _items.Add("StoreID", _storeID);
                _items.Add("RegisterID", _registerID);
                _items.Add("uniqueIDCount", _uniqueIDCount);
                _items.Add("LastDate", _lastDate);
                _items.Add("LastTransaction", _lastTransaction);
            }
            return _items;
        }
    }
    /// <summary>
    /// Created once, then shared by every caller. Filling it through the setters raises a
    /// notification for each field that moves off its CLR default, e.g. StoreID from 0 to -32768.
    /// </summary>
    public static StoreInfo Empty
    {
        get
        {
            if(_empty == null)
            {
                _empty = new StoreInfo();
                _empty.StoreID = -32768;
                _empty.RegisterID = -32768;
                _empty.uniqueIDCount = -9223372036854775808;
                _empty.LastDate = (System.DateTime) MxConstants.DATETIME_NULL;
                _empty.LastTransaction = -9223372036854775808;
            }
            return _empty;
        }
    }
    /// <summary>
    /// Builds a new collection per call. A property name that no longer matches makes GetProperty
    /// return null, which is then added to the list.
    /// </summary>
    public static RENVATEC.Utilities.PropertyInfoCollection PropertyInformation()
    {
        RENVATEC.Utilities.PropertyInfoCollection list = new RENVATEC.Utilities.PropertyInfoCollection();
        Type businessObjectType = typeof (StoreInfo);
        list.Add(businessObjectType.GetProperty("StoreID"));
        list.Add(businessObjectType.GetProperty("RegisterID"));
        list.Add(businessObjectType.GetProperty("uniqueIDCount"));
        list.Add(businessObjectType.GetProperty("LastDate"));
        list.Add(businessObjectType.GetProperty("LastTransaction"));
        return list;
    }

    /// <summary>
    /// Returns the PropertyInformation list unchanged for StoreInfoList.CreateReader.
    /// </summary>
    public static RENVATEC.Utilities.PropertyInfoCollection ReaderPropertyInformation()
    {
        return PropertyInformation();
    }
  }
}
