/*
 * Converts one NAXML point-of-sale event (a sale, refund or void) into a SalesList of flat Sales
 * records. A constructor copies the event's header values into instance fields and keeps the event
 * object. GetSalesList then branches on EventType, adds a transaction header record and passes the
 * event's transaction lines to GetTransactionDetailRecords. That method dispatches each line item
 * by runtime type to an overloaded builder, and every builder stamps the same shared header fields
 * onto its records. OrderSign (-1 only for refunds) is multiplied into amounts, quantities and
 * taxes, and a line status of return negates them again.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Services.LiveLink;
using RENVATEC.Utilities;

namespace Brinofen.POS.NAXML
{
    /// <summary>
    /// One instance handles exactly one event: build it with the constructor matching the event
    /// type, then call GetSalesList. Every builder reads the fields set by the constructor and by
    /// InitMandatoryField, so those must be filled before any record is produced.
    /// </summary>
    public class NAXMLSales
    {
        /// <summary>
        /// Chooses which of the three event fields is populated and which branch GetSalesList
        /// takes. GetTransactionHeaderRecord also passes this value to EnumUtils.GetClassName to
        /// get the header record's reason string.
        /// </summary>
        public enum SaleEventType : short
        {
            [EnumClassName("Sale")]
            Sale = 0,
            [EnumClassName("Refund")]
            Refund = 1,
            [EnumClassName("Void")]
            Void = 2,
        }

        /// <summary>
        /// EntityId is static, so constructing any instance overwrites it for every instance.
        /// The other header fields below belong to each instance.
        /// </summary>
        public static int EntityId { get; set; }
        /// <summary>
        /// TransactionID and POSTransactionID are both parsed from the same event TransactionID, so
        /// the two are always equal.
        /// </summary>
        private long TransactionID { get; set; }
        private long POSTransactionID { get; set; }
        /// <summary>
        /// Parsed with int.Parse, so a non-numeric or out-of-range RegisterID makes the constructor
        /// throw.
        /// </summary>
        private int RegisterID { get; set; }
        private DateTime BusinessDate { get; set; }
        /// <summary>
        /// ClerkID is the numeric form produced by UtilityService.GetIntID; ClerkName keeps the raw
        /// CashierID string.
        /// </summary>
        private int ClerkID { get; set; }
        private string ClerkName { get; set; }
        /// <summary>
        /// The fields from Synced to CustomerID are never read from the event. InitMandatoryField
        /// sets them, and the builders copy them unchanged into every Sales record.
        /// </summary>
        private int Synced { get; set; }
        /// <summary>
        /// Built by the constructors as the event end date formatted yyyy-MMM-dd, a space, then the
        /// end time as 24-hour HH:mm:ss. Because no format provider is passed, the month
        /// abbreviation follows the current culture.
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
        /// <summary>
        /// ApplyTax and ItemTax stay 0 and zero for this instance. They are the tax values given to
        /// every non-item record, while item builders substitute their own ruleFlag and summed tax.
        /// </summary>
        private decimal ItemTax { get; set; }
        private string CustomerID { get; set; }
        /// <summary>
        /// Set by each constructor and read in GetSalesList to decide which of the three event
        /// fields below to dereference.
        /// </summary>
        private SaleEventType EventType { get; set; }

        /// <summary>
        /// Only the field matching EventType is assigned; the other two stay null. This is why
        /// GetSalesList must branch on EventType before touching any of them.
        /// </summary>
        private SaleEvent NAXMLSaleEvent { get; set; }
        private RefundEvent NAXMLRefundEvent { get; set; }
        private VoidEvent NAXMLVoidEvent { get; set; }
        /// <summary>
        /// Sign multiplier applied to every quantity, amount and tax: 1 after InitMandatoryField,
        /// and -1 when set by the refund constructor. For example, a refund line with quantity 2
        /// and amount 3.50 yields -2 and -3.50.
        /// </summary>
        private int OrderSign { get; set; }

        /// <summary>
        /// Builds a converter for a sale event. OrderSign stays at the 1 set by InitMandatoryField.
        /// </summary>
        public NAXMLSales(SaleEvent saleEvent, int entityID)
        {
            // Must run first: it resets the defaults that the lines below and the later builders
            // depend on.
            InitMandatoryField();

            // long.Parse throws on a non-numeric or overflowing TransactionID, so malformed events
            // fail here before any record is built.
            TransactionID = long.Parse(saleEvent.TransactionID);
            POSTransactionID = long.Parse(saleEvent.TransactionID);
            RegisterID = int.Parse(saleEvent.RegisterID);
            BusinessDate = saleEvent.BusinessDate;
            // Keeps both forms of the cashier: the ID converted by GetIntID, and the original text
            // as the clerk name.
            ClerkID = UtilityService.GetIntID(saleEvent.CashierID);
            ClerkName = saleEvent.CashierID;
            PollDate = saleEvent.EventEndDate.ToString("yyyy-MMM-dd") + " " + saleEvent.EventEndTime.ToString("HH:mm:ss");
            EventType = SaleEventType.Sale;

            NAXMLSaleEvent = saleEvent;
            // EntityId is static, so the value passed here is the one every instance reads
            // afterwards.
            EntityId = entityID;
        }

        /// <summary>
        /// Builds a converter for a refund event. Apart from OrderSign, it performs the same header
        /// extraction as the sale constructor.
        /// </summary>
        public NAXMLSales(RefundEvent refundEvent, int entityID)
        {
            InitMandatoryField();

            TransactionID = long.Parse(refundEvent.TransactionID);
            POSTransactionID = long.Parse(refundEvent.TransactionID);
            RegisterID = int.Parse(refundEvent.RegisterID);
            BusinessDate = refundEvent.BusinessDate;
            ClerkID = UtilityService.GetIntID(refundEvent.CashierID);
            ClerkName = refundEvent.CashierID;
            PollDate = refundEvent.EventEndDate.ToString("yyyy-MMM-dd") + " " + refundEvent.EventEndTime.ToString("HH:mm:ss");
            EventType = SaleEventType.Refund;

            NAXMLRefundEvent = refundEvent;
            EntityId = entityID;
            // Assigned after InitMandatoryField so that every header, item, tender and tax record
            // of the refund is negated.
            OrderSign = -1;
        }

        /// <summary>
        /// Builds a converter for a void event. OrderSign stays 1, and GetSalesList reads only the
        /// void event's header, never its lines.
        /// </summary>
        public NAXMLSales(VoidEvent voidEvent, int entityID)
        {
            InitMandatoryField();

            TransactionID = long.Parse(voidEvent.TransactionID);
            POSTransactionID = long.Parse(voidEvent.TransactionID);
            RegisterID = int.Parse(voidEvent.RegisterID);
            BusinessDate = voidEvent.BusinessDate;
            ClerkID = UtilityService.GetIntID(voidEvent.CashierID);
            ClerkName = voidEvent.CashierID;
            PollDate = voidEvent.EventEndDate.ToString("yyyy-MMM-dd") + " " + voidEvent.EventEndTime.ToString("HH:mm:ss");
            EventType = SaleEventType.Void;

            NAXMLVoidEvent = voidEvent;
            EntityId = entityID;
        }

        /// <summary>
        /// Resets the record defaults and OrderSign to 1. Each constructor calls this first,
        /// so the refund constructor must set OrderSign after this call or the -1 is lost.
        /// </summary>
        public void InitMandatoryField()
        {
            //Init Records Pulling Function Sequenced for Sales List migrate.
            Synced = 0;
            SyncToken = null;
            TransactionVersion = 0;
            PriceLevel = "";
            // Captured once per instance, so all records produced from one event share the same
            // DateAdded timestamp.
            DateAdded = System.DateTime.Now;
            SequenceNo = 0;
            ParentId = 0;
            Flag = 0;
            ApplyTax = 0;
            ItemTax = decimal.Zero;
            CustomerID = "";
            OrderSign = 1;
        }
        
        /// <summary>
        /// Returns null when the event is a refund or void in training mode, or when EventType
        /// matches no case. Callers must allow for a null result.
        /// </summary>
        public SalesList GetSalesList()
        {
            //Init
            SalesList salesList = null;
            Sales headerInfo = null;

            //Get Info from Xml Node
            switch (EventType)
            {
                // For a normal sale, the list is the header record followed by the detail records.
                // In training mode it holds a zero-count header plus a TransactionNoSale financial
                // record, and no line items are read.
                case SaleEventType.Sale:
                    salesList = new SalesList();
                    headerInfo = GetTransactionHeaderRecord(NAXMLSaleEvent.TransactionSummary);

                    // Only the value no counts as live; any other TrainingModeFlag value takes the
                    // training branch.
                    if (NAXMLSaleEvent.TrainingModeFlag.value == yesNo.no)
                    {
                        salesList.AddSalesRecord(headerInfo);
                        GetTransactionDetailRecords(NAXMLSaleEvent.TransactionDetailGroup, salesList);
                    }
                    else
                    {
                        // A PollCount of 0 keeps this transaction from counting in totals, where a
                        // normal header counts as 1.
                        headerInfo.PollCount = 0;
                        salesList.AddSalesRecord(headerInfo);

                        // The no-sale record is built from the header, so it carries the same
                        // transaction fields, with its type and subtype replaced.
                        Sales sales = new Sales(headerInfo);
                        sales.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
                        sales.RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TransactionNoSale);
                        salesList.Add(sales);
                    }

                    break;
                // A refund produces a header, a TransactionReturn financial record and then the
                // detail records. Every amount is negated by OrderSign -1 unless a line's own
                // status flips it back.
                case SaleEventType.Refund:
                    if (NAXMLRefundEvent.TrainingModeFlag.value == yesNo.no)
                    {
                        salesList = new SalesList();
                        headerInfo = GetTransactionHeaderRecord(NAXMLRefundEvent.TransactionSummary);
                        salesList.AddSalesRecord(headerInfo);

                        Sales sales = new Sales(headerInfo);
                        sales.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
                        sales.RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TransactionReturn);
                        salesList.Add(sales);

                        GetTransactionDetailRecords(NAXMLRefundEvent.TransactionDetailGroup, salesList);
                    }
                    break;
                // A void produces only a zero-count header and an UndefinedTransactionType record.
                // Its transaction lines are never converted.
                case SaleEventType.Void:
                    if (NAXMLVoidEvent.TrainingModeFlag.value == yesNo.no)
                    {
                        salesList = new SalesList();
                        headerInfo = GetTransactionHeaderRecord(NAXMLVoidEvent.TransactionSummary);
                        headerInfo.PollCount = 0;
                        salesList.AddSalesRecord(headerInfo);

                        Sales sales = new Sales(headerInfo);
                        sales.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
                        sales.RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.UndefinedTransactionType);
                        salesList.Add(sales);
                    }
                    break;
                default:
                    break;
            }

            // Holds the header first, then any financial marker, then the detail records in the
            // order they appear in the event.
            return salesList;
        }

        /// <summary>
        /// Builds the transaction header record from the event's TransactionSummary. The gross
        /// total becomes the poll amount, and the net tax total becomes the tax collected.
        /// </summary>
        private Sales GetTransactionHeaderRecord(TransactionSummary transactionSummary)
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.HeaderRecord);
            string recordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.TransactionHeaderRecord);
            // The event type's class name becomes the record's description/reason argument, so
            // sale, refund and void headers can be told apart.
            string reason = EnumUtils<SaleEventType>.GetClassName(EventType);

            long reasonID = 0;
            string plu = "";
            int posID = 0;
            // A header normally counts as one transaction. GetSalesList lowers this to 0 for
            // training sales and voids.
            double pollCount = 1;
            // For example, a refund with gross total 10.00 and tax 0.80 gets a poll amount of
            // -10.00 and tax collected of -0.80.
            decimal pollAmount = transactionSummary.TransactionTotalGrossAmount.Value * OrderSign;
            decimal taxCollected = transactionSummary.TransactionTotalTaxNetAmount.Value * OrderSign;
            int ruleFlag = 1;

            // posID 0 is passed in the slot that the item builders fill with Flag, and ruleFlag 1
            // in the slot where other records pass ApplyTax.
            Sales headerInfo = new Sales(0, recordType, TransactionID, recordSubType, EntityId, RegisterID,
                 PollDate, pollCount, pollAmount, ClerkID, ClerkName, CustomerID, Synced, reasonID, plu, SequenceNo,
                 posID, ruleFlag, taxCollected, PriceLevel, DateAdded, reason, POSTransactionID, TransactionVersion,
                 SyncToken, ParentId, BusinessDate);
            return headerInfo;
        }

        /// <summary>
        /// Appends one or more records for every line item of every transaction line, directly into
        /// the caller's list. Because the caller's list already holds the header, the pump-test
        /// branch can rewrite it.
        /// </summary>
        private void GetTransactionDetailRecords(TransactionLine[] transactionLines, SalesList salesDetail)
        {
            // Each TransactionLine supplies its own status and Extension to the builders, so those
            // values apply to every item within that line.
            foreach (TransactionLine transactionLine in transactionLines)
            {
                // Lines without Items are skipped silently.
                if (transactionLine.Items != null)
                    foreach (object lines in transactionLine.Items)
                    {
                        // Items are tested in this order and the first matching type wins.
                        // ItemLine, MerchandiseCodeLine and FuelLine can add several records each,
                        // because discounts, promotions and sub-items follow the main record.
                        if (lines is ItemLine)
                            salesDetail.AddRange(GetSalesRecords((ItemLine)lines, transactionLine.status, transactionLine.Extension));
                        else if (lines is MerchandiseCodeLine)
                            salesDetail.AddRange(GetSalesRecords((MerchandiseCodeLine)lines, transactionLine.status, transactionLine.Extension));
                        else if (lines is FuelPrepayLine)
                            salesDetail.Add(GetSalesRecord((FuelPrepayLine)lines, transactionLine.status));
                        else if (lines is FuelLine)
                            salesDetail.AddRange(GetSalesRecords((FuelLine)lines, transactionLine.status, transactionLine.Extension));
                        else if (lines is MoneyOrderLine)
                            salesDetail.Add(GetSalesRecord((MoneyOrderLine)lines, transactionLine.status));
                        else if (lines is DiscountLine)
                            salesDetail.Add(GetSalesRecord((DiscountLine)lines, transactionLine.status));
                        else if (lines is WashCodeLine)//WashCodeLine does not affect sales
                            continue;
                        else if (lines is PromotionReward)
                            continue;
                        else if (lines is PromotionTrigger)
                            continue;
                        ////////////////////
                        //NAXML 3.3 Basic
                        //Message Details
                        //Table 3.1-1
                        //////////////////
                        else if (lines is TransactionTax)
                            salesDetail.Add(GetSalesRecord((TransactionTax)lines));
                        else if (lines is TenderInfo)
                        {
                            // The tender record is built first so that its PLUCode, formed from
                            // TenderCode-TenderSubCode, can be compared with the configured
                            // pump-test code.
                            Sales sales = GetSalesRecord((TenderInfo)lines);

                            #region Pump test tender
                            // An empty or unset pump-test code turns off the whole transformation,
                            // and the tender is simply appended.
                            if (!string.IsNullOrEmpty(NAXMLConfiguration.NAXMLPumpTestTenderCode))
                            {
                                // A matching tender rewrites everything already collected for this
                                // event. The tender itself is never added, and the return below
                                // stops processing of all remaining items and transaction lines.
                                if (sales.PLUCode == NAXMLConfiguration.NAXMLPumpTestTenderCode)//PumpTest tender found - transform every previous sales into PumpTest
                                {
                                    // Walks from the last record to the first so that Remove only
                                    // shifts entries already visited. For example, [header, fuel,
                                    // merchandise, tax] becomes [test header, pump-test fuel
                                    // record].
                                    for (int i = salesDetail.Count; i > 0; i--)
                                    {
                                        Sales recordBack = salesDetail[i - 1];
                                        // Null entries, which some builders return and the caller
                                        // adds anyway, are left in place.
                                        if (recordBack == null)
                                            continue;

                                        // The header is kept but zeroed and retyped as a test
                                        // transaction header, so it adds no count, amount or tax.
                                        if (recordBack.RecordType == EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.HeaderRecord))
                                        {
                                            recordBack.RecordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.TestTransactionHeaderRecord);
                                            recordBack.SubTypeDescription = "TransformSalesToPumpTest";
                                            recordBack.PLUCodeID = 0;
                                            recordBack.PLUCode = "";
                                            recordBack.PollCount = 0;
                                            recordBack.PollAmount = decimal.Zero;
                                            recordBack.ItemTax = decimal.Zero;
                                            recordBack.ApplyTax = 0;
                                        }
                                        else if (recordBack.RecordType == EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ItemRecord) &&
                                            recordBack.RecordSubType == EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.FuelRecord))
                                        {
                                            // Fuel item records are retyped as pump-test fuel
                                            // event records with a zero amount. Their quantity is
                                            // kept.
                                            recordBack.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FuelEventRecord);
                                            recordBack.RecordSubType = EnumUtils<FuelEventRecordSubType>.GetClassName(FuelEventRecordSubType.FuelPumpTestRecord);
                                            recordBack.ApplyTax = 0;
                                            recordBack.PollAmount = decimal.Zero;
                                        }
                                        else
                                            salesDetail.Remove(recordBack);
                                    }

                                    // Leaves the method entirely, not just this loop, so any items
                                    // after the pump-test tender are ignored.
                                    return;
                                }
                            }
                            #endregion

                            // Ordinary tenders are appended in the position where they appear.
                            salesDetail.Add(sales);
                        }
                        else if (lines is CustomerID) //Customer ID does not affect sales, but retrieving data into sales obj for further use
                            salesDetail.Add(GetSalesRecord((CustomerID)lines)); 
                        else
                            MxLogger.LogError(MxLogger.LogCategory.SalesList, "Undefined TransactionLine Type : {0}", transactionLine.GetType().ToString());
                    }
            }
        }

        /// <summary>
        /// Converts an ItemLine into its merchandise record, followed by records for its component
        /// items, discounts and promotions. The extension comes from the enclosing transaction
        /// line.
        /// </summary>
        private SalesList GetSalesRecords(ItemLine itemLine, transactionLineStatus status, ComboItemListExtension[] extension)
        {
            SalesList salesList = new SalesList();
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ItemRecord);
            string recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.MerchandiseRecord);
            string itemDescription = "ItemLine: " + itemLine.Description;
            //merch
            long reasonID = 0;
            string plu = String.Empty;
            // The PLU is the POSCode when present. If that is missing, empty or "0" after trimming
            // (for example " 0 "), the MerchandiseCode is used instead.
            if (itemLine.ItemCode != null && !string.IsNullOrEmpty(itemLine.ItemCode.POSCode))
                plu = itemLine.ItemCode.POSCode;
            if (string.IsNullOrEmpty(plu) || plu.Trim() == "0")
                plu = itemLine.MerchandiseCode;
            // For example, a quantity of 2 on a refund becomes -2 here. If the line status is also
            // return, it is negated again to +2 below.
            double qty = (double)(double)itemLine.SalesQuantity.Value * OrderSign;
            decimal amount = itemLine.SalesAmount.Value * OrderSign;
            // Rounding lines are retyped as TransactionRounding financial records with the sign
            // reversed. For example, 0.02 on a sale is stored as -0.02.
            if (itemLine.ItemTypeCode == "RNDG")
            {
                recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
                recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TransactionRounding);
                itemDescription = "Rounding";
                amount = amount * decimal.MinusOne;
            }
            int ruleFlag = 1;

            // When Radiant tax checking is configured, the extension may set ruleFlag to 0,
            // marking the item non-taxable.
            if (NAXMLConfiguration.NAXMLRadiantCheckTaxItemizerMask)
            {
                ruleFlag = GetRadiantApplyTax(extension);
            }

            //apply tax calc
            //////////////////
            //NAXML 3.3 Basic
            //Appendix E 
            /////////////////
            //Sales quantities (ProductSalesCode) quantity signs. Sales quantities generally affect inventory management - Positive quantities should increment inventory, and negative $quantities should decrement.
            //Positive sales quantities imply sales, which then decrement inventory unless one of the special positive sales quantity codes is indicated.
            //Negative sales quantities imply returns to inventory unless a special negative sales quantity code is indicated.
            decimal taxCollected = decimal.Zero;
            // Item tax is summed only when ruleFlag is 1, so non-taxable items record zero tax
            // even if ItemTax entries are present.
            if (ruleFlag == 1)
            {
                if (itemLine.ItemTax != null)
                {
                    foreach (ItemTax itemTax in itemLine.ItemTax)
                    {
                        taxCollected += itemTax.TaxCollectedAmount.Value;
                    }
                }
            }
            // The sign is applied after summing, so the tax follows the same OrderSign as the
            // amount.
            taxCollected *= OrderSign;

            //Cancelled or voided lines are flagged as a transaction void
            if (status == transactionLineStatus.cancel || status == transactionLineStatus.@void)
            {
                // Cancelled and voided lines keep their signed quantity and amount, but are
                // retyped so they do not count as merchandise sales.
                recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
                recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TransactionVoid);
            }
            else if (status == transactionLineStatus.@return)
            {
                // Return lines reverse quantity, amount and tax together, so a return within a
                // sale produces negative values.
                qty = -qty;
                amount = -amount;
                taxCollected = -taxCollected;
            }
            // ruleFlag and taxCollected occupy the slots where non-item records pass ApplyTax and
            // ItemTax.
            Sales sales = new Sales(0, recordType, TransactionID, recordSubType, EntityId, RegisterID, PollDate,
                qty, amount, ClerkID, ClerkName, CustomerID, Synced, reasonID, plu, SequenceNo, Flag, ruleFlag, taxCollected,
                PriceLevel, DateAdded, itemDescription, POSTransactionID, TransactionVersion, SyncToken, ParentId, BusinessDate);
            salesList.Add(sales);

            //SubItemLine of ItemLine.
            if (itemLine.SubItemLine != null)
            {
                // Each component is converted with the parent's status and extension, so a
                // cancelled parent also retypes its components.
                foreach (SubItemLine subItemLine in itemLine.SubItemLine)
                {
                    // The component builder returns its own list, which holds its discount and
                    // promotion records after the component record.
                    salesList.AddRange(GetSalesRecords(subItemLine.ComponentItem, status, extension));
                }
            }

            //Discount of ItemLine.
            if (itemLine.Discount != null)
            {
                // Each discount and promotion adds one entry per element. An entry may be null
                // when its builder returns nothing.
                foreach (Discount discount in itemLine.Discount)
                {
                    salesList.Add(GetSalesRecord(discount, status));
                }
            }

            //Promotion of ItemLine.
            if (itemLine.Promotion != null)
            {
                foreach (Promotion promotion in itemLine.Promotion)
                {
                    salesList.Add(GetSalesRecord(promotion, status));
                }
            }
            return salesList;
        }

        /// <summary>
        /// Converts a MerchandiseCodeLine the same way as an ItemLine, except that the PLU is
        /// always the MerchandiseCode and there are no sub-items or rounding.
        /// </summary>
        private SalesList GetSalesRecords(MerchandiseCodeLine merchandiseCodeLine, transactionLineStatus status, ComboItemListExtension[] extension)
        {
            SalesList salesList = new SalesList();
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ItemRecord);
            string recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.MerchandiseRecord);
            string itemDescription = "MerchandiseCodeLine";
            // There is no POSCode fallback here; an empty MerchandiseCode is stored as is.
            long reasonID = 0; string plu = merchandiseCodeLine.MerchandiseCode;
            double qty = (double)(double)merchandiseCodeLine.SalesQuantity.Value * OrderSign;
            decimal amount = merchandiseCodeLine.SalesAmount.Value * OrderSign;
            int ruleFlag = 1;

            if (NAXMLConfiguration.NAXMLRadiantCheckTaxItemizerMask)
            {
                ruleFlag = GetRadiantApplyTax(extension);
            }
            //apply tax calc
            //////////////////
            //NAXML 3.3 Basic
            //Appendix E 
            /////////////////
            //Sales quantities (ProductSalesCode) quantity signs. Sales quantities generally affect inventory management - Positive quantities should increment inventory, and negative $quantities should decrement.
            //Positive sales quantities imply sales, which then decrement inventory unless one of the special positive sales quantity codes is indicated.
            //Negative sales quantities imply returns to inventory unless a special negative sales quantity code is indicated.
            decimal taxCollected = decimal.Zero;
            if (ruleFlag == 1)
            {
                if (merchandiseCodeLine.ItemTax != null)
                {
                    foreach (ItemTax itemTax in merchandiseCodeLine.ItemTax)
                    {
                        taxCollected += itemTax.TaxCollectedAmount.Value;
                    }
                }
            }
            taxCollected *= OrderSign;

            //Cancelled or voided lines are flagged as a transaction void

            if (status == transactionLineStatus.cancel || status == transactionLineStatus.@void)
            {
                recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
                recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TransactionVoid);
            }
            else if (status == transactionLineStatus.@return)
            {
                qty = -qty;
                amount = -amount;
                taxCollected = -taxCollected;
            }

            Sales sales = new Sales(0, recordType, TransactionID, recordSubType, EntityId, RegisterID,
                PollDate, qty, amount, ClerkID, ClerkName, CustomerID, Synced, reasonID, plu, SequenceNo,
                Flag, ruleFlag, taxCollected, PriceLevel, DateAdded, itemDescription, POSTransactionID, TransactionVersion, SyncToken,
                ParentId, BusinessDate);
            salesList.Add(sales);

            //Discount of ItemLine.
            if (merchandiseCodeLine.Discount != null)
            {
                foreach (Discount discount in merchandiseCodeLine.Discount)
                {
                    salesList.Add(GetSalesRecord(discount, status));
                }
            }

            //Promotion of ItemLine.
            if (merchandiseCodeLine.Promotion != null)
            {
                foreach (Promotion promotion in merchandiseCodeLine.Promotion)
                {
                    salesList.Add(GetSalesRecord(promotion, status));
                }
            }

            return salesList;
        }

        /// <summary>
        /// Converts a FuelLine into a fuel item record plus its discount and promotion records. The
        /// pump-test transformation later looks for exactly this record type and subtype.
        /// </summary>
        private SalesList GetSalesRecords(FuelLine fuelLine, transactionLineStatus status, ComboItemListExtension[] extension)
        {
            //Init
            SalesList salesList = new SalesList();
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ItemRecord);
            string recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.FuelRecord);
            string itemDescription = "FuelLine: " + fuelLine.Description;
            //merch
            long reasonID = long.Parse(fuelLine.FuelPositionID);
            // The PLU is made unique per grade by a prefix. For example, grade ID 1 becomes
            // FUEL-1.
            string plu = "FUEL-" + fuelLine.FuelGradeID;
            double qty = (double)(double)fuelLine.SalesQuantity.Value * OrderSign;
            decimal amount = fuelLine.SalesAmount.Value * OrderSign;
            int ruleFlag = 1;

            if (NAXMLConfiguration.NAXMLRadiantCheckTaxItemizerMask)
            {
                ruleFlag = GetRadiantApplyTax(extension);
            }
            //apply tax calc
            //////////////////
            //NAXML 3.3 Basic
            //Appendix E 
            /////////////////
            //Sales quantities (ProductSalesCode) quantity signs. Sales quantities generally affect inventory management - Positive quantities should increment inventory, and negative $quantities should decrement.
            //Positive sales quantities imply sales, which then decrement inventory unless one of the special positive sales quantity codes is indicated.
            //Negative sales quantities imply returns to inventory unless a special negative sales quantity code is indicated.
            decimal taxCollected = decimal.Zero;
            if (ruleFlag == 1)
            {
                if (fuelLine.ItemTax != null)
                {
                    foreach (ItemTax itemTax in fuelLine.ItemTax)
                    {
                        taxCollected += itemTax.TaxCollectedAmount.Value;
                    }
                }
            }
            taxCollected *= OrderSign;
            //Cancelled or voided lines are flagged as a transaction void
            if (status == transactionLineStatus.cancel || status == transactionLineStatus.@void)
            {
                recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
                recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TransactionVoid);
            }
            else if (status == transactionLineStatus.@return)
            {
                qty = -qty;
                amount = -amount;
                taxCollected = -taxCollected;
            }
            Sales sales = new Sales(0, recordType, TransactionID, recordSubType, EntityId, RegisterID, PollDate,
                qty, amount, ClerkID, ClerkName, CustomerID, Synced, reasonID, plu, SequenceNo, Flag, ruleFlag,
                taxCollected, PriceLevel, DateAdded, itemDescription, POSTransactionID, TransactionVersion, SyncToken,
                ParentId, BusinessDate);
            salesList.Add(sales);

            //Discount of ItemLine.
            if (fuelLine.Discount != null)
            {
                foreach (Discount discount in fuelLine.Discount)
                {
                    salesList.Add(GetSalesRecord(discount, status));
                }
            }

            //Promotion of ItemLine.
            if (fuelLine.Promotion != null)
            {
                foreach (Promotion promotion in fuelLine.Promotion)
                {
                    salesList.Add(GetSalesRecord(promotion, status));
                }
            }
            return salesList;
        }

        /// <summary>
        /// Builds one prepay record. Prepay lines carry no tax of their own, so the instance
        /// ApplyTax and ItemTax defaults are used.
        /// </summary>
        private Sales GetSalesRecord(FuelPrepayLine fuelPrepayLine, transactionLineStatus status)
        {
            //Init
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ItemRecord);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.FuelPrepay);
            string itemDescription = "FuelPrepayLine:" + fuelPrepayLine.Description;
            //merch
            long reasonID = 0; string plu = fuelPrepayLine.ItemID;
            // The quantity is always one unit in the event's sign, so a refunded prepay has
            // quantity -1.
            double qty = OrderSign; decimal amount = fuelPrepayLine.SalesAmount.Value * OrderSign;
            //Cancelled or voided lines are flagged as a transaction void
            if (status == transactionLineStatus.cancel || status == transactionLineStatus.@void)
            {
                recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
                recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TransactionVoid);
            }
            else if (status == transactionLineStatus.@return)
            {
                qty = -qty;
                amount = -amount;
            }
            // ApplyTax and ItemTax are the instance defaults from InitMandatoryField, not values
            // taken from the line.
            return new Sales(0, recordType, TransactionID, recordSubType, EntityId, RegisterID, PollDate,
                qty, amount, ClerkID, ClerkName, CustomerID, Synced, reasonID, plu, SequenceNo, Flag,
                ApplyTax, ItemTax, PriceLevel, DateAdded, itemDescription, POSTransactionID, TransactionVersion, SyncToken,
                ParentId, BusinessDate);
        }

        /// <summary>
        /// Builds one money order record, with the money order's number, check digit and face
        /// amount recorded in its description.
        /// </summary>
        private Sales GetSalesRecord(MoneyOrderLine moneyOrderLine, transactionLineStatus status)
        {
            //Init
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ItemRecord);
            string recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.MoneyOrderRecord);
            // The face amount appears only in the description text; the recorded amount is the fee
            // collected.
            string itemDescription = String.Format("MoneyOrderNumber:{0},MoneyOrderCheckDigit:{1},MoneyOrderFaceAmount:{2}.",
                moneyOrderLine.MoneyOrderNumber, moneyOrderLine.MoneyOrderCheckDigit, moneyOrderLine.MoneyOrderFaceAmount.Value);
            //merch
            long reasonID = 0; string plu = moneyOrderLine.MoneyOrderTypeIndicator;
            double qty = OrderSign;
            // Only the fee counts as the sale amount. For example, a money order with a 1.00 fee
            // records 1.00, or -1.00 on a refund.
            decimal amount = moneyOrderLine.MoneyOrderFeeCollected.Value * OrderSign;
            //Cancelled or voided lines are flagged as a transaction void
            if (status == transactionLineStatus.cancel || status == transactionLineStatus.@void)
            {
                recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
                recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TransactionVoid);
            }
            else if (status == transactionLineStatus.@return)
            {
                qty = -qty;
                amount = -amount;
            }
            return new Sales(0, recordType, TransactionID, recordSubType, EntityId, RegisterID, PollDate,
                qty, amount, ClerkID, ClerkName, CustomerID, Synced, reasonID, plu, SequenceNo, Flag, ApplyTax,
                ItemTax, PriceLevel, DateAdded, itemDescription, POSTransactionID, TransactionVersion, SyncToken,
                ParentId, BusinessDate);
        }

        /// <summary>
        /// Builds one discount financial record from a standalone DiscountLine, using the discount
        /// reason as the PLU.
        /// </summary>
        private Sales GetSalesRecord(DiscountLine discountLine, transactionLineStatus status)
        {
            //Init
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount);
            string itemDescription = "DiscountLine";
            //merch
            long reasonID = 0; string plu = discountLine.Discount.DiscountReason;
            // The quantity is one unit in the event's sign. The amount is the discount amount,
            // signed by OrderSign and by the line status.
            double qty = OrderSign; decimal amount = discountLine.Discount.DiscountAmount.Value * OrderSign;
            //Cancelled or voided lines are flagged as a transaction void
            if (status == transactionLineStatus.cancel || status == transactionLineStatus.@void)
            {
                recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
                recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TransactionVoid);
            }
            else if (status == transactionLineStatus.@return)
            {
                qty = -qty;
                amount = -amount;
            }
            // A zero discount yields null instead of a record, and the caller adds that null to
            // the list.
            if (amount == decimal.Zero)
            {
                return null;
            }

            return new Sales(0, recordType, TransactionID, recordSubType, EntityId, RegisterID, PollDate,
                qty, amount, ClerkID, ClerkName, CustomerID, Synced, reasonID, plu, SequenceNo, Flag, ApplyTax,
                ItemTax, PriceLevel, DateAdded, itemDescription, POSTransactionID, TransactionVersion, SyncToken,
                ParentId, BusinessDate);
        }

        /// <summary>
        /// Converts one component of an ItemLine into a ComponentItemRecord plus its discount and
        /// promotion records. It uses the parent line's status and extension.
        /// </summary>
        private SalesList GetSalesRecords(ComponentItem componentItem, transactionLineStatus status, ComboItemListExtension[] extension)
        {
            SalesList salesList = new SalesList();
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.ItemRecord);
            string recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.ComponentItemRecord);
            string itemDescription = "ComponentItem: " + componentItem.Description;
            //merch
            long reasonID = 0; string plu = componentItem.MerchandiseCode;
            // A missing or "0" MerchandiseCode leaves plu at that same value.
            if ((string.IsNullOrEmpty(plu) || plu.Trim() == "0"))
                plu = componentItem.MerchandiseCode;
            double qty = (double)(double)componentItem.SalesQuantity.Value * OrderSign;
            decimal amount = componentItem.SalesAmount.Value * OrderSign;
            int ruleFlag = 1;

            if (NAXMLConfiguration.NAXMLRadiantCheckTaxItemizerMask)
            {
                ruleFlag = GetRadiantApplyTax(extension);
            }
            //apply tax calc
            //////////////////
            //NAXML 3.3 Basic
            //Appendix E 
            /////////////////
            //Sales quantities (ProductSalesCode) quantity signs. Sales quantities generally affect inventory management - Positive quantities should increment inventory, and negative $quantities should decrement.
            //Positive sales quantities imply sales, which then decrement inventory unless one of the special positive sales quantity codes is indicated.
            //Negative sales quantities imply returns to inventory unless a special negative sales quantity code is indicated.
            decimal taxCollected = decimal.Zero;
            if (ruleFlag == 1)
            {
                if (componentItem.ItemTax != null)
                {
                    foreach (ItemTax itemTax in componentItem.ItemTax)
                    {
                        taxCollected += itemTax.TaxCollectedAmount.Value;
                    }
                }
            }
            taxCollected *= OrderSign;
            //Cancelled or voided lines are flagged as a transaction void
            if (status == transactionLineStatus.cancel || status == transactionLineStatus.@void)
            {
                recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
                recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TransactionVoid);
            }
            else if (status == transactionLineStatus.@return)
            {
                qty = -qty;
                amount = -amount;
                taxCollected = -taxCollected;
            }
            Sales sales = new Sales(0, recordType, TransactionID, recordSubType, EntityId, RegisterID, PollDate,
                 qty, amount, ClerkID, ClerkName, CustomerID, Synced, reasonID, plu, SequenceNo, Flag, ruleFlag,
                 taxCollected, PriceLevel, DateAdded, itemDescription, POSTransactionID, TransactionVersion, SyncToken,
                 ParentId, BusinessDate);
            salesList.Add(sales);

            // Unlike the other line types, a component has at most one discount and one promotion,
            // so each adds at most one entry.
            if (componentItem.Discount != null)
            {
                salesList.Add(GetSalesRecord(componentItem.Discount, status));
            }

            if (componentItem.Promotion != null)
            {
                //Promotion of ComponentItem.
                salesList.Add(GetSalesRecord(componentItem.Promotion, status));
            }
            return salesList;
        }

        private Sales GetSalesRecord(Discount discount, transactionLineStatus status)
        {
            return null;
        }

        /// <summary>
        /// Builds a promotion financial record, using the promotion reason as the PLU and the
        /// promotion ID as the reason ID.
        /// </summary>
        private Sales GetSalesRecord(Promotion promotion, transactionLineStatus status)
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Promotion);
            string itemDescription = "Promotion";
            //merch
            //safe conversion
            long reasonID = Brinofen.Services.LiveLink.UtilityService.GetLongID(promotion.PromotionID.Value);
            string plu = promotion.PromotionReason;
            double qty = OrderSign;
            // Promotion amounts are stored with the event's sign and are not negated further,
            // unlike rounding.
            decimal amount = (promotion.PromotionAmount.Value) * OrderSign;
            //Cancelled or voided promotions are not recorded
            if (status == transactionLineStatus.cancel || status == transactionLineStatus.@void)
            {
                // Returning null here makes the caller add a null entry; the pump-test loop and
                // any other reader must tolerate it.
                return null;
            }
            else if (status == transactionLineStatus.@return)
            {
                qty = -qty;
                amount = -amount;
            }
            return new Sales(0, recordType, TransactionID, recordSubType, EntityId, RegisterID, PollDate,
                qty, amount, ClerkID, ClerkName, CustomerID, Synced, reasonID, plu, SequenceNo, Flag, ApplyTax,
                ItemTax, PriceLevel, DateAdded, itemDescription, POSTransactionID, TransactionVersion, SyncToken,
                ParentId, BusinessDate);
        }

        /// <summary>
        /// Builds one tax-collected record for a transaction-level tax. It takes no line status, so
        /// it is never retyped or negated by a return.
        /// </summary>
        private Sales GetSalesRecord(TransactionTax transactionTax)
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TaxCollected);
            string itemDescription = "TransactionTax";
            // The tax level ID serves as both the numeric reason ID (through GetLongID) and the
            // PLU text.
            long reasonID = Brinofen.Services.LiveLink.UtilityService.GetLongID(transactionTax.TaxLevelID.Value);
            string plu = transactionTax.TaxLevelID.Value;
            // The quantity is one unit in the event's sign; the amount is the collected tax, which
            // is negative on a refund.
            double qty = OrderSign;
            decimal amount = transactionTax.TaxCollectedAmount.Value * OrderSign;
            return new Sales(0, recordType, TransactionID, recordSubType, EntityId, RegisterID, PollDate,
                qty, amount, ClerkID, ClerkName, CustomerID, Synced, reasonID, plu, SequenceNo, Flag, ApplyTax,
                ItemTax, PriceLevel, DateAdded, itemDescription, POSTransactionID, TransactionVersion, SyncToken,
                ParentId, BusinessDate);

        }
        /// <summary>
        /// Builds one tender record. The PLU is TenderCode-TenderSubCode, which is the value the
        /// pump-test check compares against.
        /// </summary>
        private Sales GetSalesRecord(TenderInfo tenderInfo)
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.FinancialRecord);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Tender);
            string itemDescription = "TenderInfo";
            long reasonID = Brinofen.Services.LiveLink.UtilityService.GetLongID(tenderInfo.Tender.TenderCode);
            // For example, tender code 1 with subcode 2 gives the PLU 1-2.
            string plu = tenderInfo.Tender.TenderCode + "-" + tenderInfo.Tender.TenderSubCode;
            double qty = OrderSign;
            decimal amount = tenderInfo.TenderAmount.Value * OrderSign;
            // A local customer ID is used so the account appears only on this tender record, while
            // every other record keeps the instance CustomerID.
            string customerID = "";
            if (tenderInfo.AccountInfo != null)
            {
                customerID = tenderInfo.AccountInfo.AccountID + "-" + tenderInfo.AccountInfo.AccountName;
                itemDescription = "TenderInfo: " + tenderInfo.AccountInfo.AccountName;
            }

            // Change given back is recorded with the opposite sign. For example, 5.00 change on a
            // sale is stored as -5.00, and on a refund as +5.00.
            if (tenderInfo.ChangeFlag.value == yesNo.yes)
            {
                amount *= decimal.MinusOne;
                itemDescription = "Change";
            }

            // The local customerID is passed in place of the instance field, with the account ID
            // and name joined by a hyphen.
            return new Sales(0, recordType, TransactionID, recordSubType, EntityId, RegisterID, PollDate,
                qty, amount, ClerkID, ClerkName, customerID, Synced, reasonID, plu, SequenceNo, Flag, ApplyTax,
                ItemTax, PriceLevel, DateAdded, itemDescription, POSTransactionID, TransactionVersion, SyncToken,
                ParentId, BusinessDate);
        }

        private Sales GetSalesRecord(CustomerID customerID)
        {
            return null;
        }

        /// <summary>
        /// Extract Radiant Specific Data from extension node
        /// </summary>
        private int GetRadiantApplyTax(ComboItemListExtension[] extension)
        {
            // Defaults to taxable. The value is changed only when a Radiant TaxItemizerMask
            // matches one of the two configured flag values.
            int ruleFlag = 1;
            //check extension for any non-tax,taxable flag
            if (extension != null &&
                extension[0] != null &&
                extension[0].Any != null)
            {
                //Iterate through any node for radiant extensions
                foreach (XmlElement xml in extension[0].Any)
                {
                    // Only the first extension entry is examined, and only its elements named
                    // radiant:ItemLine. A later matching element overrides the result of an
                    // earlier one.
                    if (xml.Name == "radiant:ItemLine")
                    {
                        //check if item tax should be flagged for non-taxable or taxable
                        try
                        {
                            // The inner XML is wrapped in a single ItemLine root so that a
                            // fragment with several child elements still loads as one document.
                            XmlDocument taxDoc = new XmlDocument();
                            taxDoc.LoadXml("<ItemLine>" + xml.InnerXml + "</ItemLine>");
                            // Only the first TaxItemizerMask found is used, and only if it has a
                            // child node holding the mask text.
                            XmlNodeList nodeList = taxDoc.GetElementsByTagName("TaxItemizerMask");

                            if (nodeList != null && nodeList.Count > 0 && nodeList.Item(0).FirstChild != null)
                            {
                                // A mask equal to neither configured value leaves ruleFlag
                                // unchanged, so the item stays taxable unless an earlier element
                                // set it to 0.
                                if (nodeList.Item(0).FirstChild.Value == NAXMLConfiguration.NAXMLRadiantNonTaxaxbleItemFlag)
                                {
                                    ruleFlag = 0;
                                }
                                else if (nodeList.Item(0).FirstChild.Value == NAXMLConfiguration.NAXMLRadiantTaxaxbleItemFlag)
                                {
                                    ruleFlag = 1;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // A parse failure is logged and swallowed, so the item keeps the
                            // ruleFlag it had before this element.
                            MxLogger.LogError(MxLogger.LogCategory.SalesList, "Exception occurred while getting radiant TaxItemizerMask. Exception: {0}", ex.ToString());
                        }
                    }
                }
            }
            // 1 makes the item builders sum the line's ItemTax; 0 makes them record zero tax, and
            // this value is also stored as the record's apply-tax flag.
            return ruleFlag;
        }
    }
}
