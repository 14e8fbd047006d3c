/*
 * Holds one tender (payment) line of a Retalix ticket and turns it into a single "Payment" sales
 * row. A line can be built in three ways: from a positional record, from a name-keyed dictionary,
 * or from explicit arguments. RecordHandler builds a line from a record and files it under the
 * matching key in the translated data. Every property setter raises a change event and drops the
 * cached Items dictionary. Items, PropertyInformation and the dictionary constructor all use the
 * same 23 property names in the same order, so a rename must be made in all of them.
 */
namespace Brinofen.POS.Retalix.BusinessObjects
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Xml.Serialization;
    using Brinofen.Common.Data;
    using Brinofen.POS.Retalix.BusinessObjects.Interfaces;
    using RENVATEC.Utilities;

    [Serializable]
    public class TicketTenderLine : RetalixLineBase
    {
        /// <summary>
        /// Each backing field is hidden from the debugger, so debug views show the properties
        /// instead.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _posID;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _tillNum;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _billNum;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _posBatchID;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _serialNum;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _tenderCode;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _tenderName;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _tenderSubCode;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _tenderSubName;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _cashierID;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _amount;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _tenderId;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _cashierBatchId;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _statusType;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _statusTypeName;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _statusCode;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _statusCodeName;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _checkSerial;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _voucherNumber;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _customerId;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _ePSTenderkey;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _fAmount;

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _fCurrencyRate;

        /// <summary>
        /// Shared sentinel instance behind Empty, created on first access and reused after that.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static TicketTenderLine _empty;

        /// <summary>
        /// Lazy name-to-value cache behind Items. It stays null until Items is read, and every
        /// property setter resets it to null so that the next read rebuilds it from the current
        /// fields.
        /// </summary>
        private Dictionary<string, object> _items;

        /// <summary>
        /// Builds a line from the record and adds it to the list already stored under that line as
        /// a key. It returns false when no such key exists, and the new line is then dropped. The
        /// lookup uses whatever equality and hash the line type defines.
        /// </summary>
        public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
        {
            // The constructor reads every field first, so the lookup below sees a fully populated
            // line.
            TicketTenderLine item = new TicketTenderLine(record);
            if (data.TranslatedData.ContainsKey(item))
            {
                data.TranslatedData[item].Add(item);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Reads each field from the record by its position in TicketTenderLineIndex, which gives
        /// positions 4 through 26. Positions below 4 are not read here. The last argument to each
        /// call is the fallback given to GetFieldValue: 0 for numbers and the empty string for
        /// text. This differs from the int.MinValue, decimal.MinValue and null used by the
        /// dictionary constructor and by Empty.
        /// </summary>
        public TicketTenderLine(RetalixRecordInfo record) :
            base(record)
        {
            record.GetFieldValue((int)TicketTenderLineIndex.PosID, out _posID, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.TillNum, out _tillNum, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.BillNum, out _billNum, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.PosBatchID, out _posBatchID, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.SerialNum, out _serialNum, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.TenderCode, out _tenderCode, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.TenderName, out _tenderName, string.Empty);
            record.GetFieldValue((int)TicketTenderLineIndex.TenderSubCode, out _tenderSubCode, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.TenderSubName, out _tenderSubName, string.Empty);
            record.GetFieldValue((int)TicketTenderLineIndex.CashierID, out _cashierID, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.Amount, out _amount, default(decimal));
            record.GetFieldValue((int)TicketTenderLineIndex.TenderId, out _tenderId, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.CashierBatchId, out _cashierBatchId, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.StatusType, out _statusType, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.StatusTypeName, out _statusTypeName, string.Empty);
            record.GetFieldValue((int)TicketTenderLineIndex.StatusCode, out _statusCode, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.StatusCodeName, out _statusCodeName, string.Empty);
            record.GetFieldValue((int)TicketTenderLineIndex.CheckSerial, out _checkSerial, string.Empty);
            record.GetFieldValue((int)TicketTenderLineIndex.VoucherNumber, out _voucherNumber, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.CustomerId, out _customerId, default(int));
            record.GetFieldValue((int)TicketTenderLineIndex.EPSTenderkey, out _ePSTenderkey, string.Empty);
            record.GetFieldValue((int)TicketTenderLineIndex.FAmount, out _fAmount, default(decimal));
            record.GetFieldValue((int)TicketTenderLineIndex.FCurrencyRate, out _fCurrencyRate, default(decimal));

            // Copies the till number into the inherited transaction identifier, so TillNum must
            // already have been read above. A later change through the TillNum setter does not
            // update it.
            _transactionID = TillNum;
        }

        /// <summary>
        /// Converts this tender line into a list holding exactly one sales row. Only three tender
        /// values reach the row: the amount, the tender id and the tender name. The header supplies
        /// only the quantity. All other row arguments are fixed constants, nulls or empty strings.
        /// </summary>
        public override SalesMainList ToSalesMain(IRetalixHeader header)
        {
            SalesMainList salesMainlist = new SalesMainList();
            // The quantity is 1 scaled by the header's master quantity: with MasterQuantity 3 the
            // row gets quantity 3.0 while the amount stays the line's own unscaled _amount.
            salesMainlist.Add(new SalesMain(
                null,
                "F",
                null,
                "Payment",
                null,
                null,
                null,
                1d * header.MasterQuantity,
                _amount,
                null,
                null,
                null,
                0,
                _tenderId,
                _tenderName,
                0,
                0,
                0,
                default(decimal),
                string.Empty,
                null,
                string.Empty,
                null,
                null,
                null,
                null));

            return salesMainlist;
        }

        /// <summary>
        /// Every setter below follows one pattern: assign only when the value really changes, raise
        /// the property-changed event with the property's name, then clear the Items cache.
        /// </summary>
        public virtual int PosID
        {
            get
            {
                return _posID;
            }
            set
            {
                // For int fields the null comparisons never hold, so the whole test reduces to
                // !Equals(value). Setting the current value again raises no event and keeps the
                // cache.
                if (_posID == null && value != null || _posID != null && !_posID.Equals(value) || value == null && _posID != null)
                {
                    _posID = value;
                    OnPropertyChanged("PosID");
                    _items = null;
                }
            }
        }

        public virtual int TillNum
        {
            get
            {
                return _tillNum;
            }
            set
            {
                // Changing the till number here does not update the transaction identifier, which
                // is set only by the record constructor.
                if (_tillNum == null && value != null || _tillNum != null && !_tillNum.Equals(value) || value == null && _tillNum != null)
                {
                    _tillNum = value;
                    OnPropertyChanged("TillNum");
                    _items = null;
                }
            }
        }

        public virtual int BillNum
        {
            get
            {
                return _billNum;
            }
            set
            {
                // As with the other int setters, only a different number passes this test.
                if (_billNum == null && value != null || _billNum != null && !_billNum.Equals(value) || value == null && _billNum != null)
                {
                    _billNum = value;
                    OnPropertyChanged("BillNum");
                    _items = null;
                }
            }
        }

        public virtual int PosBatchID
        {
            get
            {
                return _posBatchID;
            }
            set
            {
                if (_posBatchID == null && value != null || _posBatchID != null && !_posBatchID.Equals(value) || value == null && _posBatchID != null)
                {
                    _posBatchID = value;
                    OnPropertyChanged("PosBatchID");
                    _items = null;
                }
            }
        }

        public virtual int SerialNum
        {
            get
            {
                return _serialNum;
            }
            set
            {
                if (_serialNum == null && value != null || _serialNum != null && !_serialNum.Equals(value) || value == null && _serialNum != null)
                {
                    _serialNum = value;
                    OnPropertyChanged("SerialNum");
                    _items = null;
                }
            }
        }

        public virtual int TenderCode
        {
            get
            {
                return _tenderCode;
            }
            set
            {
                // TenderCode is not used by ToSalesMain, so changing it does not alter the sales
                // row. TenderId is the tender value that reaches the row.
                if (_tenderCode == null && value != null || _tenderCode != null && !_tenderCode.Equals(value) || value == null && _tenderCode != null)
                {
                    _tenderCode = value;
                    OnPropertyChanged("TenderCode");
                    _items = null;
                }
            }
        }

        public virtual string TenderName
        {
            get
            {
                return _tenderName;
            }
            set
            {
                // For string fields all three clauses matter: null to text, text to different
                // text, and text to null all count as changes. The string Equals overload compares
                // ordinally and is case-sensitive, so "Cash" to "CASH" is a change.
                if (_tenderName == null && value != null || _tenderName != null && !_tenderName.Equals(value) || value == null && _tenderName != null)
                {
                    _tenderName = value;
                    OnPropertyChanged("TenderName");
                    _items = null;
                }
            }
        }

        public virtual int TenderSubCode
        {
            get
            {
                return _tenderSubCode;
            }
            set
            {
                if (_tenderSubCode == null && value != null || _tenderSubCode != null && !_tenderSubCode.Equals(value) || value == null && _tenderSubCode != null)
                {
                    _tenderSubCode = value;
                    OnPropertyChanged("TenderSubCode");
                    _items = null;
                }
            }
        }

        public virtual string TenderSubName
        {
            get
            {
                return _tenderSubName;
            }
            set
            {
                // Same string test as TenderName: two nulls or two ordinally equal strings mean no
                // change.
                if (_tenderSubName == null && value != null || _tenderSubName != null && !_tenderSubName.Equals(value) || value == null && _tenderSubName != null)
                {
                    _tenderSubName = value;
                    OnPropertyChanged("TenderSubName");
                    _items = null;
                }
            }
        }

        public virtual int CashierID
        {
            get
            {
                return _cashierID;
            }
            set
            {
                if (_cashierID == null && value != null || _cashierID != null && !_cashierID.Equals(value) || value == null && _cashierID != null)
                {
                    _cashierID = value;
                    OnPropertyChanged("CashierID");
                    _items = null;
                }
            }
        }

        public virtual decimal Amount
        {
            get
            {
                return _amount;
            }
            set
            {
                // Decimal equality ignores scale: if the field holds 10.0 and 10.00 is assigned,
                // Equals is true. No event is raised, and the stored value keeps the old scale
                // 10.0.
                if (_amount == null && value != null || _amount != null && !_amount.Equals(value) || value == null && _amount != null)
                {
                    // ToSalesMain reads _amount directly, so a change made here appears in the
                    // next conversion.
                    _amount = value;
                    OnPropertyChanged("Amount");
                    _items = null;
                }
            }
        }

        public virtual int TenderId
        {
            get
            {
                return _tenderId;
            }
            set
            {
                // This value becomes the tender id of the sales row built by ToSalesMain.
                if (_tenderId == null && value != null || _tenderId != null && !_tenderId.Equals(value) || value == null && _tenderId != null)
                {
                    _tenderId = value;
                    OnPropertyChanged("TenderId");
                    _items = null;
                }
            }
        }

        public virtual int CashierBatchId
        {
            get
            {
                return _cashierBatchId;
            }
            set
            {
                if (_cashierBatchId == null && value != null || _cashierBatchId != null && !_cashierBatchId.Equals(value) || value == null && _cashierBatchId != null)
                {
                    _cashierBatchId = value;
                    OnPropertyChanged("CashierBatchId");
                    _items = null;
                }
            }
        }

        public virtual int StatusType
        {
            get
            {
                return _statusType;
            }
            set
            {
                if (_statusType == null && value != null || _statusType != null && !_statusType.Equals(value) || value == null && _statusType != null)
                {
                    _statusType = value;
                    OnPropertyChanged("StatusType");
                    _items = null;
                }
            }
        }

        public virtual string StatusTypeName
        {
            get
            {
                return _statusTypeName;
            }
            set
            {
                // Same null-aware string comparison as the other text setters.
                if (_statusTypeName == null && value != null || _statusTypeName != null && !_statusTypeName.Equals(value) || value == null && _statusTypeName != null)
                {
                    _statusTypeName = value;
                    OnPropertyChanged("StatusTypeName");
                    _items = null;
                }
            }
        }

        public virtual int StatusCode
        {
            get
            {
                return _statusCode;
            }
            set
            {
                if (_statusCode == null && value != null || _statusCode != null && !_statusCode.Equals(value) || value == null && _statusCode != null)
                {
                    _statusCode = value;
                    OnPropertyChanged("StatusCode");
                    _items = null;
                }
            }
        }

        public virtual string StatusCodeName
        {
            get
            {
                return _statusCodeName;
            }
            set
            {
                if (_statusCodeName == null && value != null || _statusCodeName != null && !_statusCodeName.Equals(value) || value == null && _statusCodeName != null)
                {
                    _statusCodeName = value;
                    OnPropertyChanged("StatusCodeName");
                    _items = null;
                }
            }
        }

        public virtual string CheckSerial
        {
            get
            {
                return _checkSerial;
            }
            set
            {
                // A null value and an empty string count as different, so switching between them
                // raises the event.
                if (_checkSerial == null && value != null || _checkSerial != null && !_checkSerial.Equals(value) || value == null && _checkSerial != null)
                {
                    _checkSerial = value;
                    OnPropertyChanged("CheckSerial");
                    _items = null;
                }
            }
        }

        public virtual int VoucherNumber
        {
            get
            {
                return _voucherNumber;
            }
            set
            {
                if (_voucherNumber == null && value != null || _voucherNumber != null && !_voucherNumber.Equals(value) || value == null && _voucherNumber != null)
                {
                    _voucherNumber = value;
                    OnPropertyChanged("VoucherNumber");
                    _items = null;
                }
            }
        }

        public virtual int CustomerId
        {
            get
            {
                return _customerId;
            }
            set
            {
                if (_customerId == null && value != null || _customerId != null && !_customerId.Equals(value) || value == null && _customerId != null)
                {
                    _customerId = value;
                    OnPropertyChanged("CustomerId");
                    _items = null;
                }
            }
        }

        public virtual string EPSTenderkey
        {
            get
            {
                return _ePSTenderkey;
            }
            set
            {
                if (_ePSTenderkey == null && value != null || _ePSTenderkey != null && !_ePSTenderkey.Equals(value) || value == null && _ePSTenderkey != null)
                {
                    _ePSTenderkey = value;
                    OnPropertyChanged("EPSTenderkey");
                    _items = null;
                }
            }
        }

        public virtual decimal FAmount
        {
            get
            {
                return _fAmount;
            }
            set
            {
                // Uses the same scale-insensitive decimal comparison as Amount: 5.5 and 5.50 count
                // as equal.
                if (_fAmount == null && value != null || _fAmount != null && !_fAmount.Equals(value) || value == null && _fAmount != null)
                {
                    _fAmount = value;
                    OnPropertyChanged("FAmount");
                    _items = null;
                }
            }
        }

        public virtual decimal FCurrencyRate
        {
            get
            {
                return _fCurrencyRate;
            }
            set
            {
                // Like FAmount, this value is stored and listed in Items but is not used by
                // ToSalesMain.
                if (_fCurrencyRate == null && value != null || _fCurrencyRate != null && !_fCurrencyRate.Equals(value) || value == null && _fCurrencyRate != null)
                {
                    _fCurrencyRate = value;
                    OnPropertyChanged("FCurrencyRate");
                    _items = null;
                }
            }
        }

        /// <summary>
        /// The parameterless constructor is used by Empty and by the other two non-record
        /// constructors, and XML serialization needs it.
        /// </summary>
        public TicketTenderLine()
            :
            base()
        {
        }

        /// <summary>
        /// Assigns the arguments straight to the fields, bypassing the setters. No change events
        /// are raised, and the Items cache, still null, is built on first read.
        /// </summary>
        public TicketTenderLine(int posID, int tillNum, int billNum, int posBatchID, int serialNum, int tenderCode, string tenderName, int tenderSubCode, string tenderSubName, int cashierID, decimal amount, int tenderId, int cashierBatchId, int statusType, string statusTypeName, int statusCode, string statusCodeName, string checkSerial, int voucherNumber, int customerId, string ePSTenderkey, decimal fAmount, decimal fCurrencyRate) :
            this()
        {
            _posID = posID;
            _tillNum = tillNum;
            _billNum = billNum;
            _posBatchID = posBatchID;
            _serialNum = serialNum;
            _tenderCode = tenderCode;
            _tenderName = tenderName;
            _tenderSubCode = tenderSubCode;
            _tenderSubName = tenderSubName;
            _cashierID = cashierID;
            _amount = amount;
            _tenderId = tenderId;
            _cashierBatchId = cashierBatchId;
            _statusType = statusType;
            _statusTypeName = statusTypeName;
            _statusCode = statusCode;
            _statusCodeName = statusCodeName;
            _checkSerial = checkSerial;
            _voucherNumber = voucherNumber;
            _customerId = customerId;
            _ePSTenderkey = ePSTenderkey;
            _fAmount = fAmount;
            _fCurrencyRate = fCurrencyRate;
        }

        /// <summary>
        /// Reads each field by property name from the dictionary. The last argument to each call is
        /// the fallback given to DataHelper: int.MinValue, decimal.MinValue or null. These match
        /// the values Empty uses, so a dictionary without any of these keys yields a line whose
        /// fields equal Empty's. The key spellings must match the Items keys exactly.
        /// </summary>
        public TicketTenderLine(IDictionary dictionary) :
            this()
        {
            _posID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PosID", int.MinValue);
            _tillNum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TillNum", int.MinValue);
            _billNum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "BillNum", int.MinValue);
            _posBatchID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "PosBatchID", int.MinValue);
            _serialNum = DataHelper.TryGetValueFromDictionary<int>(dictionary, "SerialNum", int.MinValue);
            _tenderCode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TenderCode", int.MinValue);
            _tenderName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "TenderName", null);
            _tenderSubCode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TenderSubCode", int.MinValue);
            _tenderSubName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "TenderSubName", null);
            _cashierID = DataHelper.TryGetValueFromDictionary<int>(dictionary, "CashierID", int.MinValue);
            _amount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Amount", decimal.MinValue);
            _tenderId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "TenderId", int.MinValue);
            _cashierBatchId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "CashierBatchId", int.MinValue);
            _statusType = DataHelper.TryGetValueFromDictionary<int>(dictionary, "StatusType", int.MinValue);
            _statusTypeName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "StatusTypeName", null);
            _statusCode = DataHelper.TryGetValueFromDictionary<int>(dictionary, "StatusCode", int.MinValue);
            _statusCodeName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "StatusCodeName", null);
            _checkSerial = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CheckSerial", null);
            _voucherNumber = DataHelper.TryGetValueFromDictionary<int>(dictionary, "VoucherNumber", int.MinValue);
            _customerId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "CustomerId", int.MinValue);
            _ePSTenderkey = DataHelper.TryGetValueFromDictionary<string>(dictionary, "EPSTenderkey", null);
            _fAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "FAmount", decimal.MinValue);
            _fCurrencyRate = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "FCurrencyRate", decimal.MinValue);
        }

        /// <summary>
        /// Excluded from XML serialization, since the fields are already serialized through their
        /// own properties.
        /// </summary>
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // The cache is built once and reused until a setter resets _items. Callers get the
                // same dictionary instance, so any edit they make to it persists until the next
                // reset.
                if (_items == null)
                {
                    // The values are boxed copies of the fields taken at build time; they are
                    // keyed by the exact property names, in the same order as PropertyInformation.
                    _items = new Dictionary<string, object>();
                    _items.Add("PosID", _posID);
                    _items.Add("TillNum", _tillNum);
                    _items.Add("BillNum", _billNum);
                    _items.Add("PosBatchID", _posBatchID);
                    _items.Add("SerialNum", _serialNum);
                    _items.Add("TenderCode", _tenderCode);
                    _items.Add("TenderName", _tenderName);
                    _items.Add("TenderSubCode", _tenderSubCode);
                    _items.Add("TenderSubName", _tenderSubName);
                    _items.Add("CashierID", _cashierID);
                    _items.Add("Amount", _amount);
                    _items.Add("TenderId", _tenderId);
                    _items.Add("CashierBatchId", _cashierBatchId);
                    _items.Add("StatusType", _statusType);
                    _items.Add("StatusTypeName", _statusTypeName);
                    _items.Add("StatusCode", _statusCode);
                    _items.Add("StatusCodeName", _statusCodeName);
                    _items.Add("CheckSerial", _checkSerial);
                    _items.Add("VoucherNumber", _voucherNumber);
                    _items.Add("CustomerId", _customerId);
                    _items.Add("EPSTenderkey", _ePSTenderkey);
                    _items.Add("FAmount", _fAmount);
                    _items.Add("FCurrencyRate", _fCurrencyRate);
                }
                return _items;
            }
        }

        /// <summary>
        /// Returns one shared line whose numeric fields are int.MinValue or decimal.MinValue and
        /// whose text fields are null. Every access after the first returns the same object, so a
        /// change made through it is seen by all later callers.
        /// </summary>
        public static TicketTenderLine Empty
        {
            get
            {
                if (_empty == null)
                {
                    // The fields are filled through the setters, so each assignment that differs
                    // from the field's starting value raises a change event on the new instance
                    // and clears its Items cache.
                    _empty = new TicketTenderLine();
                    _empty.PosID = int.MinValue;
                    _empty.TillNum = int.MinValue;
                    _empty.BillNum = int.MinValue;
                    _empty.PosBatchID = int.MinValue;
                    _empty.SerialNum = int.MinValue;
                    _empty.TenderCode = int.MinValue;
                    _empty.TenderName = null;
                    _empty.TenderSubCode = int.MinValue;
                    _empty.TenderSubName = null;
                    _empty.CashierID = int.MinValue;
                    _empty.Amount = decimal.MinValue;
                    _empty.TenderId = int.MinValue;
                    _empty.CashierBatchId = int.MinValue;
                    _empty.StatusType = int.MinValue;
                    _empty.StatusTypeName = null;
                    _empty.StatusCode = int.MinValue;
                    _empty.StatusCodeName = null;
                    _empty.CheckSerial = null;
                    _empty.VoucherNumber = int.MinValue;
                    _empty.CustomerId = int.MinValue;
                    _empty.EPSTenderkey = null;
                    _empty.FAmount = decimal.MinValue;
                    _empty.FCurrencyRate = decimal.MinValue;
                }
                return _empty;
            }
        }

        /// <summary>
        /// Builds a new collection of reflected public properties in the same order as the Items
        /// keys. Type.GetProperty returns null for a name with no matching public property, so a
        /// renamed property whose string here is not updated adds a null entry.
        /// </summary>
        public static PropertyInfoCollection PropertyInformation()
        {
            PropertyInfoCollection propertyInfos = new PropertyInfoCollection();
            Type type = typeof(TicketTenderLine);
            propertyInfos.Add(type.GetProperty("PosID"));
            propertyInfos.Add(type.GetProperty("TillNum"));
            propertyInfos.Add(type.GetProperty("BillNum"));
            propertyInfos.Add(type.GetProperty("PosBatchID"));
            propertyInfos.Add(type.GetProperty("SerialNum"));
            propertyInfos.Add(type.GetProperty("TenderCode"));
            propertyInfos.Add(type.GetProperty("TenderName"));
            propertyInfos.Add(type.GetProperty("TenderSubCode"));
            propertyInfos.Add(type.GetProperty("TenderSubName"));
            propertyInfos.Add(type.GetProperty("CashierID"));
            propertyInfos.Add(type.GetProperty("Amount"));
            propertyInfos.Add(type.GetProperty("TenderId"));
            propertyInfos.Add(type.GetProperty("CashierBatchId"));
            propertyInfos.Add(type.GetProperty("StatusType"));
            propertyInfos.Add(type.GetProperty("StatusTypeName"));
            propertyInfos.Add(type.GetProperty("StatusCode"));
            propertyInfos.Add(type.GetProperty("StatusCodeName"));
            propertyInfos.Add(type.GetProperty("CheckSerial"));
            propertyInfos.Add(type.GetProperty("VoucherNumber"));
            propertyInfos.Add(type.GetProperty("CustomerId"));
            propertyInfos.Add(type.GetProperty("EPSTenderkey"));
            propertyInfos.Add(type.GetProperty("FAmount"));
            propertyInfos.Add(type.GetProperty("FCurrencyRate"));
            return propertyInfos;
        }

        /// <summary>
        /// Returns the same list as PropertyInformation, as a new collection on each call.
        /// </summary>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        }

        /// <summary>
        /// Maps each field to its position in a record. Only PosID is given a number (4); each
        /// following member is one higher, so TillNum is 5, Amount is 14 and FCurrencyRate is 26.
        /// Inserting or reordering a member shifts the position of every member after it.
        /// </summary>
        private enum TicketTenderLineIndex
        {
            PosID = 4,
            TillNum,
            BillNum,
            PosBatchID,
            SerialNum,
            TenderCode,
            TenderName,
            TenderSubCode,
            TenderSubName,
            CashierID,
            Amount,
            TenderId,
            CashierBatchId,
            StatusType,
            StatusTypeName,
            StatusCode,
            StatusCodeName,
            CheckSerial,
            VoucherNumber,
            CustomerId,
            EPSTenderkey,
            FAmount,
            FCurrencyRate,
        }
    }
}
