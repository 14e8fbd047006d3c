/*
 * Converts one POS log transaction into flat SalesMainDetail rows: a header row; item, modifier,
 * combo, discount, tax, tender, rounding and supplementary rows; control rows for payments,
 * refunds, cancels, training, cashier and day events; and a separate list of speed-of-service
 * rows. A caller constructs it with the transaction, sets EntityId, the service type mapping, the
 * batch id and the card flags, then calls GetTransactionRecords, which fills SalesList and
 * SpeedOfService. The private properties hold shared state: the IDs, clerk, poll date, SequenceNo,
 * ParentId, tax and price level. SetMandatoryFields seeds them and the handlers move SequenceNo
 * and the clerk data as they walk the transaction. Every row builder copies whatever values these
 * hold at the moment it is called.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Xml;
using X = System.Xml;

namespace Brinofen.ARTS
{
    /// <summary>
    /// Built around a single POSLogTransaction held in Transaction. The row builders read the
    /// private properties below rather than taking them as parameters, so the values present at
    /// call time decide each row's IDs, clerk, sequence and parent.
    /// </summary>
    public class ARTSTransactionRecords
    {
        /// <summary>
        /// Set from the log's SequenceNumber by SetMandatoryFields and written into the
        /// TransactionID of every row.
        /// </summary>
        private long TransactionID { get; set; }
        /// <summary>
        /// Parsed from ReceiptNumber with Convert.ToInt64 and also stamped on every row.
        /// </summary>
        public long POSTransactionID { get; set; }
        /// <summary>
        /// Supplied by the caller and copied into EntityID of every row; nothing in this class sets
        /// it.
        /// </summary>
        public int EntityId { get; set; }
        /// <summary>
        /// The workstation id is narrowed through Convert.ToInt16, so a value outside the Int16
        /// range throws OverflowException in SetMandatoryFields.
        /// </summary>
        private int RegisterID { get; set; }
        /// <summary>
        /// Layout used for PollDate, authorization times and speed-of-service timestamps:
        /// four-digit year, month and day, then 24-hour time to the second.
        /// </summary>
        private const string DatabaseNeutralDateFormatWithSecond = "yyyy-MM-dd HH:mm:ss";
        /// <summary>
        /// Matched case-insensitively against a control transaction's ApplicationEvent, and also
        /// used as the RecordSubType of the speed-of-service header row.
        /// </summary>
        private const string SpeedOfServiceText = "Speed of Service";
        private const string SpeedOfServiceSubType = "SOS";
        /// <summary>
        /// Holds the first string found in Transaction.Items, or empty when there is no
        /// transaction; it is read once in the constructor.
        /// </summary>
        public string StoreNumber { get; set; }
        /// <summary>
        /// Mapping text handed to ArtsEnums.MapToPosServiceType when the header row is built.
        /// </summary>
        public string POSServiceTypeMapping { get; set; }
        /// <summary>
        /// Cut to 32 characters and placed third in the pipe-joined credit card description.
        /// </summary>
        public string BatchId { get; set; }
        /// <summary>
        /// When true, gift card tenders and gift card sales also emit a card-number control row.
        /// </summary>
        public bool StoreCustomerGiftCard { get; set; }
        /// <summary>
        /// When true, a tender whose row PLUCode reads CREDITDEBIT also emits a credit card control
        /// row, provided its first item is a TenderCreditDebit of card type Credit.
        /// </summary>
        public bool StoreCustomerCreditCard { get; set; }
        /// <summary>
        /// Stays null unless the log carries a BusinessDayDate element.
        /// </summary>
        private DateTime? BusinessDay { get; set; }
        private int ClerkID { get; set; }
        private string ClerkName { get; set; }
        private int Synced { get; set; }
        /// <summary>
        /// Holds the formatted POSLogDateTime and is left unchanged when the log has none. It is
        /// used as the PollDate of rows and as the fallback authorization time on credit card rows.
        /// </summary>
        private string PollDate { get; set; }
        private string SyncToken { get; set; }
        private int TransactionVersion { get; set; }
        /// <summary>
        /// Seeded from the first string in Transaction.Items1 and copied into the header row. Each
        /// GetSalesTransactionRecord call clears it and may refill it from the first tax entry's
        /// Reason, so later rows see whatever value the last builder left.
        /// </summary>
        private string PriceLevel { get; set; }
        private DateTime DateAdded { get; set; }
        /// <summary>
        /// Running sequence number read by every row builder. Line items set it from their
        /// SequenceNumber and discounts overwrite it with their own. Deletion, refund, training and
        /// speed-of-service rows increment it before use.
        /// </summary>
        private int SequenceNo { get; set; }
        /// <summary>
        /// Parent sequence for the row being built. GetSalesTransactionRecord sets it from its
        /// argument, or to 0 for cancelled and gift card rows, and speed-of-service rows copy
        /// whatever value was left.
        /// </summary>
        private long? ParentId { get; set; }
        private int Flag { get; set; }
        /// <summary>
        /// Set to 1 when the current sales row's first tax amount is non-zero and 0 otherwise; it
        /// is reset at the start of each sales row build.
        /// </summary>
        private int ApplyTax { get; set; }
        /// <summary>
        /// Holds the first tax amount of the current sales row, or null when that row has no tax
        /// entry.
        /// </summary>
        private decimal? ItemTax { get; set; }
        /// <summary>
        /// Set empty by SetMandatoryFields and placed into the CustomerID of sales rows; cancelled
        /// or voided sales items then receive the line item's Reason there instead.
        /// </summary>
        private string CustomerID { get; set; }
        /// <summary>
        /// Status of the retail transaction, or empty when there is none.
        /// GetTransactionHeaderRecord decides from it whether to continue, skip or throw.
        /// </summary>
        public string TransactionStatus { get; set; }

        /// <summary>
        /// Source transaction; it is readonly and checked for null in the constructor.
        /// </summary>
        public readonly POSLogTransaction Transaction;
        /// <summary>
        /// Output rows; GetTransactionRecords replaces this with a new list at its start.
        /// </summary>
        public SalesMainDetailList SalesList = new SalesMainDetailList();
        /// <summary>
        /// Speed-of-service rows, kept apart from SalesList; the first row is a zeroed copy of the
        /// header.
        /// </summary>
        public SalesMainDetailList SpeedOfService = new SalesMainDetailList();

        /// <summary>
        /// Set by the header builder for the Delivered, Finished, InProcess, Voided and Totaled
        /// statuses. When true, GetTransactionRecords returns before adding anything, leaving
        /// SalesList empty.
        /// </summary>
        public bool SkipTransaction { get; set; }

        /// <summary>
        /// Overwritten from TrainingModeFlag in SetMandatoryFields, so a value set by the caller
        /// before GetTransactionRecords has no effect.
        /// </summary>
        public bool IsTrainingMode { get; set; }


        /// <summary>
        /// A null transaction leaves StoreNumber empty and then throws NullReferenceException, so
        /// every constructed instance holds a transaction.
        /// </summary>
        public ARTSTransactionRecords(POSLogTransaction tran)
        {
            Transaction = tran;

            StoreNumber = GetRetailStoreNumber();

            if (Transaction == null)
                throw new NullReferenceException("ARTSTransactionRecords POSLogTransaction cannot be null after creation");
        }

        /// <summary>
        /// Casts the enum value returned by ArtsEnums.MapToPosServiceType to its integer for the
        /// header row.
        /// </summary>
        private static int GetPOSServiceType(ArtsDestinationTypes destinationType, string posServiceType, string serviceTypeMappings)
        {
            return (int)ArtsEnums.MapToPosServiceType(destinationType, posServiceType, serviceTypeMappings);
        }

        /// <summary>
        /// Generate Transaction Header record
        /// </summary>
        /// <returns></returns>
        private SalesMainDetail GetTransactionHeaderRecord(POSLogRetailTransaction retailTransaction)
        {
            // Both type strings start as Undefined and stay that way when there is no retail
            // transaction; otherwise both become the DestinationType.
            string originalType = "Undefined", transType = originalType;
            var posServiceType = 0;
            decimal totalAmt = 0;
            var itemQty = 1;
            decimal? totalTax = null;
            // The header has no parent, and clearing the shared field keeps a value left by an
            // earlier call off this row.
            ParentId = null;

            // These statuses let processing continue: empty (no status given), Canceled,
            // PostVoided and Tendered. The comparison ignores case.
            bool canceledOrder = TransactionStatusIn("", "Canceled", "PostVoided", "Tendered");
            // These statuses mark the whole transaction as skipped. A status in neither group
            // throws below; for example, Ordered raises NotSupportedException.
            SkipTransaction = TransactionStatusIn("Delivered", "Finished", "InProcess", "Voided", "Totaled");

            if (!(canceledOrder || SkipTransaction))
            {
                throw new NotSupportedException($"TransactionStatus {TransactionStatus} is not supported");
            }

            if (retailTransaction != null)
            {
                // Enum.Parse throws ArgumentException when DestinationType is not a member name of
                // ArtsDestinationTypes.
                posServiceType = GetPOSServiceType(
                    (ArtsDestinationTypes)Enum.Parse(typeof(ArtsDestinationTypes), retailTransaction.Foodservice.DestinationType),
                    retailTransaction.GetPOSServiceType(),
                    POSServiceTypeMapping);

                // Only the first Total entry is used.
                totalAmt = retailTransaction.Total[0].Value;

                // Refunds record a count of 0. Otherwise TransactionCount is parsed, and anything
                // unparsable or below 1 becomes 1: "3" gives 3, while "0" or "abc" give 1.
                if (retailTransaction.IsRefund)
                {
                    itemQty = 0;
                }
                else if (!int.TryParse(retailTransaction.TransactionCount, out itemQty) || itemQty < 1)
                {
                    itemQty = 1;
                }

                if (retailTransaction.LineItem != null)
                {
                    // Each line item that carries a RetailTransactionTax overwrites totalTax, so
                    // the header holds the tax of the last such line item rather than a sum; with
                    // none, it stays null.
                    foreach (RetailTransactionLineItem lineItem in retailTransaction.LineItem)
                    {
                        var items = lineItem.Items ?? new object[] { };

                        var tax = (RetailTransactionTax)Array.Find(items, i => i.GetType() == typeof(RetailTransactionTax));
                        if (tax != null)
                        {
                            totalTax = tax.Amount.Value;
                        }
                    }
                }

                originalType = retailTransaction.Foodservice.DestinationType;
                transType = retailTransaction.Foodservice.DestinationType;
            }

            // Positional constructor: type H and subtype Sales, with the count and amount from
            // above. The service type goes in the slot that detail rows use for Flag, there is no
            // customer or discount, and DestinationType fills both text slots.
            var data = new SalesMainDetail
                (0, "H", TransactionID, "Sales", EntityId, RegisterID, PollDate, itemQty, totalAmt, ClerkID, ClerkName,
                "", Synced, 0, transType, SequenceNo, posServiceType, 0, totalTax, null, PriceLevel, DateAdded, originalType, POSTransactionID
                    , TransactionVersion, ParentId, BusinessDay);

            return data;
        }

        /// <summary>
        /// Check whether the TransactionStatus match with any of the specified statuses.
        /// </summary>
        /// <param name="statuses">Statuses to check for</param>
        /// <returns>True if any one of the statuses matched, else False</returns>
        private bool TransactionStatusIn(params string[] statuses)
        {
            // return false for null or empty
            if (statuses == null || statuses.Length == 0)
                return false;

            // The comparison ignores case. A null TransactionStatus would match no entry, not even
            // the empty string, because string.Equals treats null and empty as different.
            foreach (var status in statuses)
                if (string.Equals(TransactionStatus, status, StringComparison.OrdinalIgnoreCase))
                    return true;

            return false;
        }

        /// <summary>
        /// Generate Sales Transaction record
        /// </summary>
        /// <param name="lineItem"></param>
        /// <param name="itemType"></param>
        /// <param name="parentSequenceId"></param>
        /// <param name="PluCodeId"></param>
        /// <param name="isRefund"></param>
        /// <returns></returns>
        private SalesMainDetail GetSalesTransactionRecord<T>(T lineItem, TransactionDetailType itemType, long? parentSequenceId, long PluCodeId, bool isRefund)
        {
            string recordType;
            string originalType;
            string pluCode = "";
            string subType = "";
            double quantity = 0;
            decimal total = 0;
            decimal? itemDiscount = null;
            // Resets the shared per-row state. The parent comes from the argument, and the tax
            // fields and price level start empty so values from the previous row do not carry
            // over.
            ParentId = parentSequenceId;
            decimal? itemTaxTotal = null;
            ItemTax = null;
            ApplyTax = 0;
            PriceLevel = string.Empty;

            // Each case sets the record type and fills the text, count and amount from the
            // concrete object behind lineItem. Items and combo members get I, modifiers get IM and
            // cancelled ones get IV. Discounts, tax, tender, rounding and the default case get F,
            // and supplementary records get C.
            switch (itemType)
            {
                case TransactionDetailType.Combo:
                    // Convert.ChangeType to the object's own type returns the same object, so this
                    // acts as a plain cast; a lineItem of another class throws
                    // InvalidCastException.
                    var itemCombo = (RetailTransactionItem)Convert.ChangeType(lineItem, lineItem.GetType());
                    // A cancelled combo member becomes IV but keeps the passed parent, unlike
                    // items and condiments, which set their parent to 0 when cancelled.
                    recordType = itemCombo != null && itemCombo.IsCancel ? "IV" : "I";
                    originalType = "Combo";
                    pluCode = "Combo";

                    if (itemCombo != null)
                    {
                        subType = itemCombo.Description;
                        quantity = Convert.ToDouble(itemCombo.Quantity.Value);
                        total = itemCombo.ExtendedAmount.Value;
                        // Only the first tax entry counts: its amount becomes ItemTax and its
                        // Reason becomes the price level. A non-zero amount turns ApplyTax on,
                        // while a zero amount leaves ItemTax at 0 and ApplyTax at 0.
                        if (itemCombo.Tax != null && itemCombo.Tax.Length > 0 && itemCombo.Tax[0].Amount != null)
                        {
                            ItemTax = itemCombo.Tax[0].Amount.Value;
                            PriceLevel = itemCombo.Tax[0].Reason;
                            if (itemCombo.Tax[0].Amount.Value != decimal.Zero)
                            {
                                ApplyTax = 1;
                            }
                        }
                    }
                    break;

                case TransactionDetailType.Item:
                    var item = (RetailTransactionItem)Convert.ChangeType(lineItem, lineItem.GetType());
                    recordType = item != null && item.IsCancel ? "IV" : "I";
                    // Cancelled items get parent 0 instead of the passed parent.
                    ParentId = item != null && item.IsCancel ? 0 : ParentId;
                    originalType = "Item";
                    pluCode = "Item";

                    if (item != null)
                    {
                        subType = item.Description;
                        quantity = Convert.ToDouble(item.Quantity.Value);
                        total = item.ExtendedAmount.Value;
                        if (item.Tax != null && item.Tax.Length > 0 && item.Tax[0].Amount != null)
                        {
                            ItemTax = item.Tax[0].Amount.Value;
                            PriceLevel = item.Tax[0].Reason;
                            if (item.Tax[0].Amount.Value != decimal.Zero)
                            {
                                ApplyTax = 1;
                            }
                        }
                    }
                    break;

                case TransactionDetailType.SaleOfGiftCard:
                    //saleOfGiftCard
                    var tender = (TenderGiftCard)Convert.ChangeType(lineItem, lineItem.GetType());
                    recordType = "I";
                    ParentId = 0;
                    originalType = "NonSalesItem";
                    pluCode = "NonSalesItem";

                    if (tender.Any != null)
                    {
                        foreach (XmlElement TaxItem in tender.Any)
                        {
                            switch (TaxItem.Name)
                            {
                                case "POSIdentity":
                                    // TryParse writes into the PluCodeId parameter, replacing the
                                    // passed value, and text that fails to parse sets it to 0. The
                                    // same holds for quantity and total below, and parsing uses
                                    // the current culture.
                                    long.TryParse(TaxItem.InnerText, out PluCodeId);
                                    break;
                                case "Description":
                                    subType = TaxItem.InnerText;
                                    break;
                                case "Quantity":
                                    double.TryParse(TaxItem.InnerText, out quantity);
                                    break;
                                case "ExtendedAmount":
                                    decimal.TryParse(TaxItem.InnerText, out total);
                                    break;
                            }
                        }
                    }
                    break;

                case TransactionDetailType.Condiment:
                    var itemMod = (ItemType)Convert.ChangeType(lineItem, lineItem.GetType());
                    // Modifiers are IM rows, or IV with parent 0 when cancelled.
                    recordType = itemMod != null && itemMod.IsCancel ? "IV" : "IM";
                    ParentId = itemMod != null && itemMod.IsCancel ? 0 : ParentId;
                    originalType = "ItemModifier";
                    pluCode = "ItemModifer";

                    if (itemMod != null)
                    {
                        // With an Action present, the text reads Action then Description; for
                        // example, Action No and Description Onion give No Onion.
                        subType = string.IsNullOrEmpty(itemMod.Action) ? itemMod.Description : $"{itemMod.Action} {itemMod.Description}";
                        quantity = Convert.ToDouble(itemMod.Quantity.Value);
                        total = itemMod.ExtendedAmount.Value;
                        if (itemMod.Tax != null && itemMod.Tax.Length > 0 && itemMod.Tax[0].Amount != null)
                        {
                            ItemTax = itemMod.Tax[0].Amount.Value;
                            PriceLevel = itemMod.Tax[0].Reason;
                            if (itemMod.Tax[0].Amount.Value != decimal.Zero)
                            {
                                ApplyTax = 1;
                            }
                        }
                    }
                    break;

                case TransactionDetailType.TransactionDiscount:
                    recordType = "F";
                    originalType = "Discount";
                    pluCode = "Discount";

                    var transactionDiscount = (RetailTransactionDiscount)Convert.ChangeType(lineItem, lineItem.GetType());
                    if (transactionDiscount != null)
                    {
                        // Discounts are stored as negative values, so an Amount of 2.50 gives a
                        // total of -2.50. The text comes from the reason code name of the first
                        // price derivation rule.
                        total = -transactionDiscount.Amount.Value;
                        subType = transactionDiscount.PriceDerivationRule[0].ReasonCode.Name;
                        // The count is -1 on refunds and 1 otherwise; tender, rounding and item
                        // discount rows follow the same rule.
                        quantity = isRefund ? -1 : 1;
                    }
                    break;

                case TransactionDetailType.ItemDiscount:
                    recordType = "F";
                    originalType = "Discount";
                    pluCode = "ItemDiscount";
                    var itemDisc = (RetailPriceModifierType)Convert.ChangeType(lineItem, lineItem.GetType());
                    if (itemDisc != null)
                    {
                        // The modifier's Item is taken as a RetailPriceModifierTypeAmount, and its
                        // value is negated into both total and ItemDiscount; for example, 1.00
                        // gives -1.00 in each.
                        var itemDiscAmount = (RetailPriceModifierTypeAmount)Convert.ChangeType(itemDisc.Item, itemDisc.Item.GetType());
                        subType = itemDisc.ReasonCode;
                        quantity = isRefund ? -1 : 1;
                        if (itemDiscAmount != null)
                        {
                            total = -itemDiscAmount.Value;
                            itemDiscount = -itemDiscAmount.Value;
                        }
                    }

                    break;

                case TransactionDetailType.Tax:
                    recordType = "F";
                    originalType = "Tax";
                    pluCode = "Tax";
                    var tax = (RetailTransactionTax)Convert.ChangeType(lineItem, lineItem.GetType());
                    if (tax != null)
                    {
                        // A null or empty Reason falls back to the text Tax, and tax rows carry a
                        // count of 0.
                        subType = tax.Reason ?? String.Empty;
                        if (subType.Length <= 0) subType = originalType;
                        total = tax.Amount.Value;
                        quantity = 0;
                    }
                    break;

                case TransactionDetailType.Tender:
                    recordType = "F";
                    originalType = "Payment";


                    var tenderType = (RetailTransactionTender)Convert.ChangeType(lineItem, lineItem.GetType());
                    if (tenderType != null)
                    {
                        // The sub tender type takes precedence over the tender type. Cash tenders
                        // then take the trimmed ReasonCode in its place. Gift cards with a
                        // ReasonCode move the gift card text into pluCode and the ReasonCode into
                        // subType. For other tenders, pluCode holds the trimmed ReasonCode.
                        subType = !string.IsNullOrEmpty(tenderType.SubTenderType) ? tenderType.SubTenderType : tenderType.TenderType;
                        pluCode = (tenderType.ReasonCode ?? string.Empty).Trim();
                        // The comparison against the enum member's name is case-sensitive, while
                        // the gift card test below upper-cases first.
                        if (subType == Enum.GetName(typeof(ArtsTenderTypeCode), ArtsTenderTypeCode.Cash))
                        {
                            subType = (tenderType.ReasonCode ?? string.Empty).Trim();
                        }
                        else if (subType.ToUpper() == "GIFTCARD" && !string.IsNullOrEmpty(tenderType.ReasonCode))
                        {
                            pluCode = subType;
                            subType = tenderType.ReasonCode;
                        }

                        total = tenderType.Amount.Value;
                        quantity = isRefund ? -1 : 1;
                    }
                    break;

                case TransactionDetailType.TransactionRounding:
                    recordType = "F";
                    originalType = "Rounding";
                    pluCode = "Rounding";
                    subType = String.Empty;

                    var roundingRule = (AmountCommonData)Convert.ChangeType(lineItem, lineItem.GetType());
                    if (roundingRule != null)
                    {
                        // Rounding keeps the sign of the logged value; only the count follows the
                        // refund rule.
                        total = roundingRule.Value;
                        quantity = isRefund ? -1 : 1;
                    }
                    break;

                case TransactionDetailType.TransactionSupplementaryRecord:
                    recordType = "C";
                    originalType = "Undefined";
                    pluCode = "Undefined";

                    var supplementaryRecord = (RetailTransactionSupplementary)Convert.ChangeType(lineItem, lineItem.GetType());
                    if (supplementaryRecord != null)
                    {
                        // The supplementary type, or Undefined when it is null, fills all three
                        // text slots. The quantity defaults to 1 and the amount to 0 when absent.
                        string supType = supplementaryRecord.SupplementaryRecordType ?? "Undefined";
                        subType = supType;
                        recordType = "C";
                        originalType = supType;
                        pluCode = supType;
                        quantity = (double)(supplementaryRecord.Quantity ?? 1.0M);
                        total = supplementaryRecord.Amount ?? 0M;

                        // Advertising is renamed AdvertisingFee in all three slots. ServiceCharge
                        // keeps its type but takes the record's Description as pluCode. Other
                        // types keep the values set above.
                        switch (supplementaryRecord.SupplementaryRecordType)
                        {
                            case "Advertising":
                                subType = "AdvertisingFee";
                                originalType = "AdvertisingFee";
                                pluCode = "AdvertisingFee";
                                break;

                            case "ServiceCharge":
                                subType = supType;
                                originalType = supType;
                                pluCode = supplementaryRecord.Description;
                                break;
                        }
                    }
                    break;

                // Unrecognised detail types still produce an F row with Undefined text, a zero
                // count and a zero total.
                default:
                    recordType = "F";
                    originalType = "Undefined";
                    pluCode = "Undefined";
                    break;
            }

            // The argument order mirrors GetControlInfoRecord, where the 15th argument is its
            // pluCode parameter and the 23rd is its subTypeDescription. Here the local subType
            // fills the 15th slot and the local pluCode fills the 23rd.
            var data = new SalesMainDetail
                (0, recordType, TransactionID, originalType, EntityId, RegisterID, PollDate, quantity, total, ClerkID, ClerkName,
                CustomerID, Synced, PluCodeId, subType, SequenceNo, Flag, ApplyTax, ItemTax, itemDiscount, PriceLevel, DateAdded, pluCode, POSTransactionID
                    , TransactionVersion, ParentId, BusinessDay);

            return data;
        }

        /// <summary>
        /// Builds a control or financial row from the shared transaction fields. It has no tax,
        /// discount, price level or parent, PLUCodeID is 0, and a null customerId becomes empty.
        /// </summary>
        private SalesMainDetail GetControlInfoRecord(string recordType, string recordSubType, decimal pollAmount, string subTypeDescription, double pollCount, string pluCode, string customerId = null)
        {
            var data = new SalesMainDetail
                (0, recordType, TransactionID, recordSubType, EntityId, RegisterID, PollDate, pollCount, pollAmount, ClerkID, ClerkName,
                  customerId ?? string.Empty, Synced, 0, pluCode, SequenceNo, Flag, 0, null, null, "", DateAdded, subTypeDescription, POSTransactionID
                    , TransactionVersion, null, BusinessDay);

            return data;
        }

        /// <summary>
        /// Starts from a generic Staff Amenity voucher row for the tender amount. When the first
        /// customer holds a worker whose first name part reads STAFF AMENITY in any case, the clerk
        /// is replaced by that worker. The description then becomes the id, a comma and the full
        /// name, for example 42 followed by the name.
        /// </summary>
        private SalesMainDetail GetControlInfoRecordForStaffAmenity(decimal pollAmount, RetailTransactionCustomer[] retailTransactionCustomer)
        {
            var data = GetControlInfoRecord("C", "Vouchers", pollAmount, "Staff Amenity", 1, "Staff Amenity");

            // An empty customer array returns the generic row unchanged.
            if (retailTransactionCustomer.Length == 0) return data;

            if (retailTransactionCustomer[0].GetType() == typeof(RetailTransactionCustomer))
            {
                RetailTransactionCustomer customer = retailTransactionCustomer[0];
                if (customer.Item1.GetType() == typeof(RetailTransactionCustomerWorker))
                {
                    RetailTransactionCustomerWorker worker = (RetailTransactionCustomerWorker)customer.Item1;

                    var workerName = worker.Name != null && worker.Name.Name.Length > 0 ? worker.Name.Name[0].Value : string.Empty;

                    if (workerName.ToUpper() == "STAFF AMENITY")
                    {
                        data.ClerkID = Convert.ToInt32(worker.WorkerID);
                        data.ClerkName = worker.Name.FullName;
                        data.SubTypeDescription = $"{data.ClerkID}, {data.ClerkName}";
                    }
                }
            }

            return data;
        }

        /// <summary>
        /// Takes the first tender item as a TenderVoucher and reports its unspent amount as a
        /// Surcharge row. The voucher serial number becomes the description and Voucher Excess the
        /// pluCode. A first item of any other type throws InvalidCastException.
        /// </summary>
        private SalesMainDetail GetControlInfoRecordForVoucherExcess(RetailTransactionTender retailTransactionTender)
        {
            var tenderVoucher = ((TenderVoucher)retailTransactionTender.Items[0]);
            string pluCode = tenderVoucher.SerialNumber;
            decimal excessAmout = tenderVoucher.UnspentAmount.Value;

            var data = GetControlInfoRecord("C", "Surcharge", excessAmout, pluCode, 1, "Voucher Excess");

            return data;
        }

        /// <summary>
        /// The card number goes in pluCode and the tender amount becomes the row amount. The
        /// description is the reference and the method joined by a pipe, each cut to 32 characters;
        /// for example, reference R1 with no method gives R1|swipe.
        /// </summary>
        private SalesMainDetail GetControlInfoRecordForPaymentOfGiftCard(RetailTransactionTender retailTransactionTender)
        {
            var tenderGiftCard = (TenderGiftCard)retailTransactionTender.Items[0];
            var giftCardNumber = tenderGiftCard.CardNumber;
            var amount = retailTransactionTender.Amount.Value;

            // A missing authorization is created on the tender object itself, so this call changes
            // the tender; the parts then read as an empty reference and the default swipe.
            if (tenderGiftCard.Authorization == null) tenderGiftCard.Authorization = new TenderAuthorization();
            var referenceNumber = tenderGiftCard.Authorization.ReferenceNumber ?? "";
            var authorizationMethod = tenderGiftCard.Authorization.AuthorizationMethod;
            if (string.IsNullOrEmpty(authorizationMethod)) authorizationMethod = "swipe";
            if (referenceNumber.Length > 32) referenceNumber = referenceNumber.Substring(0, 32);
            if (authorizationMethod.Length > 32) authorizationMethod = authorizationMethod.Substring(0, 32);
            var subTypeDescription = String.Join("|", referenceNumber, authorizationMethod);

            var data = GetControlInfoRecord("C", "PaymentOfGiftCardCardNumber", amount, subTypeDescription, 1, giftCardNumber);

            return data;
        }

        /// <summary>
        /// Returns null unless the first tender item is a TenderCreditDebit with CardType Credit in
        /// any case, so debit cards and other tenders produce no row. RetailTransactionHandler adds
        /// only non-null rows.
        /// </summary>
        private SalesMainDetail GetControlInfoRecordForPaymentOfCreditCard(RetailTransactionTender retailTransactionTender, string lineItemEntryMethod = "swiped")
        {
            if (retailTransactionTender == null || retailTransactionTender.Items == null || retailTransactionTender.Items.Length == 0 || !(retailTransactionTender.Items[0] is TenderCreditDebit))
                return null;

            var tenderCreditDebit = (TenderCreditDebit)retailTransactionTender.Items[0];
            if (!string.Equals(tenderCreditDebit.CardType, "Credit", StringComparison.OrdinalIgnoreCase))
                return null;

            // Only the first authorization is used. A missing one is replaced by an empty local
            // TenderAuthorization, and a missing requested amount by an empty AmountCommonData
            // whose value becomes the row amount.
            var authorization = retailTransactionTender.Authorization == null || retailTransactionTender.Authorization.Length == 0
                ? new TenderAuthorization()
                : retailTransactionTender.Authorization[0];

            if (authorization.RequestedAmount == null)
                authorization.RequestedAmount = new AmountCommonData();

            string maskedCardNumber = "";
            // Masking keeps only digits and asterisks, then overwrites all but the last four
            // characters with asterisks. For example, 12-34 5678 9012 becomes 123456789012 and
            // then ********9012. Four or fewer kept characters are left as they are.
            if (tenderCreditDebit.PrimaryAccountNumber != null && tenderCreditDebit.PrimaryAccountNumber.Value != null && tenderCreditDebit.PrimaryAccountNumber.Value.Length > 0)
            {
                var buffer = new StringBuilder();
                var digits = tenderCreditDebit.PrimaryAccountNumber.Value;
                for (int i = 0; i < digits.Length; ++i)
                {
                    var c = (char)digits[i];
                    if (c == '*' || (c >= '0' && c <= '9'))
                        buffer.Append(c);
                }
                for (int i = 0; i < buffer.Length - 4; ++i)
                    buffer[i] = '*';
                maskedCardNumber = buffer.ToString();
            }
            decimal requestedAmount = authorization.RequestedAmount.Value;
            string cardHolderName = tenderCreditDebit.CardHolderName ?? "";
            string cardType = tenderCreditDebit.TypeCode ?? "";
            string authorizationCode = authorization.AuthorizationCode ?? "";
            string batchId = this.BatchId ?? "";
            string lineItemEntryMethodSafe = lineItemEntryMethod ?? "";
            // Uses the authorization time when it was specified, and the transaction PollDate
            // otherwise.
            string dateTime = authorization.AuthorizationDateTimeSpecified ? authorization.AuthorizationDateTime.ToString(DatabaseNeutralDateFormatWithSecond) : this.PollDate;

            // The cardholder name is capped at 50 characters and each pipe-joined part at 32, so a
            // 40-character authorization code keeps its first 32.
            if (cardHolderName.Length > 50) cardHolderName = cardHolderName.Substring(0, 50);
            if (cardType.Length > 32) cardType = cardType.Substring(0, 32);
            if (authorizationCode.Length > 32) authorizationCode = authorizationCode.Substring(0, 32);
            if (batchId.Length > 32) batchId = batchId.Substring(0, 32);
            if (lineItemEntryMethodSafe.Length > 32) lineItemEntryMethodSafe = lineItemEntryMethodSafe.Substring(0, 32);

            // The description layout is card type, authorization code, batch id, time and entry
            // method, joined by pipes. The masked number is passed as pluCode and the cardholder
            // name goes into CustomerID.
            var subTypeDescription = String.Join("|", cardType, authorizationCode, batchId, dateTime, lineItemEntryMethodSafe);
            var data = GetControlInfoRecord("C", "PaymentOfCreditCardCardNumber", requestedAmount, subTypeDescription, 1, maskedCardNumber, cardHolderName);

            return data;
        }

        /// <summary>
        /// Mirrors the gift card payment row, but the amount is the authorization's requested
        /// amount rather than a tender amount, and the subtype is SaleOfGiftCardCardNumber.
        /// </summary>
        private SalesMainDetail GetControlInfoRecordForSaleOfGiftCard(TenderGiftCard tenderGiftCard)
        {
            var giftCardNumber = tenderGiftCard.CardNumber;
            var amount = tenderGiftCard.Authorization.RequestedAmount.Value;
            var referenceNumber = tenderGiftCard.Authorization.ReferenceNumber ?? "";
            var authorizationMethod = tenderGiftCard.Authorization.AuthorizationMethod;
            if (string.IsNullOrEmpty(authorizationMethod)) authorizationMethod = "swipe";
            if (referenceNumber.Length > 32) referenceNumber = referenceNumber.Substring(0, 32);
            if (authorizationMethod.Length > 32) authorizationMethod = authorizationMethod.Substring(0, 32);
            var subTypeDescription = String.Join("|", referenceNumber, authorizationMethod);
            var data = GetControlInfoRecord("C", "SaleOfGiftCardCardNumber", amount, subTypeDescription, 1, giftCardNumber);
            return data;
        }

        /// <summary>
        /// Reads ExtendedDiscountAmount from the card's XML extensions. Only a non-zero value, such
        /// as 5.00, leads on to scanning the RetailPriceModifier elements, each of which becomes an
        /// ItemDiscount row through GetSalesTransactionRecord. An absent or unparsable amount stays
        /// 0 and yields an empty list.
        /// </summary>
        private SalesMainDetailList GetDiscountRecordForSaleOfGiftCard(TenderGiftCard saleOfGiftCard, long? parentSequenceId, long PluCodeId, bool isRefund)
        {
            SalesMainDetailList ret = new SalesMainDetailList();
            if (saleOfGiftCard != null)
            {
                decimal extendedDiscountAmount = 0M;
                foreach (XmlElement node in saleOfGiftCard.Any)
                {
                    if (node.Name == "ExtendedDiscountAmount")
                    {
                        decimal.TryParse(node.InnerText, out extendedDiscountAmount);
                        // The first ExtendedDiscountAmount element decides the value.
                        break;
                    }
                }
                if (extendedDiscountAmount != 0M)
                {
                    foreach (X.XmlElement node in saleOfGiftCard.Any)
                    {
                        if (node.Name == "RetailPriceModifier")
                        {
                            // Rebuilds a typed modifier from the Amount and ReasonCode child
                            // elements so the ordinary item discount path can produce the row; an
                            // unparsable Amount becomes 0.
                            var modObject = new RetailPriceModifierType();
                            foreach (XmlNode innerNode in node.ChildNodes)
                            {
                                switch (innerNode.Name)
                                {
                                    case "Amount":
                                        decimal amount = default(decimal);
                                        decimal.TryParse(innerNode.InnerText, out amount);
                                        var modAmount = new RetailPriceModifierTypeAmount();
                                        modAmount.Value = amount;
                                        modObject.Item = modAmount;
                                        break;
                                    case "ReasonCode":
                                        modObject.ReasonCode = innerNode.InnerText;
                                        break;
                                }
                            }

                            var data = GetSalesTransactionRecord(modObject, TransactionDetailType.ItemDiscount, parentSequenceId, 0, isRefund);
                            if (data != null)
                            {
                                ret.AddSalesRecord(data);
                            }
                        }
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Training rows are F rows with subtype Training and count 1, with the training kind as
        /// their description.
        /// </summary>
        private SalesMainDetail GetControlInfoForTraining(string trainingType, string pluCode, decimal pollAmount)
        {
            double pollCount = 1;
            var data = GetControlInfoRecord("F", "Training", pollAmount, trainingType, pollCount, pluCode);

            return data;
        }

        /// <summary>
        /// Retrieve the ARTS records corresponding to transaction.
        /// </summary>
        public void GetTransactionRecords()
        {
            if (Transaction == null)
            {
                SkipTransaction = true;
                return;
            }

            // Only the first retail transaction in Items3 is used, and it may be absent, as with
            // logs that hold only cashier or day control transactions.
            var retailTransaction = (POSLogRetailTransaction)Array.Find(Transaction.Items3, (o) => o.GetType() == typeof(POSLogRetailTransaction));

            // This must run before the header is built, because it sets the IDs, clerk, poll date
            // and TransactionStatus that the header check reads.
            SetMandatoryFields(Transaction, retailTransaction);
            SalesList = new SalesMainDetailList();
            var headerDetail = GetTransactionHeaderRecord(retailTransaction);
            // Skipped statuses return here with SalesList empty and no speed-of-service header
            // added.
            if (SkipTransaction)
            {
                return;
            }
            SalesList.AddSalesRecord(headerDetail);
            // The list takes the header's sequence number, which is 0 here because
            // SetMandatoryFields has just reset the shared counter.
            SalesList.SequenceNo = headerDetail.SequenceNo;
            // The speed-of-service list opens with a zeroed copy of the header that carries -1 in
            // PLUCodeID and TransactionVersion and the Speed of Service subtype.
            SalesMainDetail sosRecordHeader = new SalesMainDetail(headerDetail)
            {
                PollAmount = 0,
                PollCount = 0,
                ItemTax = 0,
                RecordSubType = SpeedOfServiceText,
                SubTypeDescription = SpeedOfServiceSubType,
                PLUCodeID = -1,
                TransactionVersion = -1,
            };
            SpeedOfService.Add(sosRecordHeader);
            SpeedOfService.SequenceNo = headerDetail.SequenceNo;

            if (retailTransaction != null)
            {
                // A cancelled sale yields only the header and one cancel row: SaleCancelTraining
                // in training mode, CancelOrder otherwise. Either row takes the header's amount,
                // tax fields and price level. Speed of service is emptied, and cashier and day
                // controls are not processed.
                if (retailTransaction.IsCancel)
                {
                    var headerData = IsTrainingMode ? GetControlInfoForTraining("SaleCancelTraining", retailTransaction.Reason ?? TransactionID.ToString(CultureInfo.InvariantCulture), headerDetail.PollAmount)
                    : GetCanceledSalesMainDetail(retailTransaction, headerDetail);
                    var data = headerData;
                    data.PollAmount = headerDetail.PollAmount;
                    data.ApplyTax = headerDetail.ApplyTax;
                    data.ItemTax = headerDetail.ItemTax;
                    data.PriceLevel = headerDetail.PriceLevel;
                    if (IsTrainingMode)
                    {
                        // In training mode the header's count drops to 0.
                        headerDetail.PollCount = 0;
                    }
                    SalesList.Add(data);
                    SpeedOfService.Clear();
                    return;
                }

                if (IsTrainingMode)
                {
                    TrainingModeRetailTransactionHandler(retailTransaction);
                }
                else
                {
                    RetailTransactionHandler(retailTransaction);
                }
            }

            if (IsTrainingMode)
            {
                // In training mode, a lone header whose amount has an integer part of 0 is
                // removed; for example, 0.75 truncates to 0 and is dropped, while 1.20 stays.
                // Speed-of-service rows are never kept in training mode.
                if (SalesList.Count == 1 && Math.Truncate(SalesList[0].PollAmount) == 0)
                {
                    SalesList.Clear();
                }
                SpeedOfService.Clear();
            }
            else
            {
                // Only the first tender control transaction and the first control transaction in
                // Items3 add rows here; either can rewrite the header's clerk and count.
                var cashierTransaction = (POSLogTenderControlTransaction)Array.Find(Transaction.Items3, (o) => o.GetType() == typeof(POSLogTenderControlTransaction));
                if (cashierTransaction != null)
                {
                    ProcessCashierTransactions(cashierTransaction);
                }

                var dayTransaction = (POSLogControlTransaction)Array.Find(Transaction.Items3, (o) => o.GetType() == typeof(POSLogControlTransaction));
                if (dayTransaction != null)
                {
                    ProcessDayControlTransaction(dayTransaction);
                }

                if (SalesList.Count == 1) //drop header only
                {
                    SalesList.Clear();
                }

                // Speed-of-service rows are numbered from 1 upward by resetting the shared
                // counter. Every control transaction is examined, not just the first, and ones
                // that are not Speed of Service events add nothing.
                SequenceNo = 0;
                foreach (var trans in this.Transactions<POSLogControlTransaction>())
                    ProcessSOSControlTransaction(trans);

                // When no event was added, the lone speed-of-service header is dropped.
                if (SpeedOfService.Count == 1) SpeedOfService.Clear();
            }
        }

        /// <summary>
        /// Lazily yields the entries of Transaction.Items3 that are of type T, in order. Subclasses
        /// of T are included, unlike the exact type checks used elsewhere in this class.
        /// </summary>
        public IEnumerable<T> Transactions<T>()
        {
            for (int i = 0; i < Transaction.Items3.Length; i++)
            {
                if (Transaction.Items3[i] is T)
                {
                    yield return (T)Transaction.Items3[i];
                }
            }
        }

        /// <summary>
        /// Applies the same lazy, order-preserving type filter to any given array.
        /// </summary>
        public IEnumerable<T> Items<T>(object[] items)
        {
            for (int i = 0; i < items.Length; i++)
            {
                if (items[i] is T)
                {
                    yield return (T)items[i];
                }
            }
        }

        /// <summary>
        /// Copies the header into a CancelOrder row whose PLUCode is the transaction Reason. The
        /// amount is the absolute first total (for example, -12.40 gives 12.40), or 0 when Total is
        /// empty, with a count of 1 and no tax.
        /// </summary>
        private SalesMainDetail GetCanceledSalesMainDetail(POSLogRetailTransaction retailTransaction, SalesMainDetail headerDetail)
        {
            var cancelData = new SalesMainDetail(headerDetail)
            {
                RecordType = "F",
                RecordSubType = "CancelOrder",
                PLUCode = retailTransaction.Reason,
                PLUCodeID = 0
            };
            cancelData.PollAmount = retailTransaction.Total.Length != 0 ? Math.Abs(retailTransaction.Total[0].Value) : 0;
            cancelData.PollCount = 1;
            cancelData.ApplyTax = 0;
            cancelData.ItemTax = 0;

            return cancelData;
        }

        private void SetMandatoryFields(POSLogTransaction transaction, POSLogRetailTransaction retailTransaction)
        {
            // Items2 and Items2ElementName below are parallel arrays, so the index of an element
            // name locates its value; this is how the business day and the POS log time are found.
            TransactionID = (long)transaction.SequenceNumber;
            POSTransactionID = Convert.ToInt64(transaction.ReceiptNumber);
            TransactionStatus = "";
            IsTrainingMode = transaction.TrainingModeFlag;

            if (retailTransaction != null)
            {
                TransactionStatus = retailTransaction.TransactionStatus ?? "";
            }

            RegisterID = Convert.ToInt16(transaction.WorkstationID);

            var businessDayDateIndex = Array.IndexOf(transaction.Items2ElementName, Items2ChoiceType.BusinessDayDate);
            if (businessDayDateIndex != -1)
                this.BusinessDay = Convert.ToDateTime(transaction.Items2[businessDayDateIndex]);

            // Only the first operator is used; without one, the clerk is 0 with an empty name.
            if (transaction.OperatorID != null)
            {
                ClerkID = Convert.ToInt32(transaction.OperatorID[0].WorkerID);
                ClerkName = transaction.OperatorID[0].OperatorName;
            }
            else
            {
                ClerkID = 0;
                ClerkName = "";
            }

            int postLogIndex = Array.IndexOf(transaction.Items2ElementName, Items2ChoiceType.POSLogDateTime);
            if (postLogIndex != -1)
                PollDate = ((DateTimeCommonData)transaction.Items2[postLogIndex]).Value.ToString(DatabaseNeutralDateFormatWithSecond);

            // Records the local time of processing, not a logged time.
            DateAdded = DateTime.Now;

            PriceLevel = Transaction.Items1 != null ? (string)Array.Find(Transaction.Items1, (o) => o is string) ?? string.Empty : string.Empty;
            Synced = 0;
            SyncToken = null;
            TransactionVersion = 0;
            SequenceNo = 0;
            ParentId = 0;
            Flag = 0;
            ApplyTax = 0;
            ItemTax = 0;
            CustomerID = "";
        }

        /// <summary>
        /// Walks each line item and each typed object inside it, emitting rows in log order. Sales
        /// add their rows directly. Tender, tax, discount and rounding objects fill locals that the
        /// common block at the end of the inner loop adds, with tender extras following the tender
        /// row.
        /// </summary>
        private void RetailTransactionHandler(POSLogRetailTransaction retailTransaction)
        {
            bool refund = retailTransaction.IsRefund;
            if (retailTransaction.LineItem != null)
            {
                foreach (RetailTransactionLineItem lineItem in retailTransaction.LineItem)
                {
                    SalesMainDetail data = null;
                    SalesMainDetail dataStaffAmenity = null;
                    SalesMainDetail dataVoucherExcess = null;
                    SalesMainDetail dataGiftCardPayment = null;
                    SalesMainDetail dataCreditCardPayment = null;
                    // Each line item restarts the shared sequence from its own SequenceNumber, and
                    // nested rows may move it further.
                    SequenceNo = (int)lineItem.SequenceNumber;
                    var items = lineItem.Items ?? new Object[] { };
                    foreach (object typeItem in items)
                    {
                        // The locals are cleared for each object so that a row from the previous
                        // object in the same line item is not added again.
                        data = null;
                        dataStaffAmenity = null;
                        dataVoucherExcess = null;
                        dataGiftCardPayment = null;
                        dataCreditCardPayment = null;
                        if (typeItem.GetType() == typeof(RetailTransactionSale))
                        {
                            RetailTransactionSale itemSale = (RetailTransactionSale)typeItem;
                            // Either flag cancels the sale, and the result is written onto the
                            // sale object so the row builder and the nested members see it.
                            itemSale.IsCancel = lineItem.VoidFlag || lineItem.CancelFlag;

                            // The line sequence is kept as the parent for modifiers, discounts and
                            // combo members, even after SequenceNo moves.
                            var parentSequenceId = SequenceNo;
                            var retailTransactionPOSIdentity = GetRetailTransactionPosIdentity(itemSale);
                            // A sale without a POS identity produces no rows at all, including its
                            // modifiers and combos.
                            if (retailTransactionPOSIdentity != null)
                            {
                                long pluCodeId = 0;
                                long.TryParse(retailTransactionPOSIdentity.POSItemID, out pluCodeId);

                                data = GetSalesTransactionRecord(itemSale, TransactionDetailType.Item, null, pluCodeId, refund);
                                if (data != null)
                                {
                                    // A cancelled item is preceded by a C deletion row:
                                    // DeletionBefore when the line was cancelled, DeletionAfter
                                    // when it was voided. The counter is bumped after the item row
                                    // was built, so the deletion row takes the next number and the
                                    // item row keeps the earlier one.
                                    if (data.RecordType == "IV")
                                    {
                                        SequenceNo++;
                                        var deleteRecord = new SalesMainDetail(data)
                                        {
                                            RecordType = "C",
                                            RecordSubType = lineItem.CancelFlag ? "DeletionBefore" : "DeletionAfter",
                                            SubTypeDescription = lineItem.CancelFlag ? "DeletionBefore" : "DeletionAfter",
                                            SequenceNo = SequenceNo,
                                        };
                                        SalesList.AddSalesRecord(deleteRecord);
                                    }

                                    if (lineItem.CancelFlag || lineItem.VoidFlag)
                                    {
                                        data.CustomerID = lineItem.Reason;
                                    }

                                    SalesList.AddSalesRecord(data);
                                }

                                if (itemSale.Item != null)
                                {
                                    var condimentSequence = 0;
                                    // Every entry advances the position counter, but only entries
                                    // whose exact type is ItemType produce rows.
                                    foreach (ItemType condiment in itemSale.Item)
                                    {
                                        condimentSequence++;
                                        var type = condiment.GetType();

                                        if (type == typeof(ItemType))
                                        {
                                            var itemInfo = condiment;
                                            itemInfo.IsCancel = itemSale.IsCancel;

                                            retailTransactionPOSIdentity = GetRetailTransactionPosIdentity(itemInfo);
                                            if (retailTransactionPOSIdentity != null)
                                            {
                                                long pluCode = 0;
                                                long.TryParse(retailTransactionPOSIdentity.POSItemID, out pluCode);
                                                data = GetSalesTransactionRecord(itemInfo, TransactionDetailType.Condiment, parentSequenceId, pluCode, refund);
                                                if (data == null)
                                                {
                                                    continue;
                                                }
                                                // The modifier sequence packs the parent and the
                                                // position, so parent 7 with the third condiment
                                                // gives 703. This value, not SequenceNo, also serves
                                                // as the parent of the modifier's discounts.
                                                var modifierSequence = parentSequenceId * 100 + condimentSequence;
                                                data.SequenceNo = modifierSequence;
                                                SalesList.AddSalesRecord(data);


                                                // Get discount info
                                                if (itemInfo.ExtendedDiscountAmount == null)
                                                {
                                                    continue;
                                                }

                                                // Each discount sets the shared counter to its own
                                                // sequence number before its row is built. These
                                                // modifier discounts are emitted whether or not the
                                                // sale is cancelled.
                                                foreach (RetailPriceModifierType discount in itemInfo.RetailPriceModifier)
                                                {
                                                    SequenceNo = (int)discount.SequenceNumber;
                                                    data = GetSalesTransactionRecord(discount, TransactionDetailType.ItemDiscount, modifierSequence, 0, refund);
                                                    if (data != null)
                                                    {
                                                        SalesList.AddSalesRecord(data);
                                                    }
                                                }
                                            }
                                        }

                                    }
                                }

                                // Item discounts are emitted only for sales that are not
                                // cancelled.
                                if (itemSale.ExtendedDiscountAmount != null && !itemSale.IsCancel)
                                {
                                    foreach (RetailPriceModifierType discount in itemSale.RetailPriceModifier)
                                    {
                                        SequenceNo = (int)discount.SequenceNumber;
                                        data = GetSalesTransactionRecord(discount, TransactionDetailType.ItemDiscount, parentSequenceId, 0, refund);
                                        if (data != null)
                                        {
                                            SalesList.AddSalesRecord(data);
                                        }
                                    }
                                }

                                if (itemSale.Combo != null)
                                {
                                    // Only the first combo is read. Each member is cast to
                                    // RetailTransactionSale and numbered by its own
                                    // SequenceNumber, with the sale's line sequence as its parent.
                                    for (int i = itemSale.Combo[0].Member.Length, j = 0; j < i; j++)
                                    {
                                        RetailTransactionSale comboItems = (RetailTransactionSale)itemSale.Combo[0].Member[j].Item;
                                        SequenceNo = (int)itemSale.Combo[0].Member[j].SequenceNumber;
                                        long comboSequence = SequenceNo;

                                        retailTransactionPOSIdentity = GetRetailTransactionPosIdentity(comboItems);
                                        if (retailTransactionPOSIdentity != null)
                                        {
                                            long pluCode = 0;
                                            long.TryParse(retailTransactionPOSIdentity.POSItemID, out pluCode);
                                            comboItems.IsCancel = itemSale.IsCancel;
                                            data = GetSalesTransactionRecord(comboItems, TransactionDetailType.Combo, parentSequenceId, pluCode, refund);
                                            if (data != null)
                                            {
                                                SalesList.AddSalesRecord(data);
                                            }

                                            // A cancelled member gets a second row, built the same
                                            // way and turned into a C deletion row.
                                            if (comboItems.IsCancel)
                                            {
                                                var deleteRecord = GetSalesTransactionRecord(comboItems, TransactionDetailType.Combo, parentSequenceId, pluCode, refund);
                                                deleteRecord.RecordType = "C";
                                                deleteRecord.RecordSubType = lineItem.CancelFlag ? "DeletionBefore" : "DeletionAfter";
                                                deleteRecord.SubTypeDescription = data.RecordSubType;
                                                SalesList.AddSalesRecord(deleteRecord);
                                            }

                                            // Member discounts use the member's sequence as their
                                            // parent.
                                            if (comboItems.ExtendedDiscountAmount != null && !comboItems.IsCancel)
                                            {
                                                foreach (RetailPriceModifierType discount in comboItems.RetailPriceModifier)
                                                {
                                                    SequenceNo = (int)discount.SequenceNumber;
                                                    data = GetSalesTransactionRecord(discount, TransactionDetailType.ItemDiscount, comboSequence, 0, refund);
                                                    if (data != null)
                                                    {
                                                        SalesList.AddSalesRecord(data);
                                                    }
                                                }
                                            }
                                        }

                                    }
                                }

                                // Everything for the sale has already been added, so the common
                                // add block below must see nothing.
                                data = null;
                            }
                        }

                        //FoodService Tender/Payment
                        else if (typeItem.GetType() == typeof(RetailTransactionTender))
                        {
                            var itemPayment = (RetailTransactionTender)typeItem;
                            // A tender row may bring extra control rows. The tests below read the
                            // built row's PLUCode and SubTypeDescription upper-cased, so the slot
                            // positions described at the row constructor decide which tests match.
                            data = GetSalesTransactionRecord(itemPayment, TransactionDetailType.Tender, null, 0, refund);
                            if (data.PLUCode.ToUpper() == "STAFF AMENITY" && retailTransaction.Customer != null)
                            {
                                dataStaffAmenity = GetControlInfoRecordForStaffAmenity(data.PollAmount, retailTransaction.Customer);
                            }

                            if (data.PLUCode.ToUpper() == "VOUCHER" && itemPayment.Items != null && itemPayment.Items.Length > 0)
                            {
                                dataVoucherExcess = GetControlInfoRecordForVoucherExcess(itemPayment);
                            }

                            if (data.SubTypeDescription.ToUpper() == "GIFTCARD" && StoreCustomerGiftCard)
                            {
                                dataGiftCardPayment = GetControlInfoRecordForPaymentOfGiftCard(itemPayment);
                            }

                            if (data.PLUCode.ToUpper() == "CREDITDEBIT" && StoreCustomerCreditCard)
                            {
                                // The line item's entry method is carried into the credit card
                                // description.
                                dataCreditCardPayment = GetControlInfoRecordForPaymentOfCreditCard(itemPayment, lineItem.EntryMethod);
                            }
                        }

                        //FoodService Tax
                        else if (typeItem.GetType() == typeof(RetailTransactionTax))
                        {
                            var itemPayment = (RetailTransactionTax)typeItem;
                            data = GetSalesTransactionRecord(itemPayment, TransactionDetailType.Tax, null, 0, refund);
                        }

                        //TransactionDiscount
                        else if (typeItem.GetType() == typeof(RetailTransactionDiscount))
                        {
                            var itemPayment = (RetailTransactionDiscount)typeItem;
                            data = GetSalesTransactionRecord(itemPayment, TransactionDetailType.TransactionDiscount, null, 0, refund);
                        }

                        //TransactionRounding
                        else if (typeItem.GetType() == typeof(AmountCommonData))
                        {
                            var itemPayment = (AmountCommonData)typeItem;
                            data = GetSalesTransactionRecord(itemPayment, TransactionDetailType.TransactionRounding, null, 0, refund);
                        }

                        //SaleOfGiftCard
                        else if (typeItem.GetType() == typeof(TenderGiftCard) && !lineItem.CancelFlag)
                        {
                            // Gift card sales are skipped on cancelled lines and when they carry
                            // no extension elements. Their item, discount and card rows are added
                            // here directly and the locals cleared, so the common block does not
                            // add them twice.
                            var itemPayment = (TenderGiftCard)typeItem;
                            if (itemPayment.Any != null)
                            {
                                data = GetSalesTransactionRecord(itemPayment, TransactionDetailType.SaleOfGiftCard, null, 0, refund);
                                if (data != null)
                                {
                                    SalesList.AddSalesRecord(data);
                                    data = null;
                                }
                                // Discounts for the card take the current shared sequence as their
                                // parent.
                                var discountData = GetDiscountRecordForSaleOfGiftCard(itemPayment, SequenceNo, 0, refund);
                                if (discountData.Count > 0)
                                    SalesList.AddRange(discountData);

                                dataGiftCardPayment = StoreCustomerGiftCard ? GetControlInfoRecordForSaleOfGiftCard(itemPayment) : null;
                                if (dataGiftCardPayment != null)
                                {
                                    SalesList.AddSalesRecord(dataGiftCardPayment);
                                    dataGiftCardPayment = null;
                                }
                            }
                        }

                        // The common add block emits the main row first, then the staff amenity,
                        // voucher excess, gift card and credit card rows.
                        if (data != null)
                        {
                            SalesList.AddSalesRecord(data);
                        }

                        if (dataStaffAmenity != null)
                        {
                            SalesList.AddSalesRecord(dataStaffAmenity);
                        }

                        if (dataVoucherExcess != null)
                        {
                            SalesList.AddSalesRecord(dataVoucherExcess);
                        }

                        if (dataGiftCardPayment != null)
                        {
                            SalesList.AddSalesRecord(dataGiftCardPayment);
                        }
                        if (dataCreditCardPayment != null)
                        {
                            SalesList.AddSalesRecord(dataCreditCardPayment);
                        }
                    }

                    // A supplementary record is emitted after all typed objects of its line item.
                    if (lineItem.SupplementaryRecord != null)
                    {
                        data = GetSalesTransactionRecord(lineItem.SupplementaryRecord, TransactionDetailType.TransactionSupplementaryRecord, null, 0, refund);
                        SalesList.AddSalesRecord(data);
                    }
                }

            }

            // Refunds end with a C Refund row holding the absolute first total, so -15.00 gives
            // 15.00. Its pluCode is the transaction Reason or the text Refund, and it copies the
            // header's tax fields and price level.
            if (retailTransaction.IsRefund)
            {
                SequenceNo++;
                var amount = retailTransaction.Total.Length != 0 ? Math.Abs(retailTransaction.Total[0].Value) : 0;
                var reason = retailTransaction.Reason ?? "Refund";
                var dataRefund = GetControlInfoRecord("C", "Refund", amount, "Refund", 1, reason);

                var headerDetail = SalesList.Find(x => x.RecordType == "H");
                if (headerDetail != null)
                {
                    dataRefund.ApplyTax = headerDetail.ApplyTax;
                    dataRefund.ItemTax = headerDetail.ItemTax;
                    dataRefund.PriceLevel = headerDetail.PriceLevel;
                }

                SalesList.AddSalesRecord(dataRefund);

            }
        }

        /// <summary>
        /// A training transaction becomes a single training row instead of item detail, with
        /// subtype Training, or CustomerRefundTraining for refunds. Its amount is the absolute
        /// first total. The pluCode is the Reason, else Refund for refunds, else the subtype, so a
        /// plain training sale with no reason gets Training.
        /// </summary>
        private void TrainingModeRetailTransactionHandler(POSLogRetailTransaction retailTransaction)
        {
            var recordSubType = "Training";
            var amount = retailTransaction.Total.Length != 0 ? Math.Abs(retailTransaction.Total[0].Value) : 0;
            string pluCode = retailTransaction.Reason;
            if (retailTransaction.IsRefund)
            {
                recordSubType = "CustomerRefundTraining";
                if (string.IsNullOrEmpty(pluCode))
                {
                    pluCode = "" + "Refund";
                }
            }
            if (string.IsNullOrEmpty(pluCode))
            {
                pluCode = "" + recordSubType;
            }

            // Takes the next sequence number, which is 1 after the header's 0.
            SequenceNo++;

            var data = GetControlInfoForTraining(recordSubType, pluCode, amount);

            var headerDetail = SalesList.Find(x => x.RecordType == "H");
            if (headerDetail != null)
            {
                data.ApplyTax = headerDetail.ApplyTax;
                data.ItemTax = headerDetail.ItemTax;
                data.PriceLevel = headerDetail.PriceLevel;
            }
            SalesList.AddSalesRecord(data);
        }

        /// <summary>
        /// Handles only control transactions with exactly one element and ignores anything else.
        /// Day open, day close and no-sale produce rows with the clerk cleared, and the header
        /// loses its count, subtype, clerk and register.
        /// </summary>
        private void ProcessDayControlTransaction(POSLogControlTransaction dayTransaction)
        {
            if (dayTransaction.Items.Length == 1 && dayTransaction.ItemsElementName.Length == 1)
            {
                SalesMainDetail data = null;
                // The clerk is cleared before the switch, so the cleared value also reaches
                // speed-of-service rows built afterwards, even when the element matches no case.
                ClerkID = 0;
                ClerkName = string.Empty;

                switch (dayTransaction.ItemsElementName[0])
                {
                    case ItemsChoiceType2.BusinessSOD:
                        data = GetControlInfoRecord("C", "DayOpen", 0, "DayOpen", 0, "DayOpen");
                        break;

                    case ItemsChoiceType2.BusinessEOD:
                        data = GetControlInfoRecord("C", "DayClose", 0, "DayClose", 0, "DayClose");
                        break;

                    case ItemsChoiceType2.NoSale:
                        decimal noSaleAmount = default(decimal);
                        // The no-sale amount is read from the Shift text; empty or unparsable text
                        // leaves it at 0.
                        if (!string.IsNullOrEmpty(dayTransaction.Shift)) decimal.TryParse(dayTransaction.Shift, out noSaleAmount);
                        data = GetControlInfoRecord("C", "NoSale", noSaleAmount, dayTransaction.ReasonCode, 0, dayTransaction.ReasonCode);
                        break;
                }

                if (data != null)
                {
                    var headerDetail = SalesList.Find(x => x.RecordType == "H");
                    if (headerDetail != null)
                    {
                        headerDetail.PollCount = 0;
                        headerDetail.RecordSubType = string.Empty;
                        headerDetail.ClerkID = ClerkID;
                        headerDetail.ClerkName = ClerkName;
                        headerDetail.RegisterID = 0;
                    }
                    SalesList.AddSalesRecord(data);

                    // A day close may carry validation extensions in its settle element, and each
                    // DayValidation child adds a VALIDATION row with the expected amount, quantity
                    // and type. The attributes are read with decimal.Parse and double.Parse, which
                    // throw on missing or malformed values.
                    if (dayTransaction.ItemsElementName[0] == ItemsChoiceType2.BusinessEOD && ((POSLogCPOSSession)dayTransaction.Items[0]).SessionSettle.Any != null)
                    {
                        foreach (XmlElement node in ((POSLogCPOSSession)dayTransaction.Items[0]).SessionSettle.Any)
                        {
                            // Elements are matched on prefix, namespace URI and local name
                            // together.
                            if (node.Prefix == "Brinofen" && node.NamespaceURI == "MxExtensions" && node.LocalName == "Validation")
                            {
                                foreach (XmlElement individualValidation in node.ChildNodes)
                                {
                                    if (individualValidation.Prefix == "Brinofen" && node.NamespaceURI == "MxExtensions" && individualValidation.LocalName == "DayValidation")
                                    {
                                        var validationType = individualValidation.Attributes["ValidationType"].Value;
                                        var expectedAmount = decimal.Parse(individualValidation.Attributes["ExpectedAmount"].Value);
                                        var expectedQuantity = double.Parse(individualValidation.Attributes["ExpectedQuantity"].Value);
                                        data = GetControlInfoRecord("VALIDATION", "DayValidate", expectedAmount, "DayValidate", expectedQuantity, validationType);
                                        SalesList.AddSalesRecord(data);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        private void ProcessSOSControlTransaction(POSLogControlTransaction controlTransaction)
        {
            var applicationEvent = String.Empty;
            DateTime logEvent = default(DateTime);

            // Reads the parallel element-name and item arrays, where later occurrences overwrite
            // earlier ones. Without a LogEvent, the timestamp stays at DateTime.MinValue.
            for (int i = 0; i < controlTransaction.ItemsElementName.Length; i++)
            {
                switch (controlTransaction.ItemsElementName[i].ToString())
                {
                    case "ApplicationEvent":
                        applicationEvent = controlTransaction.Items[i].ToString();
                        break;
                    case "LogEvent":
                        // The LogEvent item is unboxed as a DateTime, so any other type throws
                        // InvalidCastException.
                        logEvent = (DateTime)controlTransaction.Items[i];
                        break;
                }
            }
            //return when ApplicationEvent is not Speed of Service
            if (!applicationEvent.Equals(SpeedOfServiceText, StringComparison.OrdinalIgnoreCase)) return;

            // Each event takes the next shared sequence number, starting at 1 after the reset in
            // GetTransactionRecords.
            SequenceNo++;

            var sosDataSource = SpeedOfService;

            // S rows carry the reason code as subtype and description, the log time as both
            // PollDate and PLUCode, a count of 1 and no amount. They also take the clerk, price
            // level and parent left by earlier processing.
            var data = new SalesMainDetail
                        {
                            SalesMainID = 0,
                            RecordType = "S",
                            TransactionID = TransactionID,
                            RecordSubType = controlTransaction.ReasonCode,
                            EntityID = EntityId,
                            RegisterID = RegisterID,
                            PollDate = logEvent.ToString(DatabaseNeutralDateFormatWithSecond),
                            PollCount = 1,
                            PollAmount = 0,
                            ClerkID = ClerkID,
                            ClerkName = ClerkName,
                            CustomerID = "", // Explicitly spelling out
                            Synced = Synced,
                            PLUCodeID = 0,
                            PLUCode = logEvent.ToString(DatabaseNeutralDateFormatWithSecond),
                            SequenceNo = SequenceNo,
                            Flag = Flag,
                            ApplyTax = 0,
                            ItemTax = 0,
                            ItemDiscount = null,
                            PriceLevel = PriceLevel,
                            DateAdded = DateAdded,
                            SubTypeDescription = controlTransaction.ReasonCode,
                            POSTransactionID = POSTransactionID,
                            TransactionVersion = TransactionVersion,
                            ParentId = ParentId,
                            BusinessDay = BusinessDay,
                        };

            sosDataSource.Add(data);
        }

        /// <summary>
        /// Handles exactly one tender control element and throws otherwise. The operator, when
        /// present, replaces the clerk for this row, the header and any later rows.
        /// </summary>
        private void ProcessCashierTransactions(POSLogTenderControlTransaction cashierTransaction)
        {
            if (cashierTransaction.OperatorID != null)
            {
                ClerkID = Convert.ToInt32(cashierTransaction.OperatorID.WorkerID);
                ClerkName = cashierTransaction.OperatorID.OperatorName;
            }

            if (cashierTransaction.Items.Length == 1 && cashierTransaction.ItemsElementName.Length == 1)
            {
                SalesMainDetail data;
                switch (cashierTransaction.ItemsElementName[0])
                {
                    case ItemsChoiceType4.TenderLoan:
                        string loanType = ((POSLogTCTenderLoan)cashierTransaction.Items[0]).TypeCode;
                        decimal loanTotal = ((POSLogTCTenderLoan)cashierTransaction.Items[0]).Totals[0].Amount.Value;
                        string reason = ((POSLogTCTenderLoan)cashierTransaction.Items[0]).Totals[0].Reason.Description;

                        // OpenFloat loans become C StartingFloat rows with count 0, and other
                        // loans become F DrawerLoan rows with count 1. Only the first total is
                        // read.
                        if (loanType == "OpenFloat")
                        {
                            data = GetControlInfoRecord("C", "StartingFloat", loanTotal, "StartingFloat", 0, reason);
                        }
                        else
                        {
                            data = GetControlInfoRecord("F", "DrawerLoan", loanTotal, "DrawerLoan", 1, reason);
                        }
                        break;

                    case ItemsChoiceType4.TenderPickup:
                        string pickupType = ((POSLogTCTenderPickup)cashierTransaction.Items[0]).TypeCode;
                        string reasonCode = ((POSLogTCTenderPickup)cashierTransaction.Items[0]).ReasonCode;
                        decimal pickupTotal = ((POSLogTCTenderPickup)cashierTransaction.Items[0]).Totals[0].Amount.Value;

                        // CloseFloat pickups become ClosingFloat rows, and other pickups become
                        // DrawerPull rows described by their reason code.
                        if (pickupType == "CloseFloat")
                        {
                            data = GetControlInfoRecord("C", "ClosingFloat", pickupTotal, ItemsChoiceType4.TenderPickup.ToString(), 1, "ClosingFloat");
                        }
                        else
                        {
                            data = GetControlInfoRecord("C", "DrawerPull", pickupTotal, reasonCode, 1, string.Empty);
                        }
                        break;

                    case ItemsChoiceType4.TillOperatorAssignment:
                        data = GetControlInfoRecord("C", "CashierOpen", 0, ItemsChoiceType4.TillOperatorAssignment.ToString(), 0, string.Empty);
                        break;

                    case ItemsChoiceType4.TillSettle:
                        // The settle amount adds net sales and tax, so 100.00 and 8.25 give
                        // 108.25. The count goes through Convert.ToInt16, and the subtype is the
                        // first tender summary's ledger type, or CashierClose when there is none.
                        int transCount = Convert.ToInt16(((POSLogTCSettle)cashierTransaction.Items[0]).TransactionCount);
                        decimal salesAmt = ((POSLogTCSettle)cashierTransaction.Items[0]).TotalNetSalesAmount.Value;
                        decimal tax = ((POSLogTCSettle)cashierTransaction.Items[0]).TotalTaxAmount.Value;
                        string operationType = "CashierClose";
                        var cashierTrans = (POSLogTCSettle)cashierTransaction.Items[0];
                        if (cashierTrans.TenderSummary != null && cashierTrans.TenderSummary.Length > 0)
                        {
                            operationType = cashierTrans.TenderSummary[0].LedgerType;
                        }

                        data = GetControlInfoRecord("C", operationType, salesAmt + tax, ItemsChoiceType4.TillSettle.ToString(), transCount, string.Empty);
                        break;

                    case ItemsChoiceType4.PaidIn:
                        string paidIn_Reason = ((POSLogTCPaidInType)cashierTransaction.Items[0]).Reason.Description;
                        string paidIn_Label = ((POSLogTCPaidInType)cashierTransaction.Items[0]).AccountLedgerCode.TypeCode;
                        decimal paidIn_Amount = ((POSLogTCPaidInType)cashierTransaction.Items[0]).Amount.Value;
                        // Paid-in and paid-out rows put the reason description in pluCode and the
                        // ledger type code in CustomerID.
                        data = GetControlInfoRecord("F", "PaidIn", paidIn_Amount, "PaidIn", 1, paidIn_Reason, paidIn_Label);
                        break;

                    case ItemsChoiceType4.PaidOut:
                        string paidOut_Reason = ((POSLogTCPaidOutType)cashierTransaction.Items[0]).Reason.Description;
                        string paidOut_Label = ((POSLogTCPaidOutType)cashierTransaction.Items[0]).AccountLedgerCode.TypeCode;
                        decimal paidOut_Amount = ((POSLogTCPaidOutType)cashierTransaction.Items[0]).Amount.Value;
                        data = GetControlInfoRecord("F", "PaidOut", paidOut_Amount, "PaidOut", 1, paidOut_Reason, paidOut_Label);
                        break;

                    default:
                        // Any other element is not supported and throws NotImplementedException.
                        throw new NotImplementedException(string.Format("The <{0}> element in the <TenderControlTransaction> has not been implemented.", cashierTransaction.ItemsElementName[0]));
                }

                // The header keeps its amount but loses its count and subtype and takes the
                // cashier's clerk.
                var headerDetail = SalesList.Find(x => x.RecordType == "H");
                if (headerDetail != null)
                {
                    headerDetail.PollCount = 0;
                    headerDetail.RecordSubType = string.Empty;
                    headerDetail.ClerkID = ClerkID;
                    headerDetail.ClerkName = ClerkName;
                }
                SalesList.AddSalesRecord(data);
            }
            else
                throw new Exception("The <TenderControlTransaction> should only have a single control element.  e.g. TenderPickup or TillSettle");
        }

        /// <summary>
        /// Returns the first string in Transaction.Items, or null when none is found, and empty
        /// when there is no transaction.
        /// </summary>
        private string GetRetailStoreNumber()
        {
            if (Transaction != null)
            {
                return (string)Array.Find(Transaction.Items, (o) => o is string);
            }
            else
                return string.Empty;
        }

        /// <summary>
        /// Returns the first entry in the sale's Items whose exact type is
        /// RetailTransactionPOSIdentity, or null.
        /// </summary>
        private RetailTransactionPOSIdentity GetRetailTransactionPosIdentity(RetailTransactionSale retailTransactionSale)
        {
            RetailTransactionPOSIdentity retailPosIdentity = (RetailTransactionPOSIdentity)Array.Find(retailTransactionSale.Items, (o) => o.GetType() == typeof(RetailTransactionPOSIdentity));
            return retailPosIdentity;
        }

        /// <summary>
        /// Performs the same lookup over a modifier's Items.
        /// </summary>
        private RetailTransactionPOSIdentity GetRetailTransactionPosIdentity(ItemType item)
        {
            RetailTransactionPOSIdentity retailPosIdentity = (RetailTransactionPOSIdentity)Array.Find(item.Items, (o) => o.GetType() == typeof(RetailTransactionPOSIdentity));
            return retailPosIdentity;
        }
    }
}
