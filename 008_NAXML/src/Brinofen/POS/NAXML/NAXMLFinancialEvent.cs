/*
 * Turns one NAXML financial event into a flat list of Sales rows. The constructor calls
 * InitMandatoryField for the values no event supplies, then copies the transaction, register,
 * cashier and poll-time values into per-instance fields. GetSalesList emits one header row,
 * followed by the rows built from each detail. The detail loop picks an overload of
 * GetFinancialEventRecord by the runtime type of each detail's Item, and every overload fills the
 * same positional Sales constructor from the shared fields plus its own item code, quantity and
 * amount.
 */
using System;
using System.Collections.Generic;

using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Services.LiveLink;

using RENVATEC.Utilities;

namespace Brinofen.POS.NAXML
{
    internal class NAXMLFinancialEvent
    {
        /// <summary>
        /// EntityId is static, so a new instance overwrites it for every instance; the other row
        /// fields belong to each instance.
        /// </summary>
        public static int EntityId { get; set; }
        /// <summary>
        /// Both this and POSTransactionID are parsed from the same event TransactionID string.
        /// </summary>
        private long TransactionID { get; set; }
        private long POSTransactionID { get; set; }
        private int RegisterID { get; set; }
        private DateTime BusinessDate { get; set; }
        private int ClerkID { get; set; }
        private string ClerkName { get; set; }
        private int Synced { get; set; }

        /// <summary>
        /// Poll time kept as a preformatted string, shared by the header and all detail rows.
        /// </summary>
        private string PollDate { get; set; }
        private string SyncToken { get; set; }
        private int TransactionVersion { get; set; }
        private string PriceLevel { get; set; }
        private DateTime DateAdded { get; set; }
        private int SequenceNo { get; set; }
        private long ParentId { get; set; }

        private int Flag { get; set; }
        private int ApplyTax { get; set; }
        private decimal ItemTax { get; set; }
        private string CustomerID { get; set; }

        /// <summary>
        /// The source event, kept so GetFinancialEventDetailRecords can walk its details after
        /// construction.
        /// </summary>
        private FinancialEvent naxmlFinancialEvent { get; set; }

        public NAXMLFinancialEvent(FinancialEvent financialEvent, int entityID)
        {
            // InitMandatoryField runs before the event values are copied, and it sets none of the
            // fields assigned below, so their order does not matter.
            InitMandatoryField();
            // long.Parse throws FormatException or OverflowException when TransactionID is not an
            // integer in the long range, so construction fails and no rows are produced.
            TransactionID = long.Parse(financialEvent.TransactionID);
            POSTransactionID = long.Parse(financialEvent.TransactionID);
            // int.Parse throws in the same way for a non-numeric or out-of-range RegisterID.
            RegisterID = int.Parse(financialEvent.RegisterID);
            BusinessDate = financialEvent.BusinessDate;
            ClerkID = UtilityService.GetIntID(financialEvent.CashierID);
            // ClerkName keeps the raw CashierID string, while ClerkID holds the integer that
            // GetIntID derives from it.
            ClerkName = financialEvent.CashierID;
            // Joins the end date, written as four-digit year, abbreviated month name and two-digit
            // day separated by hyphens, with the end time in 24-hour hours, minutes and seconds.
            // No culture is passed, so the month name comes from the current culture.
            PollDate = financialEvent.EventEndDate.ToString("yyyy-MMM-dd") + " " + financialEvent.EventEndTime.ToString("HH:mm:ss");
            this.naxmlFinancialEvent = financialEvent;
            EntityId = entityID;
        }

        /// <summary>
        /// Resets the fields that no event supplies to fixed defaults; DateAdded
        /// takes the local time of construction.
        /// </summary>
        public void InitMandatoryField()
        {
            Synced = 0;
            SyncToken = null;
            TransactionVersion = 0;
            PriceLevel = "";
            // Taken once per instance, so the header and every detail row of one event carry the
            // same timestamp.
            DateAdded = System.DateTime.Now;
            SequenceNo = 0;
            ParentId = 0;

            Flag = 0;
            ApplyTax = 0;
            ItemTax = 0;
            // Every row passes this empty value, except pay-in and pay-out rows, which pass their
            // own local customer value.
            CustomerID = "";
        }

