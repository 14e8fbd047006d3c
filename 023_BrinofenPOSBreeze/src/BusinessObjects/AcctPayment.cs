/*
 * Holds one account-payment row as a change-notifying entity with fourteen fields, each exposed
 * through a property whose setter raises OnPropertyChanged and clears the cached Items dictionary
 * only when the new value differs from the stored one. An instance can be built empty, from
 * explicit values, from the current row of an IDataReader, or from an IDictionary keyed by
 * property name. The reader and dictionary paths pass each type's minimum value, DATETIME_NULL,
 * null or false as fallbacks, which are the same values the shared Empty instance holds. Items
 * lazily turns the fields into a name-to-value dictionary. PropertyInformation lists the same
 * fourteen properties by reflection for the data-reader wrapper that AcctPaymentList builds.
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
  public class AcctPayment : EntityBase
  {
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
    private System.Int32 _docket;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private System.String _customerCode;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private System.String _custCategory;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private System.Decimal _value;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private System.Int16 _subAcct;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private System.Boolean _swiped;

    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private System.String _reference;

    /// <summary>
    /// Backing field for Empty: null until Empty is first read, then the one instance every later
    /// read returns.
    /// </summary>
    [DebuggerBrowsable(DebuggerBrowsableState.Never)]
    private static AcctPayment _empty;

    /// <summary>
    /// Cache behind Items. A setter sets it to null whenever it changes a value, so the next read
    /// of Items rebuilds it from the current fields. The constructors write fields directly and
    /// leave it null.
    /// </summary>
    private Dictionary<System.String, System.Object> _items;

    public virtual System.Int16 Site
    {
        get
        {
            return _site;
        }
    
        set
        {
            // The change test lets an assignment of the value already held pass silently, with no
            // notification and the Items cache kept. For example, setting Site to 5 twice raises
            // "Site" only once.
            if((_site == null && value != null) || (value != null && !_site.Equals(value)) || (value == null && _site != null))
            {
                // The field is written before notifying, so a handler that reads Site inside
                // OnPropertyChanged sees the new value.
                _site = value;
                OnPropertyChanged("Site");
                _items = null;
            }
        }
    }

    public virtual System.DateTime Date
    {
        get
        {
            return _date;
        }
    
        set
        {
            // DateTime.Equals compares ticks only, so assigning a value that differs only in
            // DateTimeKind is not treated as a change.
            if((_date == null && value != null) || (value != null && !_date.Equals(value)) || (value == null && _date != null))
            {
                _date = value;
                OnPropertyChanged("Date");
                _items = null;
            }
        }
    }

    public virtual System.DateTime Time
    {
        get
        {
            return _time;
        }
    
        set
        {
            if((_time == null && value != null) || (value != null && !_time.Equals(value)) || (value == null && _time != null))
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
            if((_pOSId == null && value != null) || (value != null && !_pOSId.Equals(value)) || (value == null && _pOSId != null))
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
            if((_shift == null && value != null) || (value != null && !_shift.Equals(value)) || (value == null && _shift != null))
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
            if((_operatorID == null && value != null) || (value != null && !_operatorID.Equals(value)) || (value == null && _operatorID != null))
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
            if((_sequenceNumber == null && value != null) || (value != null && !_sequenceNumber.Equals(value)) || (value == null && _sequenceNumber != null))
            {
                _sequenceNumber = value;
                OnPropertyChanged("SequenceNumber");
                _items = null;
            }
        }
    }

    public virtual System.Int32 Docket
    {
        get
        {
            return _docket;
        }
    
        set
        {
            if((_docket == null && value != null) || (value != null && !_docket.Equals(value)) || (value == null && _docket != null))
            {
                _docket = value;
                OnPropertyChanged("Docket");
                _items = null;
            }
        }
    }

    public virtual System.String CustomerCode
    {
        get
        {
            return _customerCode;
        }
    
        set
        {
            // The clauses are ordered so that Equals is only called on a non-null field. A null
            // field with a non-null value matches the first clause and short-circuits, and null to
            // null matches none. The comparison is ordinal and case-sensitive, so "ab" to "AB"
            // counts as a change.
            if((_customerCode == null && value != null) || (value != null && !_customerCode.Equals(value)) || (value == null && _customerCode != null))
            {
                _customerCode = value;
                OnPropertyChanged("CustomerCode");
                _items = null;
            }
        }
    }

    public virtual System.String CustCategory
    {
        get
        {
            return _custCategory;
        }
    
        set
        {
            // This uses the same null-safe clause order as CustomerCode. Going from "X" to null is
            // caught by the third clause.
            if((_custCategory == null && value != null) || (value != null && !_custCategory.Equals(value)) || (value == null && _custCategory != null))
            {
                _custCategory = value;
                OnPropertyChanged("CustCategory");
                _items = null;
            }
        }
    }

    public virtual System.Decimal Value
    {
        get
        {
            return _value;
        }
    
        set
        {
            // Decimal.Equals compares numeric value and ignores scale, so replacing 1.0m with
            // 1.00m raises nothing and keeps the Items cache.
            if((_value == null && value != null) || (value != null && !_value.Equals(value)) || (value == null && _value != null))
            {
                _value = value;
                OnPropertyChanged("Value");
                _items = null;
            }
        }
    }

    public virtual System.Int16 SubAcct
    {
        get
        {
            return _subAcct;
        }
    
        set
        {
            if((_subAcct == null && value != null) || (value != null && !_subAcct.Equals(value)) || (value == null && _subAcct != null))
            {
                _subAcct = value;
                OnPropertyChanged("SubAcct");
                _items = null;
            }
        }
    }

    public virtual System.Boolean Swiped
    {
        get
        {
            return _swiped;
        }
    
        set
        {
            if((_swiped == null && value != null) || (value != null && !_swiped.Equals(value)) || (value == null && _swiped != null))
            {
                _swiped = value;
                OnPropertyChanged("Swiped");
                _items = null;
            }
        }
    }

    public virtual System.String Reference
    {
        get
        {
            return _reference;
        }
    
        set
        {
            if((_reference == null && value != null) || (value != null && !_reference.Equals(value)) || (value == null && _reference != null))
            {
                _reference = value;
                OnPropertyChanged("Reference");
                _items = null;
            }
        }
    }

    /// <summary>
    /// Leaves every field at its CLR default (0, DateTime.MinValue, null, false). These are not the
    /// sentinels that Empty and the reader constructor use.
    /// </summary>
    public AcctPayment()
    {
    }
    
    /// <summary>
    /// Writes the fields directly instead of through the setters, so no change notifications are
    /// raised and Items is built only on first read.
    /// </summary>
    public AcctPayment(System.Int16 site, System.DateTime date, System.DateTime time, System.Int32 pOSId, System.Int16 shift, System.Int16 operatorID, System.Int32 sequenceNumber, System.Int32 docket, System.String customerCode, System.String custCategory, System.Decimal value, System.Int16 subAcct, System.Boolean swiped, System.String reference) : this()
    {
        _site = site;
        _date = date;
        _time = time;
        _pOSId = pOSId;
        _shift = shift;
        _operatorID = operatorID;
        _sequenceNumber = sequenceNumber;
        _docket = docket;
        _customerCode = customerCode;
        _custCategory = custCategory;
        _value = value;
        _subAcct = subAcct;
        _swiped = swiped;
        _reference = reference;
    }
    /// <summary>
    /// Reads only the row the reader is already positioned on and never calls Read, so the caller
    /// must advance the reader onto a row first. Each column is looked up by the property's name.
    /// The fallbacks are Int16.MinValue (-32768), Int32.MinValue (-2147483648), Decimal.MinValue,
    /// DATETIME_NULL, null or false, the same values Empty assigns.
    /// </summary>
    public AcctPayment(IDataReader reader, bool closeAfterRead): this()
    {
        _site = DataHelper.TryGetValueFromReader<System.Int16>(reader, "Site", -32768);
        _date = DataHelper.TryGetValueFromReader<System.DateTime>(reader, "Date", (System.DateTime) MxConstants.DATETIME_NULL);
        _time = DataHelper.TryGetValueFromReader<System.DateTime>(reader, "Time", (System.DateTime) MxConstants.DATETIME_NULL);
        _pOSId = DataHelper.TryGetValueFromReader<System.Int32>(reader, "POSId", -2147483648);
        _shift = DataHelper.TryGetValueFromReader<System.Int16>(reader, "Shift", -32768);
        _operatorID = DataHelper.TryGetValueFromReader<System.Int16>(reader, "OperatorID", -32768);
        _sequenceNumber = DataHelper.TryGetValueFromReader<System.Int32>(reader, "SequenceNumber", -2147483648);
        _docket = DataHelper.TryGetValueFromReader<System.Int32>(reader, "Docket", -2147483648);
        _customerCode = DataHelper.TryGetValueFromReader<System.String>(reader, "CustomerCode", null);
        _custCategory = DataHelper.TryGetValueFromReader<System.String>(reader, "CustCategory", null);
        _value = DataHelper.TryGetValueFromReader<System.Decimal>(reader, "Value", System.Decimal.MinValue);
        _subAcct = DataHelper.TryGetValueFromReader<System.Int16>(reader, "SubAcct", -32768);
        _swiped = DataHelper.TryGetValueFromReader<System.Boolean>(reader, "Swiped", false);
        _reference = DataHelper.TryGetValueFromReader<System.String>(reader, "Reference", null);

        // With closeAfterRead true, the reader is closed after this single row, so later rows
        // cannot be read. AcctPaymentList passes false for this reason.
        if(closeAfterRead)
        {
            reader.Close();
        }
    }
    /// <summary>
    /// This overload closes the reader after taking the current row, so it fits a result that needs
    /// only one row.
    /// </summary>
    public AcctPayment(IDataReader reader): this(reader, true) {}
    
    /// <summary>
    /// Uses the same keys as Items and the same fallbacks as the reader constructor, writing fields
    /// without notifications.
    /// </summary>
    public AcctPayment(IDictionary dictionary) : this()
    {
        _site = DataHelper.TryGetValueFromDictionary<System.Int16>(dictionary, "Site", -32768);
        _date = DataHelper.TryGetValueFromDictionary<System.DateTime>(dictionary, "Date", (System.DateTime) MxConstants.DATETIME_NULL);
        _time = DataHelper.TryGetValueFromDictionary<System.DateTime>(dictionary, "Time", (System.DateTime) MxConstants.DATETIME_NULL);
        _pOSId = DataHelper.TryGetValueFromDictionary<System.Int32>(dictionary, "POSId", -2147483648);
        _shift = DataHelper.TryGetValueFromDictionary<System.Int16>(dictionary, "Shift", -32768);
        _operatorID = DataHelper.TryGetValueFromDictionary<System.Int16>(dictionary, "OperatorID", -32768);
        _sequenceNumber = DataHelper.TryGetValueFromDictionary<System.Int32>(dictionary, "SequenceNumber", -2147483648);
        _docket = DataHelper.TryGetValueFromDictionary<System.Int32>(dictionary, "Docket", -2147483648);
        _customerCode = DataHelper.TryGetValueFromDictionary<System.String>(dictionary, "CustomerCode", null);
        _custCategory = DataHelper.TryGetValueFromDictionary<System.String>(dictionary, "CustCategory", null);
        _value = DataHelper.TryGetValueFromDictionary<System.Decimal>(dictionary, "Value", System.Decimal.MinValue);
        _subAcct = DataHelper.TryGetValueFromDictionary<System.Int16>(dictionary, "SubAcct", -32768);
        _swiped = DataHelper.TryGetValueFromDictionary<System.Boolean>(dictionary, "Swiped", false);
        _reference = DataHelper.TryGetValueFromDictionary<System.String>(dictionary, "Reference", null);
    }

    /// <summary>
    /// XmlIgnore keeps this derived dictionary out of XML serialization. The first read after
    /// construction or after any changing setter builds a new dictionary with the same fourteen
    /// names PropertyInformation uses. Later reads return that same object until a setter clears
    /// it.
    /// </summary>
    [XmlIgnore]
    public override Dictionary<System.String, System.Object> Items
    {
        get
        {
            if(_items == null)
            {
                _items = new Dictionary<System.String, System.Object>();
                _items.Add("Site", _site);
                _items.Add("Date", _date);
                _items.Add("Time", _time);
                _items.Add("POSId", _pOSId);
                _items.Add("Shift", _shift);
                _items.Add("OperatorID", _operatorID);
                _items.Add("SequenceNumber", _sequenceNumber);
                _items.Add("Docket", _docket);
                _items.Add("CustomerCode", _customerCode);
                _items.Add("CustCategory", _custCategory);
                _items.Add("Value", _value);
                _items.Add("SubAcct", _subAcct);
                _items.Add("Swiped", _swiped);
                _items.Add("Reference", _reference);
            }
            return _items;
        }
    }
    /// <summary>
    /// Created on the first read and shared afterwards. It is filled through the setters, so
    /// notifications fire on the new instance only for values that differ from the CLR defaults.
    /// For example, Site going from 0 to -32768 raises "Site", while CustomerCode = null and Swiped
    /// = false raise nothing. Because every read returns this one object, changing any of its
    /// properties changes what all later Empty reads see.
    /// </summary>
    public static AcctPayment Empty
    {
        get
        {
            if(_empty == null)
            {
                _empty = new AcctPayment();
                _empty.Site = -32768;
                _empty.Date = (System.DateTime) MxConstants.DATETIME_NULL;
                _empty.Time = (System.DateTime) MxConstants.DATETIME_NULL;
                _empty.POSId = -2147483648;
                _empty.Shift = -32768;
                _empty.OperatorID = -32768;
                _empty.SequenceNumber = -2147483648;
                _empty.Docket = -2147483648;
                _empty.CustomerCode = null;
                _empty.CustCategory = null;
                _empty.Value = System.Decimal.MinValue;
                _empty.SubAcct = -32768;
                _empty.Swiped = false;
                _empty.Reference = null;
            }
            return _empty;
        }
    }
    /// <summary>
    /// Builds a new collection on every call, looking up each property by its exact name through
    /// reflection. GetProperty returns null for a name that matches no public property, so renaming
    /// a property means updating its string here, in Items, in the constructors and in the setter's
    /// notification.
    /// </summary>
    public static RENVATEC.Utilities.PropertyInfoCollection PropertyInformation()
    {
        RENVATEC.Utilities.PropertyInfoCollection list = new RENVATEC.Utilities.PropertyInfoCollection();
        Type businessObjectType = typeof (AcctPayment);
        list.Add(businessObjectType.GetProperty("Site"));
        list.Add(businessObjectType.GetProperty("Date"));
        list.Add(businessObjectType.GetProperty("Time"));
        list.Add(businessObjectType.GetProperty("POSId"));
        list.Add(businessObjectType.GetProperty("Shift"));
        list.Add(businessObjectType.GetProperty("OperatorID"));
        list.Add(businessObjectType.GetProperty("SequenceNumber"));
        list.Add(businessObjectType.GetProperty("Docket"));
        list.Add(businessObjectType.GetProperty("CustomerCode"));
        list.Add(businessObjectType.GetProperty("CustCategory"));
        list.Add(businessObjectType.GetProperty("Value"));
        list.Add(businessObjectType.GetProperty("SubAcct"));
        list.Add(businessObjectType.GetProperty("Swiped"));
        list.Add(businessObjectType.GetProperty("Reference"));
        return list;
    }

    /// <summary>
    /// Returns exactly the PropertyInformation list, so the data reader created by AcctPaymentList
    /// exposes all fourteen properties.
    /// </summary>
    public static RENVATEC.Utilities.PropertyInfoCollection ReaderPropertyInformation()
    {
        return PropertyInformation();
    }
  }
}
