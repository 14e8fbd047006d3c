/*
 * Holds one transaction row as fifteen typed private fields and exposes them through virtual
 * properties whose setters raise OnPropertyChanged and clear a cached name-to-value dictionary,
 * but only when the value really differs. Instances come from explicit values, from the current
 * row of an IDataReader, or from an IDictionary keyed by column name. The reader and dictionary
 * routes use fallback values that match the ones Empty assigns. Items lazily builds the
 * name-to-value dictionary from the fields, and PropertyInformation lists the same properties in
 * the same order through reflection. TransactionList.CreateReader uses that list to expose a list
 * of these objects through MxBusinessObjectDataReader.
 */
namespace Brinofen.POS.Obrerix.BusinessObjects
{
    using System;
    using System.Collections.Generic;
    using System.Data.SqlTypes;
    using System.Data;
    using System.Diagnostics;
    using System.Xml.Serialization;
    using Brinofen.Common;
    using Brinofen.Common.Collections;
    using Brinofen.Common.Data;
    using Brinofen.Common.Domain;

    using RENVATEC.Utilities;
    
    /// <summary>Representation of a row/entry in the <see cref="Brinofen.POS.Obrerix.BusinessObjects.Transaction" /> table as an object.</summary>
    [Serializable]
    public class Transaction : EntityBase
    {
        #region [ Private variables ]
        
        /// <summary>
        /// Backing fields hidden from the debugger so watch windows show the properties instead.
        /// The constructors write these fields directly, bypassing the setters, so building an
        /// object raises no change notification and leaves _items untouched.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private int _chk_seq;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private int _trans_seq;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private DateTime _business_date;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private DateTime _end_time;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private byte _training;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private bool _begin;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private byte _paid;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private string _emplname;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private decimal _loan_pickup_ttl;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private decimal _rounding;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private decimal _serviceCharge;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private decimal _taxTotal;
        /// <summary>
        /// The three nullable integers use null for "no value", while the non-nullable fields rely
        /// on fallback values such as Int32.MinValue, Decimal.MinValue or MxConstants.DATETIME_NULL
        /// from the reader and dictionary constructors.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private int? _registerId;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private int? _rVCNum;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private int? _clerkId;
        /// <summary>
        /// Shared by every Transaction and created on the first read of Empty; it stays null until
        /// then.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)] private static Transaction _empty = null;
        /// <summary>
        /// Cache filled by Items; null until first read and set back to null by any setter that
        /// stores a new value. It is not hidden from the debugger, unlike the fields above.
        /// </summary>
        private Dictionary<string, object> _items;
               
        #endregion
        
        #region [ Virtual get/set properties ]
        
        public virtual Int32 chk_seq
        {
            get { return this._chk_seq; }
            set
            {
                // Int32 is a value type, so both null comparisons are always false and only the
                // Equals test decides. For example, with the field at 7, setting 7 does nothing,
                // while setting 8 stores it, raises the event and clears the cache. The other
                // non-nullable setters below follow the same pattern.
                if((this._chk_seq == null && value != null) || (value != null && !this._chk_seq.Equals(value)) || (value == null && this._chk_seq != null))
                { 
                    this._chk_seq = value;
                    // The event is raised before _items is cleared, so a handler that reads Items
                    // during this call still gets the dictionary built before the change.
                    OnPropertyChanged("chk_seq");
                    // Clearing the cache makes the next Items read rebuild it with the new value;
                    // a dictionary a caller obtained earlier keeps the old values.
                    _items = null; // Reset items collection
                }
            }
        }
        
        public virtual Int32 trans_seq
        {
            get { return this._trans_seq; }
            set
            {
                if((this._trans_seq == null && value != null) || (value != null && !this._trans_seq.Equals(value)) || (value == null && this._trans_seq != null))
                { 
                    this._trans_seq = value;
                    OnPropertyChanged("trans_seq");
                    _items = null; // Reset items collection
                }
            }
        }
        
        public virtual DateTime business_date
        {
            get { return this._business_date; }
            set
            {
                // DateTime.Equals compares ticks only, so assigning a value that differs only in
                // DateTimeKind counts as no change and raises nothing.
                if((this._business_date == null && value != null) || (value != null && !this._business_date.Equals(value)) || (value == null && this._business_date != null))
                { 
                    this._business_date = value;
                    OnPropertyChanged("business_date");
                    _items = null; // Reset items collection
                }
            }
        }
        
