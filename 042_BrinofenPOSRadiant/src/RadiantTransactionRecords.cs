/*
 * Turns one exported Radiant transaction into a flat SalesList of Sales records for upload.
 * GetTransactionRecords is the only public entry point. It first loads the shared static fields
 * (ids, clerk, poll date, customer id and zeroed defaults) from the transaction header, then calls
 * the private builders, each of which reads those fields and returns one Sales record or null.
 * Finalized transactions get a header record followed by summary, event-specific, detail, credit,
 * shift and tax records, while unfinalized ones get a header plus open and total net-sales
 * records. All state is static, so each call overwrites the previous call's values, and the header
 * builder also writes ApplyTax, which later records in the same call pick up.
 */
using RENVATEC.Utilities;
using System;
using System.Collections.Generic;
using Brinofen.BusinessObjects.LiveLink;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Most builders return null when an input should produce no record, and their callers test for
    /// null before adding the result to the list.
    /// </summary>
    public class RadiantTransactionRecords
    {
        /// <summary>
        /// Not assigned anywhere in this class, so it has to hold the right value before
        /// GetTransactionRecords runs. It goes into every record and into the tax-exempt CustomerID
        /// text.
        /// </summary>
        public static int EntityId { get; set; }

        /// <summary>
        /// TransactionID and POSTransactionID both receive tran_sequence_number. Together with the
        /// fields below they form the per-call context that every builder passes into the Sales
        /// constructor, so GetTransactionRecords must assign them before any builder is called.
        /// </summary>
        private static long TransactionID { get; set; }
        private static long POSTransactionID { get; set; }
        private static int RegisterID { get; set; }
        /// <summary>
        /// Feeds both the BusinessDate argument of each record and the business-day adjustment of
        /// PollDate on a first send.
        /// </summary>
        private static DateTime BusinessDate { get; set; }
        /// <summary>
        /// ClerkID and ClerkName hold the operator credited with the transaction.
        /// GetSecurityOverrideRecord is the only builder that passes a different clerk, and
        /// GetCreditDetailRecord the only one that passes a different customer.
        /// </summary>
        private static int ClerkID { get; set; }
        private static string ClerkName { get; set; }
        /// <summary>
        /// Synced, SyncToken, TransactionVersion and ParentId are reset to 0 or null on every call
        /// and are not changed anywhere else in this class.
        /// </summary>
        private static int Synced { get; set; }
        /// <summary>
        /// Kept as text in 24-hour yyyy-MM-dd HH:mm:ss form, built from the header's end_time in
        /// GetTransactionRecords.
        /// </summary>
        private static string PollDate { get; set; }
        private static string SyncToken { get; set; }
        private static int TransactionVersion { get; set; }
        private static string PriceLevel { get; set; }
        /// <summary>
        /// Set to the local clock time at the start of GetTransactionRecords, so every record of
        /// one transaction carries the same value.
        /// </summary>
        private static DateTime DateAdded { get; set; }
        /// <summary>
        /// Reset to 0 each call and not changed afterwards. Builders that need a real position,
        /// such as detail lines and credit entries, pass their own value instead.
        /// </summary>
        private static int SequenceNo { get; set; }
        private static long ParentId { get; set; }
        /// <summary>
        /// Reset to 0 each call. GetSalesTransactionRecord may overwrite it with a movement item's
        /// count, and because the field is shared, that value then goes into every record built
        /// later in the same call.
        /// </summary>
        private static int Flag { get; set; }
        /// <summary>
        /// Reset to 0 each call, then set to 0 or 1 by GetTransactionHeaderRecord from IsTaxExempt.
        /// Records built after the header carry that value.
        /// </summary>
        private static int ApplyTax { get; set; }
        /// <summary>
        /// Reset to 0 each call and not changed elsewhere. Builders that compute their own tax
        /// (header, training, cancel, credit) pass a local value instead.
        /// </summary>
        private static decimal ItemTax { get; set; }
        /// <summary>
        /// Empty unless the transaction is tax exempt or carries a loyalty card number. When both
        /// apply, the card number is appended to the tax-exempt text.
        /// </summary>
        private static string CustomerID { get; set; }


        /// <summary>
        /// Returns the service type code only for sale-style events (completed, suspended by
        /// terminal, floating). Any other event returns 0. For example, a PAID_OUT header gives 0
        /// without calling ConvertToSalesServiceType, even when destination_id is set.
        /// </summary>
        private static int GetPOSServiceType(TransactionExportTransactionTranHeader transactionHeader)
        {
            int posServiceType = 0;
            if (transactionHeader.event_id == (short)TransactionType.COMPLETED_EXPORT ||
                transactionHeader.event_id == (short)TransactionType.SUSPENDED_BY_TERMINAL ||
                transactionHeader.event_id == (short)TransactionType.FLOATING_STORE_TRANSACTION)
            {
                posServiceType = (int)RadiantServices.ConvertToSalesServiceType(transactionHeader.destination_id);
            }
            return posServiceType;
        }


        /// <summary>
        /// Builds the record that heads a transaction. The event id picks the subtype: sale events
        /// become TransactionHeader, waste and usage become WasteHeader, cash-drawer events become
        /// Inventory, break and clock events return null so no header exists for them, and
        /// everything else becomes Order. GetTransactionRecords calls this up to three times per
        /// transaction, and each call returns a new Sales object.
        /// </summary>
        private static Sales GetTransactionHeaderRecord(TransactionExportTransaction transaction)
        {
            TransactionExportTransactionTranHeader transactionHeader = transaction.TranHeader;
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Sales);
            string recordSubType = "";
            string subTypeDescription;
            // event_id may hold a value that TransactionType does not define. Such events get the
            // description 'Undefined' instead of an enum name, and that description also becomes
            // the default PLU code.
            if (Enum.IsDefined(typeof(TransactionType), transactionHeader.event_id))
            {
                subTypeDescription = EnumUtils<TransactionType>.GetClassName((TransactionType)transactionHeader.event_id);
            }
            else
            {
                subTypeDescription = "Undefined";
            }

            long pluCodeID = 0L;
            // The PLU code starts as the event description. It is replaced below for sale and
            // waste events, while drawer and order events keep it.
            string pluCode = subTypeDescription;
            int posServiceType = GetPOSServiceType(transactionHeader);
            // Only sale events can count as one transaction, and only when
            // IsTransactionIncludedInCount agrees. Every other header counts 0, so totals of
            // pollCount over headers count sales only.
            double pollCount = 0.0;
            
            if (transactionHeader.event_id == (short)TransactionType.COMPLETED_EXPORT ||
                transactionHeader.event_id == (short)TransactionType.SUSPENDED_BY_TERMINAL ||
                transactionHeader.event_id == (short)TransactionType.FLOATING_STORE_TRANSACTION)
            {
                // A service type code defined in SalesServiceType gives its enum name as PLU code.
                // Any other code, including the 0 that GetPOSServiceType returns when
                // ConvertToSalesServiceType gives nothing known, gives 'Undefined'.
                if (Enum.IsDefined(typeof(SalesServiceType), (short)posServiceType))
                {
                    pluCode = EnumUtils<SalesServiceType>.GetClassName((SalesServiceType)(short)posServiceType);
                }
                else
                {
                    pluCode = "Undefined";
                }
                recordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.TransactionHeader);
                if (transaction.IsTransactionIncludedInCount())
                {
                    pollCount = 1.0;
                }
            }
            else if (transactionHeader.event_id == (short)TransactionType.PRODUCT_WASTE ||
                transactionHeader.event_id == (short)TransactionType.PRODUCT_USAGE)
            {
                recordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.WasteHeader);
                // For waste and usage, the header's sub-event picks a fixed PLU code. If
                // subevent_id is 7 and matches no case, the code becomes 'Waste7'.
                // GetSalesTransactionRecord repeats the same mapping for the descriptions of
                // product lines.
                switch (transactionHeader.subevent_id)
                {
                    case ((int)AdjustmentType.WholeProductSampling):
                        pluCode = "WholeProductSampling";
                        break;
                    case ((int)AdjustmentType.WasteAndSampling):
                        pluCode = "Sampling";
                        break;
                    case ((int)AdjustmentType.DistributionSampling):
                        pluCode = "DistributionSampling";
                        break;
                    case ((int)AdjustmentType.WasteProduct):
                        pluCode = "Waste";
                        break;
                    default:
                        pluCode = string.Format("Waste{0}", transactionHeader.subevent_id);
                        break;
                }
            }
            else if (transactionHeader.event_id == (short)TransactionType.CASH_FILL ||
                transactionHeader.event_id == (short)TransactionType.DROP ||
                transactionHeader.event_id == (short)TransactionType.NO_SALE ||
                transactionHeader.event_id == (short)TransactionType.PAID_OUT ||
                transactionHeader.event_id == (short)TransactionType.PAID_IN ||
                transactionHeader.event_id == (short)TransactionType.OPEN_DRAWER ||
                transactionHeader.event_id == (short)TransactionType.END_OF_SHIFT_EVENT ||
                transactionHeader.event_id == (short)TransactionType.AUDIT_DROP)
            {
                // Drawer events keep the event name as PLU code. Their per-tender amounts come
                // from GetDrawerEventRecord through GetTransactionDetailRecord.
                recordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.Inventory);
            }
            else if (transactionHeader.event_id == (short)TransactionType.START_BREAK_EVENT ||
                transactionHeader.event_id == (short)TransactionType.END_BREAK_EVENT ||
                transactionHeader.event_id == (short)TransactionType.CLOSE_FOR_BREAK_EVENT ||
                transactionHeader.event_id == (short)TransactionType.OPEN_AFTER_BREAK_EVENT ||
                transactionHeader.event_id == (short)TransactionType.CLOCK_IN_EVENT ||
                transactionHeader.event_id == (short)TransactionType.CLOCK_OUT_EVENT)
            {
                // Returning null here makes GetTransactionRecords stop and return an empty list
                // for break and clock events on the finalized path.
                return null;
            }
            else
            {
                // Every event id not named above, including ids missing from TransactionType, is
                // classed as Order.
                recordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.Order);
            }
            // The amount is debit plus discount, signed by OrderSign. For example, debit_total
            // 10.00 and discount_total 2.00 give 12.00, or -12.00 when OrderSign is -1. For DROP
            // and NO_SALE the result is then flipped once more.
            decimal pollAmount = (decimal)(transactionHeader.debit_total + transactionHeader.discount_total) * transaction.OrderSign();
            if(transactionHeader.event_id == (short)TransactionType.DROP ||
                transactionHeader.event_id == (short)TransactionType.NO_SALE)
            {
                pollAmount = -pollAmount;
            }

            // Tax is signed by OrderSign like the amount, but it is not flipped for drops or
            // no-sales.
            decimal itemTax = transactionHeader.tax_total * transaction.OrderSign();
            // This writes the shared ApplyTax field, not a local variable. Detail, event and
            // summary records built later in the same call therefore inherit the header's 0 or 1.
            if (transaction.IsTaxExempt()) 
            { 
                ApplyTax = 0;
            }
            else 
            {
                ApplyTax = 1;       // for TLD the value is 1 by default
            }

            // The header's version number goes into the position where the other builders pass
            // SequenceNo.
            int flag = transactionHeader.version;

            // The digital channel id is kept only when it is non-empty and not '0'. It goes into
            // the slot where other builders pass PriceLevel or a category id, and the same channel
            // test later decides whether tax records are added.
            string channelID = "";
            if (!string.IsNullOrEmpty(transactionHeader.digital_channel_id) &&
                transactionHeader.digital_channel_id != "0")
            {
                channelID = transactionHeader.digital_channel_id.ToString();
            }

            // All builders use the same 27-argument constructor order. Here, flag, posServiceType
            // and ApplyTax sit in the positions where other builders pass SequenceNo, Flag and
            // ApplyTax, so moving an argument changes what the receiver stores.
            Sales headerRecord = new Sales(
                0,
                recordType,
                TransactionID,
                recordSubType,
                EntityId,
                RegisterID,
                PollDate,
                pollCount,
                pollAmount,
                ClerkID,
                ClerkName,
                CustomerID,
                Synced,
                pluCodeID,
                pluCode,
                flag,
                posServiceType,
                ApplyTax,
                itemTax,
                channelID,
                DateAdded,
                subTypeDescription,
                POSTransactionID,
                TransactionVersion,
                SyncToken,
                ParentId,
                BusinessDate);
            return headerRecord;
        }

        /// <summary>
        /// Routes one detail line by its parent transaction event. Drawer events go to
        /// GetDrawerEventRecord, sale, waste and usage events go to GetSalesTransactionRecord, and
        /// any other event yields null, so its lines produce no records.
        /// </summary>
        private static Sales GetTransactionDetailRecord(TransactionExportTransaction transaction,
            TransactionExportTransactionTranDetail transactionDetail)
        {
            Sales detailRecord = null;
            TransactionExportTransactionTranHeader transactionHeader = transaction.TranHeader;
            switch (transactionHeader.event_id)
            {
                case (short)TransactionType.CASH_FILL:
                case (short)TransactionType.DROP:
                case (short)TransactionType.NO_SALE:
                case (short)TransactionType.PAID_OUT:
                case (short)TransactionType.PAID_IN:
                case (short)TransactionType.OPEN_DRAWER:
                case (short)TransactionType.END_OF_SHIFT_EVENT:
                case (short)TransactionType.AUDIT_DROP:
                    detailRecord = GetDrawerEventRecord(transactionHeader, transactionDetail);
                    break;
                case (short)TransactionType.COMPLETED_EXPORT:
                case (short)TransactionType.SUSPENDED_BY_TERMINAL:
                case (short)TransactionType.FLOATING_STORE_TRANSACTION:
                case (short)TransactionType.PRODUCT_WASTE:
                case (short)TransactionType.PRODUCT_USAGE:
                    detailRecord = GetSalesTransactionRecord(transaction, transactionDetail);
                    break;
                default:
                    break;
            }
            return detailRecord;
        }

        /// <summary>
        /// Builds one ModeTotal summary for a whole transaction. The count is OrderSign, amount and
        /// tax are debit_total and tax_total signed by OrderSign, and the PLU code is the service
        /// type name for sale events or the subtype name otherwise. The local 0/1 tax flag goes
        /// into the ApplyTax position, and SequenceNo sits where the header passes its version.
        /// </summary>
        private static Sales GetTrainingTransactionRecord(TransactionExportTransaction transaction)
        {
            TransactionExportTransactionTranHeader transactionHeader = transaction.TranHeader;
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = "";
            string subTypeDescription;

            recordSubType  = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.ModeTotal);
            subTypeDescription = recordSubType;

            long pluCodeID = 0L;
            string pluCode = subTypeDescription;
            int posServiceType = GetPOSServiceType(transactionHeader);
            if (transactionHeader.event_id == (short)TransactionType.COMPLETED_EXPORT ||
                transactionHeader.event_id == (short)TransactionType.SUSPENDED_BY_TERMINAL ||
                transactionHeader.event_id == (short)TransactionType.FLOATING_STORE_TRANSACTION)
            {
                if (Enum.IsDefined(typeof(SalesServiceType), (short)posServiceType))
                {
                    pluCode = EnumUtils<SalesServiceType>.GetClassName((SalesServiceType)(short)posServiceType);
                }
                else
                {
                    pluCode = "Undefined";
                }
            }
            // The count is the sign value itself, so the transaction counts by direction rather
            // than by item quantity.
            double pollCount = transaction.OrderSign();
            decimal pollAmount = transactionHeader.debit_total * transaction.OrderSign();

            decimal itemTax = transactionHeader.tax_total * transaction.OrderSign();
            int flag = transaction.IsTaxExempt() ? 0 : 1;

            Sales detailRecord = new Sales(
                0,
                recordType,
                TransactionID,
                recordSubType,
                EntityId,
                RegisterID,
                PollDate,
                pollCount,
                pollAmount,
                ClerkID,
                ClerkName,
                CustomerID,
                Synced,
                pluCodeID,
                pluCode,
                SequenceNo,
                posServiceType,
                flag,
                itemTax,
                PriceLevel,
                DateAdded,
                subTypeDescription,
                POSTransactionID,
                TransactionVersion,
                SyncToken,
                ParentId,
                BusinessDate);

            return detailRecord;
        }

        /// <summary>
        /// Same shape as the training summary but with the CanceledSalesTotal subtype. The count is
        /// fixed at 1 whatever the sign, while amount and tax still carry OrderSign.
        /// </summary>
        private static Sales GetCancelOrderRecord(TransactionExportTransaction transaction)
        {
            TransactionExportTransactionTranHeader transactionHeader = transaction.TranHeader;
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = "";
            string subTypeDescription;

            recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.CanceledSalesTotal);
            subTypeDescription = recordSubType;

            long pluCodeID = 0L;
            string pluCode = subTypeDescription;
            int posServiceType = GetPOSServiceType(transactionHeader);

            if (transactionHeader.event_id == (short)TransactionType.COMPLETED_EXPORT ||
                transactionHeader.event_id == (short)TransactionType.SUSPENDED_BY_TERMINAL ||
                transactionHeader.event_id == (short)TransactionType.FLOATING_STORE_TRANSACTION)
            {
                if (Enum.IsDefined(typeof(SalesServiceType), (short)posServiceType))
                {
                    pluCode = EnumUtils<SalesServiceType>.GetClassName((SalesServiceType)(short)posServiceType);
                }
                else
                {
                    pluCode = "Undefined";
                }
            }

            double pollCount = 1.0;
            decimal pollAmount = transactionHeader.debit_total * transaction.OrderSign();

            decimal itemTax = transactionHeader.tax_total * transaction.OrderSign();
            int flag = transaction.IsTaxExempt() ? 0 : 1;

            Sales detailRecord = new Sales(
                0,
                recordType,
                TransactionID,
                recordSubType,
                EntityId,
                RegisterID,
                PollDate,
                pollCount,
                pollAmount,
                ClerkID,
                ClerkName,
                CustomerID,
                Synced,
                pluCodeID,
                pluCode,
                SequenceNo,
                posServiceType,
                flag,
                itemTax,
                PriceLevel,
                DateAdded,
                subTypeDescription,
                POSTransactionID,
                TransactionVersion,
                SyncToken,
                ParentId,
                BusinessDate);

            return detailRecord;
        }

        /// <summary>
        /// Maps one detail line of a sale, waste or usage transaction to an Item, Modifier, Product
        /// or Financial record, or returns null when the line is not to be reported. Work runs in
        /// stages: skip rules, a switch on the detail event that sets type, subtype and sign, the
        /// offsite-location override, item-specific PLU and gift-card rules, the waste remap and
        /// finally cancel status. Later stages can overwrite what earlier ones set, so their order
        /// matters.
        /// </summary>
        private static Sales GetSalesTransactionRecord(TransactionExportTransaction transaction,
            TransactionExportTransactionTranDetail transactionDetail)
        {
            TransactionExportTransactionTranHeader transactionHeader = transaction.TranHeader;
            string recordType;
            string recordSubType;
            string subTypeDescription;

            // Defaults are the item id, the trimmed description, and quantity and extended price
            // both signed by OrderSign. Any of these can be replaced by the switch and the rules
            // that follow.
            long pluCodeID = transactionDetail.item_id;
            string pluCode = transactionDetail.description.Trim();
            double pollCount = (double)transactionDetail.extended_quantity * transaction.OrderSign();
            decimal pollAmount = transactionDetail.extended_price * transaction.OrderSign();

            long itemNumber = transactionDetail.item_number;
            long parentItemNumber = transactionDetail.parent_item_number;
            // The record's sequence number is the line's item_number, so each record keeps the
            // position of its line within the transaction.
            int pluSequenceNo = transactionDetail.item_number;
            string categoryID = "";

            // Coupons, coupon tax, store coupons, POS discounts and store payouts attached to a
            // parent item produce no record of their own. Standalone ones continue, with their
            // parent looked up in ItemDiscountExport.
            if (transactionDetail.event_id == (short)TransactionDetailType.COUPON ||
                transactionDetail.event_id == (short)TransactionDetailType.COUPON_TAX ||
                transactionDetail.event_id == (short)TransactionDetailType.STORE_COUPON ||
                transactionDetail.event_id == (short)TransactionDetailType.POS_DISCOUNT ||
                transactionDetail.event_id == (short)TransactionDetailType.STORE_PAYOUT)
            {
                if (transactionDetail.parent_item_number != 0)
                {
                    return null;
                }
                if (parentItemNumber == 0)
                {
                    // parent_item_number is always 0 on this path, so the parent comes from
                    // GetDiscountParentItemNumber. That method returns 0 when no discount link
                    // exists.
                    parentItemNumber = GetDiscountParentItemNumber(transaction, transactionDetail.item_number);
                }
            }

            // These lines produce no record here: qualified items, loyalty card-id lookups,
            // delivery lines other than the 'Offsite Location:' marker, and PROSPERO description,
            // PO number and message lines. Delivery and PROSPERO address lines are gathered
            // separately by GetInformAccountRecord.
            if (transactionDetail.event_id == (short)TransactionDetailType.QUALIFIED_ITEM ||
                (transactionDetail.event_id == (short)TransactionDetailType.LOYALTY_LOOKUP &&
                transactionDetail.sub_event_id == ((int)LoyaltyLookupType.LOYALTY_CARD_ID)) ||
                (transactionDetail.event_id == (short)TransactionDetailType.DELIVERY &&
                transactionDetail.description.Trim() != "Offsite Location:") ||
                transactionDetail.event_id == (short)TransactionDetailType.PROSPERO_DESC ||
                transactionDetail.event_id == (short)TransactionDetailType.PROSPERO_PO_NUM ||
                transactionDetail.event_id == (short)TransactionDetailType.PROSPERO_MESSAGE)
            {
                return null;
            }

            // Each case sets record type, subtype and description from the detail event. Events
            // with no case, DELIVERY among them, fall to the default and become Financial
            // 'Undefined' until later stages relabel them.
            switch (transactionDetail.event_id)
            {
                case (short)TransactionDetailType.PLU_ITEM_FIXED_PRICE:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Item);
                    recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.FixedPriceItem);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.PLU_ITEM_FIXED_PRICE);
                    break;
                case (short)TransactionDetailType.PLU_ITEM_OPEN_PRICE:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Item);
                    recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.OpenPriceItem);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.PLU_ITEM_OPEN_PRICE);
                    break;
                case (short)TransactionDetailType.CONDIMENT:
                    // A configuration switch decides whether condiments and modifier items become
                    // Modifier or Item records. The subtype is the same either way, and both kinds
                    // then go through the item rules below.
                    if (RadiantConfiguration.RadiantTLDProcessCondimentAsItemModifier)
                    {
                        recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Modifier);
                    }
                    else
                    {
                        recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Item);
                    }
                    recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.CondimentItem);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.CONDIMENT);
                    // A 'without' condiment reverses only the count. Quantity 1 on an order with
                    // OrderSign 1 becomes -1, while the amount keeps its sign.
                    if (transactionDetail.without_flag == 1)
                    {
                        pollCount = pollCount * -1;
                    }
                    break;
                case (short)TransactionDetailType.MODIFIER_ITEM:
                    if (RadiantConfiguration.RadiantTLDProcessCondimentAsItemModifier)
                    {
                        recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Modifier);
                    }
                    else
                    {
                        recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Item);
                    }
                    recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.ModifierItem);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.MODIFIER_ITEM);
                    break;
                case (short)TransactionDetailType.LOYALTY_LOOKUP:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Item);
                    recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.ComponentItem);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.LOYALTY_LOOKUP);
                    break;
                case (short)TransactionDetailType.PLU_LOOKUP:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Item);
                    recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.PluLookupItem);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.PLU_LOOKUP);
                    break;
                // Coupon, coupon-tax and store-coupon lines are booked as TenderDeclared for the
                // two listed item ids and as Coupon otherwise.
                case (short)TransactionDetailType.COUPON:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    if (transactionDetail.item_id == 1000007 || transactionDetail.item_id == 1000018) // Gift Card or Donation
                    {
                        recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TenderDeclared);
                    }
                    else
                    {
                        recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Coupon);
                    }
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.COUPON);
                    // Coupon-type amounts are negated after OrderSign has been applied. A coupon
                    // line with extended_price 2.00 on an order with OrderSign 1 therefore reports
                    // -2.00.
                    pollAmount = -pollAmount;
                    break;
                case (short)TransactionDetailType.COUPON_TAX:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    if (transactionDetail.item_id == 1000007 || transactionDetail.item_id == 1000018)
                    {
                        recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TenderDeclared);
                    }
                    else
                    {
                        recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Coupon);
                    }
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.COUPON_TAX);
                    pollAmount = -pollAmount;
                    break;
                case (short)TransactionDetailType.STORE_COUPON:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    if (transactionDetail.item_id == 1000007 || transactionDetail.item_id == 1000018)
                    {
                        recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TenderDeclared);
                    }
                    else
                    {
                        recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Coupon);
                    }
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.STORE_COUPON);
                    pollAmount = -pollAmount;
                    break;
                case (short)TransactionDetailType.POS_DISCOUNT:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Coupon);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.POS_DISCOUNT);
                    pollAmount = -pollAmount;
                    break;
                case (short)TransactionDetailType.STORE_PAYOUT:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Coupon);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.STORE_PAYOUT);
                    pollAmount = -pollAmount;
                    break;
                case (short)TransactionDetailType.DISCOUNT:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.DISCOUNT);
                    // A discount line with an empty trimmed description takes the subtype name as
                    // its PLU code, so the code is not left empty.
                    if (pluCode.Length <= 0)
                    {
                        pluCode = recordSubType;
                    }
                    break;
                case (short)TransactionDetailType.REFUND_DUE:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.StorePayout);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.REFUND_DUE);
                    break;
                case (short)TransactionDetailType.SMART_COMBO_DISCOUNT:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.SMART_COMBO_DISCOUNT);
                    // A zero-quantity line counts as one unit in the direction of the order.
                    // Quantity 0 with OrderSign -1 gives count -1, while a non-zero quantity is
                    // kept. The same rule is used for each financial line type below.
                    pollCount = pollCount == 0 ? transaction.OrderSign() : pollCount;
                    break;
                case (short)TransactionDetailType.SURCHARGE:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TenderExempt);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.SURCHARGE);
                    pollCount = pollCount == 0 ? transaction.OrderSign() : pollCount;
                    break;
                case (short)TransactionDetailType.CUSTOMER_SURCHARGE:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.CUSTOMER_SURCHARGE);
                    pollCount = pollCount == 0 ? transaction.OrderSign() : pollCount;
                    break;
                case (short)TransactionDetailType.SMART_COMBO:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TenderExempt);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.SMART_COMBO);
                    pollCount = pollCount == 0 ? transaction.OrderSign() : pollCount;
                    pollAmount = -pollAmount;
                    break;
                case (short)TransactionDetailType.TENDER:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TenderExempt);
                    // Tender lines use their own trimmed description rather than an enum name.
                    // Their PLU code comes from GetTenderPLUCode, based on tender type and item
                    // id.
                    subTypeDescription = transactionDetail.description.Trim();
                    pluCode = GetTenderPLUCode(transactionDetail);
                    pollCount = pollCount == 0 ? transaction.OrderSign() : pollCount;
                    // The line after this one in DetailExport decides which price is used: a
                    // following TENDER_RETURN means the extended price is reported, and otherwise
                    // the unit price is. Both are negated. For example, unit_price 20.00, no
                    // return after it and OrderSign 1 give -20.00.
                    TransactionExportTransactionTranDetail nextDetail = GetNextTransactionDetail(transaction, transactionDetail);
                    if (nextDetail != null && nextDetail.event_id == (short)TransactionDetailType.TENDER_RETURN)
                    {
                        pollAmount = -transactionDetail.extended_price * transaction.OrderSign();
                    }
                    else
                    {
                        pollAmount = -transactionDetail.unit_price * transaction.OrderSign();
                    }
                    break;
                case (short)TransactionDetailType.TENDER_RETURN:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.TenderExempt);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.TENDER_RETURN);
                    pluCode = GetTenderPLUCode(transactionDetail);
                    pollCount = pollCount == 0 ? transaction.OrderSign() : pollCount;
                    pollAmount = -pollAmount;
                    break;
                case (short)TransactionDetailType.SMART_COMBO_SURCHARGE:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.SmartComboSurcharge);
                    subTypeDescription = EnumUtils<TransactionDetailType>.GetClassName((TransactionDetailType)(short)TransactionDetailType.SMART_COMBO_SURCHARGE);
                    pollCount = pollCount == 0 ? transaction.OrderSign() : pollCount;
                    break;
                default:
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = "Undefined";
                    subTypeDescription = "Undefined";
                    break;
            }

            // Any DELIVERY line that gets here is the 'Offsite Location:' marker, since all others
            // returned null above. It replaces the switch's 'Undefined' labels with an Offsite
            // Location financial record whose PLU code is the untrimmed description.
            if (transactionDetail.event_id == (short)TransactionDetailType.DELIVERY &&
                transactionDetail.description.Trim() == "Offsite Location:")
            {
                recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                recordSubType = "Offsite Location";
                subTypeDescription = "Offsite Location";
                pluCodeID = (long)transactionDetail.item_id;
                pluCode = transactionDetail.description;
            }

            // Item and modifier records take their PLU code from external_id when it is present.
            // Without one, the line is dropped if the configuration skips zero-price lines lacking
            // an external id, and otherwise the code is the configured prefix followed by the
            // trimmed description.
            if (recordType == EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Item) ||
                recordType == EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Modifier))
            {
                if (!string.IsNullOrEmpty(transactionDetail.external_id))
                {
                    pluCode = transactionDetail.external_id;
                }
                else
                {
                    if (RadiantConfiguration.RadiantSkipItemWithNoExternalID && transactionDetail.extended_price == 0)
                    {
                        return null;
                    }
                    pluCode = RadiantConfiguration.RadiantPluCodePrefixForItemWithNoExternalID + transactionDetail.description.Trim();
                }

                // For waste and usage transactions, a sampling_waste_id, when present, overrides
                // the PLU code chosen above.
                if (transactionHeader.event_id == (short)TransactionType.PRODUCT_WASTE ||
                transactionHeader.event_id == (short)TransactionType.PRODUCT_USAGE)
                {
                    if (!string.IsNullOrEmpty(transactionDetail.sampling_waste_id))
                    {
                        pluCode = transactionDetail.sampling_waste_id;
                    }
                }

                // The description gains the line text. A line described as 'Cookie' ends up as the
                // detail type name followed by ' - Cookie'.
                subTypeDescription = subTypeDescription + " - " + transactionDetail.description.Trim();
                // Gift-card and donation items stay Item records with the GiftCard subtype when
                // the non-sales setting is on. Otherwise they become Financial GiftCardSale or
                // DonationSale records, with the trimmed description as PLU code.
                if (transactionDetail.qualified_item_type == (int)ItemType.GiftCard)
                {
                    if (RadiantConfiguration.RadiantGiftCardSalesAsNonSales)
                    {
                        recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.GiftCard);
                    }
                    else
                    {
                        recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                        recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.GiftCardSale);
                        pluCode = transactionDetail.description.Trim();
                    }
                }
                else if (transactionDetail.qualified_item_type == (int)ItemType.DonationItem)
                {
                    if (RadiantConfiguration.RadiantGiftCardSalesAsNonSales)
                    {
                        recordSubType = EnumUtils<ItemRecordSubType>.GetClassName(ItemRecordSubType.GiftCard);
                    }
                    else
                    {
                        recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                        recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.DonationSale);
                        pluCode = transactionDetail.description.Trim();
                    }
                }
                else if (transactionDetail.qualified_item_type == (int)ItemType.CustomerDeposit ||
                    transactionDetail.qualified_item_type == (int)ItemType.GiftCardIssueOrRegister)
                {
                    recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.CustomerDeposit);
                    pluCode = transactionDetail.description.Trim();
                }
                else if (transactionDetail.qualified_item_type == (int)ItemType.MovementItem ||
                    transactionDetail.qualified_item_type == (int)ItemType.TerminalToTerminalTransferOut ||
                    transactionDetail.qualified_item_type == (int)ItemType.TerminalToTerminalTransferIn ||
                    transactionDetail.qualified_item_type == (int)ItemType.PaidInOutItem ||
                    transactionDetail.qualified_item_type == (int)ItemType.OfflineGiftCardAdjustItem ||
                    transactionDetail.qualified_item_type == (int)ItemType.OfflineGiftCardTransferItem ||
                    transactionDetail.qualified_item_type == (int)ItemType.GiftCardReloadItem)
                {
                    if(transaction.TranHeader.event_id == (short)TransactionType.SUSPENDED_BY_TERMINAL ||
                        transaction.TranHeader.event_id == (short)TransactionType.FLOATING_STORE_TRANSACTION) 
                    {
                        Flag = (int)pollCount;
                        pollCount = 0;
                    }
                }
            }

            // Waste and usage transactions report only item-type lines. Those become Product
            // records with a Sample or Waste subtype chosen by the header's sub-event, and every
            // other line, such as a tender, returns null.
            if (transactionHeader.event_id == (short)TransactionType.PRODUCT_WASTE ||
                transactionHeader.event_id == (short)TransactionType.PRODUCT_USAGE)
                {
                    if (recordType == EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Item) ||
                        recordType == EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Modifier))
                    {
                        recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Product);
                        switch (transactionHeader.subevent_id)
                        {
                            case ((int)AdjustmentType.WholeProductSampling):
                                subTypeDescription = "WholeProductSampling";
                                recordSubType = EnumUtils<ProductRecordSubType>.GetClassName(ProductRecordSubType.Sample);
                                break;
                            case ((int)AdjustmentType.WasteAndSampling):
                                subTypeDescription = "Sampling";
                                recordSubType = EnumUtils<ProductRecordSubType>.GetClassName(ProductRecordSubType.Sample);
                                break;
                            case ((int)AdjustmentType.DistributionSampling):
                                subTypeDescription = "DistributionSampling";
                                recordSubType = EnumUtils<ProductRecordSubType>.GetClassName(ProductRecordSubType.Sample);
                                break;
                            case ((int)AdjustmentType.WasteProduct):
                                subTypeDescription = "Waste";
                                recordSubType = EnumUtils<ProductRecordSubType>.GetClassName(ProductRecordSubType.Waste);
                                break;
                            default:
                                subTypeDescription = string.Format("Waste{0}", transactionHeader.subevent_id);
                                recordSubType = EnumUtils<ProductRecordSubType>.GetClassName(ProductRecordSubType.Waste);
                                break;
                        }
                        // The category id is the detail's sub_category_id as text. It goes into
                        // the position where other builders pass PriceLevel.
                        categoryID = string.Format("{0}", transactionDetail.sub_category_id);
                    }
                    else
                    {
                        return null;
                    }
                }
            // Voided lines are dropped entirely. Any status other than Normal turns the line into
            // a Financial record whose subtype comes from cancel_status, overriding all earlier
            // classification but keeping the PLU code and amounts.
            if (transactionDetail.item_canceled == (int)ItemRecordStatus.Void)
            {
                return null;
            }
            else if (transactionDetail.item_canceled != (int)ItemRecordStatus.Normal)
            {
                recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                switch (transactionDetail.cancel_status)
                {
                    case (short)CancelStatus.OrderCancel:
                        recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.CanceledDetail);
                        subTypeDescription = EnumUtils<CancelStatus>.GetClassName(CancelStatus.OrderCancel);
                        break;
                    case (short)CancelStatus.RecallCancel:
                        recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.UndoneSalesTotal);
                        subTypeDescription = EnumUtils<CancelStatus>.GetClassName(CancelStatus.RecallCancel);
                        break;
                    case (short)CancelStatus.Comp:
                        recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Comp);
                        subTypeDescription = EnumUtils<CancelStatus>.GetClassName(CancelStatus.Comp);
                        break;
                    // item_canceled and cancel_status are separate fields, so a line marked as not
                    // Normal can still carry a Normal cancel status. Such a line is labelled 'Not
                    // Canceled'.
                    case (short)CancelStatus.Normal:
                        recordSubType = "Not Canceled";
                        subTypeDescription = EnumUtils<CancelStatus>.GetClassName(CancelStatus.Normal);
                        break;
                    default:
                        recordSubType = "Undefined";
                        subTypeDescription = "Undefined";
                        break;
                }
            }

            // This constructor form takes itemNumber and parentItemNumber after the usual 27
            // arguments. The shared ItemTax and Flag are passed rather than values from the line.
            Sales detailRecord = new Sales(
                0,
                recordType,
                TransactionID,
                recordSubType,
                EntityId,
                RegisterID,
                PollDate,
                pollCount,
                pollAmount,
                ClerkID,
                ClerkName,
                CustomerID,
                Synced,
                pluCodeID,
                pluCode,
                pluSequenceNo,
                Flag,
                ApplyTax,
                ItemTax,
                categoryID,
                DateAdded,
                subTypeDescription,
                POSTransactionID,
                TransactionVersion,
                SyncToken,
                ParentId,
                BusinessDate,
                itemNumber,
                parentItemNumber);

            return detailRecord;
        }

        /// <summary>
        /// Returns the item_number of the first ItemDiscountExport entry whose discount_item_number
        /// matches. It returns 0 when the list is null or nothing matches. For example, an entry
        /// pairing discount 5 with item 3, looked up with 5, gives 3.
        /// </summary>
        private static long GetDiscountParentItemNumber(TransactionExportTransaction transaction, long discountItemNumber)
        {
            long parentItemNumber = 0;

            if (transaction.ItemDiscountExport != null)
            {
                foreach (TransactionExportTransactionItemDiscount itemDiscount in transaction.ItemDiscountExport)
                {
                    if (discountItemNumber == itemDiscount.discount_item_number)
                    {
                        parentItemNumber = itemDiscount.item_number;
                        break;
                    }
                }
            }

            return parentItemNumber;
        }

        /// <summary>
        /// Finds transactionDetail in DetailExport using Equals and returns the element right after
        /// the first match. It returns null when any argument or the array is null, when no element
        /// matches, or when the match is the last element.
        /// </summary>
        private static TransactionExportTransactionTranDetail GetNextTransactionDetail(TransactionExportTransaction transaction, TransactionExportTransactionTranDetail transactionDetail)
        {
            TransactionExportTransactionTranDetail foundDetail = null;

            if (transaction != null && transaction.DetailExport != null && transactionDetail != null)
            {
                for (int i = 0; i < transaction.DetailExport.Length; i++ )
                {
                    if (transaction.DetailExport[i].Equals(transactionDetail) && (i + 1) < transaction.DetailExport.Length)
                    {
                        return transaction.DetailExport[i + 1];

                    }
                }
            }

            return foundDetail;
        }

        /// <summary>
        /// Builds a Control record for sign-in, sign-out or forced sign-out based on the header
        /// status, with count 1 and amount 0. Sign-in failures return null, and unknown statuses
        /// get the subtype 'Undefined' with the raw status number in the description.
        /// </summary>
        private static Sales GetOperatorStatusEventRecord(TransactionExportTransactionTranHeader transactionHeader)
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
            string recordSubType;
            string subTypeDescription;

            switch (transactionHeader.status)
            {
                case (short)OperatorStatus.SignIn:
                    recordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.SignIn);
                    subTypeDescription = EnumUtils<OperatorStatus>.GetClassName(OperatorStatus.SignIn);
                    break;
                case (short)OperatorStatus.SignOut:
                    recordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.SignOut);
                    subTypeDescription = EnumUtils<OperatorStatus>.GetClassName(OperatorStatus.SignOut);
                    break;
                case (short)OperatorStatus.ForcedSignOut:
                    recordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.ForcedSignOut);
                    subTypeDescription = EnumUtils<OperatorStatus>.GetClassName(OperatorStatus.ForcedSignOut);
                    break;
                case (short)OperatorStatus.SignInFailure:
                    return null;
                default:
                    recordSubType = "Undefined";
                    subTypeDescription = "Undefined Status " + transactionHeader.status;
                    break;
            }

            long pluCodeID = 0L;
            string pluCode = subTypeDescription;
            double pollCount = 1.0;
            decimal pollAmount = 0;
            Sales header = new Sales(
               0,
               recordType,
               TransactionID,
               recordSubType,
               EntityId,
               RegisterID,
               PollDate,
               pollCount,
               pollAmount,
               ClerkID,
               ClerkName,
               CustomerID,
               Synced,
               pluCodeID,
               pluCode,
               SequenceNo,
               Flag,
               ApplyTax,
               ItemTax,
               PriceLevel,
               DateAdded,
               subTypeDescription,
               POSTransactionID,
               TransactionVersion,
               SyncToken,
               ParentId,
               BusinessDate);

            return header;
        }

        /// <summary>
        /// Builds one DeclaredTipsCash record. Its amount is the header's debit_total, not signed
        /// by OrderSign, and its count is 1.
        /// </summary>
        private static Sales GetDeclaredTipsEventRecord(TransactionExportTransactionTranHeader transactionHeader)
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.DeclaredTipsCash);
            string subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.DECLARED_TIPS_EVENT);

            long pluCodeID = 0L;
            string pluCode = subTypeDescription;
            double pollCount = 1.0;
            decimal pollAmount = transactionHeader.debit_total;
            Sales header = new Sales(
               0,
               recordType,
               TransactionID,
               recordSubType,
               EntityId,
               RegisterID,
               PollDate,
               pollCount,
               pollAmount,
               ClerkID,
               ClerkName,
               CustomerID,
               Synced,
               pluCodeID,
               pluCode,
               SequenceNo,
               Flag,
               ApplyTax,
               ItemTax,
               PriceLevel,
               DateAdded,
               subTypeDescription,
               POSTransactionID,
               TransactionVersion,
               SyncToken,
               ParentId,
               BusinessDate);

            return header;
        }

        /// <summary>
        /// Maps start and end break, close and open for break, and clock-in and clock-out events to
        /// TimeAttendance subtypes. Any other event gives 'Undefined TAA type' followed by the
        /// event number. Count is 1 and amount is 0.
        /// </summary>
        private static Sales GetTimeAndAttendanceEventRecord(TransactionExportTransactionTranHeader transactionHeader)
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.TimeAttendance);
            string recordSubType;
            string subTypeDescription;

            switch (transactionHeader.event_id)
            {
                case (short)TransactionType.START_BREAK_EVENT:
                    recordSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.StartBreak);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.START_BREAK_EVENT);
                    break;
                case (short)TransactionType.END_BREAK_EVENT:
                    recordSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.EndBreak);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.END_BREAK_EVENT);
                    break;
                case (short)TransactionType.CLOSE_FOR_BREAK_EVENT:
                    recordSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.Closed);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.CLOSE_FOR_BREAK_EVENT);
                    break;
                case (short)TransactionType.OPEN_AFTER_BREAK_EVENT:
                    recordSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.Opened);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.OPEN_AFTER_BREAK_EVENT);
                    break;
                case (short)TransactionType.CLOCK_IN_EVENT:
                    recordSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.ClockIn);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.CLOCK_IN_EVENT);
                    break;
                case (short)TransactionType.CLOCK_OUT_EVENT:
                    recordSubType = EnumUtils<TAARecordSubType>.GetClassName(TAARecordSubType.ClockOut);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.CLOCK_OUT_EVENT);
                    break;
                default:
                    recordSubType = "Undefined";
                    subTypeDescription = "Undefined TAA type " + transactionHeader.event_id;
                    break;
            }

            long pluCodeID = 0L;
            string pluCode = subTypeDescription;
            double pollCount = 1.0;
            decimal pollAmount = 0;
            int flag = 0;
            // The local flag, 0, is passed in the position where the other builders pass
            // TransactionID.
            Sales header = new Sales(
               0,
               recordType,
               (long)flag,
               recordSubType,
               EntityId,
               RegisterID,
               PollDate,
               pollCount,
               pollAmount,
               ClerkID,
               ClerkName,
               CustomerID,
               Synced,
               pluCodeID,
               pluCode,
               SequenceNo,
               Flag,
               ApplyTax,
               ItemTax,
               PriceLevel,
               DateAdded,
               subTypeDescription,
               POSTransactionID,
               TransactionVersion,
               SyncToken,
               ParentId,
               BusinessDate);

            return header;
        }

        /// <summary>
        /// Builds the Control NoSale record for a NO_SALE_EVENT transaction, with count 1 and
        /// amount 0.
        /// </summary>
        private static Sales GetNoSalesEventRecord(TransactionExportTransactionTranHeader transactionHeader)
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
            string recordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.NoSale);
            string subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.NO_SALE_EVENT);

            long pluCodeID = 0L;
            string pluCode = subTypeDescription;
            double pollCount = 1.0;
            decimal pollAmount = 0;
            Sales header = new Sales(
               0,
               recordType,
               TransactionID,
               recordSubType,
               EntityId,
               RegisterID,
               PollDate,
               pollCount,
               pollAmount,
               ClerkID,
               ClerkName,
               CustomerID,
               Synced,
               pluCodeID,
               pluCode,
               SequenceNo,
               Flag,
               ApplyTax,
               ItemTax,
               PriceLevel,
               DateAdded,
               subTypeDescription,
               POSTransactionID,
               TransactionVersion,
               SyncToken,
               ParentId,
               BusinessDate);

            return header;
        }

        /// <summary>
        /// Builds the Control EndOfDay record for an END_OF_DAY_EVENT transaction, with count 1 and
        /// amount 0.
        /// </summary>
        private static Sales GetEodEventRecord(TransactionExportTransactionTranHeader transactionHeader)
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
            string recordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.EndOfDay);
            string subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.END_OF_DAY_EVENT);

            long pluCodeID = 0L;
            string pluCode = subTypeDescription;
            double pollCount = 1.0;
            decimal pollAmount = 0;
            Sales header = new Sales(
               0,
               recordType,
               TransactionID,
               recordSubType,
               EntityId,
               RegisterID,
               PollDate,
               pollCount,
               pollAmount,
               ClerkID,
               ClerkName,
               CustomerID,
               Synced,
               pluCodeID,
               pluCode,
               SequenceNo,
               Flag,
               ApplyTax,
               ItemTax,
               PriceLevel,
               DateAdded,
               subTypeDescription,
               POSTransactionID,
               TransactionVersion,
               SyncToken,
               ParentId,
               BusinessDate);

            return header;
        }

        /// <summary>
        /// A STRAND_TRANSACTIONS_EVENT is recorded as a Control CompletedSplitTender record with
        /// count 1 and amount 0.
        /// </summary>
        private static Sales GetBatchTranEventRecord(TransactionExportTransactionTranHeader transactionHeader)
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
            string recordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CompletedSplitTender);
            string subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.STRAND_TRANSACTIONS_EVENT);

            long pluCodeID = 0L;
            string pluCode = subTypeDescription;
            double pollCount = 1.0;
            decimal pollAmount = 0;
            Sales header = new Sales(
               0,
               recordType,
               TransactionID,
               recordSubType,
               EntityId,
               RegisterID,
               PollDate,
               pollCount,
               pollAmount,
               ClerkID,
               ClerkName,
               CustomerID,
               Synced,
               pluCodeID,
               pluCode,
               SequenceNo,
               Flag,
               ApplyTax,
               ItemTax,
               PriceLevel,
               DateAdded,
               subTypeDescription,
               POSTransactionID,
               TransactionVersion,
               SyncToken,
               ParentId,
               BusinessDate);

            return header;
        }

        /// <summary>
        /// Inventory and production count events become a CountTotal record with count 1 and the
        /// header's debit_total, not signed by OrderSign. An event id missing from TransactionType
        /// is described as 'Undefined'.
        /// </summary>
        private static Sales GetCountEventRecord(TransactionExportTransactionTranHeader transactionHeader)
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.CountTotal);

            string subTypeDescription;
            if (Enum.IsDefined(typeof(TransactionType), transactionHeader.event_id))
            {
                subTypeDescription = EnumUtils<TransactionType>.GetClassName((TransactionType)transactionHeader.event_id);
            }
            else
            {
                subTypeDescription = "Undefined";
            }

            long pluCodeID = 0L;
            string pluCode = subTypeDescription;
            double pollCount = 1.0;
            decimal pollAmount = transactionHeader.debit_total;
            Sales header = new Sales(
               0,
               recordType,
               TransactionID,
               recordSubType,
               EntityId,
               RegisterID,
               PollDate,
               pollCount,
               pollAmount,
               ClerkID,
               ClerkName,
               CustomerID,
               Synced,
               pluCodeID,
               pluCode,
               SequenceNo,
               Flag,
               ApplyTax,
               ItemTax,
               PriceLevel,
               DateAdded,
               subTypeDescription,
               POSTransactionID,
               TransactionVersion,
               SyncToken,
               ParentId,
               BusinessDate);

            return header;
        }

        /// <summary>
        /// Builds the record for one detail line of a cash-drawer event. The header event picks the
        /// financial subtype and whether the amount is negated: cash fill, paid out and open drawer
        /// are negated, while drop, no sale, paid in, audit drop and end of shift keep the detail's
        /// sign. Unlike sale lines, neither count nor amount is multiplied by OrderSign here.
        /// </summary>
        private static Sales GetDrawerEventRecord(TransactionExportTransactionTranHeader transactionHeader,
            TransactionExportTransactionTranDetail transactionDetail)
        {
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType;
            string subTypeDescription;
            double pollCount = (double)transactionDetail.extended_quantity;
            decimal pollAmount = transactionDetail.extended_price;
            switch (transactionHeader.event_id)
            {
                case (short)TransactionType.CASH_FILL:
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.LossCategoryOut);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.CASH_FILL);
                    pollAmount = -pollAmount;
                    break;
                case (short)TransactionType.DROP:
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.LossCategoryIn);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.DROP);
                    break;
                case (short)TransactionType.NO_SALE:
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.NoSaleTotal);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.NO_SALE);
                    break;
                case (short)TransactionType.PAID_IN:
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.PaidInTotal);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.PAID_IN);
                    break;
                case (short)TransactionType.PAID_OUT:
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.PaidOutTotal);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.PAID_OUT);
                    pollAmount = -pollAmount;
                    break;
                case (short)TransactionType.OPEN_DRAWER:
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.OpenDrawerTotal);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.OPEN_DRAWER);
                    pollAmount = -pollAmount;
                    break;
                case (short)TransactionType.AUDIT_DROP:
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.AuditDropTotal);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.AUDIT_DROP);
                    break;
                case (short)TransactionType.END_OF_SHIFT_EVENT:
                    recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.OnHandCount);
                    subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.END_OF_SHIFT_EVENT);
                    break;
                default:
                    recordSubType = "Undefined";
                    subTypeDescription = "Undefined Drawer Event " + transactionHeader.event_id;
                    break;
            }

            long pluCodeID = transactionDetail.item_id;
            string pluCode = transactionDetail.description.Trim();
            // An ERROR_DROP line replaces both the PLU code and the description with the enum
            // name. A TENDER line uses the tender code and its own trimmed description instead.
            if (transactionDetail.event_id == (short)TransactionDetailType.ERROR_DROP)
            {
                pluCode = EnumUtils<TransactionDetailType>.GetClassName(TransactionDetailType.ERROR_DROP);
                subTypeDescription = pluCode;
            }
            else if (transactionDetail.event_id == (short)TransactionDetailType.TENDER)
            {
                pluCode = GetTenderPLUCode(transactionDetail);
                subTypeDescription = transactionDetail.description.Trim();

                // For cash fills, the tender code is appended to the subtype, so each tender gets
                // its own subtype. For paid-outs and open-drawer events it is appended to the PLU
                // code instead, and the subtype stays unchanged.
                if (transactionHeader.event_id == (short)TransactionType.CASH_FILL)
                {
                    recordSubType = recordSubType + pluCode;
                }

                else if (transactionHeader.event_id == (short)TransactionType.PAID_OUT ||
                    transactionHeader.event_id == (short)TransactionType.OPEN_DRAWER)
                {
                    pluCode = recordSubType + pluCode;                }
            }

            Sales detailRecord = new Sales(
                0,
                recordType,
                TransactionID,
                recordSubType,
                EntityId,
                RegisterID,
                PollDate,
                pollCount,
                pollAmount,
                ClerkID,
                ClerkName,
                CustomerID,
                Synced,
                pluCodeID,
                pluCode,
                SequenceNo,
                Flag,
                ApplyTax,
                ItemTax,
                PriceLevel,
                DateAdded,
                subTypeDescription,
                POSTransactionID,
                TransactionVersion,
                SyncToken,
                ParentId,
                BusinessDate);

            return detailRecord;
        }

        /// <summary>
        /// Turns a tender or tender-return line into a tender code. Cash, Check, Foreign, RefundDue
        /// and Coupon are decided by tender type alone, while credit/debit and EMV/EFT types need a
        /// matching default-tender item id as well. Any other detail event returns an empty string.
        /// </summary>
        private static string GetTenderPLUCode(TransactionExportTransactionTranDetail transactionDetail)
        {
            string pluCode = "";
            if (transactionDetail.event_id == (short)TransactionDetailType.TENDER ||
                transactionDetail.event_id == (short)TransactionDetailType.TENDER_RETURN)
            {
                if (transactionDetail.tender_type_id == (short)TenderType.Cash)
                {
                    pluCode = EnumUtils<TenderType>.GetClassName(TenderType.Cash);
                }
                else if (transactionDetail.tender_type_id == (short)TenderType.Check)
                {
                    pluCode = EnumUtils<TenderType>.GetClassName(TenderType.Check);
                }
                else if (transactionDetail.tender_type_id == (short)TenderType.Foreign)
                {
                    pluCode = EnumUtils<TenderType>.GetClassName(TenderType.Foreign);
                }
                else if (transactionDetail.tender_type_id == (short)TenderType.RefundDue)
                {
                    pluCode = EnumUtils<TenderType>.GetClassName(TenderType.RefundDue);
                }
                else if (transactionDetail.tender_type_id == (short)TenderType.Coupon)
                {
                    pluCode = EnumUtils<TenderType>.GetClassName(TenderType.Coupon);
                }
                else if (transactionDetail.tender_type_id == ((short)TenderType.CreditDebit) &&
                    transactionDetail.item_id == ((int)DefaultTender.Creditcard))
                {
                    pluCode = "CreditCard";
                }
                else if (transactionDetail.tender_type_id == ((short)TenderType.CreditDebit) &&
                    transactionDetail.item_id == ((int)DefaultTender.GiftCard))
                {
                    pluCode = "GiftCard";
                }
                else if (transactionDetail.tender_type_id == ((short)TenderType.EmvEft) &&
                    transactionDetail.item_id == ((int)DefaultTender.DelayTender))
                {
                    pluCode = "ToBeCollected";
                }
                else if (transactionDetail.tender_type_id == ((short)TenderType.EmvEft) &&
                    transactionDetail.item_id == ((int)DefaultTender.DelayFinal))
                {
                    pluCode = "OnDemand";
                }
                else
                {
                    pluCode = transactionDetail.description.Trim();
                }
            }

            return pluCode;
        }

        /// <summary>
        /// Builds one CcAuthTotal record per credit entry. The PLU code is the card number followed
        /// by the two-digit expiry, so month 3 and year 27 give ', 03/27' after the number. The
        /// cardholder name replaces the shared CustomerID, the tip goes into the tax position, and
        /// count and amount are signed by OrderSign.
        /// </summary>
        private static Sales GetCreditDetailRecord(TransactionExportTransaction transaction,
            TransactionExportTransactionTranCredit creditDetail)
        {
            TransactionExportTransactionTranHeader transactionHeader = transaction.TranHeader;
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            string recordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.CcAuthTotal);
            string subTypeDescription = creditDetail.card_type + " " + creditDetail.card_description;
            string customerName = creditDetail.customer_name;

            long pluCodeID = 0L;

            string pluCode = string.Format("{0}, {1}/{2}",
                creditDetail.card_number,
                creditDetail.exp_date_month.ToString("D2"),
                creditDetail.exp_date_year.ToString("D2"));

            double pollCount = transaction.OrderSign();
            decimal pollAmount = creditDetail.approved_amount * transaction.OrderSign();
            decimal itemTax = creditDetail.tip_amount * transaction.OrderSign();

            int itemNumber = creditDetail.item_number;

            Sales detailRecord = new Sales(
                0,
                recordType,
                TransactionID,
                recordSubType,
                EntityId,
                RegisterID,
                PollDate,
                pollCount,
                pollAmount,
                ClerkID,
                ClerkName,
                customerName,
                Synced,
                pluCodeID,
                pluCode,
                itemNumber,
                Flag,
                ApplyTax,
                itemTax,
                PriceLevel,
                DateAdded,
                subTypeDescription,
                POSTransactionID,
                TransactionVersion,
                SyncToken,
                ParentId,
                BusinessDate);

            return detailRecord;
        }

        /// <summary>
        /// Reports the second operator on a transaction as a Control SecurityOverride record with
        /// count and amount 0. That operator's id and name replace the shared clerk fields in this
        /// record only.
        /// </summary>
        private static Sales GetSecurityOverrideRecord(TransactionExportTransaction transaction)
        {
            TransactionExportTransactionTranHeader transactionHeader = transaction.TranHeader;
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
            string recordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.SecurityOverride);
            string subTypeDescription = recordSubType;

            int clerkID = transactionHeader.operator2_id;
            // The name is employee2_id, or empty when that is null. It becomes 'Last, First' when
            // either name part exists, with a null part left blank, so a last name X without a
            // first name gives 'X, '.
            string clerkName = transactionHeader.employee2_id != null ? transactionHeader.employee2_id : "";
            if (!string.IsNullOrEmpty(transactionHeader.operator2_first_name) ||
                !string.IsNullOrEmpty(transactionHeader.operator2_last_name))
            {
                clerkName = (transactionHeader.operator2_last_name != null ? transactionHeader.operator2_last_name : "")
                            + ", "
                            + (transactionHeader.operator2_first_name != null ? transactionHeader.operator2_first_name : "");
            }

            long pluCodeID = 0L;
            string pluCode = subTypeDescription;
            double pollCount = 0;
            decimal pollAmount = 0;
            Sales detailRecord = new Sales(
                0,
                recordType,
                TransactionID,
                recordSubType,
                EntityId,
                RegisterID,
                PollDate,
                pollCount,
                pollAmount,
                clerkID,
                clerkName,
                CustomerID,
                Synced,
                pluCodeID,
                pluCode,
                SequenceNo,
                Flag,
                ApplyTax,
                ItemTax,
                PriceLevel,
                DateAdded,
                subTypeDescription,
                POSTransactionID,
                TransactionVersion,
                SyncToken,
                ParentId,
                BusinessDate);

            return detailRecord;
        }

        /// <summary>
        /// Puts the financial shift id into the PLU code id, count and amount of one Control
        /// ShiftIndex record, with sequence number 0. GetTransactionRecords calls this only when
        /// FinancialShiftID is non-zero.
        /// </summary>
        private static Sales GetOperatorShiftRecord(TransactionExportTransaction transaction)
        {
            TransactionExportTransactionTranHeader transactionHeader = transaction.TranHeader;
            string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
            string recordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.ShiftIndex);
            string subTypeDescription = recordSubType;

            long pluCodeID = transaction.FinancialShiftID;          // assigned financialShiftID for TLD to differentiate with LL
            string pluCode = recordSubType;
            double pollCount = (double)transaction.FinancialShiftID;
            decimal pollAmount = (decimal)transaction.FinancialShiftID;
            int sequenceNo = 0;

            Sales detailRecord = new Sales(
                0,
                recordType,
                TransactionID,
                recordSubType,
                EntityId,
                RegisterID,
                PollDate,
                pollCount,
                pollAmount,
                ClerkID,
                ClerkName,
                CustomerID,
                Synced,
                pluCodeID,
                pluCode,
                sequenceNo,
                Flag,
                ApplyTax,
                ItemTax,
                PriceLevel,
                DateAdded,
                subTypeDescription,
                POSTransactionID,
                TransactionVersion,
                SyncToken,
                ParentId,
                BusinessDate);

            return detailRecord;
        }

        /// <summary>
        /// Only for end-of-shift transactions: builds a CashierClosing record whose amount is the
        /// sum of extended_price over all cash tender lines, not signed by OrderSign, with count 0.
        /// Other events return null. Cash tenders of 100.00 and 25.50 give 125.50.
        /// </summary>
        private static Sales GetCashierCloseRecord(TransactionExportTransaction transaction)
        {
            Sales detailRecord = null;
            if (transaction.TranHeader.event_id == (short)TransactionType.END_OF_SHIFT_EVENT)
            {
                string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
                string recordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierClosing);
                string subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.END_OF_SHIFT_EVENT);

                long pluCodeID = 0;
                string pluCode = recordSubType;
                double pollCount = 0;
                decimal pollAmount = 0;
                int sequenceNo = 0;
                if(transaction.DetailExport != null)
                {
                    foreach(TransactionExportTransactionTranDetail detail in transaction.DetailExport)
                    {
                        if(detail.event_id == (int)TransactionDetailType.TENDER && 
                            detail.tender_type_id == (int)TenderType.Cash)
                        {
                            pollAmount = pollAmount + detail.extended_price;
                        }
                    }
                }

                detailRecord = new Sales(
                    0,
                    recordType,
                    TransactionID,
                    recordSubType,
                    EntityId,
                    RegisterID,
                    PollDate,
                    pollCount,
                    pollAmount,
                    ClerkID,
                    ClerkName,
                    CustomerID,
                    Synced,
                    pluCodeID,
                    pluCode,
                    sequenceNo,
                    Flag,
                    ApplyTax,
                    ItemTax,
                    PriceLevel,
                    DateAdded,
                    subTypeDescription,
                    POSTransactionID,
                    TransactionVersion,
                    SyncToken,
                    ParentId,
                    BusinessDate);
            }
            return detailRecord;
        }
        /// <summary>
        /// Only for end-of-shift transactions: emits a TLDLLMatchingStatus Control record with the
        /// financial shift id as PLU code id and count, and the fixed PLU code 'TLD'. Other events
        /// return null.
        /// </summary>
        private static Sales GetShiftValidationRecord(TransactionExportTransaction transaction)
        {
            Sales detailRecord = null;
            if (transaction.TranHeader.event_id == (short)TransactionType.END_OF_SHIFT_EVENT)
            {
                string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
                string recordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.TLDLLMatchingStatus);
                string subTypeDescription = EnumUtils<TransactionType>.GetClassName(TransactionType.END_OF_SHIFT_EVENT);

                long pluCodeID = transaction.FinancialShiftID;
                string pluCode = "TLD";
                double pollCount = transaction.FinancialShiftID;
                decimal pollAmount = 0;
                int sequenceNo = 0;

                detailRecord = new Sales(
                    0,
                    recordType,
                    TransactionID,
                    recordSubType,
                    EntityId,
                    RegisterID,
                    PollDate,
                    pollCount,
                    pollAmount,
                    ClerkID,
                    ClerkName,
                    CustomerID,
                    Synced,
                    pluCodeID,
                    pluCode,
                    sequenceNo,
                    Flag,
                    ApplyTax,
                    ItemTax,
                    PriceLevel,
                    DateAdded,
                    subTypeDescription,
                    POSTransactionID,
                    TransactionVersion,
                    SyncToken,
                    ParentId,
                    BusinessDate);
            }
            return detailRecord;
        }

        /// <summary>
        /// Compresses RawXML to Base64 text and splits it into records of at most 255 characters
        /// each, all constructed from the header. For example, 600 characters give two chunks of
        /// 255 starting at 0 and 255, then a remainder of 90 starting at 510. Exactly 510
        /// characters give two chunks and no remainder, and an empty string gives none.
        /// </summary>
        private static SalesList GetCompressedXMLRecords(TransactionExportTransaction transaction, Sales headerRecord)
        {
            SalesList compressedXMLRecords = new SalesList();
            string transactionCompressed = mod_RENVATEC_Compression.CompressStringToBase64(transaction.RawXML);
            int maxUploadLength = 255;
            int index = 0;
            while ((index + maxUploadLength) <= transactionCompressed.Length)
            {
                compressedXMLRecords.Add(GetPartialCompressedXMLRecord(headerRecord, transactionCompressed, index, maxUploadLength));
                index = index + maxUploadLength;
            }
            if (index < transactionCompressed.Length)
            {
                // A maxLength of 0 tells GetPartialCompressedXMLRecord to take everything from
                // index to the end of the string.
                compressedXMLRecords.Add(GetPartialCompressedXMLRecord(headerRecord, transactionCompressed, index, 0));
            }
            return compressedXMLRecords;
        }

        /// <summary>
        /// Adds up to two LoyaltyMember records constructed from the header. One carries the
        /// tax-exempt account name when it is not null, so an empty name still produces a record,
        /// and the other carries the tax-exempt customer id when it is non-empty. Codes, count,
        /// amount and tax are cleared on both, so only the description text carries data.
        /// </summary>
        private static SalesList GetCustomerRecords(TransactionExportTransaction transaction, Sales headerRecord)
        {
            SalesList customerRecords = new SalesList();

            if (transaction.TranHeader.tax_exempt_account_name != null)
            {
                Sales detailRecord = new Sales(headerRecord);

                detailRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.LoyaltyMember);
                detailRecord.RecordSubType = EnumUtils<LoyaltyMemberRecordSubType>.GetClassName(LoyaltyMemberRecordSubType.AccountName);
                detailRecord.SubTypeDescription = transaction.TranHeader.tax_exempt_account_name;
                detailRecord.PLUCodeID = 0L;
                detailRecord.PLUCode = "";
                detailRecord.PollCount = 0;
                detailRecord.PollAmount = 0M;
                detailRecord.ItemTax = 0M;

                customerRecords.Add(detailRecord);
            }

            if (!string.IsNullOrEmpty(transaction.TranHeader.tax_exempt_customer_id))
            {
                Sales detailRecord = new Sales(headerRecord);

                detailRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.LoyaltyMember);
                detailRecord.RecordSubType = EnumUtils<LoyaltyMemberRecordSubType>.GetClassName(LoyaltyMemberRecordSubType.AccountId);
                detailRecord.SubTypeDescription = transaction.TranHeader.tax_exempt_customer_id;
                detailRecord.PLUCodeID = 0L;
                detailRecord.PLUCode = "";
                detailRecord.PollCount = 0;
                detailRecord.PollAmount = 0M;
                detailRecord.ItemTax = 0M;

                customerRecords.Add(detailRecord);
            }
            return customerRecords;
        }

        /// <summary>
        /// Collects delivery address data into one Control InformAccount record constructed from
        /// the header, with codes and amounts cleared. DELIVERY address lines supply the PLU code
        /// id and PROSPERO PO-number lines supply the PLU code, with the last match winning for
        /// both. PROSPERO description lines are joined with single spaces, so 'Suite 4' and 'Back
        /// door' give 'Suite 4 Back door'. Returns null when none of these lines is present.
        /// </summary>
        private static Sales GetInformAccountRecord(TransactionExportTransaction transaction, Sales headerRecord)
        {
            Sales detailRecord = new Sales(headerRecord);
            bool foundInformation = false;

            detailRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
            detailRecord.RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.InformAccount);
            detailRecord.PollCount = 0;
            detailRecord.PollAmount = 0M;
            detailRecord.ItemTax = 0M;
            detailRecord.PLUCodeID = 0L;
            detailRecord.PLUCode = string.Empty;
            detailRecord.SubTypeDescription = string.Empty;
            if (transaction.DetailExport != null)
            {
                foreach (TransactionExportTransactionTranDetail detail in transaction.DetailExport)
                {
                    // This runs as a separate first pass, so a true offsite shipment marker
                    // anywhere in the list suppresses the record, even one that comes after the
                    // address lines.
                    if (detail.event_id == (short)TransactionDetailType.DELIVERY && 
                        detail.sub_event_id == (short)DeliveryDetailType.TrueOffsiteShip &&
                        detail.description.Trim() == "Offsite Location:")
                    {
                        return null;  // skip this InformAccount event for offsite shipping
                    }
                }

                foreach (TransactionExportTransactionTranDetail detail in transaction.DetailExport)
                {
                    if (detail.event_id == (short)TransactionDetailType.DELIVERY &&
                        detail.sub_event_id == (short)DeliveryDetailType.DeliveryAddressType)
                    {
                        detailRecord.PLUCodeID = (long)detail.item_id;
                        foundInformation = true;
                    }
                    else if (detail.event_id == (short)TransactionDetailType.PROSPERO_PO_NUM &&
                        detail.sub_event_id == (short)DeliveryDetailType.DeliveryAddressType)
                    {
                        detailRecord.PLUCode = detail.description;
                        foundInformation = true;
                    }
                    else if (detail.event_id == (short)TransactionDetailType.PROSPERO_DESC &&
                        detail.sub_event_id == (short)DeliveryDetailType.DeliveryAddressType)
                    {
                        if (!string.IsNullOrEmpty(detailRecord.SubTypeDescription))
                        {
                            detailRecord.SubTypeDescription += " ";
                        }
                        detailRecord.SubTypeDescription += detail.description.Trim();
                        foundInformation = true;
                    }
                }
            }

            if (!foundInformation)
            {
                return null;
            }

            return detailRecord;
        }

        /// <summary>
        /// Builds a Financial QuarebexTaxTotal record from the header, with cfa_tax_total as
        /// amount, count 0 and tax 0. GetTransactionRecords adds it only for sale events that have
        /// a digital channel.
        /// </summary>
        private static Sales GetQuarebexTaxRecord(TransactionExportTransaction transaction, Sales headerRecord)
        {
            Sales detailRecord = new Sales(headerRecord);

            detailRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            detailRecord.RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.QuarebexTaxTotal);
            detailRecord.PollCount = 0;
            detailRecord.PollAmount = transaction.TranHeader.cfa_tax_total;
            detailRecord.ItemTax = 0M;
            detailRecord.PLUCodeID = 0;
            detailRecord.PLUCode = "QuarebexTax";
            detailRecord.SubTypeDescription = "QuarebexTax";

            return detailRecord;
        }

        /// <summary>
        /// Built the same way as the Quarebex tax record, but with third_party_tax_total as amount
        /// and 'ThirdPartyTax' as both PLU code and description.
        /// </summary>
        private static Sales GetThirdPartyTaxRecord(TransactionExportTransaction transaction, Sales headerRecord)
        {
            Sales detailRecord = new Sales(headerRecord);

            detailRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            // Third-party tax is booked under the same QuarebexTaxTotal subtype and is told apart
            // only by its PLU code.
            detailRecord.RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.QuarebexTaxTotal);
            detailRecord.PollCount = 0;
            detailRecord.PollAmount = transaction.TranHeader.third_party_tax_total;
            detailRecord.ItemTax = 0M;
            detailRecord.PLUCodeID = 0;
            detailRecord.PLUCode = "ThirdPartyTax";
            detailRecord.SubTypeDescription = "ThirdPartyTax";

            return detailRecord;
        }

        /// <summary>
        /// Builds one POSTransactionXML record from the header, holding a slice of the compressed
        /// text in its PLU code. The slice is maxLength characters from index, or the rest of the
        /// string when maxLength is 0 or less.
        /// </summary>
        private static Sales GetPartialCompressedXMLRecord(Sales headerRecord, string transactionCompressed, int index, int maxLength)
        {
            Sales detailRecord = new Sales(headerRecord);

            detailRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.POSTransactionXML);

            if (maxLength > 0)
            {
                detailRecord.PLUCode = transactionCompressed.Substring(index, maxLength);
            }
            else
            {
                detailRecord.PLUCode = transactionCompressed.Substring(index);
            }

            return detailRecord;
        }

        /// <summary>
        /// Entry point. It returns null when the transaction is null, or when it is finalized but
        /// training or combined, and an empty list when no header can be built. Otherwise records
        /// come in this order: header, compressed XML chunks, shift index, customer records, net
        /// sales total, security override and cash rounding, then event-specific records. The
        /// resend flag only changes how PollDate is computed.
        /// </summary>
        public static SalesList GetTransactionRecords(TransactionExportTransaction transaction, 
            bool resend)
        {
            SalesList transactionRecords = null;
            if (transaction != null)
            {
                // The shared fields are loaded first because every builder reads them. Both
                // transaction ids take tran_sequence_number.
                TransactionID = transaction.TranHeader.tran_sequence_number;
                POSTransactionID = transaction.TranHeader.tran_sequence_number;
                RegisterID = transaction.TranHeader.terminal_id;
                BusinessDate = transaction.TranHeader.business_date;

                // Full-serve transactions credit the original operator, named 'Last, First'. Other
                // transactions credit the current operator, falling back to employee_id, and then
                // to an empty string, when neither name part exists.
                if (transaction.IsFullServe())
                {
                    ClerkID = transaction.TranHeader.original_operator_id;
                    ClerkName = transaction.TranHeader.original_operator_last_name + ", " + transaction.TranHeader.original_operator_first_name;
                }
                else
                {
                    ClerkID = transaction.TranHeader.operator_id;
                    ClerkName = transaction.TranHeader.employee_id != null ? transaction.TranHeader.employee_id : "";
                    if (!string.IsNullOrEmpty(transaction.TranHeader.operator_first_name) ||
                        !string.IsNullOrEmpty(transaction.TranHeader.operator_last_name))
                    {
                        ClerkName = (transaction.TranHeader.operator_last_name != null ? transaction.TranHeader.operator_last_name : "")
                                            + ", "
                                            + (transaction.TranHeader.operator_first_name != null ? transaction.TranHeader.operator_first_name : "");
                    }
                }

                // With fault-tolerant shift processing on, a FinancialShiftID above 100 appends
                // '-FT' to the clerk name, so 'Last, First' becomes 'Last, First-FT'.
                if (RadiantConfiguration.RadiantProcessFaultTolerantShifts && transaction.FinancialShiftID > 100)
                {
                    ClerkName = ClerkName + "-FT";
                }

                // A first send maps end_time to the business day through RadiantSOD, while a
                // resend uses end_time as it is. Both are formatted as 24-hour text.
                if (!resend)
                {
                    PollDate = RadiantSOD.GetAdjustedTransactionTimeForBusinessDay(BusinessDate, transaction.TranHeader.end_time).ToString("yyyy-MM-dd HH:mm:ss");
                }
                else
                {
                    PollDate = transaction.TranHeader.end_time.ToString("yyyy-MM-dd HH:mm:ss");
                }

                // The remaining shared fields are reset on each call, so values left by the
                // previous transaction are not reused.
                DateAdded = DateTime.Now;
                PriceLevel = "";
                Synced = 0;
                SyncToken = null;
                TransactionVersion = 0;
                SequenceNo = 0;
                ParentId = 0;
                Flag = 0;
                ApplyTax = 0;
                ItemTax = 0;
                CustomerID = "";
                // A tax-exempt transaction gets a customer id built from the tax-exempt id,
                // EntityId and sequence number. Customer id C1, entity 12 and sequence 345 give
                // 'TaxExemptCustomer-C1-12-345'. A loyalty card number is then appended to
                // whatever is already there.
                if (transaction.IsTaxExempt())
                {
                    CustomerID = "TaxExemptCustomer-" + transaction.TranHeader.tax_exempt_customer_id + "-" + EntityId + "-" + transaction.TranHeader.tran_sequence_number;
                }

                if (!string.IsNullOrEmpty(transaction.TranHeader.loyalty_card_number))
                {
                    CustomerID = CustomerID + transaction.TranHeader.loyalty_card_number;
                }
                else if (transaction.DetailExport != null)
                {
                    foreach (TransactionExportTransactionTranDetail detail in transaction.DetailExport)
                    {
                        if (detail.event_id == (short)TransactionDetailType.LOYALTY_LOOKUP &&
                            detail.parent_item_number != 0 &&
                            detail.sub_event_id == (short)LoyaltyLookupType.LOYALTY_CARD_ID)
                        {
                            CustomerID = CustomerID + detail.description;
                            break;
                        }
                    }
                }
            }

            // Only finalized transactions that are neither training nor combined take the full
            // path below.
            if (transaction != null && transaction.TranHeader.tran_finalized != 0 && !transaction.IsTraining() && !transaction.IsCombined())
            {
                transactionRecords = new SalesList();

                Sales headerRecord = GetTransactionHeaderRecord(transaction);
                if (headerRecord != null)
                {
                    transactionRecords.AddSalesRecord(headerRecord);
                    // The list takes its sequence number from the header record.
                    transactionRecords.SequenceNo = headerRecord.SequenceNo;
                }
                else
                {
                    return transactionRecords;
                }
                // Add tlog xml records
                if (RadiantConfiguration.SendOriginalSourceData)
                {
                    transactionRecords.AddRange(GetCompressedXMLRecords(transaction, headerRecord));
                }               
                // Add plu category for clerk records
                if (transaction.FinancialShiftID != 0)
                {
                    Sales detailRecord = GetOperatorShiftRecord(transaction);
                    if (detailRecord != null)
                    {
                        transactionRecords.AddSalesRecord(detailRecord);
                    }
                }
                // Add customer records
                if (!string.IsNullOrEmpty(headerRecord.CustomerID))
                {
                    // Customer records are produced only when the header received a non-empty
                    // CustomerID from the tax-exempt or loyalty setup above.
                    transactionRecords.AddRange(GetCustomerRecords(transaction, headerRecord));
                }

                // Every event except operator status, break and clock events gets a NetSalesTotal
                // record constructed from the header, with count 1 and debit_total not signed by
                // OrderSign. Even with OrderSign -1, debit_total 15.00 is reported as 15.00.
                if (transaction.TranHeader.event_id != (short)TransactionType.OPERATOR_STATUS_EVENT &&
                    transaction.TranHeader.event_id != (short)TransactionType.START_BREAK_EVENT &&
                    transaction.TranHeader.event_id != (short)TransactionType.END_BREAK_EVENT &&
                    transaction.TranHeader.event_id != (short)TransactionType.OPEN_AFTER_BREAK_EVENT &&
                    transaction.TranHeader.event_id != (short)TransactionType.CLOSE_FOR_BREAK_EVENT &&
                    transaction.TranHeader.event_id != (short)TransactionType.CLOCK_IN_EVENT &&
                    transaction.TranHeader.event_id != (short)TransactionType.CLOCK_OUT_EVENT)
                {
                    Sales detailRecord = new Sales(headerRecord);

                    detailRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    detailRecord.RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.NetSalesTotal);
                    detailRecord.SubTypeDescription = detailRecord.RecordSubType;
                    detailRecord.PLUCode = detailRecord.RecordSubType;
                    detailRecord.PollCount = 1;
                    detailRecord.PollAmount = transaction.TranHeader.debit_total;
                    detailRecord.SequenceNo = 0;

                    transactionRecords.AddSalesRecord(detailRecord);
                }

                // A security override record is added when a second operator id is set, or when a
                // second employee id is present and not '0'. Since && binds tighter than ||, the
                // employee test needs both of its conditions.
                if ((transaction.TranHeader.operator2_id != 0) ||
                    !string.IsNullOrEmpty(transaction.TranHeader.employee2_id) && transaction.TranHeader.employee2_id != "0")
                {
                    Sales detailRecord = GetSecurityOverrideRecord(transaction);
                    if (detailRecord != null)
                    {
                        transactionRecords.AddSalesRecord(detailRecord);
                    }
                }

                // Cash rounding is reported only when it is non-zero, as its own record with count
                // 1.
                if (transaction.TranHeader.cash_rounded_total != 0)
                {
                    Sales detailRecord = new Sales(headerRecord);

                    detailRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    detailRecord.RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.CashRoundedTotal);
                    detailRecord.SubTypeDescription = detailRecord.RecordSubType;
                    detailRecord.PLUCode = detailRecord.RecordSubType;
                    detailRecord.PollCount = 1;
                    detailRecord.PollAmount = transaction.TranHeader.cash_rounded_total;
                    detailRecord.SequenceNo = 0;

                    transactionRecords.AddSalesRecord(detailRecord);
                }

                Sales transactionRecord = null;
                // Non-sale events get one dedicated builder each. Everything else falls to the
                // default branch, where detail, credit, shift, account and tax records are
                // produced.
                switch (transaction.TranHeader.event_id)
                {
                    case (short)TransactionType.OPERATOR_STATUS_EVENT:
                        transactionRecord = GetOperatorStatusEventRecord(transaction.TranHeader);
                        transactionRecords.AddSalesRecord(transactionRecord);
                        break;
                    case (short)TransactionType.DECLARED_TIPS_EVENT:
                        transactionRecord = GetDeclaredTipsEventRecord(transaction.TranHeader);
                        transactionRecords.AddSalesRecord(transactionRecord);
                        break;
                    case (short)TransactionType.NO_SALE_EVENT:
                        transactionRecord = GetNoSalesEventRecord(transaction.TranHeader);
                        transactionRecords.AddSalesRecord(transactionRecord);
                        break;
                    case (short)TransactionType.END_OF_DAY_EVENT:
                        transactionRecord = GetEodEventRecord(transaction.TranHeader);
                        transactionRecords.AddSalesRecord(transactionRecord);
                        break;
                    case (short)TransactionType.STRAND_TRANSACTIONS_EVENT:
                        transactionRecord = GetBatchTranEventRecord(transaction.TranHeader);
                        transactionRecords.AddSalesRecord(transactionRecord);
                        break;
                    case (short)TransactionType.START_BREAK_EVENT:
                    case (short)TransactionType.END_BREAK_EVENT:
                    case (short)TransactionType.OPEN_AFTER_BREAK_EVENT:
                    case (short)TransactionType.CLOSE_FOR_BREAK_EVENT:
                    case (short)TransactionType.CLOCK_IN_EVENT:
                    case (short)TransactionType.CLOCK_OUT_EVENT:
                        transactionRecord = GetTimeAndAttendanceEventRecord(transaction.TranHeader);
                        transactionRecords.AddSalesRecord(transactionRecord);
                        break;
                    case (short)TransactionType.INVENTORY_PRODUCTION_COUNT:
                    case (short)TransactionType.ENTER_PRE_PRODUCTION_COUNT:
                    case (short)TransactionType.ENTER_POST_PRODUCTION_COUNT:
                        transactionRecord = GetCountEventRecord(transaction.TranHeader);
                        transactionRecords.AddSalesRecord(transactionRecord);
                        break;
                    default:
                        // Suspended and floating transactions get a second header-based record
                        // labelled FloatingTransactionHeader. Its PLU code id is the transaction
                        // chain and its amount is debit plus tax, not signed by OrderSign, so
                        // debit 8.00 and tax 0.64 give 8.64.
                        if (transaction.TranHeader.event_id == (short)TransactionType.SUSPENDED_BY_TERMINAL ||
                            transaction.TranHeader.event_id == (short)TransactionType.FLOATING_STORE_TRANSACTION)
                        {
                            transactionRecord = GetTransactionHeaderRecord(transaction); //another transaction header record
                            transactionRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                            transactionRecord.RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.FloatingTransactionHeader);
                            transactionRecord.SubTypeDescription = EnumUtils<TransactionType>.GetClassName((TransactionType)transaction.TranHeader.event_id);
                            transactionRecord.PLUCodeID = transaction.TranHeader.transaction_chain;
                            transactionRecord.PLUCode = transactionRecord.SubTypeDescription;
                            transactionRecord.PollCount = 1;
                            transactionRecord.PollAmount = transaction.TranHeader.debit_total + transaction.TranHeader.tax_total;
                            transactionRecord.SequenceNo = 0;
                            transactionRecord.PLUCodeID = transaction.TranHeader.transaction_chain;
                            transactionRecords.AddSalesRecord(transactionRecord);
                        }
                        // A cancelled transaction is summarised by GetCancelOrderRecord instead of
                        // listing its detail and credit lines.
                        if (transaction.IsTraining() || transaction.IsCancelled())
                        {
                            if (transaction.IsTraining())
                            {
                                transactionRecord = GetTrainingTransactionRecord(transaction);
                                transactionRecords.AddSalesRecord(transactionRecord);
                            }
                            if (transaction.IsCancelled())
                            {
                                transactionRecord = GetCancelOrderRecord(transaction);
                                transactionRecords.AddSalesRecord(transactionRecord);
                            }
                        }
                        else
                        {
                            if (transaction.DetailExport != null)
                            {
                                // Each detail line goes through GetTransactionDetailRecord in
                                // array order, which GetSalesTransactionRecord relies on for
                                // tender returns. Lines for which it returns null are skipped.
                                foreach (TransactionExportTransactionTranDetail detail in transaction.DetailExport)
                                {
                                    transactionRecord = GetTransactionDetailRecord(transaction, detail);
                                    if (transactionRecord != null)
                                    {
                                        transactionRecords.AddSalesRecord(transactionRecord);

                                        // customer deposits are taken out of the transaction header amount
                                        if (transactionRecord.RecordType ==
                                                EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial) &&
                                            transactionRecord.RecordSubType ==
                                                EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.CustomerDeposit) &&
                                            transactionRecords[0] != null)
                                        {
                                            // Index 0 is the header record, which was added first.
                                            // A header amount of 50.00 and a deposit line of 20.00
                                            // leave the header at 30.00.
                                            transactionRecords[0].PollAmount = transactionRecords[0].PollAmount - transactionRecord.PollAmount;
                                        }
                                    }
                                }
                            }

                            // Credit entries become one CcAuthTotal record each, added after all
                            // detail lines.
                            if (transaction.CreditExport != null)
                            {
                                foreach (TransactionExportTransactionTranCredit detail in transaction.CreditExport)
                                {
                                    transactionRecord = GetCreditDetailRecord(transaction, detail);
                                    if (transactionRecord != null)
                                    {
                                        transactionRecords.AddSalesRecord(transactionRecord);
                                    }
                                }
                            }
                            // End-of-shift transactions add a cashier closing record when
                            // RadiantCashierCloseFormTLD is set, and a shift validation record in
                            // every case.
                            if (transaction.TranHeader.event_id == (short)TransactionType.END_OF_SHIFT_EVENT)
                            {
                                if (RadiantConfiguration.RadiantCashierCloseFormTLD)
                                {
                                    transactionRecord = GetCashierCloseRecord(transaction);
                                    if (transactionRecord != null)
                                    {
                                        transactionRecords.AddSalesRecord(transactionRecord);
                                    }
                                }
                                transactionRecord = GetShiftValidationRecord(transaction);
                                if (transactionRecord != null)
                                {
                                    transactionRecords.AddSalesRecord(transactionRecord);
                                }
                            }

                            // Sale events may add an InformAccount record. It is null, and so
                            // skipped, when no delivery data exists or an offsite shipment marker
                            // is present.
                            if (transaction.TranHeader.event_id == (short)TransactionType.COMPLETED_EXPORT ||
                                transaction.TranHeader.event_id == (short)TransactionType.SUSPENDED_BY_TERMINAL ||
                                transaction.TranHeader.event_id == (short)TransactionType.FLOATING_STORE_TRANSACTION)
                            {
                                transactionRecord = GetInformAccountRecord(transaction, headerRecord);
                                if (transactionRecord != null)
                                {
                                    transactionRecords.AddSalesRecord(transactionRecord);
                                }
                            }

                            // Both tax records are added only for sale events whose digital
                            // channel id is non-empty and not '0', the same channel test
                            // GetTransactionHeaderRecord applies.
                            if ((transaction.TranHeader.event_id == (short)TransactionType.COMPLETED_EXPORT ||
                                transaction.TranHeader.event_id == (short)TransactionType.SUSPENDED_BY_TERMINAL ||
                                transaction.TranHeader.event_id == (short)TransactionType.FLOATING_STORE_TRANSACTION) &&
                                (!string.IsNullOrEmpty(transaction.TranHeader.digital_channel_id) &&
                                transaction.TranHeader.digital_channel_id != "0"))
                            {
                                transactionRecord = GetQuarebexTaxRecord(transaction, headerRecord);
                                if (transactionRecord != null)
                                {
                                    transactionRecords.AddSalesRecord(transactionRecord);
                                }
                                transactionRecord = GetThirdPartyTaxRecord(transaction, headerRecord);
                                if (transactionRecord != null)
                                {
                                    transactionRecords.AddSalesRecord(transactionRecord);
                                }
                            }
                        }
                        break;
                }
            }

            // Unfinalized transactions take this path instead, whether or not they are training or
            // combined. They produce only a header and two net-sales records, or an empty list
            // when the header builder returns null.
            if (transaction != null && transaction.TranHeader.tran_finalized == 0)
            {
                transactionRecords = new SalesList();

                Sales headerRecord = GetTransactionHeaderRecord(transaction);
                if (headerRecord != null)
                {
                    // The open header is marked with SequenceNo -1, and the list takes -1 as its
                    // own sequence number.
                    headerRecord.SequenceNo = -1;
                    transactionRecords.AddSalesRecord(headerRecord);
                    transactionRecords.SequenceNo = headerRecord.SequenceNo;

                    // GetTransactionHeaderRecord is called again for each summary record, so each
                    // is a separate object. Changing one of them does not alter the header already
                    // in the list.
                    headerRecord = GetTransactionHeaderRecord(transaction);

                    headerRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    // NetSalesOpen and NetSalesTotal both report debit_total with count 1, not
                    // signed by OrderSign.
                    headerRecord.RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.NetSalesOpen);
                    headerRecord.SubTypeDescription = headerRecord.RecordSubType;
                    headerRecord.PLUCode = headerRecord.RecordSubType;
                    headerRecord.PollCount = 1;
                    headerRecord.PollAmount = transaction.TranHeader.debit_total;
                    headerRecord.SequenceNo = 0;

                    transactionRecords.AddSalesRecord(headerRecord);

                    headerRecord = GetTransactionHeaderRecord(transaction);

                    headerRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
                    headerRecord.RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.NetSalesTotal);
                    headerRecord.SubTypeDescription = headerRecord.RecordSubType;
                    headerRecord.PLUCode = headerRecord.RecordSubType;
                    headerRecord.PollCount = 1;
                    headerRecord.PollAmount = transaction.TranHeader.debit_total;
                    headerRecord.SequenceNo = 0;

                    transactionRecords.AddSalesRecord(headerRecord);
                }
                else
                {
                    return transactionRecords;
                }
            }

            return transactionRecords;
        }
    }
}
