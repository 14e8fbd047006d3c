/*
 * Converts one parsed POS order into a flat list of Sales rows: first a main row, then rows for
 * items, tenders, taxes, reductions, refunds, non-products, characteristics, promotions, coupons
 * and, for sales, timings. ToSalesMain is the entry point, and most helpers take the running
 * sequence number by ref and pre-increment it, so numbers follow the order in which rows are
 * appended. ProcessMenuItems collects voids, promos and discounts while it walks the items, and
 * writes their rows only after every item row. The nonProductList field is reset at the start of
 * each ToSalesMain call and filled during item processing, so the item step must run before the
 * non-product step reads it.
 */
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common;
using Brinofen.POS.NewPOSTLD.Services;
using Brinofen.POS.NewPOSTLD.Services.Interface;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml.Serialization;
using static System.String;

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    /// <summary>
    /// Holds the context of one register and clerk (entity, business day, register, clerk, service
    /// type, mappings, poll date and the custom-info names to keep). It is fixed at construction,
    /// so one instance can convert several orders that share that context.
    /// </summary>
    public class TldOrder
    {
        private int _entityId;
        private DateTime _businessday;
        private int _registerId;
        private int _clerkId;
        private string _clerkName;
        /// <summary>
        /// Cast to int and written into the main row, the PODServiceType row and the sales-item
        /// control rows.
        /// </summary>
        private SalesServiceType _salesServiceType;
        /// <summary>
        /// Maps a trimmed item code to a per-unit amount string; CheckAndAddItemWithNonProduct
        /// parses the value with Convert.ToDecimal, so values must be numeric.
        /// </summary>
        private Dictionary<string, string> _nonProductMappings;
        /// <summary>
        /// Rebuilt at the start of each ToSalesMain call, before the duplicate check, and filled by
        /// CheckAndAddItemWithNonProduct while items are processed.
        /// </summary>
        private List<TldNonProduct> nonProductList;
        /// <summary>
        /// Only its first 14 characters are read, as the order start stamp passed to TldCheck, so
        /// it must be at least 14 characters long.
        /// </summary>
        private string _pollDate;
        /// <summary>
        /// Names of order custom infos that are copied into characteristic rows; an empty array
        /// turns that step off entirely.
        /// </summary>
        private string[] _listOfCustomInfos;
        /// <summary>
        /// Used here only to ask whether the transaction is already stored, so that a repeated
        /// order yields no rows.
        /// </summary>
        private readonly ISalesMainService _salesMainService = new SalesMainService();
        /// <summary>
        /// Forwarded to TldCheck and TldRefund and not read anywhere else in this class.
        /// </summary>
        private bool _isPreviousDayTransaction;

        /// <summary>
        /// Stores the arguments without checking them. A null mapping dictionary makes the later
        /// TryGetValue call throw, and a null listOfCustomInfos makes the Any() call in ToSalesMain
        /// throw.
        /// </summary>
        public TldOrder(int entityId, DateTime businessDay, int registerId, int clerkId, string clerkName, SalesServiceType serviceType, Dictionary<string,string> nonProductMappings, string pollDate, string[] listOfCustomInfos, bool isPreviousDayTransaction)
        {
            _entityId = entityId;
            _businessday = businessDay;
            _registerId = registerId;
            _clerkId = clerkId;
            _clerkName = clerkName;
            _salesServiceType = serviceType;
            _nonProductMappings = nonProductMappings;
            _pollDate = pollDate;
            _listOfCustomInfos = listOfCustomInfos;
            _isPreviousDayTransaction = isPreviousDayTransaction;
        }

        /// <summary>
        /// Builds every Sales row for one order and returns them in write order. It returns an
        /// empty list when CheckTransactionExists reports the same entity, day, register, order id
        /// and transaction type. It throws on a malformed order key. podServiceType is copied into
        /// the main row and the PODServiceType row.
        /// </summary>
        public List<Sales> ToSalesMain(Order order, OrderType orderType, string podServiceType)
        {
            var orderSalesMain = new List<Sales>();
            nonProductList = new List<TldNonProduct>();
            // The key must hold at least two ':'-separated parts, and the second must parse as a
            // long. For example, "A:42" gives order id 42, "A:42:X" also gives 42, and "A" or "A:"
            // throws.
            var orderKey = order.key.Split(':');
            if(orderKey.Count() < 2 ||  string.IsNullOrEmpty(orderKey[1]))
                throw new Exception("Invalid Order Key : key is empty or invalid"); 
            long orderNumber;
            int sequenceNo = 0;
            long orderId;
            int amountSign = 1;
            int transactionCount = 1;
            var timeStampOrderStart = string.Empty;
            // The parsed id is used both as orderId and as orderNumber. A key part such as "12a"
            // or a value beyond the long range throws here.
            if (!long.TryParse(orderKey[1], out orderId))
                throw new Exception("Invalid Order Key : key is not a number");
            else
            {
                orderNumber = orderId;
                // Substring(0, 14) throws ArgumentOutOfRangeException when _pollDate is shorter
                // than 14 characters.
                timeStampOrderStart = _pollDate.Substring(0, 14);
            }

            int transactionType;
            // Reversal types flip the sign of amounts and set the transaction count to 0, so a
            // refund, overring or voided order lowers totals without counting as an extra
            // transaction.
            if (orderType == OrderType.Overring || orderType == OrderType.Refund || orderType == OrderType.VoidedOrder)
            {
                amountSign = -1;
                transactionCount = 0;
            }

            // Refund gives 2 and Overring gives 1. VoidedOrder and Sale both give 0, so in the
            // duplicate check a voided order shares the code of a sale while its amountSign stays
            // -1.
            switch (orderType)
            {
                case OrderType.Refund:
                    transactionType = 2;
                    break;
                case OrderType.Overring:
                    transactionType = 1;
                    break;
                default:
                    transactionType = 0;
                    break;
            }

            //check if order already exists
            if (_salesMainService.CheckTransactionExists(_entityId, _businessday, _registerId, orderId, transactionType))
                return orderSalesMain;


            // Every row below takes its ids, poll date, business day and version from this one
            // TldCheck, which ties all the rows to a single transaction.
            var tldCheck = new TldCheck(_entityId, _businessday, _registerId, _clerkId, _clerkName, orderId, orderNumber,
                timeStampOrderStart, transactionType, amountSign, _isPreviousDayTransaction, orderType);

            // Stays empty unless the customer-data setting is on and the order carries a non-empty
            // customer id.
            string customerId = string.Empty;

            if (NewPOSTLDConfiguration.NewPOSTLDGetCustomerData)
            {
                if (order.Customer != null && !IsNullOrEmpty(order.Customer.id))
                    customerId = order.Customer.id;
            }

            // The main row uses sequence 0, which is why sequenceNo is only pre-incremented
            // afterwards. For a refund whose totalAmount is 12.50 it writes -12.50 with
            // transaction count 0; for a sale it writes 12.50 with count 1.
            orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Main),
                tldCheck.TransactionId, nameof(Sales), tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate,
                transactionCount, order.totalAmount * amountSign, _clerkId, _clerkName, customerId, 0, 0,
                podServiceType, sequenceNo, (int)_salesServiceType, 0, 0, string.Empty, DateTime.Now, orderType.ToString(),
                tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

            // Add Order items (Sales items for SA)
            if (order.Item != null)
            {
                // Tenders and promotions are passed along so item discounts can be spread over
                // tenders and promotion names can be looked up. This call also fills
                // nonProductList.
                orderSalesMain.AddRange(ProcessMenuItems(order.Item, order.Tenders, order.Promotions, tldCheck, ref sequenceNo));
            }
                 
            // Add tenders
            if(order.Tenders != null )
            {
                // Tenders of kinds 1, 2, 3 and 8 are left out here, because GetDiscountTenders
                // sends exactly those kinds to discount allocation.
                orderSalesMain.AddRange(ProcessTenders(order.Tenders, tldCheck, ref sequenceNo));
            }
            // Add taxes 
            if (order.TaxChain != null)
            {
                // Each tax chain gets the next sequence number before its rows are built.
                orderSalesMain.AddRange(ProcessTaxChains(order.TaxChain, tldCheck, ref sequenceNo));
            }
            // Add reductions 
            if (order.Reduction != null)
            {
                // Each reduction gets the next sequence number before its rows are built.
                orderSalesMain.AddRange(ProcessReductions(order.Reduction, tldCheck, ref sequenceNo));
            }
            
            // Add refund information if any
            if (orderType == OrderType.Overring || orderType == OrderType.Refund || orderType == OrderType.VoidedOrder)
            {
                // Refund rows do not take sequenceNo, so they do not advance the running number.
                var tldRefund = new TldRefund();
                orderSalesMain.AddRange(tldRefund.ToSalesMain(tldCheck, order, orderType.ToString(), _isPreviousDayTransaction));
            }
            
            
            //Add Non product items, if any
            if (nonProductList.Any())
            {
                // Must stay after the ProcessMenuItems call, because nonProductList is empty until
                // item processing adds entries.
                foreach (TldNonProduct tldNonProduct in nonProductList)
                {
                    orderSalesMain.AddRange(tldNonProduct.ToSalesMain(tldCheck, ref sequenceNo));
                }
            }


            // Add Order characteristics (POD Service type)
            orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                tldCheck.TransactionId, orderType == OrderType.VoidedOrder ? nameof(OrderType.VoidedOrder) + "PODServiceType" : "PODServiceType", tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, order.totalAmount * amountSign, _clerkId, _clerkName, string.Empty, 0, 0,
                podServiceType, ++sequenceNo, (int)_salesServiceType, 0, 0, string.Empty, DateTime.Now, string.Empty,
                tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

            // Add Order misc data 
            var loyaltyNumber = order.CustomInfos.SingleOrDefault(x => x.Name == "LoyaltyNumber");
            // The trimmed loyalty value goes in the position where the POD service type is passed
            // on other rows. SingleOrDefault throws if more than one custom info has this name.
            if (loyaltyNumber != null)
            {
                orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                    tldCheck.TransactionId, "LoyaltyNumber", tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, 0, _clerkId, _clerkName, string.Empty, 0, 0,
                    loyaltyNumber.Value.Trim(), ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                    tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));
            }

            
            //Add "OfficialReceiptNumber" (v.6.10.558)
            var orNumber = order.CustomInfos.SingleOrDefault(x => x.Name == "OfficialReceiptNumber");
            // The trimmed value is parsed as an int for the count position, and a value that does
            // not parse gives 0 because TryParse sets its out argument to 0. SingleOrDefault
            // throws on duplicate names.
            if (orNumber != null)
            {
                orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                    tldCheck.TransactionId, "OfficialReceiptNumber", tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate,
                    int.TryParse(orNumber.Value.Trim(),out int orNumberValue)? orNumberValue: orNumberValue, 0, _clerkId, _clerkName, string.Empty, 0, 0,
                    "OfficialReceiptNumber", ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                    tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));
            }

            
            // Only custom infos whose names appear in _listOfCustomInfos become rows. For a voided
            // order the row type gets the VoidedOrder prefix, giving "VoidedOrderCustomInfos".
            if (_listOfCustomInfos.Any())
            {
                string characteristicType = "CustomInfos";
                if (orderType == OrderType.VoidedOrder)
                    characteristicType = nameof(OrderType.VoidedOrder) + characteristicType;

                // Walks the order's own custom infos in their order, so rows keep the order of the
                // source data, not the order of the configured list.
                foreach (var customInfo in order.CustomInfos)
                {
                    if (_listOfCustomInfos.Contains(customInfo.Name))
                    {
                        string additionalData1 = customInfo.Name;
                        string additionalData2 = string.Empty;
                        string additionalData3 = customInfo.Value;

                        // Long values are split at the configured limit. For example, with a limit
                        // of 10 and a 25-character value, the first 10 characters go to
                        // additionalData3 and the other 15 go to additionalData2. A value no
                        // longer than the limit stays whole in additionalData3.
                        int customInfosSplitLimit = NewPOSTLDConfiguration.NewPOSTLDOtherInfoCharactersToSplit;
                        if (customInfo.Value.Length > customInfosSplitLimit)
                        {
                            additionalData3 = customInfo.Value.Substring(0, customInfosSplitLimit);
                            additionalData2 = customInfo.Value.Substring(customInfosSplitLimit);
                        }

                        // Both checks below apply only when this setting is on. With it off,
                        // eInvNumber and rjInvNumber go through the generic path at the end of the
                        // loop.
                        if (NewPOSTLDConfiguration.NewPOSTLDProcessTaiwanGUI)
                        {
                            //Check if Taiwan country UC, if e-invoice or RJ not issued, then do not send the empty record
                            if (customInfo.Name == "eInvNumber" && (customInfo.Value == "null-null" || customInfo.Value == ""))
                            {
                                // Skips the row entirely, including the generic emission below,
                                // for the two placeholder values "null-null" and "".
                                continue;
                            }

                            //Handle RJ number, if PageCount was 3, then the generated RJ:numbers should be RJ:no+0, RJ:no+1 & RJ:no+2
                            if (customInfo.Name == "rjInvNumber")
                            {
                                // FirstOrDefault takes the first page-count entry, so a duplicate
                                // name does not throw here, unlike the SingleOrDefault lookups
                                // above.
                                OrderCustomInfo rjInvoiceCount = order.CustomInfos.FirstOrDefault(x => x.Name == "RJPrinter_Pages");
                                if (rjInvoiceCount != null)
                                {
                                    int pageCount = 1;
                                    // If the value does not parse, TryParse sets pageCount to 0,
                                    // which skips the expansion and lets the number fall through
                                    // to the generic single row.
                                    int.TryParse(rjInvoiceCount.Value, out pageCount);
                                    if (pageCount > 0)
                                    {

                                        // Reads eight digits after a two-character prefix,
                                        // skipping one more character when the value contains '-'.
                                        // For example, "AB-12345678" gives 12345678 and
                                        // "AB12345678" gives 12345678. A value that is too short
                                        // throws ArgumentOutOfRangeException, and non-digits throw
                                        // FormatException.
                                        long baseValue = long.Parse(customInfo.Value.Split('-').Length > 1 ? customInfo.Value.Substring(3, 8) : customInfo.Value.Substring(2, 8));

                                        for (int index = 0; index < pageCount; index++)
                                        {
                                            // Rebuilds the value from the two-character prefix
                                            // plus the incremented number padded to eight digits,
                                            // without any '-'. With prefix "AB", base 12345678 and
                                            // 3 pages, the rows hold AB12345678, AB12345679 and
                                            // AB12345680. A base of 42 would print as 00000042.
                                            string updatedValue = customInfo.Value.Substring(0, 2) + (baseValue + index).ToString("00000000.##");
                                            // Each page row stores updatedValue in both
                                            // additional-data positions and uses amountSign as its
                                            // count, so pages of a reversal count as -1 each.
                                            orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                                                tldCheck.TransactionId, characteristicType, tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, amountSign, 0, _clerkId, _clerkName, string.Empty, 0, 0,
                                                additionalData1, ++sequenceNo, 0, 0, 0, updatedValue, DateTime.Now, updatedValue,
                                                tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));
                                        }

                                        // Skips the generic emission so the original number is not
                                        // written a second time next to its expanded pages.
                                        continue;
                                    }
                                }
                            }
                        }
                        
                        // Empty values produce no row. isTableServiceOrder is dropped only when
                        // its value is exactly "false" (case-sensitive); any other value is kept.
                        if (!IsNullOrEmpty(customInfo.Value))
                        {
                            if (customInfo.Name != "isTableServiceOrder" || (customInfo.Name == "isTableServiceOrder" && customInfo.Value != "false"))
                            {
                                // Uses amountSign as the count, so a reversal writes -1.
                                // additionalData2 carries any overflow past the split limit and
                                // additionalData3 carries the head.
                                orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                                    tldCheck.TransactionId, characteristicType, tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, amountSign, 0, _clerkId, _clerkName, string.Empty, 0, 0,
                                    additionalData1, ++sequenceNo, 0, 0, 0, additionalData2, DateTime.Now, additionalData3,
                                    tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));
                            }
                        }
                            
                        
                    }
                }
            }

            // Only Ev_SaleCustomInfo events produce rows; other event types are passed over.
            if (order.EventsDetail != null)
            {
                foreach (var sEvent in order.EventsDetail)
                {
                    var saleEventType = sEvent.Type;

                    // Process Event Sale Custom Info (overtax)
                    if (saleEventType == SaleEventType.Ev_SaleCustomInfo)
                    {
                        // The 'as' cast gives null when the event payload is some other type, and
                        // the null check then skips it.
                        var eItem = sEvent.Item as SaleEventEv_SaleCustomInfo;
                        if (eItem != null && eItem.Info != null)
                        {
                            double additionalData3;
                            // A value that does not parse leaves 0 in the count position, while
                            // the raw text is still kept and the info code becomes the row type.
                            double.TryParse(eItem.Info.value, out additionalData3);
                            orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                                tldCheck.TransactionId, eItem.Info.code, tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, additionalData3, 0, _clerkId, _clerkName, string.Empty, 0, 0,
                                eItem.Info.value, ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                                tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));
                        }
                    }
                }
            }


            // Written only when the taxable total is non-zero; its count is fixed at 1 and the
            // amount is not multiplied by amountSign.
            if (order.totalTaxableAmount != 0M)
            {
                    orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                    tldCheck.TransactionId, "TotalTaxableAmount", tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, order.totalTaxableAmount, _clerkId, _clerkName, string.Empty, 0, 0,
                    "TotalTaxableAmount", ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                    tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));
            }

            // Each BIR discount writes eleven rows, one per amount field. Each row is named from
            // DiscountType, ':' and the field name, so type "X" gives "X:fBaseAmount" and so on.
            // After the loop, one BIRDiscountInject marker row is added per order, not per
            // discount.
            if (order.BirDiscounts != null && order.BirDiscounts.Length > 0)
            {
                foreach (var discount in order.BirDiscounts)
                {
                    // nameof yields just the member name, such as "fBaseAmount", so the row type
                    // does not change with the discount's values.
                    orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                        tldCheck.TransactionId, discount.DiscountType + ":" + nameof(discount.fBaseAmount), tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, discount.fBaseAmount, _clerkId, _clerkName, string.Empty, 0, 0,
                        discount.DiscountType + ":" + nameof(discount.fBaseAmount), ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

                    orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                        tldCheck.TransactionId, discount.DiscountType + ":" + nameof(discount.fExemptAmount), tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, discount.fExemptAmount, _clerkId, _clerkName, string.Empty, 0, 0,
                        discount.DiscountType + ":" + nameof(discount.fExemptAmount), ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

                    orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                        tldCheck.TransactionId, discount.DiscountType + ":" + nameof(discount.fDiscountAmount), tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, discount.fDiscountAmount, _clerkId, _clerkName, string.Empty, 0, 0,
                        discount.DiscountType + ":" + nameof(discount.fDiscountAmount), ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

                    orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                        tldCheck.TransactionId, discount.DiscountType + ":" + nameof(discount.fTaxExemptNetBaseAmount), tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, discount.fTaxExemptNetBaseAmount, _clerkId, _clerkName, string.Empty, 0, 0,
                        discount.DiscountType + ":" + nameof(discount.fTaxExemptNetBaseAmount), ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

                    orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                        tldCheck.TransactionId, discount.DiscountType + ":" + nameof(discount.dBaseAmount), tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, discount.dBaseAmount, _clerkId, _clerkName, string.Empty, 0, 0,
                        discount.DiscountType + ":" + nameof(discount.dBaseAmount), ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

                    orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                        tldCheck.TransactionId, discount.DiscountType + ":" + nameof(discount.dDiscountAmount), tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, discount.dDiscountAmount, _clerkId, _clerkName, string.Empty, 0, 0,
                        discount.DiscountType + ":" + nameof(discount.dDiscountAmount), ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

                    orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                        tldCheck.TransactionId, discount.DiscountType + ":" + nameof(discount.dTaxAmount), tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, discount.dTaxAmount, _clerkId, _clerkName, string.Empty, 0, 0,
                        discount.DiscountType + ":" + nameof(discount.dTaxAmount), ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

                    orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                        tldCheck.TransactionId, discount.DiscountType + ":" + nameof(discount.dTaxNetBaseAmount), tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, discount.dTaxNetBaseAmount, _clerkId, _clerkName, string.Empty, 0, 0,
                        discount.DiscountType + ":" + nameof(discount.dTaxNetBaseAmount), ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

                    orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                        tldCheck.TransactionId, discount.DiscountType + ":" + nameof(discount.eBaseAmount), tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, discount.eBaseAmount, _clerkId, _clerkName, string.Empty, 0, 0,
                        discount.DiscountType + ":" + nameof(discount.eBaseAmount), ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

                    orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                        tldCheck.TransactionId, discount.DiscountType + ":" + nameof(discount.eExemptAmount), tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, discount.eExemptAmount, _clerkId, _clerkName, string.Empty, 0, 0,
                        discount.DiscountType + ":" + nameof(discount.eExemptAmount), ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));


                    // The last of the eleven rows for this discount; the marker row after the loop
                    // follows all of them.
                    orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                        tldCheck.TransactionId, discount.DiscountType + ":" + nameof(discount.eTaxExemptNetBaseAmount), tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, discount.eTaxExemptNetBaseAmount, _clerkId, _clerkName, string.Empty, 0, 0,
                        discount.DiscountType + ":" + nameof(discount.eTaxExemptNetBaseAmount), ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));
                }
                //Add characterstic, if BIR Discount was found
                orderSalesMain.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                    tldCheck.TransactionId, "BIRDiscountInject", tldCheck.EntityId, tldCheck.RegisterId, tldCheck.PollDate, 1, 0, _clerkId, _clerkName, string.Empty, 0, 0,
                    "", ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, string.Empty,
                    tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));
            }

            // Promotion rows are written only when the promotions setting is on, and they are
            // separate from the item-level promo rows built in ProcessMenuItems.
            if (NewPOSTLDConfiguration.NewPOSTLDGetPromotionsData)
            {
                // Add Promotions
                if (order.Promotions != null && order.Promotions.Length > 0)
                {
                    foreach (var orderPromotion in order.Promotions)
                    {

                        // Packs the offer id and exclusive flag into one string, for example
                        // "offerId:7;exclusive:True" for a bool true.
                        var additionalData3 = $"offerId:{orderPromotion.offerId};exclusive:{orderPromotion.exclusive}";
                        double parsedPromoCounter = 1;
                        // If promotionCounter does not parse, TryParse overwrites the initial 1
                        // with 0, so the row count becomes 0 rather than 1.
                        double.TryParse(orderPromotion.promotionCounter, out parsedPromoCounter);
                        // The promotion id goes in the position other rows use for the POD service
                        // type, and the promotion name goes in the last additional-data position.
                        orderSalesMain.Add(new Sales(long.MinValue,
                            Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                            tldCheck.TransactionId, "PromotionInfo", tldCheck.EntityId, tldCheck.RegisterId,
                            tldCheck.PollDate, parsedPromoCounter, orderPromotion.discountAmount, _clerkId, _clerkName,
                            string.Empty,
                            0, 0, orderPromotion.promotionId, ++sequenceNo, 0, 0, 0, additionalData3, DateTime.Now,
                            orderPromotion.promotionName,
                            tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue,
                            tldCheck.BusinessDay));
                    }
                }
            }

            //Add Coupons
            if (NewPOSTLDConfiguration.NewPOSTLDGetCouponsData && order.Coupons != null && order.Coupons.Length > 0)
            {
                // One CouponInfo row per coupon, holding the coupon code and its promotion id;
                // written only when the coupons setting is on.
                foreach (var orderCoupons in order.Coupons)
                {
                    orderSalesMain.Add(new Sales(long.MinValue,
                        Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics),
                        tldCheck.TransactionId, "CouponInfo", tldCheck.EntityId, tldCheck.RegisterId,
                        tldCheck.PollDate, 1, 0, _clerkId, _clerkName, string.Empty,
                        0, 0, orderCoupons.code, ++sequenceNo, 0, 0, 0, String.Empty, DateTime.Now,
                        orderCoupons.promotionId,
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue,
                        tldCheck.BusinessDay));
                }
            }

            //Add Sales timing for Sales orders only (e.g. exclude Refund / Overring orders)
            if (orderType == OrderType.Sale)
            {
                // Runs last so the timing rows take the highest sequence numbers; it is skipped
                // for every type other than Sale.
                orderSalesMain.AddRange(ProcessSOS(order, tldCheck, ref sequenceNo));
            }
            // Rows come back in the order they were appended, which matches the rising sequence
            // numbers except for rows that carry fixed numbers such as 0.
            return orderSalesMain;
        }

        /// <summary>
        /// Splits one item discount into TldDiscount entries tied to tenders. The Tender objects in
        /// the shared list are changed through DiscoundUsedAmount, so later calls in the same
        /// ProcessMenuItems run see less room on each tender. When discount tenders exist, their
        /// kind and description replace the promotion-derived ones; promotion values survive only
        /// when the list is empty.
        /// </summary>
        private List<TldDiscount> GetItemDiscounts(int discountQty, decimal discountAmount,
                    decimal discountTax, long parentId, ItemPromotionApplied[] promoApplied,
                    PromotionsPromotion[] orderPromotions, ref List<Tender> discountTenders)
        {
            List<TldDiscount> itemDiscounts = new List<TldDiscount>();
            long tenderKind = 0;
            string tenderDescription = NewPOSTLDConfiguration.NewPOSTLDDefaultItemDiscountName;
            // Default marker used when no promotion is applied; the promotion branch replaces it
            // with the promotion name, or empty when no matching order promotion is found.
            string additionalData3 = Sales.GetRecordType<FinancialRecordSubType>(FinancialRecordSubType.ItemPriceDiscount);
            string discountDetails = Empty;

            if (promoApplied != null && promoApplied.Length > 0)
            {
                // Only the first applied promotion is looked at; any others on the item are
                // ignored here.
                var promotion = promoApplied.FirstOrDefault();
                var orderPromotion = orderPromotions.Where(x => x.promotionId == promotion.promotionId).FirstOrDefault();
                // Convert.ToInt64 throws when the promotion id is not numeric.
                tenderKind = Convert.ToInt64(promotion.promotionId);
                // Falls back to the configured default name when the default-name setting is on,
                // when no order promotion matches, or when its name is empty.
                tenderDescription = NewPOSTLDConfiguration.NewPOSTLDUseDefaultDiscountName ||
                                    orderPromotion == null || IsNullOrEmpty(orderPromotion.promotionName)
                    ? NewPOSTLDConfiguration.NewPOSTLDDefaultItemDiscountName
                    : orderPromotion.promotionName;
                additionalData3 = orderPromotion != null ? orderPromotion.promotionName : string.Empty;
                // For example, promotion 5 with discount 1.00, offer 9 and a non-exclusive match
                // gives "promo:5;disc:1.00;offer:9;excl:0".
                discountDetails = $"promo:{promotion.promotionId};disc:{promotion.discountAmount};offer:{promotion.offerId};excl:{(orderPromotion != null && orderPromotion.exclusive ? 1 : 0)}";
            }

            // Proration needs the setting on and at least two discount tenders; with zero or one
            // tender the else branch assigns the whole discount at once.
            if (NewPOSTLDConfiguration.NewPOSTLDProrateTenderDiscount && discountTenders.Count > 1)
            {
                //Prorate the Discounts at neighbouring order tenders based on the configuration
                if (NewPOSTLDConfiguration.NewPOSTLDTenderDiscountProrateMethod == 1)
                {
                    //Tier logic
                    for (int index = 0; index < discountTenders.Count; index++)
                    {
                        // Fills tenders in list order. For example, a discount of 10 with tax 1
                        // over tender A (6 free) and tender B (20 free) gives 6 with tax 0.60 on
                        // A, then 4 with tax 0.40 on B, after which the loop stops.
                        var tender = discountTenders[index];
                        tenderKind = Convert.ToInt64(tender.TenderKind);
                        tenderDescription = tender.TenderDiscountDiscription;

                        // Tenders whose amount is already used up are skipped, and once the
                        // discount reaches 0 no further entries are added.
                        if (discountAmount > 0 && tender.DiscoundUsedAmount < tender.TenderAmount)
                        {
                            if (discountAmount <= tender.TenderAmount - tender.DiscoundUsedAmount)
                            {
                                itemDiscounts.Add(new TldDiscount(tenderKind, tenderDescription, discountQty,
                                    discountAmount, discountTax, parentId, additionalData3, discountDetails));
                                tender.DiscoundUsedAmount += discountAmount;
                                discountAmount = 0;
                                discountTax = 0;
                                break;
                            }
                            else
                            {
                                decimal currentDiscount = tender.TenderAmount - tender.DiscoundUsedAmount;
                                // The tax share is computed from the amount before discountAmount
                                // is reduced, so it stays in proportion to what this tender
                                // absorbs.
                                decimal currentTax = Math.Round(discountTax * (tender.TenderAmount - tender.DiscoundUsedAmount) / discountAmount, 2);
                                itemDiscounts.Add(new TldDiscount(tenderKind, tenderDescription, discountQty,
                                    currentDiscount, currentTax, parentId, additionalData3, discountDetails));

                                tender.DiscoundUsedAmount += currentDiscount;
                                discountAmount -= currentDiscount;
                                discountTax -= currentTax;
                            }
                        }
                    }
                }
                else
                {
                    //Prorate Logic                 
                    decimal totalTenderAmount = discountTenders.Sum(x => x.TenderAmount) - discountTenders.Sum(x => x.DiscoundUsedAmount);
                    // Each tender gets a share in proportion to its free amount over the total
                    // still free. With a discount of 10, tax 1 and free amounts 30 and 70, tender
                    // A takes 3.00 with tax 0.30. The remaining 7.00 over a total of 70 then gives
                    // B all of 7.00 with tax 0.70, so the last tender absorbs rounding.
                    for (int index = 0; index < discountTenders.Count; index++)
                    {
                        var tender = discountTenders[index];
                        tenderKind = Convert.ToInt64(tender.TenderKind);
                        tenderDescription = tender.TenderDiscountDiscription;
                        // When nothing is free across the tenders, no prorated entries are made
                        // and the whole amount reaches the remainder step below.
                        if (totalTenderAmount != 0)
                        {
                            decimal proratedDiscount = Math.Round(discountAmount * (tender.TenderAmount - tender.DiscoundUsedAmount) / totalTenderAmount, 2);
                            decimal tax = Math.Round(discountTax * (tender.TenderAmount - tender.DiscoundUsedAmount) / totalTenderAmount, 2);
                            itemDiscounts.Add(new TldDiscount(tenderKind, tenderDescription, discountQty,
                                proratedDiscount, tax, parentId, additionalData3, discountDetails));

                            discountAmount -= proratedDiscount;
                            discountTax -= tax;
                            // The total must shrink by the tender's free amount before
                            // DiscoundUsedAmount grows; in the other order, the subtraction would
                            // use the smaller free amount left after this allocation.
                            totalTenderAmount -= (tender.TenderAmount - tender.DiscoundUsedAmount);
                            tender.DiscoundUsedAmount += proratedDiscount;
                        }
                    }
                }

                //add remaining amount due to rounding differences (Eg.1)
                if (discountAmount > 0)
                {
                    // Takes the kind and description of the last tender the loop visited, and the
                    // tax still left.
                    itemDiscounts.Add(new TldDiscount(tenderKind, tenderDescription, discountQty,
                               discountAmount, discountTax, parentId, additionalData3, discountDetails));
                }
            }
            else
            {
                //Apply the first tender, as there is only one tender or the proration feature was disabled
                //This was done to handle the cases when discount items doesn't have promotions info (Eg.2)
                if (discountTenders.Count > 0)
                {
                    // A single discount tender takes the whole discount. With no tender, the
                    // promotion-derived or default kind and description stay.
                    var tender = discountTenders.FirstOrDefault();
                    tenderKind = Convert.ToInt64(tender.TenderKind);
                    tenderDescription = tender.TenderDiscountDiscription;
                }
                itemDiscounts.Add(new TldDiscount(tenderKind, tenderDescription, discountQty,
                                    discountAmount, discountTax, parentId, additionalData3, discountDetails));
            }

            return itemDiscounts;
        }

        /// <summary>
        /// Walks the top-level items and their child items and emits their rows at once. Voids,
        /// promos and discounts are queued and emitted after all items. If sequenceNo starts at 0,
        /// item A with children A1 and A2 and then item B get 1, 2, 3 and 4, and the queued rows
        /// take 5 onward in the order voids, promos, discounts.
        /// </summary>
        private List<Sales> ProcessMenuItems(Item[] orderItems, Tender[] orderTender, PromotionsPromotion[] orderPromotions, TldCheck tldCheck, ref int sequenceNo)
        {
            var items = new List<Sales>();
            List<ItemPromo> menuItemPromos = new List<ItemPromo>();
            List<TldDiscount> discounts = new List<TldDiscount>();
            List<Item> voidItems = new List<Item>();
            // Built once per order and shared by every item, so tender usage from earlier
            // discounts carries over to later items.
            List<Tender> ItemDiscountTenders = orderTender != null ? GetDiscountTenders(orderTender) : new List<Tender>();

           
            foreach (var Item in orderItems)
            {
                bool processVoidItem = false;
                // The number is set before ToSalesMain and before the non-product, promo and void
                // steps, which all read it as the parent id.
                Item.SequenceNo =  ++sequenceNo;
                bool isSaleOfAGiftCard = IsSaleOfAGiftCard(Item);
                var orderItem = Item.ToSalesMain(tldCheck,isSaleOfAGiftCard);
                items.AddRange(orderItem);

                // Gift card sales write their rows but skip non-product, promo, discount, control,
                // mapping and void handling.
                if (!isSaleOfAGiftCard)
                {
                    //Check if item has to be processed as non-product
                    CheckAndAddItemWithNonProduct(Item);

                    //Process ItemPromo / Promotion info
                    if (Item.Promo != null && Item.Promo.Length > 0)
                    {
                        //Prefer to use the promotion info from the newer tag
                        if (NewPOSTLDConfiguration.NewPOSTLDGetPromoFromPromoApplied && Item.PromotionApplied != null && Item.PromotionApplied.Length > 0)
                        {
                            // The promo amount is the base price less the fixed discounted price,
                            // and the tax is the base tax less the discounted tax.
                            menuItemPromos.AddRange(AddItemPromo(Item.PromotionApplied, Item.BPPrice - Item.FixedBDPrice, sequenceNo, Item.BPTax - Item.BDTax, orderPromotions));
                        }
                        else if (Convert.ToDouble(Item.qtyPromo) > 0 || !NewPOSTLDConfiguration.NewPOSTLDCheckPromoQtyToAddPromo)
                        {
                            // The legacy promo list is used when the newer tag is absent or
                            // disabled, and only if qtyPromo is positive or the quantity check is
                            // turned off.
                            menuItemPromos.AddRange(AddItemPromo(Item.Promo, Item.BPPrice - Item.FixedBDPrice, Convert.ToDouble(Item.qtyPromo), sequenceNo, Item.BPTax - Item.BDTax, Item.qty));
                        }
                    }

                    // A discount exists when the fixed discounted price exceeds the final price.
                    // For example, 5.00 against 4.00 gives a discount of 1.00, with tax BDTax
                    // minus totalTax parsed in invariant culture.
                    if (Item.FixedBDPrice > Item.totalPrice)
                    {
                        //Add Discounts
                        //Prefer to use the promotion info from the newer tag
                        if (NewPOSTLDConfiguration.NewPOSTLDGetDiscountAsPromoFromPromoApplied && Item.PromotionApplied != null && Item.PromotionApplied.Length > 0)
                        {
                            menuItemPromos.AddRange(AddItemPromo(Item.PromotionApplied, Item.FixedBDPrice - Item.totalPrice, sequenceNo, Item.BDTax - Convert.ToDecimal(Item.totalTax, CultureInfo.InvariantCulture), orderPromotions));
                        }
                        else
                        {
                            // Quantity is fixed at 1, and the item's own sequence number becomes
                            // the discount's parent id.
                            discounts.AddRange(GetItemDiscounts(1, Item.FixedBDPrice - Item.totalPrice,
                                Item.BDTax - Convert.ToDecimal(Item.totalTax, CultureInfo.InvariantCulture),
                                sequenceNo, Item.PromotionApplied, orderPromotions, ref ItemDiscountTenders));
                        }
                    }

                    //Create Sales Item Control
                    if (!IsNullOrEmpty(NewPOSTLDConfiguration.NewPOSTLDAddControlForSalesItem))
                    {
                        // Control rows are built from the item's own rows and are added directly
                        // after them, before any child rows.
                        items.AddRange(AddControlFromSalesItemMapping(orderItem, Item, sequenceNo));
                    }

                    //Add menu item promo when that specific item is not having promo applied (Eg. v5.8.0.395)
                    if (!IsNullOrEmpty(NewPOSTLDConfiguration.NewPOSTLDPromoMapping))
                    {
                        // Adds a mapped promo only for items with no Promo and no PromotionApplied
                        // entries; AddItemPromoFromMapping checks that condition itself.
                        menuItemPromos.AddRange(AddItemPromoFromMapping(Item, sequenceNo));
                    }

                    // Convert.ToInt16 throws when qtyVoided is not numeric. A voided item's
                    // children are also queued through processVoidItem.
                    if (!IsNullOrEmpty(Item.qtyVoided) && Convert.ToInt16(Item.qtyVoided) > 0)
                    {
                        processVoidItem = true;
                        Item.VoidParentId = sequenceNo;
                        voidItems.Add(Item);
                    }

                    if (Item.Item1 != null && Item.Item1.Length > 0)
                    {
                        // Captured before the child loop advances sequenceNo, so every descendant
                        // returned by GetAllChildLevelItems points to this top-level item, however
                        // deep it is nested.
                        long? id = (long?)sequenceNo;
                        foreach (Item childItem in Item.GetAllChildLevelItems())
                        {
                            childItem.SequenceNo = ++sequenceNo;
                            childItem.ParentItemId = id;
                            bool isSaleOfAGiftCardChildItem = IsSaleOfAGiftCard(childItem);
                            var orderChildItem = childItem.ToSalesMain(tldCheck,isSaleOfAGiftCardChildItem);

                            //Concatenate Menu Item parentPLU with SalesItem PLU, if enabled and configuration matches (Eg.3)
                            if (!IsNullOrEmpty(NewPOSTLDConfiguration.NewPOSTLDSalesItemsToConcatenateParentPLU))
                            {
                                // Changes the PLU of the child's first row in place before the
                                // rows are added to the output.
                                ConcatenateParentPLUFromMapping(orderChildItem.FirstOrDefault(), childItem.ParentItem);
                            }
                            items.AddRange(orderChildItem);
                            if (!isSaleOfAGiftCardChildItem)
                            {
                                //Handle Menu Item Void for modifiers (Eg. v5.8.0.369)
                                if (processVoidItem)
                                {
                                    // Each voided child records its own sequence number as the
                                    // void parent, not the top item's.
                                    childItem.VoidParentId = sequenceNo;
                                    voidItems.Add(childItem);
                                }

                                //Promo Applied can be found directly at the modifiers (Eg. v5.8.0.392 - Promo applied in Mods)
                                if (childItem.Promo != null && childItem.Promo.Length > 0)
                                {
                                    // Unlike the top-level branch, the child promo tax is taken as
                                    // BPTax minus the parsed totalTax.
                                    if (NewPOSTLDConfiguration.NewPOSTLDGetPromoFromPromoApplied && childItem.PromotionApplied != null && childItem.PromotionApplied.Length > 0)
                                    {
                                        menuItemPromos.AddRange(AddItemPromo(childItem.PromotionApplied,
                                                childItem.BPPrice - childItem.FixedBDPrice, sequenceNo,
                                                childItem.BPTax - Convert.ToDecimal(childItem.totalTax, CultureInfo.InvariantCulture), orderPromotions));
                                    }
                                    else if (Convert.ToDouble(childItem.qtyPromo) > 0 || !NewPOSTLDConfiguration.NewPOSTLDCheckPromoQtyToAddPromo)
                                    {
                                        menuItemPromos.AddRange(AddItemPromo(childItem.Promo,
                                                childItem.BPPrice - childItem.FixedBDPrice, Convert.ToDouble(childItem.qtyPromo), sequenceNo,
                                                childItem.BPTax - Convert.ToDecimal(childItem.totalTax, CultureInfo.InvariantCulture), childItem.qty));
                                    }
                                }

                                //Discount Applied can be found directly at the modifiers (Eg.v5.8.0.392 - Promo applied in Mods)
                                if (childItem.FixedBDPrice > childItem.totalPrice)
                                {
                                    //Prefer to use the promotion info from the newer tag
                                    if (NewPOSTLDConfiguration.NewPOSTLDGetDiscountAsPromoFromPromoApplied && childItem.PromotionApplied != null && childItem.PromotionApplied.Length > 0)
                                    {
                                        menuItemPromos.AddRange(AddItemPromo(childItem.PromotionApplied, childItem.FixedBDPrice - childItem.totalPrice,
                                            sequenceNo, childItem.BDTax - Convert.ToDecimal(childItem.totalTax, CultureInfo.InvariantCulture), orderPromotions));
                                    }
                                    else
                                    {
                                        // Child discounts draw on the same shared tender list as
                                        // the top-level items, in walk order.
                                        discounts.AddRange(GetItemDiscounts(1, childItem.FixedBDPrice - childItem.totalPrice,
                                            childItem.BDTax - Convert.ToDecimal(childItem.totalTax, CultureInfo.InvariantCulture), sequenceNo,
                                            childItem.PromotionApplied, orderPromotions, ref ItemDiscountTenders));
                                    }
                                }

                                //Create Sales Item Control
                                if (!IsNullOrEmpty(NewPOSTLDConfiguration.NewPOSTLDAddControlForSalesItem))
                                {
                                    items.AddRange(AddControlFromSalesItemMapping(orderChildItem, childItem, sequenceNo));
                                }

                                //Add menu item promo when that specific item is not having promo applied (Eg. v5.8.0.395)
                                if (!IsNullOrEmpty(NewPOSTLDConfiguration.NewPOSTLDPromoMapping))
                                {
                                    menuItemPromos.AddRange(AddItemPromoFromMapping(childItem, sequenceNo));
                                }

                                //Check if modifier has to be processed as non-product
                                CheckAndAddItemWithNonProduct(childItem);
                            }
                        }
                    }

                }

            }

            // Voids are numbered first, then promos, then discounts; changing this order changes
            // the numbers each group receives.
            items.AddRange(ProcessMenuItemVoid(voidItems, tldCheck, ref sequenceNo));

            items.AddRange(ProcessMenuItemPromos(menuItemPromos, tldCheck, ref sequenceNo));

            items.AddRange(ProcessMenuItemDiscounts(discounts, tldCheck, ref sequenceNo));
            
            return items;
        }


        /// <summary>
        /// Selects tenders of kinds 1, 2, 3 and 8, the exact set ProcessTenders leaves out, so each
        /// tender goes to exactly one of the two paths.
        /// </summary>
        private List<Tender> GetDiscountTenders(Tender[] orderTenders)
        {
            List<Tender> discountTenders = new List<Tender>();
            foreach (var tender in orderTenders)
            {
                var tenderKind = Convert.ToInt16(tender.TenderKind);
                if (tenderKind == 1 || tenderKind == 2 || tenderKind == 3 || tenderKind == 8)
                {
                    discountTenders.Add(tender);
                }
            }
            return discountTenders;
        }


        /// <summary>
        /// Each void takes a new sequence number and also carries the sequence number the voided
        /// item got earlier.
        /// </summary>
        private List<Sales> ProcessMenuItemVoid(List<Item> voidItem, TldCheck tldCheck, ref int sequenceNo)
        {
            List<Sales> items = new List<Sales>();
            foreach (var item in voidItem)
            {
                var tldMenuItemVoid = new TldMenuItemVoid(++sequenceNo, item.SequenceNo);
                items.AddRange(tldMenuItemVoid.ToSalesMain(tldCheck, item));
            }
            return items;
        }

        /// <summary>
        /// Numbers are given at emission, not when promos are queued, so they come after all item
        /// and void numbers.
        /// </summary>
        private List<Sales> ProcessMenuItemPromos(List<ItemPromo> menuItemPromo, TldCheck tldCheck, ref int sequenceNo)
        {
            List<Sales> menuitemPromos = new List<Sales>();
            foreach (var promo in menuItemPromo)
            {
                promo.SequenceNo = ++sequenceNo;
                menuitemPromos.AddRange(promo.ToSalesMain(tldCheck));
            }
            return menuitemPromos;
        }

        /// <summary>
        /// Discounts are numbered last among the rows from ProcessMenuItems.
        /// </summary>
        private List<Sales> ProcessMenuItemDiscounts(List<TldDiscount> discounts, TldCheck tldCheck, ref int sequenceNo)
        {
            List<Sales> itemDiscounts = new List<Sales>();
            foreach (var discount in discounts)
            {
                discount.SequenceNo = ++sequenceNo;
                itemDiscounts.AddRange(discount.ToSalesMain(tldCheck));
            }
            return itemDiscounts;
        }

        /// <summary>
        /// Tender.ToSalesMain takes sequenceNo by ref, so each tender decides how many numbers it
        /// uses.
        /// </summary>
        private List<Sales> ProcessTenders(Tender[] tenders, TldCheck tldCheck, ref int sequenceNo)
        {
            var items = new List<Sales>();

            foreach (var tender in tenders)
            {
                var tenderKind = Convert.ToInt16(tender.TenderKind);
                if (tenderKind != 1 && tenderKind != 2 && tenderKind != 3 && tenderKind != 8)
                {
                    items.AddRange(tender.ToSalesMain(tldCheck, ref sequenceNo));
                }
            }

            return items;
        }

        /// <summary>
        /// One number per tax chain, assigned before its rows are built.
        /// </summary>
        private List<Sales> ProcessTaxChains(TaxChain[] taxChains, TldCheck tldCheck, ref int sequenceNo)
        {
            var items = new List<Sales>();

            foreach (var taxchain in taxChains)
            {
                taxchain.SequenceNo = ++sequenceNo;
                items.AddRange(taxchain.ToSalesMain(tldCheck));
            }

            return items;
        }

        /// <summary>
        /// One number per reduction, assigned before its rows are built.
        /// </summary>
        private List<Sales> ProcessReductions(OrderReduction[] reductions, TldCheck tldCheck, ref int sequenceNo)
        {
            var items = new List<Sales>();

            foreach (var redcution in reductions)
            {
                redcution.SequenceNo = ++sequenceNo;
                items.AddRange(redcution.ToSalesMain(tldCheck));
            }

            return items;
        }

        //Process Sales timing details, if available
        private List<Sales> ProcessSOS(Order order, TldCheck tldCheck, ref int sequenceNo)
        {
            var items = new List<Sales>();
            string timeStamp;
            // The start date and time are joined into a 14-character "yyyyMMddHHmmss" string;
            // ParseExact throws FormatException on any other shape.
            var orderDateStart = DateTime.ParseExact(order.startSaleDate + order.startSaleTime, "yyyyMMddHHmmss", CultureInfo.InvariantCulture);
            timeStamp = orderDateStart.ToString("yyyy-MM-dd HH:mm:ss");
            items.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Item_Characteristics), tldCheck.TransactionId,
            "OrderStart", tldCheck.EntityId, tldCheck.RegisterId, timeStamp, 1, 0, _clerkId, _clerkName, string.Empty, 0, 0,
            timeStamp, ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, "OrderStart",
            tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

            // Only POSTimings[0] is read; later entries are ignored.
            if (order.POSTimings != null && order.POSTimings.Any())
            {
                if (!IsNullOrEmpty(order.POSTimings[0].untilStore))
                {
                    // These stamps carry milliseconds ("yyyyMMddHHmmssfff"), which the output
                    // format drops.
                    orderDateStart = DateTime.ParseExact(order.POSTimings[0].untilStore, "yyyyMMddHHmmssfff", CultureInfo.InvariantCulture);
                    timeStamp = orderDateStart.ToString("yyyy-MM-dd HH:mm:ss");
                    items.Add(new Sales(long.MinValue,
                        Sales.GetRecordType<SalesRecordType>(SalesRecordType.Item_Characteristics), tldCheck.TransactionId,
                        "OrderStore", tldCheck.EntityId, tldCheck.RegisterId, timeStamp, 1, 0, _clerkId, _clerkName, string.Empty,
                        0, 0,
                        timeStamp, ++sequenceNo, 0, 0, 0, "STLD", DateTime.Now, "OrderStore",
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

                }

                if (!IsNullOrEmpty(order.POSTimings[0].untilTotal))
                {
                    orderDateStart = DateTime.ParseExact(order.POSTimings[0].untilTotal, "yyyyMMddHHmmssfff", CultureInfo.InvariantCulture);
                    timeStamp = orderDateStart.ToString("yyyy-MM-dd HH:mm:ss");
                    items.Add(new Sales(long.MinValue,
                        Sales.GetRecordType<SalesRecordType>(SalesRecordType.Item_Characteristics), tldCheck.TransactionId,
                        "OrderTotal", tldCheck.EntityId, tldCheck.RegisterId, timeStamp, 1, 0, _clerkId, _clerkName, string.Empty,
                        0, 0,
                        timeStamp, ++sequenceNo, 0, 0, 0, "STLD", DateTime.Now, "OrderTotal",
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

                }

                if (!IsNullOrEmpty(order.POSTimings[0].untilPay))
                {
                    orderDateStart = DateTime.ParseExact(order.POSTimings[0].untilPay, "yyyyMMddHHmmssfff", CultureInfo.InvariantCulture);
                    timeStamp = orderDateStart.ToString("yyyy-MM-dd HH:mm:ss");
                    items.Add(new Sales(long.MinValue,
                        Sales.GetRecordType<SalesRecordType>(SalesRecordType.Item_Characteristics), tldCheck.TransactionId,
                        "Tendered", tldCheck.EntityId, tldCheck.RegisterId, timeStamp, 1, 0, _clerkId, _clerkName, string.Empty, 0,
                        0,
                        timeStamp, ++sequenceNo, 0, 0, 0, "STLD", DateTime.Now, "Tendered",
                        tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));

                }
                
            }
            // The end row is written whether or not POSTimings exists, so a sale gets at least a
            // start row and an end row.
            orderDateStart = DateTime.ParseExact(order.endSaleDate + order.endSaleTime, "yyyyMMddHHmmss", CultureInfo.InvariantCulture);
            timeStamp = orderDateStart.ToString("yyyy-MM-dd HH:mm:ss");
            items.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Item_Characteristics), tldCheck.TransactionId,
               "OrderEnd", tldCheck.EntityId, tldCheck.RegisterId, timeStamp, 1, 0, _clerkId, _clerkName, string.Empty, 0, 0,
               timeStamp, ++sequenceNo, 0, 0, 0, string.Empty, DateTime.Now, "OrderEnd",
               tldCheck.POSTransactionId, tldCheck.TransactionVersion, string.Empty, long.MinValue, tldCheck.BusinessDay));


            return items;
        }

        //Method to add OrderLevel promo info
        private List<ItemPromo> AddItemPromo(ItemPromotionApplied[] promoApplied,
            decimal promoAmount, long parentId, decimal promoTax, PromotionsPromotion[] orderPromotions)
        {
            List<ItemPromo> itemPromoList = new List<ItemPromo>();

            foreach (var itemPromo in promoApplied)
            {
                var orderPromotion = orderPromotions.Where(x => x.promotionId == itemPromo.promotionId).FirstOrDefault();
                // The name falls back to the configured default when the default-name setting is
                // on, no order promotion matches, or its name is empty. AdditionalData2 keeps the
                // real promotion name whenever one matches.
                var itemPromoContent = new ItemPromo()
                {
                    id = itemPromo.promotionId,
                    name = NewPOSTLDConfiguration.NewPOSTLDUseDefaultPromoName || orderPromotion == null || IsNullOrEmpty(orderPromotion.promotionName) ? NewPOSTLDConfiguration.NewPOSTLDDefaultItemPromoName : orderPromotion.promotionName,
                    ParentId = parentId,
                    qty = "1",
                    PromoAmount = promoAmount,
                    ItemTax = promoTax,
                    AdditionalData2 = orderPromotion != null ? orderPromotion.promotionName : string.Empty,
                    AdditionalData3 = $"promo:{itemPromo.promotionId};disc:{itemPromo.discountAmount};offer:{itemPromo.offerId};excl:{(orderPromotion != null && orderPromotion.exclusive ? 1 : 0)}", //Eg. v5.8.0.448
                };
                itemPromoList.Add(itemPromoContent);
            }

            return itemPromoList;
        }

        //Method to add ItemLevel promo information
        private List<ItemPromo> AddItemPromo(ItemPromo[] menuItemPromos,
            decimal promoAmount, double promoQty, long parentId, decimal promoTax, string qty)
        {
            List<ItemPromo> itemPromoList = new List<ItemPromo>();
            double intQty = Convert.ToDouble(qty);
            foreach (var itemPromo in menuItemPromos)
            {
                itemPromo.ParentId = parentId;
                itemPromo.PromoAmount = promoAmount;
                itemPromo.ItemTax = promoTax;
                itemPromo.PromoQty = intQty < 0 ? -System.Math.Abs(promoQty) : promoQty;
                itemPromo.qty = intQty < 0 ? (-System.Math.Abs(Convert.ToDouble(itemPromo.qty))).ToString() : itemPromo.qty;
                itemPromoList.Add(itemPromo);
            }
            return itemPromoList;
        }

        //Mapping for control sales item available in menu item // salesItemMapping for POSTLD_ADD_SALES_ITEM_CONTROL
        //Format P1:V1:C1;P2:V2:C2;P3:V3:C3
        //P1 - Regex to match the pluId, if matches, then add the salesItem defined, otherwise move to another P (starting from P1)
        //V1 - Price of the control / Amount or Quantity if prefixed with %. If the value is amount then the value should be matble to the item value, otherwise no validations will be done
        //C1 - Control Number
        //Eg.1 \S*$:$:00000   --Adds a $ product with PLU 00000 if any matches with the regular expression for any product followed by item control value, which is the item control value as the price
        //Eg.2 ^(?=.{5}$)\d{5}$:$:99999;\S*$:%1:99999 -- Syntax not valid, but you can have one in the following format, so all 5 digits PLUs(will not includes 00001) will be replaced with 99999 as $ amount.
        //Eg.3  \S*$:%1:99999 --adds % sign followed by 1, so i will have the item control value with least value of 1
        //a 6th PLU will 99999 will be replaced, if \S*$:%6:99999 is used. So note it isnt restricted to 5 digits PLU. \z matches end of the string, \w+ matches all whole word.
        //limitation: we can't filter on the description
        private List<Sales> AddControlFromSalesItemMapping(List<Sales> salesMain, Item menuItem, long parentId)
        {
            List<Sales> salesItems = new List<Sales>();
            if (!IsNullOrEmpty(NewPOSTLDConfiguration.NewPOSTLDAddControlForSalesItem) && menuItem != null && salesMain != null && salesMain.Count > 0)
            {
                //Check for multiple match conditions for the pluId and create sales item
                var mappings = NewPOSTLDConfiguration.NewPOSTLDAddControlForSalesItem.Split(';');
                foreach (var mapping in mappings)
                {
                    var keyValuePair = mapping.Split(':');

                    //Only three attributes are allowed, otherwise the mapping is ignored
                    if (keyValuePair.Count() == 3 && new Regex(keyValuePair[0]).IsMatch(menuItem.code))
                    {
                        salesItems.Add(new Sales(long.MinValue, Sales.GetRecordType<SalesRecordType>(SalesRecordType.Characteristics), salesMain[0].TransactionID,
                        keyValuePair[2], salesMain[0].EntityID, salesMain[0].RegisterID, salesMain[0].PollDate, salesMain[0].PollCount, keyValuePair[1] == "$"? salesMain[0].PollAmount : (decimal) (salesMain[0].PollCount * double.Parse(keyValuePair[1].TrimStart('%'))) , salesMain[0].ClerkID, salesMain[0].ClerkName, salesMain[0].CustomerID,
                        0, 0, menuItem.description, 0, (int)_salesServiceType, 0, 0, string.Empty, DateTime.Now, string.Empty,
                        salesMain[0].POSTransactionID, salesMain[0].TransactionVersion, string.Empty, long.MinValue, salesMain[0].BusinessDay));
                        // Stops at the first match, so earlier entries take priority over later
                        // ones.
                        break;
                    }
                }
            }
            return salesItems;
        }

        //Mapping for ADDING_PROMO // 
        //Format P1:N1;P2:N2;P3:N3
        //P1 - Regex to match the pluId, if matches, then add the salesItem defined, otherwise move to another P (starting from P1)
        //if we need to have a static name for the promo, then use N1, N2...else dynamic names can be enabled using configuration
        private List<ItemPromo> AddItemPromoFromMapping(Item menuItem, long parentId)
        {
            List<ItemPromo> itemPromoList = new List<ItemPromo>();
            if (!IsNullOrEmpty(NewPOSTLDConfiguration.NewPOSTLDPromoMapping) && menuItem != null 
                                    && (menuItem.Promo == null || !menuItem.Promo.Any())
                                    && (menuItem.PromotionApplied == null || !menuItem.PromotionApplied.Any()))
            {
                //Check for multiple match conditions for the pluId and create sales item
                var mappings = NewPOSTLDConfiguration.NewPOSTLDPromoMapping.Split(';');
                foreach (var mapping in mappings)
                {
                    var keyValuePair = mapping.Split(':');

                    //Only two attributes are allowed, if empty or having more than 2 attributes then ignore
                    if (keyValuePair.Count() == 2 && new Regex(keyValuePair[0]).IsMatch(menuItem.code))
                    {
                        ItemPromo itemPromo = new ItemPromo()
                                {
                                    id = menuItem.code,
                                    name = keyValuePair[1],
                                    ParentId = parentId,
                                    qty = menuItem.qty,
                                    PromoAmount = 0,
                                    ItemTax = 0
                                };
                        itemPromoList.Add(itemPromo);
                        break;
                    }
                }
            }
            return itemPromoList;
        }

        //Mapping for CONCATENATE_PARENT_PLU // 
        //Format P1,P2,...,Pn
        //P1 - Regex to compare with childItem or the modifier Item, if matches, then add the parent item code before child item code, which means its product dependent.
        //modChildPLU should be at least 4 digits long, so that it wont occur as an empty string or a single digit to conflict with another modChildPLU.
        //There can be more number of digits in the child plu (Eg.1) in-order to make multiple match conditions or log that as an error. Price and Control isn't not checked.
        private void ConcatenateParentPLUFromMapping(Sales childSalesMain, Item parentItem)
        {
            if (!IsNullOrEmpty(NewPOSTLDConfiguration.NewPOSTLDSalesItemsToConcatenateParentPLU) && childSalesMain != null 
                                    && parentItem != null && !IsNullOrEmpty(parentItem.code))
            {
                //Check for multiple match conditions for the pluId and create sales item
                var mappings = NewPOSTLDConfiguration.NewPOSTLDSalesItemsToConcatenateParentPLU.Split(',');
                foreach (var mapping in mappings)
                {
                    Regex regex = new Regex(mapping);
                    if (regex.IsMatch(childSalesMain.PLUCodeID.ToString()))
                    {
                        // Convert.ToInt64 throws when the parent code is not numeric; the first
                        // matching pattern wins.
                        childSalesMain.PLUCodeID = Convert.ToInt64(parentItem.code) * 100000000 + childSalesMain.PLUCodeID;
                        return;
                    }
                }
            }
            return;
        }

        //Method to add data into non product, if item code is mapped in configuration
        //Generally Non Product items are NP_PROMOTIONS, NP_COUPONS and products that are processed as non product
        // Ex of configuration -> NonProducts : 50265:400,50266:400,50267:5000;
        private void CheckAndAddItemWithNonProduct(Item menuItem)
        {
            string value = Empty;
            if (_nonProductMappings.TryGetValue(menuItem.code.Trim(), out value))
            {
                //Addtion v6.10.570: Dynamic tax calculation from tax group and rate and if item tax returned null
                //To ensure some digits are not lost when rounding off tax even with the same tax rate, we are using proportional calculation here
                decimal tax = menuItem.totalPrice == 0 ? 0 : Convert.ToDecimal(menuItem.totalTax, CultureInfo.InvariantCulture) * (Convert.ToDecimal(value) * Convert.ToDecimal(menuItem.qty)) / menuItem.totalPrice;
                nonProductList.Add(new TldNonProduct()
                {
                    Quantity = Convert.ToDouble(menuItem.qty),
                    Amount = Convert.ToDecimal(value) * Convert.ToDecimal(menuItem.qty),
                    Tax = tax,
                    TaxRate = menuItem.TaxRate, 
                    ParentId = menuItem.SequenceNo
                });
            }
            //Added v5.8.11 to handle conditions where nonProduct pluIds are identified from familyGroup
            else if (String.Equals(menuItem.familyGroup, "NON_PRODUCT", StringComparison.InvariantCultureIgnoreCase))
            {
                // Without a mapping, the item's own total price and tax are used unchanged.
                nonProductList.Add(new TldNonProduct()
                {
                    Quantity = Convert.ToDouble(menuItem .qty),
                    Amount = menuItem.totalPrice,
                    Tax = Convert.ToDecimal(menuItem.totalTax, CultureInfo.InvariantCulture),
                    TaxRate = menuItem.TaxRate,
                    ParentId = menuItem.SequenceNo
                });
            }
        }
        //function to handle sale of giftcard derived by the type and familyGroup.
        private bool IsSaleOfAGiftCard(Item menuItem)
        {
            return menuItem.type == ItemType.COUPONS && menuItem.familyGroup.Contains("GIFT_");
        }
    }
}
