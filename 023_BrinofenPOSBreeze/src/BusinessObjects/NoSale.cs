/*
 * Reads one NoSale row from the current row of a data reader and fills each property from the
 * column of the same name. Its Items map and property lists come from BreezeRecord's reflection
 * over the read/write properties it declares, so the reader columns and PropertyInformation stay
 * in step.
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
    /// One row of the Breeze NoSale table: a drawer opened without a sale.
    /// </summary>
    [Serializable]
    public class NoSale : EntityBase
    {
        public NoSale() { }

        public NoSale(IDataReader reader, bool closeAfterRead)
        {
            // Reads the current row only, so the caller positions the reader; passing
            // closeAfterRead true closes it after this row.
            Site = DataHelper.TryGetValueFromReader<short>(reader, "Site", short.MinValue);
            Date = DataHelper.TryGetValueFromReader<DateTime>(reader, "Date", MxConstants.DATETIME_NULL);
            Time = DataHelper.TryGetValueFromReader<DateTime>(reader, "Time", MxConstants.DATETIME_NULL);
            POSId = DataHelper.TryGetValueFromReader<int>(reader, "POSId", int.MinValue);
            Shift = DataHelper.TryGetValueFromReader<short>(reader, "Shift", short.MinValue);
            OperatorID = DataHelper.TryGetValueFromReader<short>(reader, "OperatorID", short.MinValue);
            SequenceNumber = DataHelper.TryGetValueFromReader<int>(reader, "SequenceNumber", int.MinValue);
            Docket = DataHelper.TryGetValueFromReader<int>(reader, "Docket", int.MinValue);
            Reference = DataHelper.TryGetValueFromReader<string>(reader, "Reference", null);
            OpID = DataHelper.TryGetValueFromReader<short>(reader, "OpID", short.MinValue);

            if (closeAfterRead)
            {
                reader.Close();
            }
        }

        public virtual DateTime FullDate
        {
            // Joins the day of Date with the clock time of Time, since the two are read from
            // separate columns: a Time of 14:35 on any day gives Date's day at 14:35. It is
            // read-only, so it is not in Items.
            get { return Date.Date + Time.TimeOfDay; }
        }

        public virtual short Site { get; set; }
        public virtual DateTime Date { get; set; }
        public virtual DateTime Time { get; set; }
        public virtual int POSId { get; set; }
        public virtual short Shift { get; set; }
        public virtual short OperatorID { get; set; }
        public virtual int SequenceNumber { get; set; }
        public virtual int Docket { get; set; }
        public virtual string Reference { get; set; }
        public virtual short OpID { get; set; }

        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get { return BreezeRecord.Items(this, PropertyInformation()); }
        }

        /// <summary>
        /// The declaration order of the settable properties above gives the order of this list and
        /// of Items.
        /// </summary>
        public static PropertyInfoCollection PropertyInformation()
        {
            return BreezeRecord.PropertyInformation(typeof(NoSale));
        }

        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        }
    }
}
