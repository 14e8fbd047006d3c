/*
 * Turns one ticket-control record into a TicketControlLine. The record constructor reads ten
 * fields at fixed positions starting at index 4, and the static RecordHandler files the new line
 * under the matching entry of the translated data, returning whether one was found. ToSalesMain
 * then emits the line as a single "Tax" sales entry built from the sales amount, code and serial
 * number. Property setters raise change notifications and clear the cached Items dictionary, which
 * is rebuilt on the next read. The Empty singleton and the dictionary constructor use MinValue
 * sentinels, while the record constructor passes zero defaults.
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
    /// <seealso cref="T:Brinofen.POS.Retalix.BusinessObjects.TicketControlLine" />
    [Serializable]
    public class TicketControlLine : RetalixLineBase
    {
        #region Fields

        /// <summary>
        /// Backing fields for the ten record values; DebuggerBrowsableState.Never hides them from
        /// the debugger view, and the matching public properties expose them.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _posID;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _tillNum;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _billNum;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _posBatchID;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _serialNum;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _recordType;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _code;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Decimal _amount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Decimal _salesAmount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private Int32 _cashierBatchId;

        #endregion

        #region Enums

        /// <summary>
        /// Record field positions. Only PosID is given a value; each later member counts up by one,
        /// so TillNum is 5, Amount is 11 and CashierBatchId is 13. Inserting or reordering a member
        /// shifts the position of every member after it.
        /// </summary>
        private enum TicketControlLineIndex
        {
            PosID = 4,
            TillNum,
            BillNum,
            PosBatchID,
            SerialNum,
            RecordType,
            Code,
            Amount,
            SalesAmount,
            CashierBatchId
        }

        /// <summary>
        /// Only RegularTax is numbered explicitly, so the implicit increments make Pos16used1 2,
        /// Pos16used2 3 and ExemptTax 4.
        /// </summary>
        private enum TicketTaxType
        {
            RegularTax = 1,
            Pos16used1,
            Pos16used2,
            ExemptTax
        }

        #endregion

        #region RecordHandler

        /// <summary>
        /// Handles a TicketControl Record
        /// </summary>
        /// <param name="data"></param>
        /// <param name="record"></param>
        /// <returns></returns>
        public static bool RecordHandler(RetalixData data, RetalixRecordInfo record)
        {
            // The base constructor runs before the field reads, so any exception it raises for a
            // short or empty record stops the handler before the lookup.
            TicketControlLine line = new TicketControlLine(record);
            // The new line itself is the lookup key, so whether it matches depends on how
            // TranslatedData compares its keys; the matching entry's list receives the line.
            if (data.TranslatedData.ContainsKey(line))
            {
                data.TranslatedData[line].Add(line);
                return true;
            }
            // When no key matches, the line is dropped and the caller learns this only from the
            // false result.
            return false;
        }

        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="T:Brinofen.POS.Retalix.BusinessObjects.TicketControlLine" /> class.
        /// </summary>
        /// <param name="record">The record.</param>
        /// <exception cref="T:System.IO.InvalidDataException">
        /// Records in '.snx' or '.snd' files cannot be empty, expecting 4 elements; only 0 found. Occured on empty line reading on Sequence Number 1
        /// or
        /// Records in '.snx' or '.snd' files must contain at least 4 elements; it only has 0. Occured on line reading on Sequence Number 1, record type 1
        /// </exception>
        public TicketControlLine(RetalixRecordInfo record) : base(record)
        {
            // Each field is read by its enum position, with the third argument as the default
            // handed to GetFieldValue; integer fields pass 0.
            record.GetFieldValue((int)TicketControlLineIndex.PosID, out _posID, 0);
            record.GetFieldValue((int)TicketControlLineIndex.TillNum, out _tillNum, 0);
            record.GetFieldValue((int)TicketControlLineIndex.BillNum, out _billNum, 0);
            record.GetFieldValue((int)TicketControlLineIndex.PosBatchID, out _posBatchID, 0);
            record.GetFieldValue((int)TicketControlLineIndex.SerialNum, out _serialNum, 0);
            record.GetFieldValue((int)TicketControlLineIndex.RecordType, out _recordType, 0);
            record.GetFieldValue((int)TicketControlLineIndex.Code, out _code, 0);
            // The two decimal fields pass 0.00m as their default instead of the integer 0.
            record.GetFieldValue((int)TicketControlLineIndex.Amount, out _amount, 0.00m);
            record.GetFieldValue((int)TicketControlLineIndex.SalesAmount, out _salesAmount, 0.00m);
            record.GetFieldValue((int)TicketControlLineIndex.CashierBatchId, out _cashierBatchId, 0);
            // This must follow the field reads, because the TillNum getter returns the just-read
            // _tillNum. The transaction ID is copied only here, so a later TillNum assignment does
            // not change it.
            this._transactionID = TillNum;
        }

        /// <summary>
        /// To the mf record.
        /// </summary>
        /// <param name="header">The header.</param>
        /// <returns></returns>
        public override SalesMainList ToSalesMain(IRetalixHeader header)
        {
            // Always returns a one-entry list for this line.
            var info = new SalesMainList();
            // The entry is tagged "F" and "Tax", and it carries _salesAmount rather than _amount,
            // with _code and _serialNum as a string. The quantity is the header's MasterQuantity
            // times one; the remaining slots are empty nullables, zeros or empty strings.
            info.Add(new SalesMain(new long?(), "F", new long?(), "Tax", new int?(), new int?(), new DateTime?(), header.MasterQuantity * 1, _salesAmount, new int?(), null, null, 0, _code, _serialNum.ToString(), 0, 0, 0, new decimal?(0m), string.Empty, new DateTime?(), string.Empty, new long?(), new int?(), new long?(), new DateTime?()));
            return info;
        }

        #region Properties

        /// <summary>
        /// Gets or sets the PosID.
        /// </summary>
        /// <value>PosID.</value>
        public virtual Int32 PosID
        {
            get { return _posID; }
            set
            {
                // Boxing an Int32 never yields null, so for this value-type property the test
                // reduces to !_posID.Equals(value). Assigning the current value again changes
                // nothing and raises no notification.
                if (((Object)_posID == null && (Object)value != null) ||
                    ((Object)value != null && !_posID.Equals(value)) ||
                    ((Object)value == null && (Object)_posID != null))
                {
                    _posID = value;
                    OnPropertyChanged("PosID");
                    // Clearing the cache makes the next Items read rebuild the dictionary with the
                    // new value; without it, Items would keep returning the old number.
                    _items = null;
                }
            }
        }

        /// <summary>
        /// Gets or sets the TillNum.
        /// </summary>
        /// <value>TillNum.</value>
        public virtual Int32 TillNum
        {
            get { return _tillNum; }
            set
            {
                // Setting TillNum here updates notifications and Items but not _transactionID,
                // which only the record constructor derives from the till number.
                if (((Object)_tillNum == null && (Object)value != null) ||
                    ((Object)value != null && !_tillNum.Equals(value)) ||
                    ((Object)value == null && (Object)_tillNum != null))
                {
                    _tillNum = value;
                    OnPropertyChanged("TillNum");
                    _items = null;
                }
            }
        }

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

        /// <summary>
        /// Gets or sets the PosBatchID.
        /// </summary>
        /// <value>PosBatchID.</value>
        public virtual Int32 PosBatchID
        {
            get { return _posBatchID; }
            set
            {
                if (((Object)_posBatchID == null && (Object)value != null) ||
                    ((Object)value != null && !_posBatchID.Equals(value)) ||
                    ((Object)value == null && (Object)_posBatchID != null))
                {
                    _posBatchID = value;
                    OnPropertyChanged("PosBatchID");
                    _items = null;
                }
            }
        }

        /// <summary>
        /// Gets or sets the SerialNum.
        /// </summary>
        /// <value>SerialNum.</value>
        public virtual Int32 SerialNum
        {
            get { return _serialNum; }
            set
            {
                if (((Object)_serialNum == null && (Object)value != null) ||
                    ((Object)value != null && !_serialNum.Equals(value)) ||
                    ((Object)value == null && (Object)_serialNum != null))
                {
                    _serialNum = value;
                    OnPropertyChanged("SerialNum");
                    _items = null;
                }
            }
        }

        /// <summary>
        /// Gets or sets the RecordType.
        /// </summary>
        /// <value>RecordType.</value>
        public virtual Int32 RecordType
        {
            get { return _recordType; }
            set
            {
                if (((Object)_recordType == null && (Object)value != null) ||
                    ((Object)value != null && !_recordType.Equals(value)) ||
                    ((Object)value == null && (Object)_recordType != null))
                {
                    _recordType = value;
                    OnPropertyChanged("RecordType");
                    _items = null;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Code.
        /// </summary>
        /// <value>Code.</value>
        public virtual Int32 Code
        {
            get { return _code; }
            set
            {
                if (((Object)_code == null && (Object)value != null) ||
                    ((Object)value != null && !_code.Equals(value)) ||
                    ((Object)value == null && (Object)_code != null))
                {
                    _code = value;
                    OnPropertyChanged("Code");
                    _items = null;
                }
            }
        }

        /// <summary>
        /// Gets or sets the Amount.
        /// </summary>
        /// <value>Amount.</value>
        public virtual Decimal Amount
        {
            get { return _amount; }
            set
            {
                // Decimal.Equals compares numeric value, so 1.0m and 1.00m count as equal and no
                // change is raised between them.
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

        /// <summary>
        /// Gets or sets the SalesAmount.
        /// </summary>
        /// <value>SalesAmount.</value>
        public virtual Decimal SalesAmount
        {
            get { return _salesAmount; }
            set
            {
                // This is the amount ToSalesMain exports, so a change here alters the sales entry
                // built afterwards.
                if (((Object)_salesAmount == null && (Object)value != null) ||
                    ((Object)value != null && !_salesAmount.Equals(value)) ||
                    ((Object)value == null && (Object)_salesAmount != null))
                {
                    _salesAmount = value;
                    OnPropertyChanged("SalesAmount");
                    _items = null;
                }
            }
        }

        /// <summary>
        /// Gets or sets the CashierBatchId.
        /// </summary>
        /// <value>CashierBatchId.</value>
        public virtual Int32 CashierBatchId
        {
            get { return _cashierBatchId; }
            set
            {
                if (((Object)_cashierBatchId == null && (Object)value != null) ||
                    ((Object)value != null && !_cashierBatchId.Equals(value)) ||
                    ((Object)value == null && (Object)_cashierBatchId != null))
                {
                    _cashierBatchId = value;
                    OnPropertyChanged("CashierBatchId");
                    _items = null;
                }
            }
        }

        /// <summary>
        /// Gets the dictionary represention of this class.
        /// </summary>
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get
            {
                // Built lazily on the first read after construction or after any setter cleared
                // it. It then stays cached, and repeated reads return the same dictionary
                // instance.
                if (_items == null)
                {
                    _items = new Dictionary<string, object>();
                    // Keys match the property names and follow the same order as
                    // PropertyInformation, which is also the enum order.
                    _items.Add("PosID", _posID);
                    _items.Add("TillNum", _tillNum);
                    _items.Add("BillNum", _billNum);
                    _items.Add("PosBatchID", _posBatchID);
                    _items.Add("SerialNum", _serialNum);
                    _items.Add("RecordType", _recordType);
                    _items.Add("Code", _code);
                    _items.Add("Amount", _amount);
                    _items.Add("SalesAmount", _salesAmount);
                    _items.Add("CashierBatchId", _cashierBatchId);
                }
                return _items;
            }
        }

        #endregion

        #region Empty Property

        /// <summary>
        /// Gets an empty instance of <see cref="T:Brinofen.POS.Retalix.BusinessObjects.TicketControlLine" />.
        /// </summary>
        public static TicketControlLine Empty
        {
            get
            {
                // Created on the first read only and then shared; every caller receives the same
                // instance, so changing its properties changes it for all of them.
                if (_empty == null)
                {
                    _empty = new TicketControlLine();
                    // Values go through the property setters, so each assignment raises its change
                    // notification and clears _items. Int32.MinValue and Decimal.MinValue act as
                    // the "empty" markers.
                    _empty.PosID = Int32.MinValue;
                    _empty.TillNum = Int32.MinValue;
                    _empty.BillNum = Int32.MinValue;
                    _empty.PosBatchID = Int32.MinValue;
                    _empty.SerialNum = Int32.MinValue;
                    _empty.RecordType = Int32.MinValue;
                    _empty.Code = Int32.MinValue;
                    _empty.Amount = Decimal.MinValue;
                    _empty.SalesAmount = Decimal.MinValue;
                    _empty.CashierBatchId = Int32.MinValue;
                }
                return _empty;
            }
        }

        /// <summary>
        /// Static, so one Empty instance serves the whole type.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static TicketControlLine _empty;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="T:Brinofen.POS.Retalix.BusinessObjects.TicketControlLine" /> class.
        /// </summary>
        public TicketControlLine() : base() { }

        /// <summary>
        /// Initializes a new instance of the <see cref="T:Brinofen.POS.Retalix.BusinessObjects.TicketControlLine" /> class.
        /// </summary>
        /// <param name="posID">The PosID value.</param>
        /// <param name="tillNum">The TillNum value.</param>
        /// <param name="billNum">The BillNum value.</param>
        /// <param name="posBatchID">The PosBatchID value.</param>
        /// <param name="serialNum">The SerialNum value.</param>
        /// <param name="recordType">The RecordType value.</param>
        /// <param name="code">The Code value.</param>
        /// <param name="amount">The Amount value.</param>
        /// <param name="salesAmount">The SalesAmount value.</param>
        /// <param name="cashierBatchId">The CashierBatchId value.</param>
        public TicketControlLine(Int32 posID,
                                 Int32 tillNum,
                                 Int32 billNum,
                                 Int32 posBatchID,
                                 Int32 serialNum,
                                 Int32 recordType,
                                 Int32 code,
                                 Decimal amount,
                                 Decimal salesAmount,
                                 Int32 cashierBatchId)
            : this()
        {
            // Fields are assigned directly, bypassing the setters, so no change notifications
            // fire. _items is still null here, so the first Items read reflects these values.
            _posID = posID;
            _tillNum = tillNum;
            _billNum = billNum;
            _posBatchID = posBatchID;
            _serialNum = serialNum;
            _recordType = recordType;
            _code = code;
            _amount = amount;
            _salesAmount = salesAmount;
            _cashierBatchId = cashierBatchId;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="T:Brinofen.POS.Retalix.BusinessObjects.TicketControlLine" /> class.
        /// </summary>
        /// <param name="dictionary">The <see cref="T:System.Collections.IDictionary"/>.</param>
        public TicketControlLine(IDictionary dictionary) : this()
        {
            // A key absent from the dictionary yields the MinValue default passed in, the same
            // sentinel Empty uses, unlike the 0 defaults of the record constructor.
            _posID = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "PosID", Int32.MinValue);
            _tillNum = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "TillNum", Int32.MinValue);
            _billNum = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "BillNum", Int32.MinValue);
            _posBatchID = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "PosBatchID", Int32.MinValue);
            _serialNum = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "SerialNum", Int32.MinValue);
            _recordType = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "RecordType", Int32.MinValue);
            _code = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "Code", Int32.MinValue);
            _amount = DataHelper.TryGetValueFromDictionary<Decimal>(dictionary, "Amount", Decimal.MinValue);
            _salesAmount = DataHelper.TryGetValueFromDictionary<Decimal>(dictionary, "SalesAmount", Decimal.MinValue);
            _cashierBatchId = DataHelper.TryGetValueFromDictionary<Int32>(dictionary, "CashierBatchId", Int32.MinValue);
        }

        #endregion

        #region PropertyInformation

        /// <summary>
        /// A list of properties for this class.
        /// </summary>
        /// <returns></returns>
        public static new PropertyInfoCollection PropertyInformation()
        {
            // Reflection lookup by name. The strings must match the public property names exactly,
            // or GetProperty returns null and that null is added to the collection.
            PropertyInfoCollection propInfo = new PropertyInfoCollection();

            Type type = typeof(TicketControlLine);
            propInfo.Add(type.GetProperty("PosID"));
            propInfo.Add(type.GetProperty("TillNum"));
            propInfo.Add(type.GetProperty("BillNum"));
            propInfo.Add(type.GetProperty("PosBatchID"));
            propInfo.Add(type.GetProperty("SerialNum"));
            propInfo.Add(type.GetProperty("RecordType"));
            propInfo.Add(type.GetProperty("Code"));
            propInfo.Add(type.GetProperty("Amount"));
            propInfo.Add(type.GetProperty("SalesAmount"));
            propInfo.Add(type.GetProperty("CashierBatchId"));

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
            // The reader uses exactly the same property list, in the same order, as
            // PropertyInformation.
            return PropertyInformation();
        }

        #endregion

        #region Fields

        /// <summary>
        /// Cache behind Items; every setter resets it to null, and the Items getter fills it on the
        /// next read.
        /// </summary>
        private Dictionary<string, object> _items;

        #endregion
    }
}
