/*
 * Carries one cash drop row read from a data reader and exposes its values as a property map. The
 * reader constructor fills every settable property from the column of the same name, so
 * ReaderPropertyInformation can return the same list as PropertyInformation. BreezeRecord builds
 * that list by reflection over the read/write properties CashDrop declares. SalesMainRecord turns
 * a drop into a DrawerSkim row whose amount is Total and whose sequence is DropNumber.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Xml.Serialization;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    /// <summary>
    /// One row of the Breeze CashDrop table: the notes, cheques and coin taken from a drawer. A
    /// final drop (Type 2) is read with its end-of-shift date and time and keeps the drop's own as
    /// HistoryDate and HistoryTime.
    /// </summary>
    [Serializable]
    public class CashDrop : EntityBase
    {
        public CashDrop() { }

        public CashDrop(IDataReader reader, bool closeAfterRead)
        {
            // Reads only the current row, so the caller advances the reader. The defaults passed
            // are MinValue sentinels for the numeric ids, MxConstants.DATETIME_NULL for Date and
            // Time, and zero for the money columns, so a defaulted money column adds nothing to
            // Total.
            Site = DataHelper.TryGetValueFromReader<short>(reader, "Site", short.MinValue);
            Date = DataHelper.TryGetValueFromReader<DateTime>(reader, "Date", MxConstants.DATETIME_NULL);
            Time = DataHelper.TryGetValueFromReader<DateTime>(reader, "Time", MxConstants.DATETIME_NULL);
            // Nullable and defaulting to null, so a drop read without these columns carries no
            // history values.
            HistoryDate = DataHelper.TryGetValueFromReader<DateTime?>(reader, "HistoryDate", null);
            HistoryTime = DataHelper.TryGetValueFromReader<DateTime?>(reader, "HistoryTime", null);
            POSId = DataHelper.TryGetValueFromReader<int>(reader, "POSId", int.MinValue);
            Shift = DataHelper.TryGetValueFromReader<short>(reader, "Shift", short.MinValue);
            OperatorID = DataHelper.TryGetValueFromReader<short>(reader, "OperatorID", short.MinValue);
            SequenceNumber = DataHelper.TryGetValueFromReader<int>(reader, "SequenceNumber", int.MinValue);
            DropNumber = DataHelper.TryGetValueFromReader<int>(reader, "DropNumber", int.MinValue);
            Type = DataHelper.TryGetValueFromReader<string>(reader, "Type", null);
            FiveValue = DataHelper.TryGetValueFromReader<decimal>(reader, "FiveValue", decimal.Zero);
            TenValue = DataHelper.TryGetValueFromReader<decimal>(reader, "TenValue", decimal.Zero);
            TwentyValue = DataHelper.TryGetValueFromReader<decimal>(reader, "TwentyValue", decimal.Zero);
            FiftyValue = DataHelper.TryGetValueFromReader<decimal>(reader, "FiftyValue", decimal.Zero);
            OneHundredValue = DataHelper.TryGetValueFromReader<decimal>(reader, "OneHundredValue", decimal.Zero);
            TwoHundredValue = DataHelper.TryGetValueFromReader<decimal>(reader, "TwoHundredValue", decimal.Zero);
            CheckValue = DataHelper.TryGetValueFromReader<decimal>(reader, "CheckValue", decimal.Zero);
            CoinValue = DataHelper.TryGetValueFromReader<decimal>(reader, "CoinValue", decimal.Zero);

            // Pass false when more rows follow on the same reader; true closes it after this one
            // row.
            if (closeAfterRead)
            {
                reader.Close();
            }
        }

        public virtual short Site { get; set; }
        public virtual DateTime Date { get; set; }
        public virtual DateTime Time { get; set; }
        public virtual DateTime? HistoryDate { get; set; }
        public virtual DateTime? HistoryTime { get; set; }
        public virtual int POSId { get; set; }
        public virtual short Shift { get; set; }
        public virtual short OperatorID { get; set; }
        public virtual int SequenceNumber { get; set; }
        public virtual int DropNumber { get; set; }
        public virtual string Type { get; set; }
        public virtual decimal FiveValue { get; set; }
        public virtual decimal TenValue { get; set; }
        public virtual decimal TwentyValue { get; set; }
        public virtual decimal FiftyValue { get; set; }
        public virtual decimal OneHundredValue { get; set; }
        public virtual decimal TwoHundredValue { get; set; }
        public virtual decimal CheckValue { get; set; }
        public virtual decimal CoinValue { get; set; }

        /// <summary>
        /// The whole drop: every note value, cheques and coin.
        /// </summary>
        public virtual decimal Total
        {
            // Adds the six note columns, cheques and coin: FiveValue 50, TwentyValue 40 and
            // CoinValue 3.5, with the rest zero, give 93.5. Total has no setter, so it stays out
            // of PropertyInformation and Items.
            get { return FiveValue + TenValue + TwentyValue + FiftyValue + OneHundredValue + TwoHundredValue + CheckValue + CoinValue; }
        }

        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            // Builds a new dictionary by reflection on every read, keyed by property name in
            // declaration order. XmlIgnore keeps it out of XML serialization, and because it is
            // read-only it is not one of its own entries.
            get { return BreezeRecord.Items(this, PropertyInformation()); }
        }

        public static PropertyInfoCollection PropertyInformation()
        {
            return BreezeRecord.PropertyInformation(typeof(CashDrop));
        }

        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        }
    }
}
