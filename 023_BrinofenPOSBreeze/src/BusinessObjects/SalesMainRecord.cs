/*
 * Builds the tbSalesMain rows of one transaction from Breeze records, and reads such rows back. A
 * header comes from a HeaderRecord. Each record-specific constructor chains to the detail
 * constructor, which copies the header's shared fields and sets the type, subtype, amount and
 * count; that constructor in turn chains to the parameterless one, which stamps DateAdded, and the
 * record-specific constructor then adds its code, description or sequence.
 * SaleTransactionList.Insert hands a header and its RecordList to SalesMainService, and it uses
 * the header's TransactionID, PollDate, RegisterID, Shift and ClerkID for tbMxDEMTransaction.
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
    /// One row of tbSalesMain. A header is built from a <see cref="HeaderRecord"/>; every detail
    /// row copies the header's transaction, entity, register, shift, clerk and poll date and adds
    /// its own type, subtype, amount and count from the Breeze record it stands for.
    /// </summary>
    [Serializable]
    public class SalesMainRecord : EntityBase
    {
        #region Constructors
        public SalesMainRecord()
        {
            // Runs first for every constructor that chains to this(), so each built row carries
            // the local time of its creation; the reader constructor does not chain here and takes
            // DateAdded from its column.
            DateAdded = DateTime.Now;
        }

        public SalesMainRecord(HeaderRecord header) : this()
        {
            // RecordSubType, PLUCode and SequenceNo stay unset here, and the header's ItemTax is
            // the transaction's TotalTax. PollDateHistory is copied only on this header path.
            RecordType = header.RecordType;
            TransactionID = header.TransactionID;
            POSTransactionID = header.POSTransactionID;
            EntityID = header.EntityID;
            RegisterID = header.RegisterID;
            Shift = header.Shift;
            ClerkID = header.ClerkID;
            ClerkName = header.ClerkName;
            CustomerID = header.CustomerID;
            PollDate = header.PollDate;
            PollDateHistory = header.PollDateHistory;
            Synced = header.Synced;
            Flag = header.Flag;
            PollCount = header.PollCount;
            PollAmount = header.PollAmount;
            ItemTax = header.TotalTax;
        }

        /// <summary>
        /// A detail row of the header's transaction.
        /// </summary>
        public SalesMainRecord(SalesMainRecord header, string recordType, string recordSubType, decimal pollAmount, double pollCount) : this()
        {
            // Copies neither PollDateHistory nor ItemTax, so a detail row keeps zero tax unless
            // its own constructor sets it; the header's Flag, Synced and CustomerID carry over to
            // every row.
            TransactionID = header.TransactionID;
            POSTransactionID = header.POSTransactionID;
            EntityID = header.EntityID;
            RegisterID = header.RegisterID;
            Shift = header.Shift;
            ClerkID = header.ClerkID;
            ClerkName = header.ClerkName;
            CustomerID = header.CustomerID;
            PollDate = header.PollDate;
            Synced = header.Synced;
            Flag = header.Flag;
            RecordType = recordType;
            RecordSubType = recordSubType;
            PollAmount = pollAmount;
            PollCount = pollCount;
        }

        /// <summary>
        /// A sale line: its value, quantity, product and the line's tax claim.
        /// </summary>
        public SalesMainRecord(SalesMainRecord header, Invoice invoice)
            : this(header, BreezePOS.RecordType.Item, "Item", invoice.Value, invoice.Quantity)
        {
            // PLUCodeID is the product code as a number: code 1234 gives 1234, a code with letters
            // gives 0, and PLUCode keeps the text either way.
            PLUCode = invoice.ProductCode;
            PLUCodeID = CodeID(invoice.ProductCode);
            SubTypeDescription = invoice.ProductDescription;
            SequenceNo = invoice.SequenceNumber;
            // The line counts as taxed when the claim is non-zero: UnitTaxPayClaim 0.45 gives
            // ItemTax 0.45 and ApplyTax 1, while zero gives ApplyTax 0.
            ItemTax = Convert.ToDecimal(invoice.UnitTaxPayClaim);
            ApplyTax = ItemTax == decimal.Zero ? 0 : 1;
        }

        /// <summary>
        /// A payment made to a customer account in the docket.
        /// </summary>
        public SalesMainRecord(SalesMainRecord header, AcctPayment acctPayment)
            : this(header, BreezePOS.RecordType.Financial, "AccountPaidIn", acctPayment.Value, 1)
        {
            // Replaces the CustomerID copied from the header with the account's own code, so this
            // row names the account paid into.
            CustomerID = acctPayment.CustomerCode;
            SubTypeDescription = acctPayment.Reference;
            SequenceNo = acctPayment.SequenceNumber;
        }

        /// <summary>
        /// One tender bucket; multiplier is -1 for a refund, and the count carries its sign.
        /// </summary>
        public SalesMainRecord(SalesMainRecord header, IPaymentRecord paymentRecord, decimal amount, int multiplier, string name)
            : this(header, BreezePOS.RecordType.Financial, "Payment", amount * multiplier, multiplier)
        {
            // The bucket name serves as both code and description. With amount 25.00 and
            // multiplier -1 the row carries PollAmount -25.00 and PollCount -1; with multiplier 1
            // it carries 25.00 and 1.
            PLUCode = name;
            SubTypeDescription = name;
            SequenceNo = paymentRecord.SequenceNumber;
        }

        /// <summary>
        /// The whole drop; ProcessCashDropDetails sets the subtype.
        /// </summary>
        public SalesMainRecord(SalesMainRecord header, CashDrop cashDrop)
            : this(header, BreezePOS.RecordType.Financial, "DrawerSkim", cashDrop.Total, 1)
        {
            // DropNumber becomes the row's sequence, not the drop's SequenceNumber.
            SequenceNo = cashDrop.DropNumber;
        }

        public SalesMainRecord(SalesMainRecord header, OpEnteredTotals opEnteredTotals, string recordSubType, decimal value, int count, string name)
            : this(header, BreezePOS.RecordType.Financial, recordSubType, value, count)
        {
            // The subtype, amount and count come from the caller; only the name is set here, as
            // the description.
            SubTypeDescription = name;
        }

        /// <summary>
        /// A hose's meter (volume) or tote (money) reading, as the type asks.
        /// </summary>
        public SalesMainRecord(SalesMainRecord header, NewMeters meter, NewMeters.NewMetersType type)
            : this(header, BreezePOS.RecordType.Control, type.ToString(), decimal.Zero, type == NewMeters.NewMetersType.Meter ? meter.Meter : meter.Tote)
        {
            // The subtype is the enum member's name and the amount is zero. The count is the Meter
            // reading for Meter and the Tote reading for any other type, and the pump, grade,
            // group and hose fill the product and sequence fields.
            PLUCodeID = meter.Pump;
            PLUCode = meter.Grade.ToString();
            SubTypeDescription = meter.Group;
            SequenceNo = meter.Hose;
        }

        /// <summary>
        /// One tank slot of a delivery: the quantity delivered and its cost.
        /// </summary>
        public SalesMainRecord(SalesMainRecord header, FuelDelivery fuelDelivery, float quantity, int tankNumber, decimal cost, short tank, string fuel)
            : this(header, BreezePOS.RecordType.Control, MxDEMType.FuelDelivery.ToString(), cost, quantity)
        {
            // The amount is the cost, and the count is the float quantity widened to double. The
            // tank and fuel name the product and tankNumber is the sequence, so each call makes
            // one row for one tank slot.
            PLUCodeID = tank;
            PLUCode = fuel;
            SubTypeDescription = fuelDelivery.DocketNum;
            SequenceNo = tankNumber;
        }

        public SalesMainRecord(SalesMainRecord header, PumpTest pumpTest)
            : this(header, BreezePOS.RecordType.Control, MxDEMType.PumpTest.ToString(), pumpTest.Value, pumpTest.Quantity)
        {
            // The pump number, grade and hose fill the product id, the code and the sequence, and
            // the test's Value and Quantity are the amount and count.
            PLUCodeID = pumpTest.PumpNo;
            PLUCode = pumpTest.Grade;
            SequenceNo = pumpTest.Hose;
        }

        public SalesMainRecord(SalesMainRecord header, StartShift startShift)
            : this(header, BreezePOS.RecordType.Control, "ShiftOpen", decimal.Zero, 1)
        {
        }

        public SalesMainRecord(SalesMainRecord header, EndShift endShift)
            : this(header, BreezePOS.RecordType.Control, "ShiftClose", decimal.Zero, 1)
        {
        }

        public SalesMainRecord(SalesMainRecord header, EndDay endDay)
            : this(header, BreezePOS.RecordType.Control, "DayClose", decimal.Zero, 1)
        {
            // The batch number, as text, is the row's only detail besides the DayClose subtype;
            // the amount is zero and the count is one.
            SubTypeDescription = endDay.BatchNumber.ToString();
        }

        public SalesMainRecord(SalesMainRecord header, Voids voidItem)
            : this(header, BreezePOS.RecordType.Financial, "ItemVoid", voidItem.Value, voidItem.Quantity)
        {
            // The voided Value and Quantity are the amount and count; the product code also fills
            // PLUCodeID when it is numeric, otherwise 0.
            PLUCode = voidItem.ProductCode;
            PLUCodeID = CodeID(voidItem.ProductCode);
        }

        /// <summary>
        /// The account credited by an account payment, for the sale value the tenders paid.
        /// </summary>
        public SalesMainRecord(SalesMainRecord header, Payments payment)
            : this(header, BreezePOS.RecordType.Financial, "AccountPaidIn", payment.SaleValue, 1)
        {
            // CustomerCode replaces the header's CustomerID and Account becomes the description,
            // with a count of one.
            CustomerID = payment.CustomerCode;
            SubTypeDescription = payment.Account;
        }

        public SalesMainRecord(SalesMainRecord header, TankDips tankDips, int dipValue, int dipNumber)
            : this(header, BreezePOS.RecordType.Control, MxDEMType.TankDip.ToString(), decimal.Zero, dipValue)
        {
            // The product code is read by reflection from the property named Prod plus dipNumber,
            // so dipNumber 3 reads Prod3. A number with no such string property throws here
            // instead of giving a row.
            PLUCodeID = dipNumber;
            PLUCode = (string)typeof(TankDips).GetProperty("Prod" + dipNumber).GetValue(tankDips, null);
        }

        public SalesMainRecord(SalesMainRecord header, MeterReading meterReading, int meterValue, int meterNumber)
            : this(header, BreezePOS.RecordType.Control, MxDEMType.MeterReading.ToString(), decimal.Zero, meterValue)
        {
            // Uses the same reflection as the tank dip: meterNumber 2 reads MeterReading.Prod2,
            // keeps 2 as PLUCodeID and takes the meter value as the count.
            PLUCodeID = meterNumber;
            PLUCode = (string)typeof(MeterReading).GetProperty("Prod" + meterNumber).GetValue(meterReading, null);
        }

        /// <summary>
        /// A row read back from tbSalesMain.
        /// </summary>
        public SalesMainRecord(IDataReader reader, bool closeAfterRead)
        {
            // Does not chain to the parameterless constructor, and reads neither Shift nor
            // PollDateHistory, which keep their defaults on a row read back.
            RecordType = DataHelper.TryGetValueFromReader<string>(reader, "RecordType", null);
            TransactionID = DataHelper.TryGetValueFromReader<long>(reader, "TransactionID", 0);
            RecordSubType = DataHelper.TryGetValueFromReader<string>(reader, "RecordSubType", null);
            EntityID = DataHelper.TryGetValueFromReader<long>(reader, "EntityID", 0);
            RegisterID = DataHelper.TryGetValueFromReader<int>(reader, "RegisterID", 0);
            // PollDate is fetched as text and parsed with DateTime.Parse under the current
            // culture. A missing value gives the fixed fallback text, and text that does not parse
            // throws FormatException.
            PollDate = DateTime.Parse(DataHelper.TryGetValueFromReader<string>(reader, "PollDate", "1753-01-01"));
            PollCount = DataHelper.TryGetValueFromReader<double>(reader, "PollCount", 0);
            PollAmount = DataHelper.TryGetValueFromReader<decimal>(reader, "PollAmount", decimal.Zero);
            ClerkID = DataHelper.TryGetValueFromReader<int>(reader, "ClerkID", 0);
            ClerkName = DataHelper.TryGetValueFromReader<string>(reader, "ClerkName", null);
            CustomerID = DataHelper.TryGetValueFromReader<string>(reader, "CustomerID", null);
            Synced = DataHelper.TryGetValueFromReader<int>(reader, "Synced", 0);
            PLUCodeID = DataHelper.TryGetValueFromReader<long>(reader, "PLUCodeID", 0);
            PLUCode = DataHelper.TryGetValueFromReader<string>(reader, "PLUCode", null);
            SequenceNo = DataHelper.TryGetValueFromReader<int>(reader, "SequenceNo", 0);
            Flag = DataHelper.TryGetValueFromReader<int>(reader, "Flag", 0);
            ApplyTax = DataHelper.TryGetValueFromReader<int>(reader, "ApplyTax", 0);
            ItemTax = DataHelper.TryGetValueFromReader<decimal>(reader, "ItemTax", decimal.Zero);
            PriceLevel = DataHelper.TryGetValueFromReader<string>(reader, "PriceLevel", null);
            DateAdded = DataHelper.TryGetValueFromReader<DateTime>(reader, "DateAdded", MxConstants.DATETIME_NULL);
            SubTypeDescription = DataHelper.TryGetValueFromReader<string>(reader, "SubTypeDescription", null);
            POSTransactionID = DataHelper.TryGetValueFromReader<long>(reader, "POSTransactionID", 0);

            // Reads just the current row; pass false to keep the reader open for the next row.
            if (closeAfterRead)
            {
                reader.Close();
            }
        }
        #endregion

        #region Properties
        public virtual string RecordType { get; set; }
        public virtual long TransactionID { get; set; }
        public virtual string RecordSubType { get; set; }
        public virtual long EntityID { get; set; }
        public virtual int RegisterID { get; set; }
        /// <summary>
        /// The Breeze shift; not a tbSalesMain column, kept for tbMxDEMTransaction.
        /// </summary>
        public virtual short Shift { get; set; }
        public virtual DateTime PollDate { get; set; }
        /// <summary>
        /// The poll date the transaction may already be stored under (a final cash drop's own
        /// date and time); not a tbSalesMain column.
        /// </summary>
        public virtual DateTime? PollDateHistory { get; set; }
        /// <summary>
        /// A double, so fractional counts such as fuel quantities fit, and signed, since refund
        /// payments carry -1.
        /// </summary>
        public virtual double PollCount { get; set; }
        public virtual decimal PollAmount { get; set; }
        public virtual int ClerkID { get; set; }
        public virtual string ClerkName { get; set; }
        public virtual string CustomerID { get; set; }
        public virtual int Synced { get; set; }
        public virtual long PLUCodeID { get; set; }
        public virtual string PLUCode { get; set; }
        public virtual int SequenceNo { get; set; }
        public virtual int Flag { get; set; }
        public virtual int ApplyTax { get; set; }
        public virtual decimal ItemTax { get; set; }
        public virtual string PriceLevel { get; set; }
        public virtual DateTime DateAdded { get; set; }
        public virtual string SubTypeDescription { get; set; }
        public virtual long POSTransactionID { get; set; }
        #endregion

        [XmlIgnore]
        public override Dictionary<string, object> Items
        {
            // A new dictionary on each read. It includes Shift and PollDateHistory because they
            // are settable, even though they are not tbSalesMain columns.
            get { return BreezeRecord.Items(this, PropertyInformation()); }
        }

        public static PropertyInfoCollection PropertyInformation()
        {
            return BreezeRecord.PropertyInformation(typeof(SalesMainRecord));
        }

        public static PropertyInfoCollection ReaderPropertyInformation()
        {
            // Returns the same list as PropertyInformation, so it also names Shift and
            // PollDateHistory, although the reader constructor does not read them.
            return PropertyInformation();
        }

        /// <summary>
        /// A numeric product code as its id; 0 for any other code.
        /// </summary>
        private static long CodeID(string code)
        {
            // long.TryParse returns false for null, empty or non-numeric text, so each of those
            // gives 0; a number beyond long's range also gives 0.
            long id;
            return long.TryParse(code, out id) ? id : 0;
        }
    }

    /// <summary>
    /// An item ("I") row of tbSalesMain.
    /// </summary>
    [Serializable]
    public class ItemRecord : SalesMainRecord
    {
    }
}
