/*
 * Reads one PumpTest row from the current row of a data reader, taking each property from the
 * column of the same name, and exposes the values through BreezeRecord's reflection-built property
 * list and Items map. SalesMainRecord turns a test into a Control row, with Value as the amount,
 * Quantity as the count, PumpNo as PLUCodeID, Grade as PLUCode and Hose as SequenceNo.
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
    /// One row of the Breeze PumpTest table: fuel drawn through a hose for a test and returned
    /// to its tank.
    /// </summary>
    [Serializable]
    public class PumpTest : EntityBase
    {
        public PumpTest() { }

        public PumpTest(IDataReader reader, bool closeAfterRead)
        {
            // Reads only the current row, so the caller advances the reader. The defaults passed
            // are MinValue sentinels for the ids, null for Grade and zero for the measures, so a
            // defaulted Value or Quantity adds nothing to the Control row.
            Site = DataHelper.TryGetValueFromReader<short>(reader, "Site", short.MinValue);
            Date = DataHelper.TryGetValueFromReader<DateTime>(reader, "Date", MxConstants.DATETIME_NULL);
            Time = DataHelper.TryGetValueFromReader<DateTime>(reader, "Time", MxConstants.DATETIME_NULL);
            POSId = DataHelper.TryGetValueFromReader<int>(reader, "POSId", int.MinValue);
            Shift = DataHelper.TryGetValueFromReader<short>(reader, "Shift", short.MinValue);
            OperatorID = DataHelper.TryGetValueFromReader<short>(reader, "OperatorID", short.MinValue);
            SequenceNumber = DataHelper.TryGetValueFromReader<int>(reader, "SequenceNumber", int.MinValue);
            PumpNo = DataHelper.TryGetValueFromReader<short>(reader, "PumpNo", short.MinValue);
            Hose = DataHelper.TryGetValueFromReader<short>(reader, "Hose", short.MinValue);
            Tank = DataHelper.TryGetValueFromReader<short>(reader, "Tank", short.MinValue);
            Grade = DataHelper.TryGetValueFromReader<string>(reader, "Grade", null);
            // Quantity is a double, not a decimal, and goes straight into PollCount, which is also
            // a double.
            Quantity = DataHelper.TryGetValueFromReader<double>(reader, "Quantity", 0);
            Price = DataHelper.TryGetValueFromReader<decimal>(reader, "Price", decimal.Zero);
            Value = DataHelper.TryGetValueFromReader<decimal>(reader, "Value", decimal.Zero);

            if (closeAfterRead)
            {
                reader.Close();
            }
        }

        public virtual DateTime FullDate
        {
            // Day of Date plus time of day of Time: a Time of 06:10 gives Date's day at 06:10. It
            // has no setter, so it stays out of Items.
            get { return Date.Date + Time.TimeOfDay; }
        }

        public virtual short Site { get; set; }
        public virtual DateTime Date { get; set; }
        public virtual DateTime Time { get; set; }
        public virtual int POSId { get; set; }
        public virtual short Shift { get; set; }
        public virtual short OperatorID { get; set; }
        public virtual int SequenceNumber { get; set; }
        public virtual short PumpNo { get; set; }
        public virtual short Hose { get; set; }
        public virtual short Tank { get; set; }
        public virtual string Grade { get; set; }
        public virtual double Quantity { get; set; }
        public virtual decimal Price { get; set; }
        public virtual decimal Value { get; set; }

        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            get { return BreezeRecord.Items(this, PropertyInformation()); }
        }

        public static PropertyInfoCollection PropertyInformation()
        {
            // Takes the read/write properties PumpTest itself declares, in declaration order, so a
            // new settable property also needs a reader line for its column.
            return BreezeRecord.PropertyInformation(typeof(PumpTest));
        }

        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            return PropertyInformation();
        }
    }
}