        public virtual DateTime end_time
        {
            get { return this._end_time; }
            set
            {
                if((this._end_time == null && value != null) || (value != null && !this._end_time.Equals(value)) || (value == null && this._end_time != null))
                { 
                    this._end_time = value;
                    OnPropertyChanged("end_time");
                    _items = null; // Reset items collection
                }
            }
        }
        
        public virtual Byte training
        {
            get { return this._training; }
            set
            {
                // Byte equality is numeric, so assigning 0 to a field already at its default of 0
                // raises no event.
                if((this._training == null && value != null) || (value != null && !this._training.Equals(value)) || (value == null && this._training != null))
                { 
                    this._training = value;
                    OnPropertyChanged("training");
                    _items = null; // Reset items collection
                }
            }
        }
        
        public virtual Boolean begin
        {
            get { return this._begin; }
            set
            {
                if((this._begin == null && value != null) || (value != null && !this._begin.Equals(value)) || (value == null && this._begin != null))
                { 
                    this._begin = value;
                    OnPropertyChanged("begin");
                    _items = null; // Reset items collection
                }
            }
        }
        
        public virtual Byte paid
        {
            get { return this._paid; }
            set
            {
                if((this._paid == null && value != null) || (value != null && !this._paid.Equals(value)) || (value == null && this._paid != null))
                { 
                    this._paid = value;
                    OnPropertyChanged("paid");
                    _items = null; // Reset items collection
                }
            }
        }
        
        public virtual String emplname
        {
            get { return this._emplname; }
            set
            {
                // Unlike the value-type setters, the null checks matter here: null to "A" and "A"
                // to null both count as changes, and null to null does not. Equals is ordinal and
                // case-sensitive, so "a" to "A" also counts as a change.
                if((this._emplname == null && value != null) || (value != null && !this._emplname.Equals(value)) || (value == null && this._emplname != null))
                { 
                    this._emplname = value;
                    OnPropertyChanged("emplname");
                    _items = null; // Reset items collection
                }
            }
        }
        
        public virtual Decimal loan_pickup_ttl
        {
            get { return this._loan_pickup_ttl; }
            set
            {
                // Decimal.Equals compares numeric value, not scale, so replacing 1.0m with 1.00m
                // is treated as no change and raises nothing.
                if((this._loan_pickup_ttl == null && value != null) || (value != null && !this._loan_pickup_ttl.Equals(value)) || (value == null && this._loan_pickup_ttl != null))
                { 
                    this._loan_pickup_ttl = value;
                    OnPropertyChanged("loan_pickup_ttl");
                    _items = null; // Reset items collection
                }
            }
        }
        
        /// <summary>Gets or sets the Rounding property value.</summary>
        public virtual Decimal Rounding
        {
            get { return this._rounding; }
            set
            {
                if((this._rounding == null && value != null) || (value != null && !this._rounding.Equals(value)) || (value == null && this._rounding != null))
                {
                    this._rounding = value;
                    // The capitalised name matches the property, the Items key and the column name
                    // read by the constructors. All four must stay in step if it is ever renamed.
                    OnPropertyChanged("Rounding");
                    _items = null; // Reset items collection
                }
            }
        }
        
        /// <summary>Gets or sets the ServiceCharge property value.</summary>
        public virtual Decimal ServiceCharge
        {
            get { return this._serviceCharge; }
            set
            {
                if((this._serviceCharge == null && value != null) || (value != null && !this._serviceCharge.Equals(value)) || (value == null && this._serviceCharge != null))
                {
                    this._serviceCharge = value;
                    OnPropertyChanged("ServiceCharge");
                    _items = null; // Reset items collection
                }
            }
        }
        
        /// <summary>Gets or sets the TaxTotal property value.</summary>
        public virtual Decimal TaxTotal
        {
            get { return this._taxTotal; }
            set
            {
                if((this._taxTotal == null && value != null) || (value != null && !this._taxTotal.Equals(value)) || (value == null && this._taxTotal != null))
                {
                    this._taxTotal = value;
                    OnPropertyChanged("TaxTotal");
                    _items = null; // Reset items collection
                }
            }
        }
        
