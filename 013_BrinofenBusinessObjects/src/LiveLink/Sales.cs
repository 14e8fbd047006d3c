/*
 * Models one sales record row, with a property per table column plus three members that live only
 * in memory. A row can be built through a chain of long positional constructors, copied field by
 * field, or read from a data reader row. ActualPollDate converts between the stored PollDate text
 * and a DateTime. GetRecordType turns record-type and sub-type enum members into the text stored
 * in RecordType and RecordSubType. Items exposes the values by name for comparison, while
 * XmlIgnore keeps the link numbers, the SQL XML payload and the derived date out of XML
 * serialization.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlTypes;
using System.Globalization;
using System.Xml.Serialization;

using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// One tbSalesMain row as the imports build it. ParentId 0 means no parent; ItemNumber and
    /// ParentItemNumber link records in memory until SalesList.UpdateParentId turns them into ids.
    /// </summary>
    [Serializable]
    public class Sales : EntityBase
    {
        public long SalesMainID { get; set; }
        public string RecordType { get; set; }
        public long TransactionID { get; set; }
        public string RecordSubType { get; set; }
        public int EntityID { get; set; }
        public int RegisterID { get; set; }
        public string PollDate { get; set; }
        public double PollCount { get; set; }
        public decimal PollAmount { get; set; }
        public int ClerkID { get; set; }
        public string ClerkName { get; set; }
        public string CustomerID { get; set; }
        public int Synced { get; set; }
        public long PLUCodeID { get; set; }
        public string PLUCode { get; set; }
        public int SequenceNo { get; set; }
        public int Flag { get; set; }
        public int ApplyTax { get; set; }
        public decimal ItemTax { get; set; }
        /// <summary>
        /// Nullable, so a row with no discount (null from the reader) stays distinct from one whose
        /// discount is zero.
        /// </summary>
        public decimal? ItemDiscount { get; set; }
        public string PriceLevel { get; set; }
        /// <summary>
        /// Only the empty constructor relies on this initializer. Every other constructor assigns
        /// DateAdded, and the reader constructor falls back to the same constant.
        /// </summary>
        public DateTime DateAdded { get; set; } = MxConstants.DATETIME_NULL;
        public string SubTypeDescription { get; set; }
        public long POSTransactionID { get; set; }
        public int TransactionVersion { get; set; }
        public string SyncToken { get; set; }
        public long ParentId { get; set; }
        /// <summary>
        /// The 24-argument constructor does not set this, so rows built through it alone keep
        /// MxConstants.DATETIME_NULL here.
        /// </summary>
        public DateTime BusinessDay { get; set; } = MxConstants.DATETIME_NULL;
        /// <summary>
        /// PollDate as a time: the imports that hold the time as a DateTime set it through here.
        /// </summary>
        [XmlIgnore]
        public DateTime ActualPollDate
        {
            // Parsing with the invariant culture accepts the setter's own format whatever the
            // thread culture is. A null PollDate makes DateTime.Parse throw ArgumentNullException.
            get { return DateTime.Parse(PollDate, CultureInfo.InvariantCulture); }
            // The format keeps whole seconds on a 24-hour clock with fixed separators. A time with
            // milliseconds loses them, so reading ActualPollDate back gives the value cut to the
            // second.
            set { PollDate = value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture); }
        }

        /// <summary>
        /// XmlIgnore keeps these three out of XML serialization, so after an XML round trip
        /// ItemNumber and ParentItemNumber read 0 and AdditionalInfo reads null. Of the ways to
        /// duplicate a row, only the copy constructor and Clone keep them.
        /// </summary>
        [XmlIgnore]
        public long ItemNumber { get; set; }
        [XmlIgnore]
        public long ParentItemNumber { get; set; }
        [XmlIgnore]
        public SqlXml AdditionalInfo { get; set; }

        /// <summary>Synced values of a row (061 RPOS sets NotSynced on the rows it builds).</summary>
        public enum Syncs
        {
            /// <summary>
            /// Zero matches int's default, so a new Sales counts as not synced until Synced is
            /// assigned.
            /// </summary>
            NotSynced = 0
        }

        public Sales()
        {
        }

        /// <summary>
        /// Arguments map to properties by position, not by name. For example, _guestCount goes to
        /// Synced, _clerkEmployeeNumber to CustomerID, _workstationId to SubTypeDescription and
        /// _checkNumber to POSTransactionID. SyncToken, ParentId, BusinessDay, ItemDiscount and the
        /// item numbers are left at their defaults.
        /// </summary>
        public Sales(long _salesId, string _transactionStatus, long _transactionSequence, string _transactionSubType, int _entityID, int _registerID, string _transactionDate, double _transactionQuantity, decimal _transactionAmount, int _clerkID, string _clerkName, string _clerkEmployeeNumber, int _guestCount, long _menuItemNumber, string _menuItemName, int _menuItemSequence, int _menuItemModifierFlag, int _menuItemTaxable, decimal _transactionTax, string _modeOfTransaction, DateTime _dateTimeCreated, string _workstationId, long _checkNumber, int _serviceRoundSequence)
        {
            SalesMainID = _salesId;
            RecordType = _transactionStatus;
            TransactionID = _transactionSequence;
            RecordSubType = _transactionSubType;
            EntityID = _entityID;
            RegisterID = _registerID;
            // PollDate takes the text as given, and nothing here checks that it parses. A bad
            // value only fails when ActualPollDate is read.
            PollDate = _transactionDate;
            PollCount = _transactionQuantity;
            PollAmount = _transactionAmount;
            ClerkID = _clerkID;
            ClerkName = _clerkName;
            CustomerID = _clerkEmployeeNumber;
            Synced = _guestCount;
            PLUCodeID = _menuItemNumber;
            PLUCode = _menuItemName;
            SequenceNo = _menuItemSequence;
            Flag = _menuItemModifierFlag;
            ApplyTax = _menuItemTaxable;
            ItemTax = _transactionTax;
            PriceLevel = _modeOfTransaction;
            DateAdded = _dateTimeCreated;
            SubTypeDescription = _workstationId;
            POSTransactionID = _checkNumber;
            TransactionVersion = _serviceRoundSequence;
        }

        /// <summary>
        /// Runs the 24-argument constructor first, then sets the three trailing values:
        /// _salesSource becomes SyncToken and _parentItemSequence becomes ParentId.
        /// </summary>
        public Sales(long _salesId, string _transactionStatus, long _transactionSequence, string _transactionSubType, int _entityID, int _registerID, string _transactionDate, double _transactionQuantity, decimal _transactionAmount, int _clerkID, string _clerkName, string _clerkEmployeeNumber, int _guestCount, long _menuItemNumber, string _menuItemName, int _menuItemSequence, int _menuItemModifierFlag, int _menuItemTaxable, decimal _transactionTax, string _modeOfTransaction, DateTime _dateTimeCreated, string _workstationId, long _checkNumber, int _serviceRoundSequence, string _salesSource, long _parentItemSequence, DateTime _businessDay)
            : this(_salesId, _transactionStatus, _transactionSequence, _transactionSubType, _entityID, _registerID, _transactionDate, _transactionQuantity, _transactionAmount, _clerkID, _clerkName, _clerkEmployeeNumber, _guestCount, _menuItemNumber, _menuItemName, _menuItemSequence, _menuItemModifierFlag, _menuItemTaxable, _transactionTax, _modeOfTransaction, _dateTimeCreated, _workstationId, _checkNumber, _serviceRoundSequence)
        {
            SyncToken = _salesSource;
            ParentId = _parentItemSequence;
            BusinessDay = _businessDay;
        }

        /// <summary>
        /// Sets ItemDiscount on top of the 27-argument constructor, but ItemNumber and
        /// ParentItemNumber stay 0. The overload below sets those and leaves ItemDiscount null, so
        /// a row needing both must set one of them by property.
        /// </summary>
        public Sales(long _salesId, string _transactionStatus, long _transactionSequence, string _transactionSubType, int _entityID, int _registerID, string _transactionDate, double _transactionQuantity, decimal _transactionAmount, int _clerkID, string _clerkName, string _clerkEmployeeNumber, int _guestCount, long _menuItemNumber, string _menuItemName, int _menuItemSequence, int _menuItemModifierFlag, int _menuItemTaxable, decimal _transactionTax, string _modeOfTransaction, DateTime _dateTimeCreated, string _workstationId, long _checkNumber, int _serviceRoundSequence, string _salesSource, long _parentItemSequence, DateTime _businessDay, decimal? _itemDiscount)
            : this(_salesId, _transactionStatus, _transactionSequence, _transactionSubType, _entityID, _registerID, _transactionDate, _transactionQuantity, _transactionAmount, _clerkID, _clerkName, _clerkEmployeeNumber, _guestCount, _menuItemNumber, _menuItemName, _menuItemSequence, _menuItemModifierFlag, _menuItemTaxable, _transactionTax, _modeOfTransaction, _dateTimeCreated, _workstationId, _checkNumber, _serviceRoundSequence, _salesSource, _parentItemSequence, _businessDay)
        {
            ItemDiscount = _itemDiscount;
        }

        /// <summary>
        /// Sets the in-memory link numbers on top of the 27-argument constructor. ParentId still
        /// takes _parentItemSequence, separately from them.
        /// </summary>
        public Sales(long _salesId, string _transactionStatus, long _transactionSequence, string _transactionSubType, int _entityID, int _registerID, string _transactionDate, double _transactionQuantity, decimal _transactionAmount, int _clerkID, string _clerkName, string _clerkEmployeeNumber, int _guestCount, long _menuItemNumber, string _menuItemName, int _menuItemSequence, int _menuItemModifierFlag, int _menuItemTaxable, decimal _transactionTax, string _modeOfTransaction, DateTime _dateTimeCreated, string _workstationId, long _checkNumber, int _serviceRoundSequence, string _salesSource, long _parentItemSequence, DateTime _businessDay, long _itemNumber, long _parentItemNumber)
            : this(_salesId, _transactionStatus, _transactionSequence, _transactionSubType, _entityID, _registerID, _transactionDate, _transactionQuantity, _transactionAmount, _clerkID, _clerkName, _clerkEmployeeNumber, _guestCount, _menuItemNumber, _menuItemName, _menuItemSequence, _menuItemModifierFlag, _menuItemTaxable, _transactionTax, _modeOfTransaction, _dateTimeCreated, _workstationId, _checkNumber, _serviceRoundSequence, _salesSource, _parentItemSequence, _businessDay)
        {
            ItemNumber = _itemNumber;
            ParentItemNumber = _parentItemNumber;
        }

        /// <summary>
        /// Copies every stored property, including the XmlIgnore ones. AdditionalInfo refers to the
        /// same SqlXml object as the source, while all other values are value types or immutable
        /// strings.
        /// </summary>
        public Sales(Sales sales)
        {
            SalesMainID = sales.SalesMainID;
            RecordType = sales.RecordType;
            TransactionID = sales.TransactionID;
            RecordSubType = sales.RecordSubType;
            EntityID = sales.EntityID;
            RegisterID = sales.RegisterID;
            PollDate = sales.PollDate;
            PollCount = sales.PollCount;
            PollAmount = sales.PollAmount;
            ClerkID = sales.ClerkID;
            ClerkName = sales.ClerkName;
            CustomerID = sales.CustomerID;
            Synced = sales.Synced;
            PLUCodeID = sales.PLUCodeID;
            PLUCode = sales.PLUCode;
            SequenceNo = sales.SequenceNo;
            Flag = sales.Flag;
            ApplyTax = sales.ApplyTax;
            ItemTax = sales.ItemTax;
            ItemDiscount = sales.ItemDiscount;
            PriceLevel = sales.PriceLevel;
            DateAdded = sales.DateAdded;
            SubTypeDescription = sales.SubTypeDescription;
            POSTransactionID = sales.POSTransactionID;
            TransactionVersion = sales.TransactionVersion;
            SyncToken = sales.SyncToken;
            ParentId = sales.ParentId;
            BusinessDay = sales.BusinessDay;
            ItemNumber = sales.ItemNumber;
            ParentItemNumber = sales.ParentItemNumber;
            AdditionalInfo = sales.AdditionalInfo;
        }

        /// <summary>
        /// Reads the current row; a column the query leaves out or holds null gives 0, null or the
        /// null date.
        /// </summary>
        public Sales(IDataReader reader, bool closeAfterRead)
        {
            SalesMainID = DataHelper.TryGetValueFromReader<long>(reader, "SalesMainID", 0);
            RecordType = DataHelper.TryGetValueFromReader<string>(reader, "RecordType", null);
            TransactionID = DataHelper.TryGetValueFromReader<long>(reader, "TransactionID", 0);
            RecordSubType = DataHelper.TryGetValueFromReader<string>(reader, "RecordSubType", null);
            EntityID = DataHelper.TryGetValueFromReader<int>(reader, "EntityID", 0);
            RegisterID = DataHelper.TryGetValueFromReader<int>(reader, "RegisterID", 0);
            PollDate = DataHelper.TryGetValueFromReader<string>(reader, "PollDate", null);
            PollCount = DataHelper.TryGetValueFromReader<double>(reader, "PollCount", 0);
            PollAmount = DataHelper.TryGetValueFromReader<decimal>(reader, "PollAmount", 0);
            ClerkID = DataHelper.TryGetValueFromReader<int>(reader, "ClerkID", 0);
            ClerkName = DataHelper.TryGetValueFromReader<string>(reader, "ClerkName", null);
            CustomerID = DataHelper.TryGetValueFromReader<string>(reader, "CustomerID", null);
            Synced = DataHelper.TryGetValueFromReader<int>(reader, "Synced", 0);
            PLUCodeID = DataHelper.TryGetValueFromReader<long>(reader, "PLUCodeID", 0);
            PLUCode = DataHelper.TryGetValueFromReader<string>(reader, "PLUCode", null);
            SequenceNo = DataHelper.TryGetValueFromReader<int>(reader, "SequenceNo", 0);
            Flag = DataHelper.TryGetValueFromReader<int>(reader, "Flag", 0);
            ApplyTax = DataHelper.TryGetValueFromReader<int>(reader, "ApplyTax", 0);
            ItemTax = DataHelper.TryGetValueFromReader<decimal>(reader, "ItemTax", 0);
            // Read as decimal? with a null fallback, so a null column stays null instead of
            // becoming 0.
            ItemDiscount = DataHelper.TryGetValueFromReader<decimal?>(reader, "ItemDiscount", null);
            PriceLevel = DataHelper.TryGetValueFromReader<string>(reader, "PriceLevel", null);
            DateAdded = DataHelper.TryGetValueFromReader<DateTime>(reader, "DateAdded", MxConstants.DATETIME_NULL);
            SubTypeDescription = DataHelper.TryGetValueFromReader<string>(reader, "SubTypeDescription", null);
            POSTransactionID = DataHelper.TryGetValueFromReader<long>(reader, "POSTransactionID", 0);
            TransactionVersion = DataHelper.TryGetValueFromReader<int>(reader, "TransactionVersion", 0);
            SyncToken = DataHelper.TryGetValueFromReader<string>(reader, "SyncToken", null);
            // ParentId comes from the table. ItemNumber and ParentItemNumber are never read, so
            // they stay 0 for rows loaded this way.
            ParentId = DataHelper.TryGetValueFromReader<long>(reader, "ParentId", 0);
            BusinessDay = DataHelper.TryGetValueFromReader<DateTime>(reader, "BusinessDay", MxConstants.DATETIME_NULL);
            // Only readers implementing IExtendedDataReader supply AdditionalInfo. With a plain
            // IDataReader it stays null, whereas an extended reader falls back to SqlXml.Null, so
            // callers may see either.
            var extended = reader as Brinofen.Common.Data.IExtendedDataReader;
            if (extended != null)
                AdditionalInfo = extended.TryGetXmlValue("AdditionalInfo", SqlXml.Null);

            // The two-argument form lets the caller keep the reader open, which the
            // single-argument constructor does not.
            if (closeAfterRead)
                reader.Close();
        }

        /// <summary>
        /// Always passes true, so the reader is closed after this one row and cannot be advanced
        /// further.
        /// </summary>
        public Sales(IDataReader reader)
            : this(reader, true)
        {
        }

        public Sales Clone()
        {
            // Gives the same result as the copy constructor, including the shared AdditionalInfo
            // reference.
            return new Sales(this);
        }

        /// <summary>
        /// The text a record-type or sub-type member is written as, e.g. "H" for SalesRecordType.Header.
        /// </summary>
        public static string GetRecordType<T>(T recordType)
        {
            // Members without EnumClassName give their own name, e.g. ControlRecordSubType.DayEnd
            // gives "DayEnd". Several members can give the same text, e.g. SalesRecordType.Sales
            // and SalesRecordType.Totals both give "H".
            return EnumUtils<T>.GetClassName(recordType);
        }

        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            // Builds a new dictionary on each read, with one entry per stored property except
            // AdditionalInfo. ItemNumber and ParentItemNumber are included even though they are
            // left out of XML serialization.
            get
            {
                // The table's columns, so that two rows compare equal when all their values do.
                return new Dictionary<string, object>
                {
                    { "SalesMainID", SalesMainID }, { "RecordType", RecordType }, { "TransactionID", TransactionID },
                    { "RecordSubType", RecordSubType }, { "EntityID", EntityID }, { "RegisterID", RegisterID },
                    { "PollDate", PollDate }, { "PollCount", PollCount }, { "PollAmount", PollAmount },
                    { "ClerkID", ClerkID }, { "ClerkName", ClerkName }, { "CustomerID", CustomerID },
                    { "Synced", Synced }, { "PLUCodeID", PLUCodeID }, { "PLUCode", PLUCode },
                    { "SequenceNo", SequenceNo }, { "Flag", Flag }, { "ApplyTax", ApplyTax },
                    { "ItemTax", ItemTax }, { "ItemDiscount", ItemDiscount }, { "PriceLevel", PriceLevel },
                    { "DateAdded", DateAdded }, { "SubTypeDescription", SubTypeDescription },
                    { "POSTransactionID", POSTransactionID }, { "TransactionVersion", TransactionVersion },
                    { "SyncToken", SyncToken }, { "ParentId", ParentId }, { "BusinessDay", BusinessDay },
                    { "ItemNumber", ItemNumber }, { "ParentItemNumber", ParentItemNumber }
                };
            }
        }
    }
}
