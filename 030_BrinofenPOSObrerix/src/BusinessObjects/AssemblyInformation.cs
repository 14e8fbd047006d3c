/*
 * Gives the point-of-sale data layer typed lists and record classes for cashier shifts, checks,
 * cashier deletions, sync transactions and day closes. Each list can be filled from an IDataReader
 * one row at a time, copied into a List<EntityBase>, or handed with the element type's reader
 * property set to MxBusinessObjectDataReader. CashierDeletion and SyncTransaction keep their
 * values in private fields and raise OnPropertyChanged only when a setter changes a value. They
 * also keep an Items dictionary that is built on first use and thrown away by any such change.
 * Each of them offers a shared Empty instance whose values are the same fallbacks their reader and
 * dictionary constructors use.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Xml.Serialization;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Obrerix.BusinessObjects
{
    /// <summary>
    /// Holds CashierShift records and gets its constructors, copy and reader helpers from the same
    /// pattern used by every list in this file.
    /// </summary>
    [Serializable()]
    public class CashierShiftList : Brinofen.Common.Collections.ValidatableList<CashierShift>
    {
        public CashierShiftList() {
        }

        public CashierShiftList(IEnumerable<CashierShift> collection) : base(collection) {
        }

        /// <summary>
        /// Builds the list from every row left in the reader, so the caller must not have read past
        /// the rows it wants. When closeAfterRead is false the reader stays open for the caller,
        /// for example to move on to a further result set.
        /// </summary>
        public CashierShiftList(IDataReader reader, bool closeAfterRead) {
            // Each call to Read moves to the next row, and the element constructor reads that
            // current row. Passing false tells the element constructor not to close the reader,
            // which the loop still needs for the following rows.
            while (reader.Read()) {
                ((List<CashierShift>)this).Add(new CashierShift(reader, false));
            }

            // The reader is closed only when asked, and only if it is still open. A reader already
            // closed elsewhere is left alone instead of being closed a second time.
            if (!reader.IsClosed && closeAfterRead) {
                reader.Close();
            }
        }

        /// <summary>
        /// The one-argument form always closes the reader after the last row.
        /// </summary>
        public CashierShiftList(IDataReader reader) : this(reader, true) {
        }

        /// <summary>
        /// Returns a new list holding the same CashierShift references. Adding to or removing from
        /// the result does not change this list, but changing an entity in it changes the entity
        /// here too.
        /// </summary>
        public List<EntityBase> ToBusinessObjectList() {
            return new List<EntityBase>(((List<CashierShift>)this).ToArray());
        }

        /// <summary>
        /// Pairs this list with the column set from CashierShift.ReaderPropertyInformation, so the
        /// reader's columns follow whatever that method returns.
        /// </summary>
        public MxBusinessObjectDataReader<CashierShift> CreateReader() {
            return new MxBusinessObjectDataReader<CashierShift>(this, CashierShift.ReaderPropertyInformation());
        }
    }

    #region Obrerix

    /// <summary>
    /// Follows the same pattern as CashierShiftList for Check records.
    /// </summary>
    [Serializable()]
    public class CheckList : Brinofen.Common.Collections.ValidatableList<Check>
    {
        public CheckList() {
        }

        public CheckList(IEnumerable<Check> collection) : base(collection) {
        }

        /// <summary>
        /// Reads every remaining row into a Check, telling each Check not to close the shared
        /// reader, then closes the reader only if asked and it is still open.
        /// </summary>
        public CheckList(IDataReader reader, bool closeAfterRead) {
            while (reader.Read()) {
                ((List<Check>)this).Add(new Check(reader, false));
            }

            if (!reader.IsClosed && closeAfterRead) {
                reader.Close();
            }
        }

        /// <summary>
        /// Closes the reader once the rows are read.
        /// </summary>
        public CheckList(IDataReader reader) : this(reader, true) {
        }

        /// <summary>
        /// Makes a separate list object that still refers to the same Check instances.
        /// </summary>
        public List<EntityBase> ToBusinessObjectList() {
            return new List<EntityBase>(((List<Check>)this).ToArray());
        }

        /// <summary>
        /// Uses the Check reader property set as the column set for the returned reader.
        /// </summary>
        public MxBusinessObjectDataReader<Check> CreateReader() {
            return new MxBusinessObjectDataReader<Check>(this, Check.ReaderPropertyInformation());
        }
    }

    #endregion

    /// <summary>
    /// A record of one cashier's deletions for a business day, with an amount and count for the
    /// cashier and a separate amount and count under the Mgr prefix. Every setter follows the same
    /// rule: nothing happens unless the value differs, and a real change raises OnPropertyChanged
    /// and clears the Items cache.
    /// </summary>
    [Serializable()]
    public class CashierDeletion : EntityBase {
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _businessDay;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private int _cashierId;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _cashierName;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _amount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private double _count;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private decimal _mgrAmount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private double _mgrCount;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static CashierDeletion _empty;
        /// <summary>
        /// Cache behind Items, kept without the debugger attribute; null means it must be rebuilt
        /// from the fields on the next read.
        /// </summary>
        private Dictionary<string, object> _items;

        public virtual DateTime BusinessDay {
            get { return _businessDay; }
            set {
                // The equality check keeps a repeated assignment from raising a change notice or
                // dropping the cache. Setting BusinessDay to the value it already holds does
                // nothing.
                if (!_businessDay.Equals(value)) {
                    _businessDay = value;
                    OnPropertyChanged("BusinessDay");
                    _items = null;
                }
            }
        }

        public virtual int CashierId {
            get { return _cashierId; }
            set {
                if (!_cashierId.Equals(value)) {
                    _cashierId = value;
                    OnPropertyChanged("CashierId");
                    _items = null;
                }
            }
        }

        public virtual string CashierName {
            get { return _cashierName; }
            set {
                // string.Equals treats two nulls as equal, so setting a null name to null raises
                // nothing, while changing null to any text does raise a change.
                if (!string.Equals(_cashierName, value)) {
                    _cashierName = value;
                    OnPropertyChanged("CashierName");
                    _items = null;
                }
            }
        }

        public virtual decimal Amount {
            get { return _amount; }
            set {
                if (!_amount.Equals(value)) {
                    _amount = value;
                    OnPropertyChanged("Amount");
                    _items = null;
                }
            }
        }

        public virtual double Count {
            get { return _count; }
            set {
                if (!_count.Equals(value)) {
                    _count = value;
                    OnPropertyChanged("Count");
                    _items = null;
                }
            }
        }

        public virtual decimal MgrAmount {
            get { return _mgrAmount; }
            set {
                if (!_mgrAmount.Equals(value)) {
                    _mgrAmount = value;
                    OnPropertyChanged("MgrAmount");
                    _items = null;
                }
            }
        }

        public virtual double MgrCount {
            get { return _mgrCount; }
            set {
                if (!_mgrCount.Equals(value)) {
                    _mgrCount = value;
                    OnPropertyChanged("MgrCount");
                    _items = null;
                }
            }
        }

        public CashierDeletion() {
        }

        /// <summary>
        /// Writes the fields directly and skips the setters, so no change notices are raised while
        /// the object is built. Because _items is still null, the first read of Items reflects
        /// these values.
        /// </summary>
        public CashierDeletion(DateTime businessDay, int cashierId, string cashierName, decimal amount, double count, decimal mgrAmount, double mgrCount) : this() {
            _businessDay = businessDay;
            _cashierId = cashierId;
            _cashierName = cashierName;
            _amount = amount;
            _count = count;
            _mgrAmount = mgrAmount;
            _mgrCount = mgrCount;
        }

        /// <summary>
        /// Reads only the row the reader is on now and never calls Read, so the caller must have
        /// moved to a row first. The fallbacks are MxConstants.DATETIME_NULL for the day,
        /// int.MinValue for the id, null for the name and zero for the amounts and counts, the same
        /// values Empty is built with.
        /// </summary>
        public CashierDeletion(IDataReader reader, bool closeAfterRead) : this() {
            _businessDay = DataHelper.TryGetValueFromReader<DateTime>(reader, "BusinessDay", MxConstants.DATETIME_NULL);
            _cashierId = DataHelper.TryGetValueFromReader<int>(reader, "CashierId", int.MinValue);
            _cashierName = DataHelper.TryGetValueFromReader<string>(reader, "CashierName", null);
            _amount = DataHelper.TryGetValueFromReader<decimal>(reader, "Amount", decimal.Zero);
            _count = DataHelper.TryGetValueFromReader<double>(reader, "Count", 0d);
            _mgrAmount = DataHelper.TryGetValueFromReader<decimal>(reader, "MgrAmount", decimal.Zero);
            _mgrCount = DataHelper.TryGetValueFromReader<double>(reader, "MgrCount", 0d);

            // Unlike the list constructors, this closes without checking IsClosed. It is meant for
            // one-row use, and the lists pass false here.
            if (closeAfterRead) {
                reader.Close();
            }
        }

        /// <summary>
        /// The one-argument form closes the reader after this single row, so it suits a result that
        /// holds one row.
        /// </summary>
        public CashierDeletion(IDataReader reader) : this(reader, true) {
        }

        /// <summary>
        /// Takes values from a dictionary keyed by the same property names as Items, with the same
        /// fallbacks as the reader constructor. This lets an Items dictionary be turned back into a
        /// CashierDeletion.
        /// </summary>
        public CashierDeletion(IDictionary dictionary) : this() {
            _businessDay = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "BusinessDay", MxConstants.DATETIME_NULL);
            _cashierId = DataHelper.TryGetValueFromDictionary<int>(dictionary, "CashierId", int.MinValue);
            _cashierName = DataHelper.TryGetValueFromDictionary<string>(dictionary, "CashierName", null);
            _amount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "Amount", decimal.Zero);
            _count = DataHelper.TryGetValueFromDictionary<double>(dictionary, "Count", 0d);
            _mgrAmount = DataHelper.TryGetValueFromDictionary<decimal>(dictionary, "MgrAmount", decimal.Zero);
            _mgrCount = DataHelper.TryGetValueFromDictionary<double>(dictionary, "MgrCount", 0d);
        }

        /// <summary>
        /// Built on first read from the current fields and then kept until a setter changes a
        /// value. Callers get the cached instance itself, so their edits to it last until the next
        /// change. It is left out of XML serialization.
        /// </summary>
        [XmlIgnore]
        public override Dictionary<string, object> Items {
            get {
                if (_items == null) {
                    _items = new Dictionary<string, object> {
                        { "BusinessDay", _businessDay },
                        { "CashierId", _cashierId },
                        { "CashierName", _cashierName },
                        { "Amount", _amount },
                        { "Count", _count },
                        { "MgrAmount", _mgrAmount },
                        { "MgrCount", _mgrCount }
                    };
                }
                return _items;
            }
        }

        /// <summary>
        /// Created on first use and then shared by every caller of Empty. The object initializer
        /// goes through the setters, so for example CashierId going from 0 to int.MinValue raises a
        /// change notice on this new object. CashierName staying null and the zero amounts raise
        /// nothing.
        /// </summary>
        public static CashierDeletion Empty {
            get {
                if (_empty == null) {
                    _empty = new CashierDeletion {
                        BusinessDay = MxConstants.DATETIME_NULL,
                        CashierId = int.MinValue,
                        CashierName = null,
                        Amount = decimal.Zero,
                        Count = 0d,
                        MgrAmount = decimal.Zero,
                        MgrCount = 0d
                    };
                }
                return _empty;
            }
        }

        /// <summary>
        /// Builds a new collection on every call by looking up properties by name through
        /// reflection, in a fixed order that matches Items. If a property were renamed without
        /// changing its string here, GetProperty would return null and that null would be added.
        /// </summary>
        public static PropertyInfoCollection PropertyInformation() {
            var properties = new PropertyInfoCollection();
            Type type = typeof(CashierDeletion);
            properties.Add(type.GetProperty("BusinessDay"));
            properties.Add(type.GetProperty("CashierId"));
            properties.Add(type.GetProperty("CashierName"));
            properties.Add(type.GetProperty("Amount"));
            properties.Add(type.GetProperty("Count"));
            properties.Add(type.GetProperty("MgrAmount"));
            properties.Add(type.GetProperty("MgrCount"));
            return properties;
        }

        /// <summary>
        /// Returns the full property set, so a reader made from a CashierDeletionList exposes all
        /// seven properties in that order.
        /// </summary>
        public static PropertyInfoCollection ReaderPropertyInformation() {
            return PropertyInformation();
        }
    }

    /// <summary>
    /// List of CashierDeletion records following the same pattern as the other lists.
    /// </summary>
    [Serializable()]
    public class CashierDeletionList : Brinofen.Common.Collections.ValidatableList<CashierDeletion>
    {
        public CashierDeletionList() {
        }

        public CashierDeletionList(IEnumerable<CashierDeletion> collection) : base(collection) {
        }

        /// <summary>
        /// Each row becomes a CashierDeletion built with closeAfterRead false, so its own unchecked
        /// Close is never reached inside the loop.
        /// </summary>
        public CashierDeletionList(IDataReader reader, bool closeAfterRead) {
            while (reader.Read()) {
                ((List<CashierDeletion>)this).Add(new CashierDeletion(reader, false));
            }

            if (!reader.IsClosed && closeAfterRead) {
                reader.Close();
            }
        }

        public CashierDeletionList(IDataReader reader) : this(reader, true) {
        }

        public List<EntityBase> ToBusinessObjectList() {
            return new List<EntityBase>(((List<CashierDeletion>)this).ToArray());
        }

        public MxBusinessObjectDataReader<CashierDeletion> CreateReader() {
            return new MxBusinessObjectDataReader<CashierDeletion>(this, CashierDeletion.ReaderPropertyInformation());
        }
    }

    /// <summary>
    /// A record tying a transaction id and type to a second id, with its business day, poll date
    /// and date added. Setters use the same compare, notify and clear-cache rule as
    /// CashierDeletion.
    /// </summary>
    [Serializable()]
    public class SyncTransaction : EntityBase {
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private long _mxTransactionId;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _transactionType;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private long _transactionId;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _businessDay;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _pollDate;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DateTime _dateAdded;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private static SyncTransaction _empty;
        /// <summary>
        /// Cache for Items; a setter change sets it back to null.
        /// </summary>
        private Dictionary<string, object> _items;

        /// <summary>
        /// Like every setter here, a value equal to the current one leaves both the notice and the
        /// cache untouched.
        /// </summary>
        public virtual long MxTransactionId {
            get { return _mxTransactionId; }
            set {
                if (!_mxTransactionId.Equals(value)) {
                    _mxTransactionId = value;
                    OnPropertyChanged("MxTransactionId");
                    _items = null;
                }
            }
        }

        public virtual string TransactionType {
            get { return _transactionType; }
            set {
                if (!string.Equals(_transactionType, value)) {
                    _transactionType = value;
                    OnPropertyChanged("TransactionType");
                    _items = null;
                }
            }
        }

        public virtual long TransactionId {
            get { return _transactionId; }
            set {
                if (!_transactionId.Equals(value)) {
                    _transactionId = value;
                    OnPropertyChanged("TransactionId");
                    _items = null;
                }
            }
        }

        public virtual DateTime BusinessDay {
            get { return _businessDay; }
            set {
                if (!_businessDay.Equals(value)) {
                    _businessDay = value;
                    OnPropertyChanged("BusinessDay");
                    _items = null;
                }
            }
        }

        public virtual DateTime PollDate {
            get { return _pollDate; }
            set {
                if (!_pollDate.Equals(value)) {
                    _pollDate = value;
                    OnPropertyChanged("PollDate");
                    _items = null;
                }
            }
        }

        public virtual DateTime DateAdded {
            get { return _dateAdded; }
            set {
                if (!_dateAdded.Equals(value)) {
                    _dateAdded = value;
                    OnPropertyChanged("DateAdded");
                    _items = null;
                }
            }
        }

        public SyncTransaction() {
        }

        /// <summary>
        /// Fills the fields directly with no change notices, leaving the Items cache empty.
        /// </summary>
        public SyncTransaction(long mxTransactionId, string transactionType, long transactionId, DateTime businessDay, DateTime pollDate, DateTime dateAdded) : this() {
            _mxTransactionId = mxTransactionId;
            _transactionType = transactionType;
            _transactionId = transactionId;
            _businessDay = businessDay;
            _pollDate = pollDate;
            _dateAdded = dateAdded;
        }

        /// <summary>
        /// Reads the current row only, using long.MinValue for both ids, null for the type and
        /// MxConstants.DATETIME_NULL for the three dates. When closeAfterRead is true it closes the
        /// reader without checking whether it is already closed.
        /// </summary>
        public SyncTransaction(IDataReader reader, bool closeAfterRead) : this() {
            _mxTransactionId = DataHelper.TryGetValueFromReader<long>(reader, "MxTransactionId", long.MinValue);
            _transactionType = DataHelper.TryGetValueFromReader<string>(reader, "TransactionType", null);
            _transactionId = DataHelper.TryGetValueFromReader<long>(reader, "TransactionId", long.MinValue);
            _businessDay = DataHelper.TryGetValueFromReader<DateTime>(reader, "BusinessDay", MxConstants.DATETIME_NULL);
            _pollDate = DataHelper.TryGetValueFromReader<DateTime>(reader, "PollDate", MxConstants.DATETIME_NULL);
            _dateAdded = DataHelper.TryGetValueFromReader<DateTime>(reader, "DateAdded", MxConstants.DATETIME_NULL);

            if (closeAfterRead) {
                reader.Close();
            }
        }

        public SyncTransaction(IDataReader reader) : this(reader, true) {
        }

        /// <summary>
        /// Reads the same six keys as Items, with the same fallbacks as the reader constructor.
        /// </summary>
        public SyncTransaction(IDictionary dictionary) : this() {
            _mxTransactionId = DataHelper.TryGetValueFromDictionary<long>(dictionary, "MxTransactionId", long.MinValue);
            _transactionType = DataHelper.TryGetValueFromDictionary<string>(dictionary, "TransactionType", null);
            _transactionId = DataHelper.TryGetValueFromDictionary<long>(dictionary, "TransactionId", long.MinValue);
            _businessDay = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "BusinessDay", MxConstants.DATETIME_NULL);
            _pollDate = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "PollDate", MxConstants.DATETIME_NULL);
            _dateAdded = DataHelper.TryGetValueFromDictionary<DateTime>(dictionary, "DateAdded", MxConstants.DATETIME_NULL);
        }

        /// <summary>
        /// Six entries keyed by property name, built on first read and rebuilt only after a setter
        /// changes a value.
        /// </summary>
        [XmlIgnore]
        public override Dictionary<string, object> Items {
            get {
                if (_items == null) {
                    _items = new Dictionary<string, object> {
                        { "MxTransactionId", _mxTransactionId },
                        { "TransactionType", _transactionType },
                        { "TransactionId", _transactionId },
                        { "BusinessDay", _businessDay },
                        { "PollDate", _pollDate },
                        { "DateAdded", _dateAdded }
                    };
                }
                return _items;
            }
        }

        /// <summary>
        /// One shared instance, created on first use through the setters. The ids go from 0 to
        /// long.MinValue and so raise change notices, while the null type raises nothing.
        /// </summary>
        public static SyncTransaction Empty {
            get {
                if (_empty == null) {
                    _empty = new SyncTransaction {
                        MxTransactionId = long.MinValue,
                        TransactionType = null,
                        TransactionId = long.MinValue,
                        BusinessDay = MxConstants.DATETIME_NULL,
                        PollDate = MxConstants.DATETIME_NULL,
                        DateAdded = MxConstants.DATETIME_NULL
                    };
                }
                return _empty;
            }
        }

        /// <summary>
        /// A new collection is made on every call. The order matches Items, and a name missing from
        /// the type would add a null entry.
        /// </summary>
        public static PropertyInfoCollection PropertyInformation() {
            var properties = new PropertyInfoCollection();
            Type type = typeof(SyncTransaction);
            properties.Add(type.GetProperty("MxTransactionId"));
            properties.Add(type.GetProperty("TransactionType"));
            properties.Add(type.GetProperty("TransactionId"));
            properties.Add(type.GetProperty("BusinessDay"));
            properties.Add(type.GetProperty("PollDate"));
            properties.Add(type.GetProperty("DateAdded"));
            return properties;
        }

        public static PropertyInfoCollection ReaderPropertyInformation() {
            return PropertyInformation();
        }
    }

    /// <summary>
    /// Lists SyncTransaction records; its reader constructor reads each row with closeAfterRead
    /// false.
    /// </summary>
    [Serializable()]
    public class SyncTransactionList : Brinofen.Common.Collections.ValidatableList<SyncTransaction>
    {
        public SyncTransactionList() {
        }

        public SyncTransactionList(IEnumerable<SyncTransaction> collection) : base(collection) {
        }

        public SyncTransactionList(IDataReader reader, bool closeAfterRead) {
            while (reader.Read()) {
                ((List<SyncTransaction>)this).Add(new SyncTransaction(reader, false));
            }

            if (!reader.IsClosed && closeAfterRead) {
                reader.Close();
            }
        }

        public SyncTransactionList(IDataReader reader) : this(reader, true) {
        }

        public List<EntityBase> ToBusinessObjectList() {
            return new List<EntityBase>(((List<SyncTransaction>)this).ToArray());
        }

        public MxBusinessObjectDataReader<SyncTransaction> CreateReader() {
            return new MxBusinessObjectDataReader<SyncTransaction>(this, SyncTransaction.ReaderPropertyInformation());
        }
    }

    /// <summary>
    /// Follows the same pattern for DayClose records, taking its columns from
    /// DayClose.ReaderPropertyInformation.
    /// </summary>
    [Serializable()]
    public class DayCloseList : Brinofen.Common.Collections.ValidatableList<DayClose>
    {
        public DayCloseList() {
        }

        public DayCloseList(IEnumerable<DayClose> collection) : base(collection) {
        }

        /// <summary>
        /// Reads all remaining rows, then closes the reader only if asked and it is still open.
        /// </summary>
        public DayCloseList(IDataReader reader, bool closeAfterRead) {
            while (reader.Read()) {
                ((List<DayClose>)this).Add(new DayClose(reader, false));
            }

            if (!reader.IsClosed && closeAfterRead) {
                reader.Close();
            }
        }

        public DayCloseList(IDataReader reader) : this(reader, true) {
        }

        public List<EntityBase> ToBusinessObjectList() {
            return new List<EntityBase>(((List<DayClose>)this).ToArray());
        }

        /// <summary>
        /// Creates a reader over this list using the DayClose reader property set.
        /// </summary>
        public MxBusinessObjectDataReader<DayClose> CreateReader() {
            return new MxBusinessObjectDataReader<DayClose>(this, DayClose.ReaderPropertyInformation());
        }
    }
}