        /// <summary>Gets or sets the RegisterId property value.</summary>
        public virtual Int32? RegisterId
        {
            get { return this._registerId; }
            set
            {
                // Nullable column, so need to check for HasValue property
                if((!this._registerId.HasValue && value.HasValue) || (this._registerId.HasValue && (!this._registerId.Value.Equals(value.GetValueOrDefault()) || !value.HasValue)))
                {
                    // Traced cases: field null and value 5 stores 5. Field 5 and value null stores
                    // null, because GetValueOrDefault gives 0, which is not equal to 5. Field 0
                    // and value null gives Equals(0) true, but the !value.HasValue clause still
                    // stores null. Field null and value null changes nothing.
                    this._registerId = value;
                    OnPropertyChanged("RegisterId");
                    _items = null; // Reset items collection
                }
            }
        }
        
        /// <summary>Gets or sets the RVCNum property value.</summary>
        public virtual Int32? RVCNum
        {
            get { return this._rVCNum; }
            set
            {
                // Nullable column, so need to check for HasValue property
                if((!this._rVCNum.HasValue && value.HasValue) || (this._rVCNum.HasValue && (!this._rVCNum.Value.Equals(value.GetValueOrDefault()) || !value.HasValue)))
                {
                    // Same null-aware comparison as RegisterId, so null and 0 are kept distinct
                    // and switching between them raises a change.
                    this._rVCNum = value;
                    OnPropertyChanged("RVCNum");
                    _items = null; // Reset items collection
                }
            }
        }
        
        /// <summary>Gets or sets the ClerkId property value.</summary>
        public virtual Int32? ClerkId
        {
            get { return this._clerkId; }
            set
            {
                // Nullable column, so need to check for HasValue property
                if((!this._clerkId.HasValue && value.HasValue) || (this._clerkId.HasValue && (!this._clerkId.Value.Equals(value.GetValueOrDefault()) || !value.HasValue)))
                {
                    // Same null-aware comparison as RegisterId and RVCNum.
                    this._clerkId = value;
                    OnPropertyChanged("ClerkId");
                    _items = null; // Reset items collection
                }
            }
        }
        
        #endregion
        
        #region [ Constructors ]

        /// <summary>
        /// Leaves every field at its CLR default (0, DateTime.MinValue, false, null), not at the
        /// fallback values Empty uses. The other constructors chain to it, and XmlSerializer needs
        /// a public parameterless constructor to create instances.
        /// </summary>
        public Transaction() { }
        
        /// <summary>Constructs a new instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.Transaction" /> object using supplied attribute values.</summary>
        public Transaction(Int32 chk_seq, Int32 trans_seq, DateTime business_date, DateTime end_time, Byte training, Boolean begin, Byte paid, String emplname, Decimal loan_pickup_ttl, Decimal rounding, Decimal serviceCharge, Decimal taxTotal, Int32? registerId, Int32? rVCNum, Int32? clerkId) : this()
        {
            // Values are stored as given with no checks, so a null emplname or a negative total is
            // kept as it is.
            this._chk_seq = chk_seq;
            this._trans_seq = trans_seq;
            this._business_date = business_date;
            this._end_time = end_time;
            this._training = training;
            this._begin = begin;
            this._paid = paid;
            this._emplname = emplname;
            this._loan_pickup_ttl = loan_pickup_ttl;
            this._rounding = rounding;
            this._serviceCharge = serviceCharge;
            this._taxTotal = taxTotal;
            this._registerId = registerId;
            this._rVCNum = rVCNum;
            this._clerkId = clerkId;
        }