        public SalesList GetSalesList()
        {
            // The header is added before the detail rows, so it is always first; an event with no
            // usable details yields a list holding only the header.
            SalesList recordList = new SalesList();
            recordList.AddSalesRecord(GetFinancialEventHeaderRecord());
            recordList.AddRange(GetFinancialEventDetailRecords());
            return recordList;
        }

        private Sales GetFinancialEventHeaderRecord()
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Header);
            string recordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.FinancialEvent);
            string detailRecordType = "FinancialEvent";
            long stockId = 0;
            string itemCode = "";
            // The header carries zero quantity, zero amount, stock id 0 and an empty item code,
            // with FinancialEvent as its detail record type.
            double quantity = 0;
            decimal amount = 0;

            // Sales takes its values by position, so this argument order must match the order used
            // by every detail builder below. Every builder passes the leading 0 and the two
            // trailing zeros unchanged.
            return new Sales(0, recordType, TransactionID, recordSubType, EntityId,
                                RegisterID, PollDate, quantity, amount, ClerkID,
                                ClerkName, CustomerID, Synced, stockId, itemCode, SequenceNo,
                                Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, detailRecordType,
                                POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate, 0, 0);
        }

        private SalesList GetFinancialEventDetailRecords()
        {
            SalesList recordList = new SalesList();

            // Details are visited in their stored order, and each one appends its rows in that
            // order.
            foreach (FinancialEventDetail financialEventDetail in naxmlFinancialEvent.FinancialEventDetail)
            {
                // Cancelled details produce no rows and are not logged.
                if (financialEventDetail.status == FinancialEventDetailStatus.cancel)
                    continue;

                // Item is typed as object, so this chain of type tests chooses the overload, and
                // the first matching test wins.
                object eventElement = financialEventDetail.Item;
                if (eventElement is BatchDetail)
                {
                    recordList.AddRange(GetFinancialEventRecord((BatchDetail)eventElement));
                }
                else if (eventElement is DrawerLoanDetail)
                {
                    recordList.AddRange(GetFinancialEventRecord((DrawerLoanDetail)eventElement));
                }
                else if (eventElement is DriveOffDetail)
                {
                    recordList.AddRange(GetFinancialEventRecord((DriveOffDetail)eventElement));
                }
                else if (eventElement is PayInDetail)
                {
                    recordList.AddRange(GetFinancialEventRecord((PayInDetail)eventElement));
                }
                else if (eventElement is PayOutDetail)
                {
                    recordList.AddRange(GetFinancialEventRecord((PayOutDetail)eventElement));
                }
                else if (eventElement is PriceOverrideDetail)
                {
                    recordList.AddRange(GetFinancialEventRecord((PriceOverrideDetail)eventElement));
                }
                else if (eventElement is SafeDropDetail)
                {
                    recordList.AddRange(GetFinancialEventRecord((SafeDropDetail)eventElement));
                }
                else if (eventElement is SafeLoanDetail)
                {
                    recordList.AddRange(GetFinancialEventRecord((SafeLoanDetail)eventElement));
                }
                else if (eventElement is PumpTestDetail)
                {
                    recordList.AddRange(GetFinancialEventRecord((PumpTestDetail)eventElement));
                }
                else
                {
                    // An unrecognised item type is logged and skipped, so the event still yields
                    // its header and the rows of its other details.
                    MxLogger.LogError(MxLogger.LogCategory.Operation, "Undefined financial Type : {0}", eventElement.GetType().ToString());
                }
            }
            return recordList;
        }

        #region Service And Fuel And Loyalty Records

        /// <summary>
        /// Writes one row: the batch type is the item code, quantity is 1, and the batch amount is
        /// the amount.
        /// </summary>
        private SalesList GetFinancialEventRecord(BatchDetail finalcianEvent)
        {
            SalesList recordList = new SalesList();
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.BatchEvent);
            string detailRecordType = "BatchDetail";
            long stockId = 0;
            string itemCode = finalcianEvent.BatchType;
            double quantity = 1;
            decimal amount = finalcianEvent.BatchAmount.Value;

            recordList.Add(new Sales(0, recordType, TransactionID, recordSubType, EntityId,
                                RegisterID, PollDate, quantity, amount, ClerkID,
                                ClerkName, CustomerID, Synced, stockId, itemCode, SequenceNo,
                                Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, detailRecordType,
                                POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate, 0, 0));
            return recordList;
        }

        private SalesList GetFinancialEventRecord(DrawerLoanDetail finalcianEvent)
        {
            SalesList recordList = new SalesList();
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.DrawerLoan);
            string detailRecordType = "DrawerLoanDetail";
            long stockId = 0;
            // Joins tender code and sub-code with a hyphen, so code 1 and sub-code 2 give the item
            // code "1-2".
            string itemCode = finalcianEvent.TenderInfo.Tender.TenderCode + "-" + finalcianEvent.TenderInfo.Tender.TenderSubCode;
            double quantity = 1;
            decimal amount = finalcianEvent.DetailAmount.Value;

            recordList.Add(new Sales(0, recordType, TransactionID, recordSubType, EntityId,
                                RegisterID, PollDate, quantity, amount, ClerkID,
                                ClerkName, CustomerID, Synced, stockId, itemCode, SequenceNo,
                                Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, detailRecordType,
                                POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate, 0, 0));
            return recordList;
        }

        private SalesList GetFinancialEventRecord(DriveOffDetail finalcianEvent)
        {
            SalesList recordList = new SalesList();
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.DriveOffEvent);
            string detailRecordType = "DriveOffDetail";
            long stockId = 0;
            string itemCode = (finalcianEvent.FuelGradeID);

            // Drive-off rows carry the fuel volume, converted to double, as quantity and the grade
            // sales amount as amount, instead of a fixed quantity of 1.
            double quantity = (double)finalcianEvent.FuelGradeSalesVolume.Value;
            decimal amount = finalcianEvent.FuelGradeSalesAmount.Value;
            // The authorizing cashier id fills the ClerkName position for this row only, while
            // ClerkID still comes from the event's cashier.
            string employeeId = finalcianEvent.AuthorizingCashierID;

            recordList.Add(new Sales(0, recordType, TransactionID, recordSubType, EntityId,
                                RegisterID, PollDate, quantity, amount, ClerkID,
                                employeeId, CustomerID, Synced, stockId, itemCode, SequenceNo,
                                Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, detailRecordType,
                                POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate, 0, 0));
            return recordList;
        }
        #endregion Service And Fuel And Loyalty Records

        #region Financial Records

        private SalesList GetFinancialEventRecord(PayInDetail finalcianEvent)
        {
            SalesList recordList = new SalesList();
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.PayInAmount);
            // The pay-in reason is appended after a colon and is also the default item code.
            string detailRecordType = "PayInDetail:" + finalcianEvent.PayInReason;
            long stockId = 0;
            string itemCode = finalcianEvent.PayInReason;
            string customerID = "";
            // When an account id is present, it replaces the reason as item code, and customerID
            // becomes id and name joined by a hyphen, so id 7 and name Main give "7-Main".
            // Otherwise customerID stays empty.
            if (finalcianEvent.AccountInfo != null && !string.IsNullOrEmpty(finalcianEvent.AccountInfo.AccountID))
            {
                itemCode = finalcianEvent.AccountInfo.AccountID;
                customerID = finalcianEvent.AccountInfo.AccountID + "-" + finalcianEvent.AccountInfo.AccountName;
            }
            double quantity = 1;
            decimal amount = 0;
            // Without tender info, one row is written, using DetailAmount when it is present and 0
            // otherwise.
            if (finalcianEvent.TenderInfo == null)
            {
                if (finalcianEvent.DetailAmount != null)
                    amount = finalcianEvent.DetailAmount.Value;

                recordList.Add(new Sales(0, recordType, TransactionID, recordSubType, EntityId,
                                    RegisterID, PollDate, quantity, amount, ClerkID,
                                    ClerkName, customerID, Synced, stockId, itemCode, SequenceNo,
                                    Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, detailRecordType,
                                    POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate, 0, 0));
            }
            else
            {
                // With tender info, one row is written per tender, each with its own TenderAmount
                // and all other values equal. Tenders of 10 and 5 give two rows, each with
                // quantity 1, and an empty tender array yields no rows at all.
                for (int index = 0; index < finalcianEvent.TenderInfo.Length; index++)
                {
                    amount = finalcianEvent.TenderInfo[index].TenderAmount.Value;
                    recordList.Add(new Sales(0, recordType, TransactionID, recordSubType, EntityId,
                                        RegisterID, PollDate, quantity, amount, ClerkID,
                                        ClerkName, customerID, Synced, stockId, itemCode, SequenceNo,
                                        Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, detailRecordType,
                                        POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate, 0, 0));
                }
            }
            return recordList;
        }

        private SalesList GetFinancialEventRecord(PayOutDetail finalcianEvent)
        {
            SalesList recordList = new SalesList();
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.PayOutAmount);
            // The pay-out reason is appended after a colon, and the account handling below matches
            // the pay-in rows.
            string detailRecordType = "PayOutDetail:" + finalcianEvent.PayOutReason;
            long stockId = 0;
            string itemCode = finalcianEvent.PayOutReason;
            string customerID = "";
            if (finalcianEvent.AccountInfo != null && !string.IsNullOrEmpty(finalcianEvent.AccountInfo.AccountID))
            {
                itemCode = finalcianEvent.AccountInfo.AccountID;
                customerID = finalcianEvent.AccountInfo.AccountID + "-" + finalcianEvent.AccountInfo.AccountName;
            }
            double quantity = 1;
            decimal amount = 0;
            // The same rules as for pay-in, with the branches in the opposite order: one row per
            // tender when tender info exists, otherwise one row from DetailAmount or 0.
            if (finalcianEvent.TenderInfo != null)
            {
                for (int index = 0; index < finalcianEvent.TenderInfo.Length; index++)
                {
                    amount = finalcianEvent.TenderInfo[index].TenderAmount.Value;
                    recordList.Add(new Sales(0, recordType, TransactionID, recordSubType, EntityId,
                                        RegisterID, PollDate, quantity, amount, ClerkID,
                                        ClerkName, customerID, Synced, stockId, itemCode, SequenceNo,
                                        Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, detailRecordType,
                                        POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate, 0, 0));
                }
            }
            else
            {
                if (finalcianEvent.DetailAmount != null)
                    amount = finalcianEvent.DetailAmount.Value;

                recordList.Add(new Sales(0, recordType, TransactionID, recordSubType, EntityId,
                                    RegisterID, PollDate, quantity, amount, ClerkID,
                                    ClerkName, customerID, Synced, stockId, itemCode, SequenceNo,
                                    Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, detailRecordType,
                                    POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate, 0, 0));
            }
            return recordList;
        }

        private SalesList GetFinancialEventRecord(PriceOverrideDetail finalcianEvent)
        {
            SalesList recordList = new SalesList();
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.PriceOverrideEvent);
            string detailRecordType = "PriceOverrideDetail";
            long stockId = 0;
            // The overridden item's id is the item code.
            string itemCode = finalcianEvent.ItemID;
            double quantity = 1;
            decimal amount = finalcianEvent.PriceOverride.PriceOverridePrice.Value;
            // The amount is the override price, while the regular sell price travels in the
            // ItemTax position, so for this row type that column holds a price.
            decimal itemPrice = finalcianEvent.RegularSellPrice.Value;

            recordList.Add(new Sales(0, recordType, TransactionID, recordSubType, EntityId,
                                RegisterID, PollDate, quantity, amount, ClerkID,
                                ClerkName, CustomerID, Synced, stockId, itemCode, SequenceNo,
                                Flag, ApplyTax, itemPrice, PriceLevel, DateAdded, detailRecordType,
                                POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate, 0, 0));
            return recordList;
        }

        private SalesList GetFinancialEventRecord(SafeDropDetail finalcianEvent)
        {
            SalesList recordList = new SalesList();
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.SafeDropEvent);
            string detailRecordType = "SafeDropDetail";
            long stockId = 0;
            // The drop number is the item code, and the drop amount is the amount.
            string itemCode = finalcianEvent.DropNumber;
            double quantity = 1;
            decimal amount = finalcianEvent.DropAmount.Value;

            recordList.Add(new Sales(0, recordType, TransactionID, recordSubType, EntityId,
                                RegisterID, PollDate, quantity, amount, ClerkID,
                                ClerkName, CustomerID, Synced, stockId, itemCode, SequenceNo,
                                Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, detailRecordType,
                                POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate, 0, 0));
            return recordList;
        }

        private SalesList GetFinancialEventRecord(SafeLoanDetail finalcianEvent)
        {
            SalesList recordList = new SalesList();
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.SafeLoanEvent);
            string detailRecordType = "SafeLoanDetail";
            long stockId = 0;
            // The loan reason is the item code, and the loan amount is the amount.
            string itemCode = finalcianEvent.SafeLoanReason;
            double quantity = 1;
            decimal amount = finalcianEvent.LoanAmount.Value;

            recordList.Add(new Sales(0, recordType, TransactionID, recordSubType, EntityId,
                                RegisterID, PollDate, quantity, amount, ClerkID,
                                ClerkName, CustomerID, Synced, stockId, itemCode, SequenceNo,
                                Flag, ApplyTax, ItemTax, PriceLevel, DateAdded, detailRecordType,
                                POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate, 0, 0));
            return recordList;
        }
        #endregion Financial Records

        #region FuelEvent

        private SalesList GetFinancialEventRecord(PumpTestDetail pumpTestEvent)
        {
            SalesList recordList = new SalesList();

            // Pump tests are written as FuelEvent rows rather than Financial ones, with the test
            // reason as the detail record type.
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FuelEvent);
            string recordSubType = EnumUtils<FuelEventRecordSubType>.GetClassName(FuelEventRecordSubType.PumpTestEvent);
            string detailRecordType = pumpTestEvent.PumpTestReason;
            // FuelPositionID fills the stock id and ReturnTankID fills the flag. Both are parsed,
            // so a non-numeric value throws and aborts the conversion of the whole event.
            long stockId = long.Parse(pumpTestEvent.FuelPositionID);
            // Prefixes the grade with FUEL-, so grade 001 gives the item code FUEL-001.
            string itemCode = "FUEL-" + pumpTestEvent.FuelGradeID;
            double quantity = System.Convert.ToDouble(pumpTestEvent.PumpTestVolume.Value);
            decimal amount = pumpTestEvent.PumpTestAmount.Value;
            int flag = int.Parse(pumpTestEvent.ReturnTankID);

            recordList.Add(new Sales(0, recordType, TransactionID, recordSubType, EntityId,
                                RegisterID, PollDate, quantity, amount, ClerkID,
                                ClerkName, CustomerID, Synced, stockId, itemCode, SequenceNo,
                                flag, ApplyTax, ItemTax, PriceLevel, DateAdded, detailRecordType,
                                POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate, 0, 0));
            return recordList;
        }
        #endregion FuelEvent
    }
}
