/*
 * Holds transaction detail rows (sequence, state, payment type, employee, face value, exchange
 * rate, amount, input time, quantity count, signature flag) and turns them into SalesMain records.
 * A row is filled from an XML node, from a dictionary or from explicit values. TransDetailList
 * builds rows from an XmlNodeList and maps each one through TransDetail.ToSalesMain, or exposes
 * them to a data reader through TransDetail.ReaderPropertyInformation. Each property setter raises
 * a change notification and drops the cached Items dictionary, so the next read of Items rebuilds
 * it from the current fields.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using Brinofen.Common.Collections;
using Brinofen.POS.Common;
using RENVATEC.Utilities;
using System.Reflection;
using System.Resources;
using Brinofen.Common.Domain;

namespace Brinofen.POS.Evralin.BusinessObjects
{
    /// <summary>
    /// Typed list of TransDetail rows with bulk conversions; the list order is kept in every
    /// conversion it offers.
    /// </summary>
    [Serializable]
    public class TransDetailList : ValidatableList<TransDetail>
    {
        /// <summary>
        /// Adds one TransDetail per node, in the node list's order; an empty node list gives an
        /// empty list. The cache is handed to each row's constructor.
        /// </summary>
        public TransDetailList(XmlNodeList nodeList, EvralinDataCache cache)
        {
            foreach (XmlNode node in nodeList)
            {
                this.Add(new TransDetail(node,cache));
            }
        }

        /// <summary>
        /// Maps each row with the same type and reason code, so the result has exactly as many
        /// entries as this list, in the same order.
        /// </summary>
        public SalesMainList ToSalesMain(TransactionType type, int? reasonCode)
        {
            SalesMainList returnList = new SalesMainList();
            foreach (TransDetail transDetail in this)
            {
                returnList.Add(transDetail.ToSalesMain(type, reasonCode));
            }
            return returnList;
        }

        public TransDetailList() { }

        /// <summary>
        /// Copies the given rows through the base list constructor.
        /// </summary>
        public TransDetailList(IEnumerable<TransDetail> collection) : base(collection) { }

        /// <summary>
        /// ToArray takes a snapshot of the rows, so adding to or removing from the returned list
        /// does not change this list.
        /// </summary>
        public List<EntityBase> ToBusinessObjectList()
        {
            return new List<EntityBase>(this.ToArray());
        }

        /// <summary>
        /// The reader's columns come from ReaderPropertyInformation: the eleven TransDetail
        /// properties, in the order PropertyInformation adds them.
        /// </summary>
        public MxBusinessObjectDataReader<TransDetail> CreateReader()
        {
            return new MxBusinessObjectDataReader<TransDetail>(this, TransDetail.ReaderPropertyInformation());
        }

    }

    /// <summary>
    /// One transaction detail row. Field values live in private fields, Items is a lazily built
    /// name-to-value view of them, and Empty is a shared default instance.
    /// </summary>
    [Serializable]
    public class TransDetail : EntityBase
    {

        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _seqnum;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _transdetailstate;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _paymenttypeid;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _isquantity;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _employeeid;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _facevalue;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _exchangerate;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private decimal _amount;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private System.DateTime _inputdatetime;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private double _quantitycount;
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private int _signaturecaptured;

        /// <summary>
        /// Backing store for the Empty singleton; it stays null until Empty is first read.
        /// </summary>
        [System.Diagnostics.DebuggerBrowsable(System.Diagnostics.DebuggerBrowsableState.Never)]
        private static TransDetail _empty;

        /// <summary>
        /// Cached result of Items. Every property setter sets it back to null when it changes a
        /// value, and Items rebuilds it on the next read.
        /// </summary>
        private Dictionary<string, object> _items = null;

        /// <summary>
        /// Passes only the node to the XmlNode constructor; the cache argument takes no part in
        /// filling the fields.
        /// </summary>
        public TransDetail(XmlNode node, EvralinDataCache cache) : this(node)
        {
            
        }

        /// <summary>
        /// Only the quantity count, the amount, the transaction type and the reason code come from
        /// this row and the arguments; every other SalesMain argument is a fixed null, empty string
        /// or zero.
        /// </summary>
        public SalesMain ToSalesMain(TransactionType type, int? reasonCode)
        {
            // DrawerClose becomes the text "CashierClose"; any other type is passed as its enum
            // name. A null reasonCode is sent as 0, so reasonCode 7 gives 7 and null gives 0.
            return new SalesMain(null,
                "F",
                null,
                type == TransactionType.DrawerClose ? "CashierClose" : type.ToString(),
                null,
                null,
                null,
                _quantitycount,
                _amount,
                null,
                null,
                string.Empty,
                0,
                reasonCode.HasValue ? reasonCode.Value : 0,
                string.Empty,
                0,
                0,
                0,
                decimal.Zero,
                string.Empty,
                null,
                string.Empty,
                null,
                null, 
                null,
                null);
        }

        public virtual int seqnum
        {
            get
            {
                return _seqnum;
            }
            set
            {
                // Every field is a value type, so the null comparisons never hold and the test
                // reduces to !_seqnum.Equals(value). Assigning an equal value therefore raises no
                // event and keeps the Items cache.
                if (_seqnum == null && value != null || value != null && !_seqnum.Equals(value) || value == null && _seqnum != null)
                {
                    _seqnum = value;
                    OnPropertyChanged("seqnum");
                    // The cached Items dictionary holds the old value, so it is dropped here and
                    // rebuilt on the next read.
                    this._items = null;
                }
            }
        }
        /// <summary>
        /// Same setter pattern as seqnum: the change event fires and the cache is reset only when
        /// the value differs.
        /// </summary>
        public virtual int transdetailstate
        {
            get
            {
                return _transdetailstate;
            }
            set
            {
                if (_transdetailstate == null && value != null || value != null && !_transdetailstate.Equals(value) || value == null && _transdetailstate != null)
                {
                    _transdetailstate = value;
                    OnPropertyChanged("transdetailstate");
                    this._items = null;
                }
            }
        }
        public virtual int paymenttypeid
        {
            get
            {
                return _paymenttypeid;
            }
            set
            {
                if (_paymenttypeid == null && value != null || value != null && !_paymenttypeid.Equals(value) || value == null && _paymenttypeid != null)
                {
                    _paymenttypeid = value;
                    OnPropertyChanged("paymenttypeid");
                    this._items = null;
                }
            }
        }
        public virtual int isquantity
        {
            get
            {
                return _isquantity;
            }
            set
            {
                if (_isquantity == null && value != null || value != null && !_isquantity.Equals(value) || value == null && _isquantity != null)
                {
                    _isquantity = value;
                    OnPropertyChanged("isquantity");
                    this._items = null;
                }
            }
        }
        public virtual int employeeid
        {
            get
            {
                return _employeeid;
            }
            set
            {
                if (_employeeid == null && value != null || value != null && !_employeeid.Equals(value) || value == null && _employeeid != null)
                {
                    _employeeid = value;
                    OnPropertyChanged("employeeid");
                    this._items = null;
                }
            }
        }
        /// <summary>
        /// Decimal comparison goes through Equals, so 1.0m and 1.00m count as equal and setting one
        /// over the other raises no change.
        /// </summary>
        public virtual decimal facevalue
        {
            get
            {
                return _facevalue;
            }
            set
            {
                if (_facevalue == null && value != null || value != null && !_facevalue.Equals(value) || value == null && _facevalue != null)
                {
                    _facevalue = value;
                    OnPropertyChanged("facevalue");
                    this._items = null;
                }
            }
        }
        public virtual decimal exchangerate
        {
            get
            {
                return _exchangerate;
            }
            set
            {
                if (_exchangerate == null && value != null || value != null && !_exchangerate.Equals(value) || value == null && _exchangerate != null)
                {
                    _exchangerate = value;
                    OnPropertyChanged("exchangerate");
                    this._items = null;
                }
            }
        }
        public virtual decimal amount
        {
            get
            {
                return _amount;
            }
            set
            {
                if (_amount == null && value != null || value != null && !_amount.Equals(value) || value == null && _amount != null)
                {
                    _amount = value;
                    OnPropertyChanged("amount");
                    this._items = null;
                }
            }
        }
        public virtual System.DateTime inputdatetime
        {
            get
            {
                return _inputdatetime;
            }
            set
            {
                if (_inputdatetime == null && value != null || value != null && !_inputdatetime.Equals(value) || value == null && _inputdatetime != null)
                {
                    _inputdatetime = value;
                    OnPropertyChanged("inputdatetime");
                    this._items = null;
                }
            }
        }
        /// <summary>
        /// Double comparison goes through Equals, so storing NaN over NaN counts as no change.
        /// </summary>
        public virtual double quantitycount
        {
            get
            {
                return _quantitycount;
            }
            set
            {
                if (_quantitycount == null && value != null || value != null && !_quantitycount.Equals(value) || value == null && _quantitycount != null)
                {
                    _quantitycount = value;
                    OnPropertyChanged("quantitycount");
                    this._items = null;
                }
            }
        }
        public virtual int signaturecaptured
        {
            get
            {
                return _signaturecaptured;
            }
            set
            {
                if (_signaturecaptured == null && value != null || value != null && !_signaturecaptured.Equals(value) || value == null && _signaturecaptured != null)
                {
                    _signaturecaptured = value;
                    OnPropertyChanged("signaturecaptured");
                    this._items = null;
                }
            }
        }

        /// <summary>
        /// Leaves every field at its type default; Empty builds on this constructor.
        /// </summary>
        public TransDetail() : base() { }
        /// <summary>
        /// Writes the fields directly instead of going through the setters, so no change
        /// notifications fire during construction.
        /// </summary>
        public TransDetail(
                int seqnum,
                int transdetailstate,
                int paymenttypeid,
                int isquantity,
                int employeeid,
                decimal facevalue,
                decimal exchangerate,
                decimal amount,
                System.DateTime inputdatetime,
                double quantitycount,
                int signaturecaptured)
            : this()
        {
            this._seqnum = seqnum;
            this._transdetailstate = transdetailstate;
            this._paymenttypeid = paymenttypeid;
            this._isquantity = isquantity;
            this._employeeid = employeeid;
            this._facevalue = facevalue;
            this._exchangerate = exchangerate;
            this._amount = amount;
            this._inputdatetime = inputdatetime;
            this._quantitycount = quantitycount;
            this._signaturecaptured = signaturecaptured;
        }

        /// <summary>
        /// A missing key falls back to the third argument: int.MinValue for seqnum, zero for the
        /// other numbers, and MxConstants.DATETIME_NULL for the input time. These match the values
        /// Empty assigns.
        /// </summary>
        public TransDetail(System.Collections.IDictionary dictionary) : base()
        {
            this._seqnum = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<int>(dictionary, "seqnum", int.MinValue);
            this._transdetailstate = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<int>(dictionary, "transdetailstate", 0);
            this._paymenttypeid = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<int>(dictionary, "paymenttypeid", 0);
            this._isquantity = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<int>(dictionary, "isquantity", 0);
            this._employeeid = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<int>(dictionary, "employeeid", 0);
            this._facevalue = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "facevalue", decimal.Zero);
            this._exchangerate = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "exchangerate", decimal.Zero);
            this._amount = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "amount", decimal.Zero);
            this._inputdatetime = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<System.DateTime>(dictionary, "inputdatetime", MxConstants.DATETIME_NULL);
            this._quantitycount = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<double>(dictionary, "quantitycount", 0.0);
            this._signaturecaptured = Brinofen.Common.Data.DataHelper.TryGetValueFromDictionary<int>(dictionary, "signaturecaptured", 0);
        }

        /// <summary>
        /// Unlike the dictionary constructor, a value missing from the node falls back to the
        /// type's MinValue for every numeric field, not zero. For example, a node without an amount
        /// gives decimal.MinValue rather than 0.
        /// </summary>
        public TransDetail(XmlNode node) : base()
        {
            this._seqnum = Brinofen.Common.Data.DataHelper.TryGetValueFromNode<int>(node, "seqnum", int.MinValue);
            this._transdetailstate = Brinofen.Common.Data.DataHelper.TryGetValueFromNode<int>(node, "transdetailstate", int.MinValue);
            this._paymenttypeid = Brinofen.Common.Data.DataHelper.TryGetValueFromNode<int>(node, "paymenttypeid", int.MinValue);
            this._isquantity = Brinofen.Common.Data.DataHelper.TryGetValueFromNode<int>(node, "isquantity", int.MinValue);
            this._employeeid = Brinofen.Common.Data.DataHelper.TryGetValueFromNode<int>(node, "employeeid", int.MinValue);
            this._facevalue = Brinofen.Common.Data.DataHelper.TryGetValueFromNode<decimal>(node, "facevalue", decimal.MinValue);
            this._exchangerate = Brinofen.Common.Data.DataHelper.TryGetValueFromNode<decimal>(node, "exchangerate", decimal.MinValue);
            this._amount = Brinofen.Common.Data.DataHelper.TryGetValueFromNode<decimal>(node, "amount", decimal.MinValue);
            // The input time uses MxConstants.DATETIME_NULL as its fallback, the same as the
            // dictionary constructor.
            this._inputdatetime = Brinofen.Common.Data.DataHelper.TryGetValueFromNode<System.DateTime>(node, "inputdatetime", MxConstants.DATETIME_NULL);
            this._quantitycount = Brinofen.Common.Data.DataHelper.TryGetValueFromNode<double>(node, "quantitycount", double.MinValue);
            this._signaturecaptured = Brinofen.Common.Data.DataHelper.TryGetValueFromNode<int>(node, "signaturecaptured", int.MinValue);
        }

        /// <summary>
        /// Excluded from XML serialization; it is derived from the fields and rebuilt on demand.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Built only when the cache is null, which holds after construction and after any
                // setter changes a value. The keys are the same names that PropertyInformation and
                // the dictionary constructor use.
                if (_items == null)
                {
                    _items = new Dictionary<string, object>();
                    _items.Add("seqnum", _seqnum);
                    _items.Add("transdetailstate", _transdetailstate);
                    _items.Add("paymenttypeid", _paymenttypeid);
                    _items.Add("isquantity", _isquantity);
                    _items.Add("employeeid", _employeeid);
                    _items.Add("facevalue", _facevalue);
                    _items.Add("exchangerate", _exchangerate);
                    _items.Add("amount", _amount);
                    _items.Add("inputdatetime", _inputdatetime);
                    _items.Add("quantitycount", _quantitycount);
                    _items.Add("signaturecaptured", _signaturecaptured);

                }

                // The same dictionary instance is returned on every read until a setter clears it,
                // so callers that change it change the cached view and not the fields.
                return _items;

            }
        }

        /// <summary>
        /// Shared instance created on first read and reused afterwards, so any change a caller
        /// makes to it is seen by every later reader of Empty.
        /// </summary>
        public static TransDetail Empty
        {
            get
            {
                if (_empty == null)
                {
                    _empty = new TransDetail();
                    // Goes through the setters, so only seqnum, which moves from 0 to
                    // int.MinValue, actually raises a change. The other values equal the defaults
                    // the constructor left in place.
                    _empty.seqnum = int.MinValue;
                    _empty.transdetailstate = 0;
                    _empty.paymenttypeid = 0;
                    _empty.isquantity = 0;
                    _empty.employeeid = 0;
                    _empty.facevalue = decimal.Zero;
                    _empty.exchangerate = decimal.Zero;
                    _empty.amount = decimal.Zero;
                    // Goes through the setter like the lines above; the value matches the fallback
                    // both constructors use for the input time.
                    _empty.inputdatetime = MxConstants.DATETIME_NULL;
                    _empty.quantitycount = 0.0;
                    _empty.signaturecaptured = 0;
                }
                return _empty;
            }
        }
        
        /// <summary>
        /// Builds a new collection on each call by reflecting over the public property names, in
        /// declaration order. If a property is renamed and this list is not updated, GetProperty
        /// returns null for that name.
        /// </summary>
        public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection _propertyInfoCollection = new PropertyInfoCollection();
            Type _type = typeof(TransDetail);
            _propertyInfoCollection.Add(_type.GetProperty("seqnum"));
            _propertyInfoCollection.Add(_type.GetProperty("transdetailstate"));
            _propertyInfoCollection.Add(_type.GetProperty("paymenttypeid"));
            _propertyInfoCollection.Add(_type.GetProperty("isquantity"));
            _propertyInfoCollection.Add(_type.GetProperty("employeeid"));
            _propertyInfoCollection.Add(_type.GetProperty("facevalue"));
            _propertyInfoCollection.Add(_type.GetProperty("exchangerate"));
            _propertyInfoCollection.Add(_type.GetProperty("amount"));
            _propertyInfoCollection.Add(_type.GetProperty("inputdatetime"));
            _propertyInfoCollection.Add(_type.GetProperty("quantitycount"));
            _propertyInfoCollection.Add(_type.GetProperty("signaturecaptured"));
            return _propertyInfoCollection;
        }

        /// <summary>
        /// Returns the same eleven properties as PropertyInformation; CreateReader uses this method
        /// to define its columns.
        /// </summary>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        }

    }

}