        /// <summary>Constructs a new instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.Transaction" /> object using a supplied <see cref="System.Data.IDataReader">IDataReader</see>.</summary>
        public Transaction(IDataReader reader, bool closeAfterRead) : this()
        {
            // Reads only the reader's current row and never calls Read, so the caller must already
            // have positioned it on a row. The third argument is the fallback handed to
            // DataHelper, and each one equals the value Empty assigns to that field.
            this._chk_seq = DataHelper.TryGetValueFromReader<Int32>(reader, "chk_seq", Int32.MinValue);
            this._trans_seq = DataHelper.TryGetValueFromReader<Int32>(reader, "trans_seq", Int32.MinValue);
            this._business_date = DataHelper.TryGetValueFromReader<DateTime>(reader, "business_date", MxConstants.DATETIME_NULL);
            this._end_time = DataHelper.TryGetValueFromReader<DateTime>(reader, "end_time", MxConstants.DATETIME_NULL);
            this._training = DataHelper.TryGetValueFromReader<Byte>(reader, "training", (byte)0);
            this._begin = DataHelper.TryGetValueFromReader<Boolean>(reader, "begin", (bool)false);
            this._paid = DataHelper.TryGetValueFromReader<Byte>(reader, "paid", (byte)0);
            // A null fallback here keeps emplname null when the column yields nothing, matching
            // Empty.
            this._emplname = DataHelper.TryGetValueFromReader<String>(reader, "emplname", (string)null);
            this._loan_pickup_ttl = DataHelper.TryGetValueFromReader<Decimal>(reader, "loan_pickup_ttl", Decimal.MinValue);
            this._rounding = DataHelper.TryGetValueFromReader<Decimal>(reader, "Rounding", Decimal.MinValue);
            this._serviceCharge = DataHelper.TryGetValueFromReader<Decimal>(reader, "ServiceCharge", Decimal.MinValue);
            this._taxTotal = DataHelper.TryGetValueFromReader<Decimal>(reader, "TaxTotal", Decimal.MinValue);
            // The nullable columns fall back to null, so a row with no value keeps null rather
            // than 0.
            this._registerId = DataHelper.TryGetValueFromReader<Int32?>(reader, "RegisterId", (int?)null);
            this._rVCNum = DataHelper.TryGetValueFromReader<Int32?>(reader, "RVCNum", (int?)null);
            this._clerkId = DataHelper.TryGetValueFromReader<Int32?>(reader, "ClerkId", (int?)null);
            // Closing after one row makes any later rows unreachable. TransactionList passes false
            // while it loops over rows and decides itself whether to close the reader at the end.
            if(closeAfterRead)
            {
                reader.Close(); // It's good practice to close the reader when it's not needed anymore
            }
        }

        /// <summary>Constructs a new instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.Transaction" /> object using a supplied <see cref="System.Data.IDataReader">IDataReader</see>.</summary>
        /// <remarks>Calls Transaction(IDataReader reader, bool closeAfterRead) with closeAfterRead = true.</remarks>
        public Transaction(IDataReader reader) : this(reader, true) { }

