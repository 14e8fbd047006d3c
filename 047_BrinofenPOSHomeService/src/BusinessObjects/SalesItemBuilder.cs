/*
 * Turns rows of home-service order data into SalesItemRecord objects. GetSalesItemRecord(DataRow)
 * classifies a row by its Type, SubType, Product_Code and OrderType columns and routes it to a
 * header, payment, discount, voucher or plain item builder, all of which start from
 * SetBaseProperties and the shared two-argument GetSalesItemRecord. Tax records back the tax out
 * of tax-inclusive prices using the rate fixed at construction. Other methods derive refund,
 * drawer loan, drawer skim, cashier close and update-time records from an existing header record.
 */
namespace Brinofen.POS.HomeService.BusinessObjects
{
    #region Nuget Packages (project)
    using System;
    using System.Data;
    using System.Reflection;

    using Brinofen.BusinessObjects.LiveLink;
    using Brinofen.POS.Common.Base.BusinessObjects;

    using RENVATEC.Utilities;
    #endregion

    public class SalesItemBuilder : ISalesItemBuilder
    {
        private readonly int _entityId;
        /// <summary>
        /// Rate as a percentage, so 20 means 20%; CalculateTax divides by 100 plus this value.
        /// </summary>
        private readonly decimal _homeServiceTaxRatePerCent;
        private const string DateRefundColumnName = "Date_Refund";
        private const string RiderIdColumnName = "rider_id";
        private const string RiderNameColumnName = "rider_Name";
        private const string RefundIdColumnName = "Refund_Id";
        private const string MoneyRefundColumnName = "Mo_Refund";
        /// <summary>
        /// Subtype written by GetDrawerLoanRecord; the skim and cashier close subtypes are inline
        /// literals instead.
        /// </summary>
        private const string DrawnLoanRecordSubType = "DrawerLoan";
        private const string DiscountColumnName = "discount";
        private const string PriceExcludingDeliveryColumnName = "Price_exc_delivery";
        private const string DeliveryPriceFieldName = "Delivery_Price";
        /// <summary>
        /// These four subtype strings are the class names EnumUtils returns for
        /// FinancialRecordSubType values, resolved once per builder and then stored or compared as
        /// plain strings.
        /// </summary>
        private readonly string _taxRecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TaxOut);
        private readonly string _serviceChargeRecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.ServiceCharge);
        private readonly string _surchargeRecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Surcharge);
        private readonly string _refundSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Refund);

        #region ctor(s)
        public SalesItemBuilder(int entityId, double homeServiceTaxRatePerCent)
        {
            _entityId = entityId;
            // Converting a double to decimal throws OverflowException for NaN, infinity or values
            // outside decimal's range, so a bad rate fails here rather than in a later tax call.
            _homeServiceTaxRatePerCent = (decimal)homeServiceTaxRatePerCent;
        }
        #endregion

        /// <summary>
        /// Builds the delivery charge as a recorded-sale line. The row is first classified through
        /// the dispatcher, then the type, a count of 1 and the Delivery_Price amount (0 when
        /// absent) replace what the dispatcher set, and the PLU code becomes the service charge
        /// subtype name.
        /// </summary>
        public SalesItemRecord GetDeliveryItemRecord(DataRow row)
        {
            const int PollCount = 1;
            var record = GetSalesItemRecord(row);

            record.RecordType = SalesRecordType.RecordedSale;
            record.PLUCode = _serviceChargeRecordSubType;
            record.PollCount = PollCount;
            record.PollAmount = row.TryGetValueFromRow(DeliveryPriceFieldName, (decimal)0);

            return record;
        }
        
        /// <summary>
        /// Same delivery charge as a financial record instead of a sale line; the PLU code is
        /// cleared and the service charge name goes into the subtype and its description.
        /// </summary>
        public SalesItemRecord GetDeliveryFinancialRecord(DataRow row)
        {
            const int PollCount = 1;
            var record = GetSalesItemRecord(row);

            record.RecordType = SalesRecordType.FinancialRecord;
            record.RecordSubType = _serviceChargeRecordSubType;
            record.PollCount = PollCount;
            record.PollAmount = row.TryGetValueFromRow(DeliveryPriceFieldName, (decimal)0);
            record.SubTypeDescription = record.RecordSubType;
            record.PLUCode = string.Empty;

            return record;
        }

        /// <summary>
        /// Refund line derived from a header: only subtype, description, type and a count of 1 are
        /// set here, so the amount is whatever the constructor takes from the header record.
        /// </summary>
        public SalesItemRecord GetRefundsRecord(SalesItemRecord headerRecord)
        {
            const int PollCount = 1;

            return new SalesItemRecord(headerRecord)
                       {
                           RecordSubType = _refundSubType,
                           PollCount = PollCount,
                           SubTypeDescription = _refundSubType,
                           RecordType = SalesRecordType.FinancialRecord,
                       };
        }

        /// <summary>
        /// Keeps the header as the constructor builds it but forces both amount and count to zero.
        /// </summary>
        public SalesItemRecord GetRefundsHeaderRecord(SalesItemRecord headerRecord)
        {
            return new SalesItemRecord(headerRecord)
                       {
                           PollAmount = 0.0m,
                           PollCount = 0.0m,                          
                       };
    }
        
        /// <summary>
        /// Tax on the goods part of an order, with Price_exc_delivery minus discount treated as
        /// tax-inclusive. At a 20% rate, 65 minus 5 gives 60, and 60 − 6000/120 = 10.0000. The base
        /// record comes from the two-argument builder, so the row's type column must name a
        /// SalesRecordType or the call throws.
        /// </summary>
        public SalesItemRecord GetSalesTaxRecord(DataRow headerRow)
        {
            const int PollCount = 1;
            var price = headerRow.TryGetValueFromRow(PriceExcludingDeliveryColumnName, (decimal)0);
            var discount = headerRow.TryGetValueFromRow(DiscountColumnName, (decimal)0);
            var record = GetSalesItemRecord(headerRow, _entityId);

            record.RecordType = SalesRecordType.FinancialRecord;
            record.RecordSubType = _taxRecordSubType;
            record.PollAmount = this.CalculateTax(price - discount);
            record.PollCount = PollCount;
            record.PLUCode = "SaleTax";
            record.SubTypeDescription = record.RecordSubType;

            return record;
        }

        /// <summary>
        /// Same calculation on Delivery_Price alone, so 12 at 20% gives 2.0000; a missing price
        /// still produces a record, with zero tax.
        /// </summary>
        public SalesItemRecord GetDeliveryTaxRecord(DataRow headerRow)
        {
            const int PollCount = 1;
            var price = headerRow.TryGetValueFromRow(DeliveryPriceFieldName, (decimal)0);
            var record = GetSalesItemRecord(headerRow, _entityId);

            record.RecordType = SalesRecordType.FinancialRecord;
            record.RecordSubType = _taxRecordSubType;
            record.PollAmount = this.CalculateTax(price);
            record.PollCount = PollCount;
            record.PLUCode = "DeliveryTax";
            record.SubTypeDescription = record.RecordSubType;
            
            return record;
        }

        /// <summary>
        /// Synthetic header for a rider's close-out, not built from order columns. Ids are the
        /// negated rider id (rider 7 gives -7) and the date comes from date_out. A missing date_out
        /// column throws from the row indexer, while a DBNull value gives a null PollDate.
        /// </summary>
        public SalesItemRecord GetCloseOutHeader(DataRow row)
        {
            var record = new SalesItemRecord
                             {
                                 ClerkId = row.TryGetValueFromRow(RiderIdColumnName, 0),
                                 ClerkName = row.TryGetValueFromRow(RiderNameColumnName, string.Empty),
                                 PollDate = ToDateString(row["date_out"]),
                                 EntityId = _entityId
                             };

            // Both transaction ids use the negated rider id, so every close-out for one rider gets
            // the same id.
            record.TransactionId = -1 * record.ClerkId;
            record.POSTransactionId = -1 * record.ClerkId;
            record.RegisterId = null;
            record.PollAmount = row.TryGetValueFromRow(MoneyRefundColumnName, (decimal)0); 
            record.BusinessDay = null;
            record.Synced = 0;
            record.Flag = (int)TransactionStatusEnum.NotPersisted;
            record.CustomerId = string.Empty;
            record.SubTypeDescription = String.Empty;
            record.PollCount = 0;
            record.ApplyTax = 0;
            record.ItemTax = 0;
            // Close-out headers start at version 0, while drawer loan and skim headers start at 1.
            record.TransactionVerion = 0;
            record.RecordType = SalesRecordType.MenuItem;
            record.RecordSubType = string.Empty;
            record.PLUCode = String.Empty;
            record.RegisterId = 0;
            record.SequenceNo = 0;
            record.PLUCodeID = 0;
            record.PriceLevel = string.Empty;

            return record;
        }

        /// <summary>
        /// Header for a cash skim. The transaction id is the negated Refund_Id (42 gives -42; 0
        /// when absent), the date comes from Date_Refund and the amount from Mo_Refund.
        /// GetDrawerBleedRecord builds the financial line from it.
        /// </summary>
        public SalesItemRecord GetDrawerBleedHeader(DataRow row)
        {
            var record = new SalesItemRecord
                             {
                                 ClerkId = row.TryGetValueFromRow(RiderIdColumnName, 0),
                                 ClerkName = row.TryGetValueFromRow(RiderNameColumnName, string.Empty),
                                 PollDate = ToDateString(row[DateRefundColumnName]),
                                 EntityId = _entityId,
                                 TransactionId = -1 * row.TryGetValueFromRow(RefundIdColumnName, 0L)
                             };
            // POSTransactionId takes the same negated id, so the two ids agree.
            record.POSTransactionId = record.TransactionId;
            record.RegisterId = null;
            record.PollAmount = row.TryGetValueFromRow(MoneyRefundColumnName, (decimal)0);
            record.BusinessDay = null;
            record.Synced = 0;
            record.Flag = (int)TransactionStatusEnum.NotPersisted;
            record.CustomerId = string.Empty;
            record.SubTypeDescription = String.Empty;
            record.PollCount = 0;
            record.ApplyTax = 0;
            record.ItemTax = 0;
            record.TransactionVerion = 1;
            record.RecordType = SalesRecordType.MenuItem;
            record.RecordSubType = string.Empty;
            record.PLUCode = String.Empty;
            record.RegisterId = 0;
            record.SequenceNo = 0;
            record.PLUCodeID = 0;
            record.PriceLevel = string.Empty;

            return record;
        }

        /// <summary>
        /// Built field for field like GetDrawerBleedHeader from the same refund columns; only the
        /// follow-up record, GetDrawerLoanRecord, separates a loan from a skim.
        /// </summary>
        public SalesItemRecord GetDrawerLoanHeader(DataRow row)
        {
            var record = new SalesItemRecord
                             {
                                 ClerkId = row.TryGetValueFromRow(RiderIdColumnName, 0),
                                 ClerkName = row.TryGetValueFromRow(RiderNameColumnName, string.Empty),
                                 PollDate = ToDateString(row[DateRefundColumnName]),
                                 EntityId = _entityId,
                                 TransactionId = -1 * row.TryGetValueFromRow(RefundIdColumnName, 0L)
                             };
            record.POSTransactionId = record.TransactionId;
            record.RegisterId = null;
            record.PollAmount = row.TryGetValueFromRow(MoneyRefundColumnName, (decimal)0);
            record.BusinessDay = null;
            record.Synced = 0;
            record.Flag = (int)TransactionStatusEnum.NotPersisted;
            record.CustomerId = string.Empty;
            record.SubTypeDescription = String.Empty;
            record.PollCount = 0;
            record.ApplyTax = 0;
            record.ItemTax = 0;
            record.TransactionVerion = 1;
            record.RecordType = SalesRecordType.MenuItem;
            record.RecordSubType = string.Empty;
            record.PLUCode = String.Empty;
            record.RegisterId = 0;
            record.SequenceNo = 0;
            record.PLUCodeID = 0;
            record.PriceLevel = string.Empty;

            return record;
        }

        /// <summary>
        /// Financial line for a drawer loan; values other than type, subtype and description are
        /// left as the constructor takes them from the header.
        /// </summary>
        public SalesItemRecord GetDrawerLoanRecord(SalesItemRecord headerRecord)
        {
            var record = new SalesItemRecord(headerRecord)
            {
                RecordType = SalesRecordType.FinancialRecord,
                RecordSubType = DrawnLoanRecordSubType,
            };

            record.SubTypeDescription = record.RecordSubType;
            record.PollAmount = record.PollAmount;

            return record;
        }

        /// <summary>
        /// Same as GetDrawerLoanRecord, but with the DrawerSkim subtype.
        /// </summary>
        public SalesItemRecord GetDrawerBleedRecord(SalesItemRecord headerRecord)
        {
            var record = new SalesItemRecord(headerRecord)
                             {
                                 RecordType =
                                     SalesRecordType.FinancialRecord,
                                 RecordSubType = "DrawerSkim"
                             };

            record.SubTypeDescription = record.RecordSubType;
            record.PollAmount = record.PollAmount;

            return record;

        }

        /// <summary>
        /// Financial line with the CashierClose subtype built from a header; amount and count are
        /// not changed here.
        /// </summary>
        public SalesItemRecord GetCashierCloseRecord(SalesItemRecord headerRecord)
        {
            var record = new SalesItemRecord(headerRecord)
                             {
                                 RecordType =
                                     SalesRecordType.FinancialRecord,
                                 RecordSubType = "CashierClose"
                             };
            record.SubTypeDescription = record.RecordSubType;

            return record;
        }

        /// <summary>
        /// Backs tax out of a tax-inclusive amount: amount − amount×100/(100+rate). With rate 20
        /// and amount 120 this is 120 − 100 = 20, and with rate 0 it is always 0. decimal.Round
        /// uses banker's rounding to four places, and a negative amount gives negative tax.
        /// </summary>
        private decimal? CalculateTax(decimal amount)
        {
            return decimal.Round(amount - ((amount * 100.0M) / (100.0M + _homeServiceTaxRatePerCent)), 4);
        }
        
        /// <summary>
        /// Dispatches the row like GetSalesItemRecord, then copies the subtype into the
        /// description.
        /// </summary>
        public SalesItemRecord GetSOSItemRecord(DataRow row)
        {
            var record = GetSalesItemRecord(row);
            record.SubTypeDescription = record.RecordSubType;

            return record;
        }

        /// <summary>
        /// Turns a header into a marker record whose PLU code carries LastUpdateTime to the
        /// millisecond, so a time of 14:05:09.123 keeps the .123 that PollDate's format drops.
        /// Count and amount are zeroed and the entity id is set again.
        /// </summary>
        public SalesItemRecord GetUpdatetimeRecord(SalesItemRecord headerRow)
        {
            var record = new SalesItemRecord(headerRow)
                             {
                                 RecordType = SalesRecordType.UpdateTime,
                                 RecordSubType = "UpdateTime"
                             };
            record.SubTypeDescription = record.RecordSubType;
            record.PollCount = 0.0m;
            record.PollAmount = 0.0m;
            record.PLUCode = record.LastUpdateTime.ToString("yyyy-MM-dd HH:mm:ss.fff");
            record.EntityId = _entityId;
            return record;
        }

        /// <summary>
        /// Builds the header first so LastUpdateTime is filled, using its fallback when LastUpdate
        /// is missing or not a DateTime.
        /// </summary>
        public SalesItemRecord GetUpdatetimeRecord(DataRow headerRow)
        {
            var salesItemHeader = GetSalesItemHeader(headerRow);
            return GetUpdatetimeRecord(salesItemHeader);
        }

        /// <summary>
        /// Header row builder: count is forced to 1 and the amount is the base amount less
        /// discount, so 30 and 5 give 25. It calls the two-argument builder directly rather than
        /// the dispatcher, so the dispatcher's Header case does not loop back here.
        /// </summary>
        public SalesItemRecord GetSalesItemHeader(DataRow row)
        {
            const int PollCount = 1;
            var record = GetSalesItemRecord(row, _entityId);
            record.RecordType = SalesRecordType.MenuItem;
            record.Flag = (int)TransactionStatusEnum.NotPersisted;
            record.PollCount = PollCount;
            record.PollAmount = record.PollAmount - row.TryGetValueFromRow(DiscountColumnName, (decimal)0);
            // Any failure reading LastUpdate, such as a missing column or a DBNull that cannot be
            // cast, falls back to a fixed default date instead of failing the row.
            try
            {
                record.LastUpdateTime = (DateTime)row["LastUpdate"];
            }
            catch (Exception)
            {
                record.LastUpdateTime = new DateTime(2000, 1, 1);
            }

            return record;
        }

        /// <summary>
        /// Entry point for any row: GetRowType picks the builder, and a row that is not a header,
        /// payment, discount, voucher or voucher excess falls through to the plain two-argument
        /// builder.
        /// </summary>
        public SalesItemRecord GetSalesItemRecord(DataRow row)
        {
            switch (this.GetRowType(row))
            {
                case TransactionTypeEnum.Payment: return this.GetSalesPaymentRecord(row, this._entityId);
                case TransactionTypeEnum.Discount: return this.GetSalesDiscountRecord(row, this._entityId);
                case TransactionTypeEnum.Voucher: return this.GetSalesVoucherRecord(row, this._entityId);
                case TransactionTypeEnum.VoucherExcess: return this.GetSalesVoucherExcessRecord(row, this._entityId);
                case TransactionTypeEnum.Header: return this.GetSalesItemHeader(row);
                default: return GetSalesItemRecord(row, _entityId);
            }
        }

        /// <summary>
        /// Voucher rows are recognised by SubType Payment, so the description set here repeats that
        /// subtype; the record type still comes from the type column.
        /// </summary>
        SalesItemRecord GetSalesVoucherRecord(DataRow row, int entityId)
        {
            var record = GetSalesItemRecord(row, entityId);
            record.SubTypeDescription = record.RecordSubType;

            return record;
        }

        /// <summary>
        /// Voucher excess rows are stored under the surcharge subtype instead of Payment.
        /// </summary>
        SalesItemRecord GetSalesVoucherExcessRecord(DataRow row, int entityId)
        {
            var record = GetSalesItemRecord(row, entityId);
            record.RecordSubType = this._surchargeRecordSubType;
            record.SubTypeDescription = this._surchargeRecordSubType;

            return record;
        }
        
        /// <summary>
        /// Checks run in order. A Type of H wins over any SubType. Payment rows then split on a
        /// lower-cased Product_Code of voucher or voucherexcess, and only rows with an empty
        /// SubType and OrderType C count as discounts. So a Payment row with code VOUCHER is a
        /// Voucher, and an OrderType C row with any non-empty SubType is a menu item.
        /// </summary>
        TransactionTypeEnum GetRowType(DataRow row)
        {
            if (row.TryGetValueFromRow("Type", string.Empty) == "H") return TransactionTypeEnum.Header;

            var subType = row.TryGetValueFromRow("SubType", string.Empty);
            if (subType == "Payment")
            {
                var productCode = row.TryGetValueFromRow("Product_Code", string.Empty);
                if (productCode.ToLower() == "voucher") return TransactionTypeEnum.Voucher;
                if (productCode.ToLower() == "voucherexcess") return TransactionTypeEnum.VoucherExcess;

                return TransactionTypeEnum.Payment;
            }

            if (subType == string.Empty && row.TryGetValueFromRow("OrderType", string.Empty) == "C") return TransactionTypeEnum.Discount;

            return TransactionTypeEnum.MenuItem;
    }

        /// <summary>
        /// Payment line: the PLU code names the tender, and the amount is the base amount less the
        /// discount column, so Price 50 with discount 2 gives 48.
        /// </summary>
        SalesItemRecord GetSalesPaymentRecord(DataRow row, int entityId)
        {
            const int PollCount = 1;
            var record = GetSalesItemRecord(row, entityId);
            record.RecordType = SalesRecordType.FinancialRecord;
            record.RecordSubType = "Payment";
            record.SubTypeDescription = record.RecordSubType;
            record.PLUCode = GetDescription(row);
            record.PollCount = PollCount;
            record.PollAmount = record.PollAmount - row.TryGetValueFromRow(DiscountColumnName, (decimal)0);

            return record;
        }

        /// <summary>
        /// Product codes starting with 4999 are reported as Credit Card; every other code,
        /// including the default "0" used when the column is absent, is reported as Cash.
        /// </summary>
        private string GetDescription(DataRow row)
        {
            var productCode = row.TryGetValueFromRow("Product_code", "0");
            return productCode.StartsWith("4999") ? "Credit Card" : "Cash";
        }

        /// <summary>
        /// Unlike the other builders, the amount here ignores the base amount and is rebuilt from
        /// the raw columns below.
        /// </summary>
        SalesItemRecord GetSalesDiscountRecord(DataRow row, int entityId)
        {
            const int PollCount = 1;
            var record = GetSalesItemRecord(row, entityId);
            record.RecordType = SalesRecordType.FinancialRecord;
            record.RecordSubType = "Discount";
            record.SubTypeDescription = record.RecordSubType;
            record.PollCount = PollCount;
            // Discounts post as a negative amount of units times price, so 2 units at 5 give -10.
            // Unit is read with an integer default and Price with a decimal default.
            record.PollAmount = -1 * row.TryGetValueFromRow("Unit", 0) * row.TryGetValueFromRow("Price", (decimal)0);

            return record;
        }

        /// <summary>
        /// Shared builder behind every row type. SetBaseProperties supplies ids, date and Price,
        /// then type, subtype, PLU fields, count and sequence are read from the row. The type
        /// column must match a SalesRecordType class name, or GetRecordTypeFromDescription throws.
        /// </summary>
        SalesItemRecord GetSalesItemRecord(DataRow row, int entityId)
        {
            var record = SetBaseProperties(row);
            record.RecordType = GetRecordTypeFromDescription(row.TryGetValueFromRow("type", string.Empty));
            record.RecordSubType = row.TryGetValueFromRow("SubType", string.Empty);
            record.EntityId = entityId;
            record.PLUCode = row.TryGetValueFromRow("Product_Code", string.Empty);
            record.PLUCodeID = GetPLUCodeId(row);
            record.PollCount = row.TryGetValueFromRow("Unit", 0);
            record.SequenceNo = row.TryGetValueFromRow("Seq_No", 0);

            // Only recorded sales turn the unit price into a line total, so 3 units at 4.00 give
            // 12.00; this depends on PollCount having been read from Unit just above.
            if (record.RecordType == SalesRecordType.RecordedSale) record.PollAmount = record.PollAmount * record.PollCount;

            return record;
        }

        /// <summary>
        /// Scans every SalesRecordType value and compares its EnumUtils class name with exact,
        /// case-sensitive string equality, returning the first match.
        /// </summary>
        private static SalesRecordType
            GetRecordTypeFromDescription(string value)
        {
            foreach (
                SalesRecordType recordType in
                    Enum.GetValues(typeof(SalesRecordType)))
            {
                if (
                    EnumUtils<SalesRecordType
                        >.GetClassName(recordType) == value)
                {
                    return recordType;
                }
            }
            // No match, including a misspelt or differently cased type, ends in
            // AmbiguousMatchException.
            throw new
                AmbiguousMatchException(
                    string.Format("[{0}] is not a valid SalesRecordType", value));
        }

        /// <summary>
        /// Missing, empty, non-numeric or out-of-range Product_Id values all come back as 0,
        /// because every exception from parsing is caught.
        /// </summary>
        private static long? GetPLUCodeId(DataRow row)
        {
            try
            {
                return long.Parse(row.TryGetValueFromRow("Product_Id", string.Empty));
            }
            catch { return 0; }
        }

        /// <summary>
        /// Fills the fields shared by all row-derived records; register, sequence, PLU id, count
        /// and tax start at zero, and later builders overwrite the ones they need.
        /// </summary>
        SalesItemRecord SetBaseProperties(DataRow row)
        {

            // date_order is read through the row indexer, so a missing column throws, unlike the
            // other reads, which fall back to defaults.
            var record = new SalesItemRecord
            {
                TransactionId = row.TryGetValueFromRow("store_Order_ref", 0L),
                POSTransactionId =
                    row.TryGetValueFromRow("Order_Id", 0L),
                ClerkId = row.TryGetValueFromRow("User_Id", 0),
                ClerkName = row.TryGetValueFromRow("User_Name", string.Empty),
                RegisterId = 0,
                SequenceNo = 0,
                PLUCodeID = 0,
                PriceLevel = string.Empty,
                PollDate = ToDateString(row["date_order"]),
                PollAmount = row.TryGetValueFromRow("Price", (decimal)0),
                BusinessDay = null,
                Synced = 0,
                Flag = (int)TransactionStatusEnum.NotPersisted,
                CustomerId = row.TryGetValueFromRow("Customer_Id", string.Empty),
                SubTypeDescription = String.Empty,
                PollCount = 0,
                ApplyTax = 0,
                ItemTax = 0,
                TransactionVerion = 0
            };

            return record;
        }

        /// <summary>
        /// DBNull converts to an empty string, so a null or DBNull date becomes a null PollDate,
        /// while any other non-DateTime value throws InvalidCastException. Whole seconds are kept
        /// and fractions are dropped.
        /// </summary>
        private static string ToDateString(object date)
        {
            if (date == null || date.ToString().Length == 0) return null;
            return ((DateTime)date).ToString("yyyy-MM-dd HH:mm:ss");
        }
    }
}
