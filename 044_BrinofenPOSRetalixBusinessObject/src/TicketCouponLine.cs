/*
 * Turns one ticket-coupon record into a TicketCouponLine. The record constructor reads twelve
 * fields, three of them strings, at fixed positions starting at index 4. The static RecordHandler
 * then files the line under the matching entry of the translated data and reports whether one
 * existed. ToSalesMain emits the line as a single "Voucher" sales entry carrying the amount,
 * coupon code, coupon serial and authorization number. Setters raise change notifications and
 * invalidate the lazily built Items dictionary. The Empty singleton and the dictionary constructor
 * mark missing values with MinValue or null, while the record constructor passes zeros and empty
 * strings as defaults.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Xml.Serialization;

using Brinofen.Common.Data;
using Brinofen.Configuration;
using Brinofen.POS.Retalix.BusinessObjects.Interfaces;
using Brinofen.Services.LiveLink;

using RENVATEC.Utilities;
using Brinofen.POS.Retalix;


namespace Brinofen.POS.Retalix.BusinessObjects
{
    /// <summary>
    /// RetalixLineBase implementation.
    /// </summary>
    /// <seealso cref="T:Brinofen.POS.Retalix.BusinessObjects.TicketCouponLine" />
    [Serializable]
    public class TicketCouponLine : RetalixLineBase
    {
        #region Fields

        /// <summary>
        /// Backing fields hidden from the debugger view. The three String fields can hold null,
        /// unlike the Int32 and Decimal ones.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _tillNum;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _billNum;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _posBatchId;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _couponSernum;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _couponCode;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private String _couponSerial;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private String _loyaltyCode;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _taxFlags;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Decimal _amount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _tenderCode;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _pOSID;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private String _couponAuthorizationNumber;

        #endregion

        #region Enums

        /// <summary>
        /// Record field positions: TillNum is 4 and each later member counts up by one, so
        /// CouponSerial is 9, Amount is 12, POSID is 14 and CouponAuthorizationNumber is 15.
        /// Inserting or reordering a member shifts every index after it.
        /// </summary>
        private enum TicketCouponLineIndex
        {
            TillNum = 4,
            BillNum,
            PosBatchId,
            CouponSernum,
            CouponCode,
            CouponSerial,
            LoyaltyCode,
            TaxFlags,
            Amount,
            TenderCode,
            POSID,
            CouponAuthorizationNumber
        }

        #endregion

        #region RecordHandler

        /// <summary>
        /// Handles a TicketCoupon Record
        /// </summary>
        /// <param name="data"></param>
        /// <param name="record"></param>
        /// <returns></returns>
        public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
        {
            // Any exception from the base constructor on a short or empty record escapes before
            // the lookup runs.
            TicketCouponLine line = new TicketCouponLine(record);
            // The freshly built line is its own lookup key, so matching depends on the key
            // comparison TranslatedData uses; a match appends the line to that entry's list.
            if (data.TranslatedData.ContainsKey(line))
            {
                data.TranslatedData[line].Add(line);
                return true;
            }
            // Without a matching key the line is discarded, signalled only by false.
            return false;
        }

        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="T:Brinofen.POS.Retalix.BusinessObjects.TicketCouponLine" /> class.
        /// </summary>
        /// <param name="record">The record.</param>
        /// <exception cref="T:System.IO.InvalidDataException">
        /// Records in '.snx' or '.snd' files cannot be empty, expecting 4 elements; only 0 found. Occured on empty line reading on Sequence Number 1
        /// or
        /// Records in '.snx' or '.snd' files must contain at least 4 elements; it only has 0. Occured on line reading on Sequence Number 1, record type 1
        /// </exception>
        public TicketCouponLine(RetalixRecordInfo record) : base(record)
        {
            // Integer fields pass 0 as the default argument to GetFieldValue, read by the enum
            // position of each field.
            record.GetFieldValue((int)TicketCouponLineIndex.TillNum, out _tillNum, 0);
            record.GetFieldValue((int)TicketCouponLineIndex.BillNum, out _billNum, 0);
            record.GetFieldValue((int)TicketCouponLineIndex.PosBatchId, out _posBatchId, 0);
            record.GetFieldValue((int)TicketCouponLineIndex.CouponSernum, out _couponSernum, 0);
            record.GetFieldValue((int)TicketCouponLineIndex.CouponCode, out _couponCode, 0);
            // String fields pass String.Empty, so values read here start as empty text rather than
            // the null used by Empty and the dictionary constructor.
            record.GetFieldValue((int)TicketCouponLineIndex.CouponSerial, out _couponSerial, String.Empty);
            record.GetFieldValue((int)TicketCouponLineIndex.LoyaltyCode, out _loyaltyCode, String.Empty);
            record.GetFieldValue((int)TicketCouponLineIndex.TaxFlags, out _taxFlags, 0);
            // The coupon amount passes the decimal default 0.00m.
            record.GetFieldValue((int)TicketCouponLineIndex.Amount, out _amount, 0.00m);
            record.GetFieldValue((int)TicketCouponLineIndex.TenderCode, out _tenderCode, 0);
            record.GetFieldValue((int)TicketCouponLineIndex.POSID, out _pOSID, 0);
            record.GetFieldValue((int)TicketCouponLineIndex.CouponAuthorizationNumber, out _couponAuthorizationNumber, String.Empty);
            // Must run after the reads, because TillNum returns the just-read _tillNum. The
            // transaction ID is set only here, so assigning TillNum later leaves it unchanged.
            this._transactionID = TillNum;
        }

        /// <summary>
        /// To the mf record.
        /// </summary>
        /// <param name="header">The header.</param>
        /// <returns></returns>
        public override SalesMainList ToSalesMain(IRetalixHeader header)
        {
            // The result always holds exactly one entry.
            var info = new SalesMainList();
            // Tagged "F" and "Voucher". It carries _amount as the value, and _couponCode and
            // _couponSerial in the code and serial slots. _couponAuthorizationNumber goes in a
            // later string slot that the tax line in TicketControlLine fills with an empty string.
            // The quantity is the header's MasterQuantity times one.
            info.Add(new SalesMain(new long?(), "F", new long?(), "Voucher", new int?(), new int?(), new DateTime?(), header.MasterQuantity * 1, _amount, new int?(), null, null, 0, _couponCode, _couponSerial, 0, 0, 0, new decimal?(0m), string.Empty, new DateTime?(), _couponAuthorizationNumber, new long?(), new int?(), new long?(), new DateTime?()));
            return info;
        }

        #region Properties

        /// <summary>
        /// Gets the dictionary represention of this class.
        /// </summary>
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Built on the first read and reused until a setter sets _items back to null. The
                // string entries can hold null when the line came from Empty or from the
                // dictionary constructor.
                if (_items == null)
                {
                    _items = new Dictionary<string, object>();
                    // Keys equal the property names and follow the same order as
                    // PropertyInformation.
                    _items.Add("TillNum", _tillNum);
                    _items.Add("BillNum", _billNum);
                    _items.Add("PosBatchId", _posBatchId);
                    _items.Add("CouponSernum", _couponSernum);
                    _items.Add("CouponCode", _couponCode);
                    _items.Add("CouponSerial", _couponSerial);
                    _items.Add("LoyaltyCode", _loyaltyCode);
                    _items.Add("TaxFlags", _taxFlags);
                    _items.Add("Amount", _amount);
                    _items.Add("TenderCode", _tenderCode);
                    _items.Add("POSID", _pOSID);
                    _items.Add("CouponAuthorizationNumber", _couponAuthorizationNumber);
                }
                return _items;
            }
        }

        #endregion

        #region Empty Property

        /// <summary>
        /// Gets an empty instance of <see cref="T:Brinofen.POS.Retalix.BusinessObjects.TicketCouponLine" />.
        /// </summary>
        public static TicketCouponLine Empty
        {
            get
            {
                // Created once on first access and shared by every caller afterwards, so changes
                // to it are visible through every reference.
                if (_empty == null)
                {
                    // Each property is set through its setter, so notifications fire and _items is
                    // cleared. Numbers get MinValue, and strings get null as their empty marker.
                    _empty = new TicketCouponLine();
                    _empty.TillNum = Int32.MinValue;
                    _empty.BillNum = Int32.MinValue;
                    _empty.PosBatchId = Int32.MinValue;
                    _empty.CouponSernum = Int32.MinValue;
                    _empty.CouponCode = Int32.MinValue;
                    // Setting null on a fresh instance, whose string field is already null,
                    // matches no branch of the setter, so no notification is raised for these
                    // three.
                    _empty.CouponSerial = null;
                    _empty.LoyaltyCode = null;
                    _empty.TaxFlags = Int32.MinValue;
                    _empty.Amount = Decimal.MinValue;
                    _empty.TenderCode = Int32.MinValue;
                    _empty.POSID = Int32.MinValue;
                    _empty.CouponAuthorizationNumber = null;
                }
                return _empty;
            }
        }

        /// <summary>
        /// One static Empty instance serves the whole type.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static TicketCouponLine _empty;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="T:Brinofen.POS.Retalix.BusinessObjects.TicketCouponLine" /> class.
        /// </summary>
        public TicketCouponLine() : base() { }

        /// <summary>
        /// Initializes a new instance of the <see cref="T:Brinofen.POS.Retalix.BusinessObjects.TicketCouponLine" /> class.
        /// </summary>
        /// <param name="tillNum">The TillNum value.</param>
        /// <param name="billNum">The BillNum value.</param>
        /// <param name="posBatchId">The PosBatchId value.</param>
        /// <param name="couponSernum">The CouponSernum value.</param>
        /// <param name="couponCode">The CouponCode value.</param>
        /// <param name="couponSerial">The CouponSerial value.</param>
        /// <param name="loyaltyCode">The LoyaltyCode value.</param>
        /// <param name="taxFlags">The TaxFlags value.</param>
        /// <param name="amount">The Amount value.</param>
        /// <param name="tenderCode">The TenderCode value.</param>
        /// <param name="pOSID">The POSID value.</param>
        /// <param name="couponAuthorizationNumber">The CouponAuthorizationNumber value.</param>
        public TicketCouponLine(Int32 tillNum,
                                Int32 billNum,
                                Int32 posBatchId,
                                Int32 couponSernum,
                                Int32 couponCode,
                                String couponSerial,
                                String loyaltyCode,
                                Int32 taxFlags,
                                Decimal amount,
                                Int32 tenderCode,
                                Int32 pOSID,
                                String couponAuthorizationNumber)
            : this()
        {
            // Direct field assignment: no notifications fire, and _items stays null so the first
            // Items read reflects these arguments. String arguments are stored as given, including
            // null.
            _tillNum = tillNum;
            _billNum = billNum;
            _posBatchId = posBatchId;
            _couponSernum = couponSernum;
            _couponCode = couponCode;
            _couponSerial = couponSerial;
            _loyaltyCode = loyaltyCode;
            _taxFlags = taxFlags;
            _amount = amount;
            _tenderCode = tenderCode;
            _pOSID = pOSID;
            _couponAuthorizationNumber = couponAuthorizationNumber;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="T:Brinofen.POS.Retalix.BusinessObjects.TicketCouponLine" /> class.
        /// </summary>
        /// <param name="dictionary">The <see cref="T:System.Collections.IDictionary"/>.</param>
        public TicketCouponLine(IDictionary dictionary) : this()
        {
            // A missing key gives the passed default: MinValue for numbers and null for strings,
            // matching the markers Empty uses.
            _tillNum = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "TillNum", Int32.MinValue);
            _billNum = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "BillNum", Int32.MinValue);
            _posBatchId = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "PosBatchId", Int32.MinValue);
            _couponSernum = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "CouponSernum", Int32.MinValue);
            _couponCode = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "CouponCode", Int32.MinValue);
            // Null is the default here, so CouponSerial, LoyaltyCode and CouponAuthorizationNumber
            // can stay null and later appear as null in Items.
            _couponSerial = DataHelper.TryGetValueFromDictionary<String>(dictionary, "CouponSerial", null);
            _loyaltyCode = DataHelper.TryGetValueFromDictionary<String>(dictionary, "LoyaltyCode", null);
            _taxFlags = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "TaxFlags", Int32.MinValue);
            _amount = DataHelper.TryGetValueFromDictionary<Decimal>(dictionary, "Amount", Decimal.MinValue);
            _tenderCode = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "TenderCode", Int32.MinValue);
            _pOSID = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "POSID", Int32.MinValue);
            _couponAuthorizationNumber = DataHelper.TryGetValueFromDictionary<String>(dictionary, "CouponAuthorizationNumber", null);
        }

        #endregion

        #region TillNum Property

        /// <summary>
        /// Gets or sets the TillNum.
        /// </summary>
        /// <value>TillNum.</value>
        public virtual Int32 TillNum
        {
            get { return _tillNum; }
            set
            {
                // A boxed Int32 is never null, so for this value-type property only
                // !_tillNum.Equals(value) decides. Assigning the current value raises nothing and
                // keeps the cached Items.
                if (((Object)_tillNum == null && (Object)value != null) ||
                    ((Object)value != null && !_tillNum.Equals(value)) ||
                    ((Object)value == null && (Object)_tillNum != null))
                {
                    _tillNum = value;
                    OnPropertyChanged("TillNum");
                    // Invalidates the cached dictionary so Items rebuilds with the new value;
                    // _transactionID is not touched.
                    _items = null;
                }
            }
        }

        #endregion

        #region BillNum Property

        /// <summary>
        /// Gets or sets the BillNum.
        /// </summary>
        /// <value>BillNum.</value>
        public virtual Int32 BillNum
        {
            get { return _billNum; }
            set
            {
                if (((Object)_billNum == null && (Object)value != null) ||
                    ((Object)value != null && !_billNum.Equals(value)) ||
                    ((Object)value == null && (Object)_billNum != null))
                {
                    _billNum = value;
                    OnPropertyChanged("BillNum");
                    _items = null;
                }
            }
        }

        #endregion

        #region PosBatchId Property

        /// <summary>
        /// Gets or sets the PosBatchId.
        /// </summary>
        /// <value>PosBatchId.</value>
        public virtual Int32 PosBatchId
        {
            get { return _posBatchId; }
            set
            {
                if (((Object)_posBatchId == null && (Object)value != null) ||
                    ((Object)value != null && !_posBatchId.Equals(value)) ||
                    ((Object)value == null && (Object)_posBatchId != null))
                {
                    _posBatchId = value;
                    OnPropertyChanged("PosBatchId");
                    _items = null;
                }
            }
        }

        #endregion

        #region CouponSernum Property

        /// <summary>
        /// Gets or sets the CouponSernum.
        /// </summary>
        /// <value>CouponSernum.</value>
        public virtual Int32 CouponSernum
        {
            get { return _couponSernum; }
            set
            {
                if (((Object)_couponSernum == null && (Object)value != null) ||
                    ((Object)value != null && !_couponSernum.Equals(value)) ||
                    ((Object)value == null && (Object)_couponSernum != null))
                {
                    _couponSernum = value;
                    OnPropertyChanged("CouponSernum");
                    _items = null;
                }
            }
        }

        #endregion

        #region CouponCode Property

        /// <summary>
        /// Gets or sets the CouponCode.
        /// </summary>
        /// <value>CouponCode.</value>
        public virtual Int32 CouponCode
        {
            get { return _couponCode; }
            set
            {
                if (((Object)_couponCode == null && (Object)value != null) ||
                    ((Object)value != null && !_couponCode.Equals(value)) ||
                    ((Object)value == null && (Object)_couponCode != null))
                {
                    _couponCode = value;
                    OnPropertyChanged("CouponCode");
                    _items = null;
                }
            }
        }

        #endregion

        #region CouponSerial Property

        /// <summary>
        /// Gets or sets the CouponSerial.
        /// </summary>
        /// <value>CouponSerial.</value>
        public virtual String CouponSerial
        {
            get { return _couponSerial; }
            set
            {
                // Three cases cover nulls. For example, with the old value null and the new value
                // "A", the first clause is true. With "A" and null, the third clause is true. Two
                // nulls match no clause, and two equal strings fail the second. Equals runs only
                // when value is non-null, and the first clause has already caught a null old
                // value, so it is never called on null.
                if (((Object)_couponSerial == null && (Object)value != null) ||
                    ((Object)value != null && !_couponSerial.Equals(value)) ||
                    ((Object)value == null && (Object)_couponSerial != null))
                {
                    _couponSerial = value;
                    OnPropertyChanged("CouponSerial");
                    _items = null;
                }
            }
        }

        #endregion

        #region LoyaltyCode Property

        /// <summary>
        /// Gets or sets the LoyaltyCode.
        /// </summary>
        /// <value>LoyaltyCode.</value>
        public virtual String LoyaltyCode
        {
            get { return _loyaltyCode; }
            set
            {
                // The same null-aware test as CouponSerial; the comparison is ordinal and
                // case-sensitive, so "abc" and "ABC" count as a change.
                if (((Object)_loyaltyCode == null && (Object)value != null) ||
                    ((Object)value != null && !_loyaltyCode.Equals(value)) ||
                    ((Object)value == null && (Object)_loyaltyCode != null))
                {
                    _loyaltyCode = value;
                    OnPropertyChanged("LoyaltyCode");
                    _items = null;
                }
            }
        }

        #endregion

        #region TaxFlags Property

        /// <summary>
        /// Gets or sets the TaxFlags.
        /// </summary>
        /// <value>TaxFlags.</value>
        public virtual Int32 TaxFlags
        {
            get { return _taxFlags; }
            set
            {
                if (((Object)_taxFlags == null && (Object)value != null) ||
                    ((Object)value != null && !_taxFlags.Equals(value)) ||
                    ((Object)value == null && (Object)_taxFlags != null))
                {
                    _taxFlags = value;
                    OnPropertyChanged("TaxFlags");
                    _items = null;
                }
            }
        }

        #endregion

        #region Amount Property

        /// <summary>
        /// Gets or sets the Amount.
        /// </summary>
        /// <value>Amount.</value>
        public virtual Decimal Amount
        {
            get { return _amount; }
            set
            {
                // Decimal.Equals compares numeric value, so replacing 5.0m with 5.00m is not a
                // change and raises no notification.
                if (((Object)_amount == null && (Object)value != null) ||
                    ((Object)value != null && !_amount.Equals(value)) ||
                    ((Object)value == null && (Object)_amount != null))
                {
                    _amount = value;
                    OnPropertyChanged("Amount");
                    _items = null;
                }
            }
        }

        #endregion

        #region TenderCode Property

        /// <summary>
        /// Gets or sets the TenderCode.
        /// </summary>
        /// <value>TenderCode.</value>
        public virtual Int32 TenderCode
        {
            get { return _tenderCode; }
            set
            {
                if (((Object)_tenderCode == null && (Object)value != null) ||
                    ((Object)value != null && !_tenderCode.Equals(value)) ||
                    ((Object)value == null && (Object)_tenderCode != null))
                {
                    _tenderCode = value;
                    OnPropertyChanged("TenderCode");
                    _items = null;
                }
            }
        }

        #endregion

        #region POSID Property

        /// <summary>
        /// Gets or sets the POSID.
        /// </summary>
        /// <value>POSID.</value>
        public virtual Int32 POSID
        {
            get { return _pOSID; }
            set
            {
                if (((Object)_pOSID == null && (Object)value != null) ||
                    ((Object)value != null && !_pOSID.Equals(value)) ||
                    ((Object)value == null && (Object)_pOSID != null))
                {
                    _pOSID = value;
                    OnPropertyChanged("POSID");
                    // Resets the cache so the next Items read picks up the new POSID.
                    _items = null;
                }
            }
        }

        #endregion

        #region CouponAuthorizationNumber Property

        /// <summary>
        /// Gets or sets the CouponAuthorizationNumber.
        /// </summary>
        /// <value>CouponAuthorizationNumber.</value>
        public virtual String CouponAuthorizationNumber
        {
            get { return _couponAuthorizationNumber; }
            set
            {
                // The same null-aware comparison as the other string properties. Setting null over
                // a value, or a value over null, both count as a change.
                if (((Object)_couponAuthorizationNumber == null && (Object)value != null) ||
                    ((Object)value != null && !_couponAuthorizationNumber.Equals(value)) ||
                    ((Object)value == null && (Object)_couponAuthorizationNumber != null))
                {
                    _couponAuthorizationNumber = value;
                    OnPropertyChanged("CouponAuthorizationNumber");
                    _items = null;
                }
            }
        }

        #endregion

        #region PropertyInformation

        /// <summary>
        /// A list of properties for this class.
        /// </summary>
        /// <returns></returns>
        public static new PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection propInfo = new PropertyInfoCollection();

            // Each name must match a public property exactly; otherwise GetProperty returns null
            // and that null goes into the collection.
            Type type = typeof(TicketCouponLine);
            propInfo.Add(type.GetProperty("TillNum"));
            propInfo.Add(type.GetProperty("BillNum"));
            propInfo.Add(type.GetProperty("PosBatchId"));
            propInfo.Add(type.GetProperty("CouponSernum"));
            propInfo.Add(type.GetProperty("CouponCode"));
            propInfo.Add(type.GetProperty("CouponSerial"));
            propInfo.Add(type.GetProperty("LoyaltyCode"));
            propInfo.Add(type.GetProperty("TaxFlags"));
            propInfo.Add(type.GetProperty("Amount"));
            propInfo.Add(type.GetProperty("TenderCode"));
            propInfo.Add(type.GetProperty("POSID"));
            propInfo.Add(type.GetProperty("CouponAuthorizationNumber"));

            return propInfo;
        }

        #endregion

        #region ReaderPropertyInformation

        /// <summary>
        /// Loads a list of properties for this class used by the data reader.
        /// </summary>
        /// <returns></returns>
        public static new PropertyInfoCollection ReaderPropertyInformation()
        {
            // Reader and property metadata are the same list in the same order.
            return PropertyInformation();
        }

        #endregion

        #region Fields

        /// <summary>
        /// Lazy cache behind Items, cleared by every setter that changes a value.
        /// </summary>
        private Dictionary<string, object> _items;

        #endregion
    }
}