        /// <summary>Constructs a new instance of the <see cref="Brinofen.POS.Obrerix.BusinessObjects.Transaction" /> object using a supplied <see cref="System.Collections.IDictionary">IDictionary</see> object.</summary>
        public Transaction(System.Collections.IDictionary dictionary) : this()
        {
            // Uses the same keys that Items produces, including the capitalised ones, with the
            // same fallbacks as the reader constructor.
            this._chk_seq = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "chk_seq", Int32.MinValue);
            this._trans_seq = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "trans_seq", Int32.MinValue);
            this._business_date = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "business_date", MxConstants.DATETIME_NULL);
            this._end_time = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "end_time", MxConstants.DATETIME_NULL);
            this._training = DataHelper.TryGetValueFromDictionary<Byte>(dictionary, "training", (byte)0);
            this._begin = DataHelper.TryGetValueFromDictionary<Boolean>(dictionary, "begin", (bool)false);
            this._paid = DataHelper.TryGetValueFromDictionary<Byte>(dictionary, "paid", (byte)0);
            this._emplname = DataHelper.TryGetValueFromDictionary<String>(dictionary, "emplname", (string)null);
            this._loan_pickup_ttl = DataHelper.TryGetValueFromDictionary<Decimal>(dictionary, "loan_pickup_ttl", Decimal.MinValue);
            this._rounding = DataHelper.TryGetValueFromDictionary<Decimal>(dictionary, "Rounding", Decimal.MinValue);
            this._serviceCharge = DataHelper.TryGetValueFromDictionary<Decimal>(dictionary, "ServiceCharge", Decimal.MinValue);
            this._taxTotal = DataHelper.TryGetValueFromDictionary<Decimal>(dictionary, "TaxTotal", Decimal.MinValue);
            this._registerId = DataHelper.TryGetValueFromDictionary<Int32?>(dictionary, "RegisterId", (int?)null);
            this._rVCNum = DataHelper.TryGetValueFromDictionary<Int32?>(dictionary, "RVCNum", (int?)null);
            this._clerkId = DataHelper.TryGetValueFromDictionary<Int32?>(dictionary, "ClerkId", (int?)null);
        }

        #endregion

        #region [ Public virtual methods and properties ]
        
        /// <summary>Returns a dictionary containing the object properties and their assigned values as key-value pairs.</summary>
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
        	get
            {
                // Built only on the first read after construction or after a setter clears the
                // cache. Keys are added in the same order PropertyInformation lists the
                // properties.
                if (_items == null)
                {
                    _items = new Dictionary<string, object>();
                    // Value-type fields are boxed into the dictionary at build time, so a later
                    // field change cannot alter these entries; the setters clear _items so the
                    // next read rebuilds them.
                    _items.Add("chk_seq", this._chk_seq);
                    _items.Add("trans_seq", this._trans_seq);
                    _items.Add("business_date", this._business_date);
                    _items.Add("end_time", this._end_time);
                    _items.Add("training", this._training);
                    _items.Add("begin", this._begin);
                    _items.Add("paid", this._paid);
                    _items.Add("emplname", this._emplname);
                    _items.Add("loan_pickup_ttl", this._loan_pickup_ttl);
                    _items.Add("Rounding", this._rounding);
                    _items.Add("ServiceCharge", this._serviceCharge);
                    _items.Add("TaxTotal", this._taxTotal);
                    _items.Add("RegisterId", this._registerId);
                    _items.Add("RVCNum", this._rVCNum);
                    _items.Add("ClerkId", this._clerkId);
                }
                // The same dictionary object is returned until a setter clears the cache, so a
                // caller that edits it changes what later Items readers see, but not the fields
                // themselves.
                return _items;
            }
        }
        
        /// <summary>Static property that returns an 'empty' Transaction instance.</summary>
        public static Transaction Empty
        {
            get
            {
                // Lazily creates the shared instance on the first call; later calls skip this
                // block entirely.
                if(_empty == null)
                {
                    // Values go through the property setters rather than the fields, so each
                    // setter runs. For example, chk_seq moving from 0 to Int32.MinValue raises a
                    // change on the new object, while training set to 0 matches its default and
                    // raises nothing.
                    _empty = new Transaction();
                    _empty.chk_seq = Int32.MinValue;
                    _empty.trans_seq = Int32.MinValue;
                    _empty.business_date = MxConstants.DATETIME_NULL;
                    _empty.end_time = MxConstants.DATETIME_NULL;
                    _empty.training = (byte)0;
                    _empty.begin = (bool)false;
                    _empty.paid = (byte)0;
                    _empty.emplname = (string)null;
                    _empty.loan_pickup_ttl = Decimal.MinValue;
                    _empty.Rounding = Decimal.MinValue;
                    _empty.ServiceCharge = Decimal.MinValue;
                    _empty.TaxTotal = Decimal.MinValue;
                    _empty.RegisterId = (int?)null;
                    _empty.RVCNum = (int?)null;
                    _empty.ClerkId = (int?)null;
                }
                // Every caller gets this one object, so any property later set on it is seen by
                // all later readers of Empty.
                return _empty;
            }
        }

        #endregion
        
        #region [ Shared methods ]
        
        /// <summary>Returns type-mapping information for each property defined in the Transaction class.</summary>
        public static PropertyInfoCollection PropertyInformation()
        {
            // Each call builds a new collection through reflection; nothing is cached between
            // calls.
            PropertyInfoCollection infoCollection = new PropertyInfoCollection();
            Type t = typeof(Transaction);
            // GetProperty matches the public property name exactly and case-sensitively. If a
            // property is renamed without updating its string here, GetProperty returns null, and
            // that null is what gets added to the collection.
            infoCollection.Add(t.GetProperty("chk_seq"));
            infoCollection.Add(t.GetProperty("trans_seq"));
            infoCollection.Add(t.GetProperty("business_date"));
            infoCollection.Add(t.GetProperty("end_time"));
            infoCollection.Add(t.GetProperty("training"));
            infoCollection.Add(t.GetProperty("begin"));
            infoCollection.Add(t.GetProperty("paid"));
            infoCollection.Add(t.GetProperty("emplname"));
            infoCollection.Add(t.GetProperty("loan_pickup_ttl"));
            infoCollection.Add(t.GetProperty("Rounding"));
            infoCollection.Add(t.GetProperty("ServiceCharge"));
            infoCollection.Add(t.GetProperty("TaxTotal"));
            infoCollection.Add(t.GetProperty("RegisterId"));
            infoCollection.Add(t.GetProperty("RVCNum"));
            infoCollection.Add(t.GetProperty("ClerkId"));
            return infoCollection;
        }

        /// <summary>Returns type-mapping information for each property defined in the MxBusinessObjectDataReader class that wraps an instance of this type.</summary>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            // Returns the same list and order as PropertyInformation, which
            // TransactionList.CreateReader passes to MxBusinessObjectDataReader along with the
            // list's items.
            return PropertyInformation();
        }

        #endregion
    }
}
