/*
 * Maps one row of a Breeze tender record into an entity. The reader constructor copies the fixed
 * columns by name, each with its own fallback value, and then fills every property whose name
 * starts with TenderGrp by reflection, so a bucket property added to the class is read from the
 * column of the same name without further code. Items and the two static PropertyInformation
 * methods pass the property set of typeof(Tender) to BreezeRecord, which produces the dictionary
 * that Items returns.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Reflection;
using System.Xml.Serialization;
using Brinofen.Common.Data;
using Brinofen.Common.Domain;
using RENVATEC.Utilities;

namespace Brinofen.POS.Breeze.BusinessObjects
{
    /// <summary>
    /// One row of the Breeze Tenders table: the tender buckets of one docket.
    /// </summary>
    [Serializable]
    public class Tender : EntityBase, IPaymentRecord
    {
        public Tender() { }

        /// <summary>
        /// The caller positions the reader on a row before calling. closeAfterRead only decides
        /// whether the reader is closed here once every column has been copied, so pass false when
        /// a using block or further reads still need it.
        /// </summary>
        public Tender(IDataReader reader, bool closeAfterRead)
        {
            // The third argument is the value kept when the column yields none: the type's
            // MinValue for keys and counters, MxConstants.DATETIME_NULL for dates, zero for
            // amounts and null for PaymentType. Callers therefore test ids against these
            // sentinels, not against zero.
            Site = DataHelper.TryGetValueFromReader<short>(reader, "Site", short.MinValue);
            Date = DataHelper.TryGetValueFromReader<DateTime>(reader, "Date", MxConstants.DATETIME_NULL);
            Time = DataHelper.TryGetValueFromReader<DateTime>(reader, "Time", MxConstants.DATETIME_NULL);
            POSId = DataHelper.TryGetValueFromReader<int>(reader, "POSId", int.MinValue);
            Shift = DataHelper.TryGetValueFromReader<short>(reader, "Shift", short.MinValue);
            OperatorID = DataHelper.TryGetValueFromReader<short>(reader, "OperatorID", short.MinValue);
            SequenceNumber = DataHelper.TryGetValueFromReader<int>(reader, "SequenceNumber", int.MinValue);
            Docket = DataHelper.TryGetValueFromReader<int>(reader, "Docket", int.MinValue);
            SaleValue = DataHelper.TryGetValueFromReader<decimal>(reader, "SaleValue", decimal.Zero);
            Tendered = DataHelper.TryGetValueFromReader<decimal>(reader, "Tendered", decimal.Zero);
            Change = DataHelper.TryGetValueFromReader<decimal>(reader, "Change", decimal.Zero);
            Rounding = DataHelper.TryGetValueFromReader<decimal>(reader, "Rounding", decimal.Zero);
            PaymentType = DataHelper.TryGetValueFromReader<string>(reader, "PaymentType", null);
            // The fifteen buckets share their column names with the properties; a missing or null
            // bucket reads as zero and adds no payment row.
            foreach (PropertyInfo bucket in GetType().GetProperties())
            {
                // The prefix test selects Grp1Amt1 to Grp1Amt6 and Grp2Amt1 to Grp2Amt9; any other
                // public property starting with TenderGrp would also be read from a column of its
                // own name.
                if (bucket.Name.StartsWith("TenderGrp"))
                {
                    // A null index argument targets the non-indexed property, and the value is
                    // read as decimal, so every TenderGrp property must be decimal for this
                    // assignment to succeed.
                    bucket.SetValue(this, DataHelper.TryGetValueFromReader<decimal>(reader, bucket.Name, decimal.Zero), null);
                }
            }

            if (closeAfterRead)
            {
                reader.Close();
            }
        }

        public virtual short Site { get; set; }
        public virtual DateTime Date { get; set; }
        public virtual DateTime Time { get; set; }
        public virtual int POSId { get; set; }
        public virtual short Shift { get; set; }
        public virtual short OperatorID { get; set; }
        public virtual int SequenceNumber { get; set; }
        public virtual int Docket { get; set; }
        public virtual decimal SaleValue { get; set; }
        public virtual decimal Tendered { get; set; }
        public virtual decimal Change { get; set; }
        public virtual decimal Rounding { get; set; }
        public virtual string PaymentType { get; set; }
        public virtual decimal TenderGrp1Amt1 { get; set; }
        public virtual decimal TenderGrp1Amt2 { get; set; }
        public virtual decimal TenderGrp1Amt3 { get; set; }
        public virtual decimal TenderGrp1Amt4 { get; set; }
        public virtual decimal TenderGrp1Amt5 { get; set; }
        public virtual decimal TenderGrp1Amt6 { get; set; }
        public virtual decimal TenderGrp2Amt1 { get; set; }
        public virtual decimal TenderGrp2Amt2 { get; set; }
        public virtual decimal TenderGrp2Amt3 { get; set; }
        public virtual decimal TenderGrp2Amt4 { get; set; }
        public virtual decimal TenderGrp2Amt5 { get; set; }
        public virtual decimal TenderGrp2Amt6 { get; set; }
        public virtual decimal TenderGrp2Amt7 { get; set; }
        public virtual decimal TenderGrp2Amt8 { get; set; }
        public virtual decimal TenderGrp2Amt9 { get; set; }

        /// <summary>
        /// Kept out of XML serialization because the value is computed from the properties on each
        /// get.
        /// </summary>
        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            // Each get calls BreezeRecord.Items again with the current object, so no value is
            // cached in this class.
            get { return BreezeRecord.Items(this, PropertyInformation()); }
        }

        public static PropertyInfoCollection PropertyInformation()
        {
            return BreezeRecord.PropertyInformation(typeof(Tender));
        }

        /// <summary>
        /// Returns the same collection as PropertyInformation, so the reader and the Items view
        /// describe the same properties.
        /// </summary>
        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        }
    }
}
