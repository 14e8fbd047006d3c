/*
 * Represents one void record as a change-tracked entity of nineteen fields, filled from the
 * current row of a data reader, from a dictionary or from constructor arguments. A property setter
 * stores a new value only when it differs from the stored one; it then raises a change
 * notification and drops the cached Items dictionary, which the Items getter rebuilds on its next
 * read. The reader and dictionary constructors pass sentinel fallbacks (MinValue for numbers,
 * MxConstants.DATETIME_NULL for dates, null for strings, false for the flag), and the shared Empty
 * instance carries the same sentinels. PropertyInformation lists the same properties in the same
 * order as Items.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml.Serialization;
using Brinofen.Common.Data;
using System.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    [Serializable()]
    public class Voids : EntityBase
    {
        #region "Value & Metadata"
        
        /// <summary>
        /// Backing fields are hidden from the debugger so only the public properties show. They
        /// hold the state that Items snapshots, and writing them directly, as the constructors do,
        /// raises no change notification.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private System.Int16 _site;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private System.DateTime _date;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private System.DateTime _time;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private System.Int32 _pOSId;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private System.Int16 _shift;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private System.Int16 _operatorID;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private System.Int32 _sequenceNumber;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private System.Int32 _docket;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _productCode;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _customerCode;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _price;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _quantity;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _productGroup;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _productDept;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _custCategory;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _cost;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _value;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private string _reference;

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private bool _swiped;

        /// <summary>
        /// Created lazily by the Empty getter and never reset once set.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private static Voids _empty;

        /// <summary>
        /// Cache behind Items. Null means it must be rebuilt, and every setter that stores a change
        /// sets it back to null, so an older dictionary never hides a change made through a setter.
        /// </summary>
        private Dictionary<string, object> _items;

        #endregion
        #region "Complex Props"
        public virtual System.DateTime FullDate
        {
            get
            {
                // Joins the calendar day of Date with the time of day of Time, dropping the day
                // part of Time and the clock part of Date. If Date holds a day at 09:00 and Time
                // holds 14:30:15 on some other day, the result is Date's day at 14:30:15. It has
                // no setter and appears in neither Items nor PropertyInformation.
                return this._date.Date + this._time.TimeOfDay;
            }
        } 
        #endregion
        #region "Props"
        public virtual System.Int16 Site
        {
            get
            {
                return this._site;
            }
            set
            {
                // For a value type such as Int16 the null tests never hold, so the update runs
                // only when Equals reports a different value. Assigning the current value again
                // leaves the field, the notification and the cache untouched. Example: with Site
                // at 3, setting 3 does nothing, while setting 4 stores it, raises a change for
                // "Site" and clears _items.
                if ((this._site == null && value != null || 
                    (value != null && !this._site.Equals(value) || 
                    value == null && this._site != null)))
                {
                    this._site = value;
                    OnPropertyChanged("Site");

                    // Only writes made through setters clear the cache. The constructors write
                    // fields while the cache is still null.
                    _items = null;
                }
            }
        }

        public virtual System.DateTime Date
        {
            get
            {
                return this._date;
            }
            set
            {
                if ((this._date == null && value != null || 
                    (value != null && !this._date.Equals(value) || 
                    value == null && this._date != null)))
                {
                    this._date = value;
                    // Changing Date also changes FullDate, but only a "Date" notification is
                    // raised, none for FullDate.
                    OnPropertyChanged("Date");

                    _items = null;
                }
            }
        }

        public virtual System.DateTime Time
        {
            get
            {
                return this._time;
            }
            set
            {
                if ((this._time == null && value != null || 
                    (value != null && !this._time.Equals(value) || 
                    value == null && this._time != null)))
                {
                    this._time = value;
                    // As with Date, FullDate changes along with Time without a notification of its
                    // own.
                    OnPropertyChanged("Time");

                    _items = null;
                }
            }
        }

        public virtual System.Int32 POSId
        {
            get
            {
                return this._pOSId;
            }
            set
            {
                if ((this._pOSId == null && value != null || 
                    (value != null && !this._pOSId.Equals(value) || 
                    value == null && this._pOSId != null)))
                {
                    this._pOSId = value;
                    OnPropertyChanged("POSId");

                    _items = null;
                }
            }
        }

        public virtual System.Int16 Shift
        {
            get
            {
                return this._shift;
            }
            set
            {
                if ((this._shift == null && value != null || 
                    (value != null && !this._shift.Equals(value) || 
                    value == null && this._shift != null)))
                {
                    this._shift = value;
                    OnPropertyChanged("Shift");

                    _items = null;
                }
            }
        }

        public virtual System.Int16 OperatorID
        {
            get
            {
                return this._operatorID;
            }
            set
            {
                if ((this._operatorID == null && value != null || 
                    (value != null && !this._operatorID.Equals(value) || 
                    value == null && this._operatorID != null)))
                {
                    this._operatorID = value;
                    OnPropertyChanged("OperatorID");

                    _items = null;
                }
            }
        }

        public virtual System.Int32 SequenceNumber
        {
            get
            {
                return this._sequenceNumber;
            }
            set
            {
                if ((this._sequenceNumber == null && value != null || 
                    (value != null && !this._sequenceNumber.Equals(value) || 
                    value == null && this._sequenceNumber != null)))
                {
                    this._sequenceNumber = value;
                    OnPropertyChanged("SequenceNumber");

                    _items = null;
                }
            }
        }

        public virtual System.Int32 Docket
        {
            get
            {
                return this._docket;
            }
            set
            {
                if ((this._docket == null && value != null || 
                    (value != null && !this._docket.Equals(value) || 
                    value == null && this._docket != null)))
                {
                    this._docket = value;
                    OnPropertyChanged("Docket");

                    _items = null;
                }
            }
        }

        public virtual string ProductCode
        {
            get
            {
                return this._productCode;
            }
            set
            {
                // For strings all three branches matter: null to text, text to null and text to
                // different text each count as a change, while null to null does not. The null
                // test comes first, so Equals is never called on a null field. The comparison is
                // case-sensitive, so replacing "ab" with "AB" raises a notification.
                if ((this._productCode == null && value != null || 
                    (value != null && !this._productCode.Equals(value) || 
                    value == null && this._productCode != null)))
                {
                    this._productCode = value;
                    OnPropertyChanged("ProductCode");

                    _items = null;
                }
            }
        }

        public virtual string CustomerCode
        {
            get
            {
                return this._customerCode;
            }
            set
            {
                if ((this._customerCode == null && value != null || 
                    (value != null && !this._customerCode.Equals(value) || 
                    value == null && this._customerCode != null)))
                {
                    this._customerCode = value;
                    OnPropertyChanged("CustomerCode");

                    _items = null;
                }
            }
        }

        public virtual decimal Price
        {
            get
            {
                return this._price;
            }
            set
            {
                // decimal.Equals compares numeric value and not scale, so replacing 1.0 with 1.00
                // counts as no change and the old scale is kept.
                if ((this._price == null && value != null || 
                    (value != null && !this._price.Equals(value) || 
                    value == null && this._price != null)))
                {
                    this._price = value;
                    OnPropertyChanged("Price");

                    _items = null;
                }
            }
        }

        public virtual double Quantity
        {
            get
            {
                return this._quantity;
            }
            set
            {
                // double.Equals treats NaN as equal to NaN, so setting NaN twice raises only one
                // notification. It also treats 0.0 and -0.0 as equal, so switching between them is
                // not stored.
                if ((this._quantity == null && value != null || 
                    (value != null && !this._quantity.Equals(value) || 
                    value == null && this._quantity != null)))
                {
                    this._quantity = value;
                    OnPropertyChanged("Quantity");

                    _items = null;
                }
            }
        }

        public virtual string ProductGroup
        {
            get
            {
                return this._productGroup;
            }
            set
            {
                if ((this._productGroup == null && value != null || 
                    (value != null && !this._productGroup.Equals(value) || 
                    value == null && this._productGroup != null)))
                {
                    this._productGroup = value;
                    OnPropertyChanged("ProductGroup");

                    _items = null;
                }
            }
        }

        public virtual string ProductDept
        {
            get
            {
                return this._productDept;
            }
            set
            {
                if ((this._productDept == null && value != null || 
                    (value != null && !this._productDept.Equals(value) || 
                    value == null && this._productDept != null)))
                {
                    this._productDept = value;
                    OnPropertyChanged("ProductDept");

                    _items = null;
                }
            }
        }

        public virtual string CustCategory
        {
            get
            {
                return this._custCategory;
            }
            set
            {
                if ((this._custCategory == null && value != null || 
                    (value != null && !this._custCategory.Equals(value) || 
                    value == null && this._custCategory != null)))
                {
                    this._custCategory = value;
                    OnPropertyChanged("CustCategory");

                    _items = null;
                }
            }
        }

        public virtual decimal Cost
        {
            get
            {
                return this._cost;
            }
            set
            {
                if ((this._cost == null && value != null || 
                    (value != null && !this._cost.Equals(value) || 
                    value == null && this._cost != null)))
                {
                    this._cost = value;
                    OnPropertyChanged("Cost");

                    _items = null;
                }
            }
        }

        public virtual decimal Value
        {
            get
            {
                return this._value;
            }
            set
            {
                // Inside this setter, value is the incoming argument and this._value is the stored
                // field. The comparison therefore works the same as in the other setters despite
                // the shared name.
                if ((this._value == null && value != null || 
                    (value != null && !this._value.Equals(value) || 
                    value == null && this._value != null)))
                {
                    this._value = value;
                    OnPropertyChanged("Value");

                    _items = null;
                }
            }
        }

        public virtual string Reference
        {
            get
            {
                return this._reference;
            }
            set
            {
                if ((this._reference == null && value != null || 
                    (value != null && !this._reference.Equals(value) || 
                    value == null && this._reference != null)))
                {
                    this._reference = value;
                    OnPropertyChanged("Reference");

                    _items = null;
                }
            }
        }

        public virtual bool Swiped
        {
            get
            {
                return this._swiped;
            }
            set
            {
                // false is both the bool default and the Empty sentinel, so an unset flag and a
                // stored false cannot be told apart.
                if ((this._swiped == null && value != null || 
                    (value != null && !this._swiped.Equals(value) || 
                    value == null && this._swiped != null)))
                {
                    this._swiped = value;
                    OnPropertyChanged("Swiped");

                    _items = null;
                }
            }
        } 
        #endregion
        #region "Constructors"

        /// <summary>
        /// Leaves every field at its CLR default (0, DateTime.MinValue, null, false), which differs
        /// from the sentinels used by Empty and the loading constructors. A new Voids has Site 0,
        /// while Empty has Site -32768.
        /// </summary>
        public Voids()
        {
        }

        /// <summary>
        /// Copies each argument straight into its field without going through the setters. No
        /// change notifications are raised, and _items stays null until Items is first read.
        /// </summary>
        public Voids(System.Int16 site, System.DateTime date, System.DateTime time, System.Int32 pOSId, System.Int16 shift, System.Int16 operatorID, System.Int32 sequenceNumber, System.Int32 docket, string productCode, string customerCode, decimal price, double quantity, string productGroup, string productDept, string custCategory, decimal cost, decimal value, string reference, bool swiped) : this()
        {
            this._site = site;
            this._date = date;
            this._time = time;
            this._pOSId = pOSId;
            this._shift = shift;
            this._operatorID = operatorID;
            this._sequenceNumber = sequenceNumber;
            this._docket = docket;
            this._productCode = productCode;
            this._customerCode = customerCode;
            this._price = price;
            this._quantity = quantity;
            this._productGroup = productGroup;
            this._productDept = productDept;
            this._custCategory = custCategory;
            this._cost = cost;
            this._value = value;
            this._reference = reference;
            this._swiped = swiped;
        }

        /// <summary>
        /// Reads only the row the reader is already on and never calls Read, so the caller must
        /// have advanced the reader first. Each column name matches its property name, and each
        /// call passes a fallback equal to the matching Empty value.
        /// </summary>
        public Voids(IDataReader reader, bool closeAfterRead): this()
        {
            //Attributes or Reference typed Fields, excluding Aggregates and TSQL types.
            this._site = DataHelper.TryGetValueFromReader<System.Int16>(reader, "Site", System.Int16.MinValue);
            this._date = DataHelper.TryGetValueFromReader<System.DateTime>(reader, "Date", MxConstants.DATETIME_NULL);
            this._time = DataHelper.TryGetValueFromReader<System.DateTime>(reader, "Time", MxConstants.DATETIME_NULL);
            this._pOSId = DataHelper.TryGetValueFromReader<System.Int32>(reader, "POSId", System.Int32.MinValue);
            this._shift = DataHelper.TryGetValueFromReader<System.Int16>(reader, "Shift", System.Int16.MinValue);
            this._operatorID = DataHelper.TryGetValueFromReader<System.Int16>(reader, "OperatorID", System.Int16.MinValue);
            this._sequenceNumber = DataHelper.TryGetValueFromReader<System.Int32>(reader, "SequenceNumber", System.Int32.MinValue);
            this._docket = DataHelper.TryGetValueFromReader<System.Int32>(reader, "Docket", System.Int32.MinValue);
            // String columns fall back to null rather than to an empty string, matching Empty.
            this._productCode = DataHelper.TryGetValueFromReader<string>(reader, "ProductCode", null);
            this._customerCode = DataHelper.TryGetValueFromReader<string>(reader, "CustomerCode", null);
            this._price = DataHelper.TryGetValueFromReader<decimal>(reader, "Price", decimal.MinValue);
            this._quantity = DataHelper.TryGetValueFromReader<double>(reader, "Quantity", double.MinValue);
            this._productGroup = DataHelper.TryGetValueFromReader<string>(reader, "ProductGroup", null);
            this._productDept = DataHelper.TryGetValueFromReader<string>(reader, "ProductDept", null);
            this._custCategory = DataHelper.TryGetValueFromReader<string>(reader, "CustCategory", null);
            this._cost = DataHelper.TryGetValueFromReader<decimal>(reader, "Cost", decimal.MinValue);
            this._value = DataHelper.TryGetValueFromReader<decimal>(reader, "Value", decimal.MinValue);
            this._reference = DataHelper.TryGetValueFromReader<string>(reader, "Reference", null);
            this._swiped = DataHelper.TryGetValueFromReader<bool>(reader, "Swiped", false);

            //Reader Parameters
            if (closeAfterRead)
            {
                // Closing here ends use of the reader after one row. A caller loading many rows in
                // a loop must pass false and close the reader itself, as CashDropList does for its
                // items.
                reader.Close();
            }
        }

        /// <summary>
        /// Single-row form: it always closes the reader after reading.
        /// </summary>
        public Voids(IDataReader reader)
            : this(reader, true)
        {
        }

        /// <summary>
        /// Looks up the same keys that Items produces, with the same fallbacks as the reader
        /// constructor, so the names in a dictionary taken from Items line up with these lookups.
        /// No reader is involved and nothing is closed.
        /// </summary>
        public Voids(IDictionary dictionary) : this()
        {
            //Attributes or Reference typed Fields, excluding Aggregates and TSQL types.
            this._site = DataHelper.TryGetValueFromDictionary<System.Int16>(dictionary, "Site", System.Int16.MinValue);
            this._date = DataHelper.TryGetValueFromDictionary<System.DateTime>(dictionary, "Date", MxConstants.DATETIME_NULL);
            this._time = DataHelper.TryGetValueFromDictionary<System.DateTime>(dictionary, "Time", MxConstants.DATETIME_NULL);
            this._pOSId = DataHelper.TryGetValueFromDictionary<System.Int32>(dictionary, "POSId", System.Int32.MinValue);
            this._shift = DataHelper.TryGetValueFromDictionary<System.Int16>(dictionary, "Shift", System.Int16.MinValue);
            this._operatorID = DataHelper.TryGetValueFromDictionary<System.Int16>(dictionary, "OperatorID", System.Int16.MinValue);
            this._sequenceNumber = DataHelper.TryGetValueFromDictionary<System.Int32>(dictionary, "SequenceNumber", System.Int32.MinValue);
            this._docket = DataHelper.TryGetValueFromDictionary<System.Int32>(dictionary, "Docket", System.Int32.MinValue);
            this._productCode = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ProductCode", null);
            this._customerCode = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CustomerCode", null);
            this._price = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Price", decimal.MinValue);
            this._quantity = DataHelper.TryGetValueFromDictionary<double>(dictionary, "Quantity", double.MinValue);
            this._productGroup = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ProductGroup", null);
            this._productDept = DataHelper.TryGetValueFromDictionary<string>(dictionary, "ProductDept", null);
            this._custCategory = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CustCategory", null);
            this._cost = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Cost", decimal.MinValue);
            this._value = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Value", decimal.MinValue);
            this._reference = DataHelper.TryGetValueFromDictionary<string>(dictionary, "Reference", null);
            this._swiped = DataHelper.TryGetValueFromDictionary<bool>(dictionary, "Swiped", false);
        }
        #endregion
        #region "Methods"

        /// <summary>
        /// Hidden from XML serialization. It is built on the first read after construction or after
        /// any setter change and then reused, so repeated reads return the same dictionary object.
        /// </summary>
        [XmlIgnore()]
        public override Dictionary<string, object> Items
        {
            get
            {
                // A null cache means either nothing has read Items yet or a setter has stored a
                // change since the last build.
                if (this._items == null)
                {
                    // Values are boxed copies of the fields at build time, in the same order as
                    // PropertyInformation. Add cannot hit a duplicate key because each key appears
                    // once and the dictionary is newly created.
                    this._items = new Dictionary<string, object>(); 
                    this._items.Add("Site", this._site);
                    this._items.Add("Date", this._date);
                    this._items.Add("Time", this._time);
                    this._items.Add("POSId", this._pOSId);
                    this._items.Add("Shift", this._shift);
                    this._items.Add("OperatorID", this._operatorID);
                    this._items.Add("SequenceNumber", this._sequenceNumber);
                    this._items.Add("Docket", this._docket);
                    this._items.Add("ProductCode", this._productCode);
                    this._items.Add("CustomerCode", this._customerCode);
                    this._items.Add("Price", this._price);
                    this._items.Add("Quantity", this._quantity);
                    this._items.Add("ProductGroup", this._productGroup);
                    this._items.Add("ProductDept", this._productDept);
                    this._items.Add("CustCategory", this._custCategory);
                    this._items.Add("Cost", this._cost);
                    this._items.Add("Value", this._value);
                    this._items.Add("Reference", this._reference);
                    this._items.Add("Swiped", this._swiped);                    
                }
                
                return this._items; 
            }
        }
        #endregion
        #region "'Statics'"

        public static Voids Empty
        {
            get
            {
                // The instance is built once and the same object is returned afterwards, so a
                // property change made on it through any reference is seen by every later caller.
                if (_empty == null)
                {
                    _empty = new Voids();
                    // Assigning through the setters raises change notifications on the new
                    // instance, except where the sentinel equals the CLR default: the null strings
                    // and Swiped false cause no change. Example: Site goes from 0 to -32768 and
                    // notifies, while ProductCode stays null and does not.
                    _empty.Site = System.Int16.MinValue;
                    _empty.Date = MxConstants.DATETIME_NULL;
                    _empty.Time = MxConstants.DATETIME_NULL;
                    _empty.POSId = System.Int32.MinValue;
                    _empty.Shift = System.Int16.MinValue;
                    _empty.OperatorID = System.Int16.MinValue;
                    _empty.SequenceNumber = System.Int32.MinValue;
                    _empty.Docket = System.Int32.MinValue;
                    _empty.ProductCode = null;
                    _empty.CustomerCode = null;
                    _empty.Price = decimal.MinValue;
                    _empty.Quantity = double.MinValue;
                    _empty.ProductGroup = null;
                    _empty.ProductDept = null;
                    _empty.CustCategory = null;
                    _empty.Cost = decimal.MinValue;
                    _empty.Value = decimal.MinValue;
                    _empty.Reference = null;
                    _empty.Swiped = false;
                }
                
                return _empty;
            }
        }

        /// <summary>
        /// Looks up each property by name with reflection on every call and returns a new
        /// collection whose order matches Items. If a property is renamed, GetProperty returns null
        /// for that entry, so the names here must follow the property names.
        /// </summary>
        public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection properties = new PropertyInfoCollection();
            Type businessObjectType = typeof(Voids);
            properties.Add(businessObjectType.GetProperty("Site"));
            properties.Add(businessObjectType.GetProperty("Date"));
            properties.Add(businessObjectType.GetProperty("Time"));
            properties.Add(businessObjectType.GetProperty("POSId"));
            properties.Add(businessObjectType.GetProperty("Shift"));
            properties.Add(businessObjectType.GetProperty("OperatorID"));
            properties.Add(businessObjectType.GetProperty("SequenceNumber"));
            properties.Add(businessObjectType.GetProperty("Docket"));
            properties.Add(businessObjectType.GetProperty("ProductCode"));
            properties.Add(businessObjectType.GetProperty("CustomerCode"));
            properties.Add(businessObjectType.GetProperty("Price"));
            properties.Add(businessObjectType.GetProperty("Quantity"));
            properties.Add(businessObjectType.GetProperty("ProductGroup"));
            properties.Add(businessObjectType.GetProperty("ProductDept"));
            properties.Add(businessObjectType.GetProperty("CustCategory"));
            properties.Add(businessObjectType.GetProperty("Cost"));
            properties.Add(businessObjectType.GetProperty("Value"));
            properties.Add(businessObjectType.GetProperty("Reference"));
            properties.Add(businessObjectType.GetProperty("Swiped"));
            return properties;
        }

        /// <summary>
        /// Returns the same list as PropertyInformation. This is the metadata call used when a
        /// reader is built over a list, as CashDropList.CreateReader does with CashDrop's version.
        /// </summary>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        }

        #endregion
    }
}
