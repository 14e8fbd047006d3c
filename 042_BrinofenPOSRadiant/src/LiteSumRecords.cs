/*
 * Turns per-shift and per-day point-of-sale summary documents into flat Sales records. A header
 * record carries the transaction's identity. Each financial or control record starts as a copy of
 * a header and then gets its own record type, subtype, PLU code, count and amount. All state is
 * static and shared by every caller in the process: the header fields, which each header builder
 * rewrites, and running totals that some builders add to and others read back. For one shift, call
 * Reset first, then the discount, service charge and drawer event builders, and only then
 * GetOperStatsByEmployeeShiftRecords and GetCashierCloseRecord, which read those totals.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using RENVATEC.Utilities;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.Common.Domain;
using Brinofen.POS.Radiant.LiteSum;

namespace Brinofen.POS.Radiant
{
  /// <summary>
  /// Every member is static, so one set of header fields and one set of running totals serve all
  /// callers. One shift's records have to be built in sequence, not interleaved with another
  /// shift's, or the totals of both shifts end up mixed together.
  /// </summary>
  public class LiteSumRecords
  {
    /// <summary>
    /// Entity number passed to the Sales constructor in each header builder here. It is the only
    /// field meant to be set from outside, so it must be assigned before the first header is built;
    /// otherwise it keeps whatever value it held last, or 0 at startup.
    /// </summary>
    public static int EntityId { get; set; }
    /// <summary>
    /// The header fields from here down are scratch values. Each header builder overwrites all of
    /// them, hands them to the Sales constructor, and leaves them in place until the next header
    /// build. So at any moment they describe only the most recent header.
    /// </summary>
    private static long TransactionID { get; set; }
    private static long POSTransactionID { get; set; }
    private static int RegisterID { get; set; }
    private static DateTime BusinessDate { get; set; }
    private static int ClerkID { get; set; }
    private static string ClerkName { get; set; }
    private static int Synced { get; set; } // 0 or 1
    /// <summary>
    /// Poll time kept as text in the yyyy-MM-dd HH:mm:ss pattern rather than as a DateTime, because
    /// that is the form the Sales constructor is given.
    /// </summary>
    private static string PollDate { get; set; }
    private static string SyncToken { get; set; }
    private static int TransactionVersion { get; set; }
    private static string PriceLevel { get; set; }
    private static DateTime DateAdded { get; set; }
    private static int SequenceNo { get; set; }
    private static long ParentId { get; set; }
    private static int Flag { get; set; }
    private static int ApplyTax { get; set; }
    private static decimal ItemTax { get; set; }
    private static string CustomerID { get; set; }
    /// <summary>
    /// For shift headers this holds the shift status text from the document. For the day summary it
    /// holds the fixed label.
    /// </summary>
    private static string SubTypeDescription { get; set; }
    #region local record totaling values

    // keep a running total
    private static decimal totalAmtDiscounts { get; set; }
    /// <summary>
    /// Filled only by GetDiscountByEmployeeShiftRecords, together with the special-offer total
    /// below. GetOperStatsByEmployeeShiftRecords reads both, to report promo-free plus
    /// special-offer discounts and to subtract them from the shift's overall discount.
    /// </summary>
    private static decimal totalAmtPromoFree { get; set; }
    private static decimal totalAmtSpecialOffer { get; set; }
    /// <summary>
    /// The gross and net totals gain each service charge record's values and then the shift's tax
    /// fee amounts. The refund total gains each service charge refund plus the shift's refund tax
    /// fee. The refund, sales tax, net-sales-with-tax and gross-sales-with-service-charge amounts
    /// all read these totals.
    /// </summary>
    private static decimal totalAmtGrossServiceCharge { get; set; }
    private static decimal totalAmtRefundServiceCharge { get; set; }
    private static decimal totalAmtNetServiceCharge { get; set; }
    /// <summary>
    /// Gift card and premium totals grow alongside the caller's own records in the three Update
    /// methods. Reset is the only place they go back to zero.
    /// </summary>
    private static decimal totalAmtGiftCardReloads { get; set; }
    private static decimal totalAmtGiftCardActivities { get; set; }
    private static decimal totalAmtPremiums { get; set; }
    /// <summary>
    /// Cash counted at final pickups, summed over a shift's drawer events. It becomes the amount of
    /// the cashier close record.
    /// </summary>
    private static decimal totalAmtCashCount { get; set; }

    /// <summary>
    /// Quantity totals match the amount totals above. They are double because record counts are
    /// double.
    /// </summary>
    private static double totalQtyDiscounts { get; set; }
    private static double totalQtyPromoFree { get; set; }
    private static double totalQtySpecialOffer { get; set; }
    private static double totalQtyGiftCardReloads { get; set; }
    private static double totalQtyGiftCardActivities { get; set; }
    private static double totalQtyPremiums { get; set; }
    #endregion

    /// <summary>
    /// Zeroes every running total and leaves the header fields as they are. It must run at the
    /// start of each shift. Every total is only ever added to, so skipping it carries the previous
    /// shift's values into the refund, tax, discount and close records.
    /// </summary>
    public static void Reset()
    {
      totalAmtDiscounts = decimal.Zero;
      totalAmtPromoFree = decimal.Zero;
      totalAmtSpecialOffer = decimal.Zero;
      totalAmtGrossServiceCharge = decimal.Zero;
      totalAmtRefundServiceCharge = decimal.Zero;
      totalAmtNetServiceCharge = decimal.Zero;
      totalAmtGiftCardReloads = decimal.Zero;
      totalAmtGiftCardActivities = decimal.Zero;
      totalAmtPremiums = decimal.Zero;
      totalAmtCashCount = decimal.Zero;


      totalQtyDiscounts = 0;
      totalQtyPromoFree = 0;
      totalQtySpecialOffer = 0;
      totalQtyGiftCardReloads = 0;
      totalQtyGiftCardActivities = 0;
      totalQtyPremiums = 0;
    }


    #region create new transaction header records

    /// <summary>
    /// Builds the header for a shift opening. Identity fields come from the operator shift
    /// document, and the transaction id is requested for the open side of the shift. The poll date
    /// is the shift open time placed on the business day. As a side effect, it rewrites the static
    /// header fields.
    /// </summary>
    public static Sales GetCashierOpenTransactionHeaderRecord(RadiantDocumentOperStatsByEmployeeShift opShift)
    {
      // open the cashier using the OpenTimestamp from the activity
      DateTime time = Convert.ToDateTime(opShift.ShiftOpenTime);
      // The shift status text becomes the header's subtype description.
      SubTypeDescription = opShift.ShiftStatus;
      // The true argument asks for the open-shift transaction id. The close builder makes the same
      // call for the same operator and shift with false, so only this flag tells the two ids
      // apart.
      TransactionID = RadiantServices.GetTransactionIDForShift(true, Convert.ToInt32(opShift.OperatorId), Convert.ToInt32(opShift.ShiftId));
      POSTransactionID = TransactionID;
      // The shift id stands in for the register id here, and below it also becomes the PLU code
      // id.
      RegisterID = Convert.ToInt32(opShift.ShiftId);
      // The document's business date becomes the header date. It is also the day onto which the
      // open timestamp is adjusted below.
      BusinessDate = Convert.ToDateTime(opShift.BusinessDate);
      ClerkID = Convert.ToInt32(opShift.OperatorId);
      // The name is stored last name first. Last and First give "Last, First", and a
      // fault-tolerant shift turns that into "Last, First-FT".
      ClerkName = $"{opShift.OperatorLastName}, {opShift.OperatorFirstName}";
      if (opShift.IsFaultTolerantShift())
      {
        ClerkName = ClerkName + "-FT";
      }
      // GetAdjustedTransactionTimeForBusinessDay moves the open timestamp onto the business date
      // before it is formatted, so the poll date follows the business day and not only the wall
      // clock.
      PollDate = RadiantSOD.GetAdjustedTransactionTimeForBusinessDay(BusinessDate, time).ToString("yyyy-MM-dd HH:mm:ss");
      // DateAdded records when this header was built on the local clock, not when the shift
      // happened.
      DateAdded = DateTime.Now;
      // The fields from here to CustomerID are fixed defaults. The header is unsynced and has no
      // sync token. Version, sequence, parent, flag, apply-tax and item tax are all zero. Price
      // level and customer are empty strings.
      PriceLevel = "";
      Synced = 0;
      SyncToken = null;
      TransactionVersion = 0;
      SequenceNo = 0;
      ParentId = 0;
      Flag = 0;
      ApplyTax = 0;
      ItemTax = decimal.Zero;
      CustomerID = "";
      // The record type is Header and the subtype is Cashier. The PLU code carries the CashierOpen
      // control subtype name, and that code is what distinguishes this header from the close
      // header, which is built the same way.
      string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Header);
      string recordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.Cashier);
      // The shift id goes through Int32 before it is widened to long, so a value outside the Int32
      // range throws here rather than being stored.
      long pluCodeId = Convert.ToInt32(opShift.ShiftId);
      string pluCode = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierOpen);
      // The arguments are positional. The id is 0, and the poll count and amount are zero because
      // a header carries identity, not totals. The two trailing 0L values are passed as zero for
      // every header built in this class.
      Sales newRecord = new Sales(0,//long id
                                  recordType,//string recordTypeIn
                                  TransactionID,//long transactionIDIn
                                  recordSubType,//string recordSubType
                                  EntityId,//int entityIDIn
                                  RegisterID,//int registerIDIn
                                  PollDate,//string pollDateIn
                                  0d,//double pollCountIn
                                  decimal.Zero,//decimal pollAmountIn
                                  ClerkID,//int clerkIDIn
                                  ClerkName,//string clerkNameIn
                                  CustomerID,// string customerIDIn
                                  Synced,//int syncedIn
                                  pluCodeId,//long pluCodeIDIn
                                  pluCode ,//string pluCodeIn
                                  SequenceNo,//int sequenceNoIn
                                  Flag,//int flagIn
                                  ApplyTax,//int applyTaxIn
                                  ItemTax,//decimal itemTaxIn
                                  PriceLevel,//string priceLevelIn
                                  DateAdded,//DateTime dateAddedIn
                                  SubTypeDescription,//string subTypeDescriptionIn
                                  POSTransactionID,//long posTransactionIDIn
                                  TransactionVersion,//int transactionVersionIn
                                  SyncToken,//string syncTokenIn
                                  ParentId,//ong parentIDIn
                                  BusinessDate,//SystemDateTime businessDayIn
                                  0L,
                                  0L
                                  );
      return newRecord;
    }

    /// <summary>
    /// Mirror of the open header builder for the end of a shift. It takes the poll date from the
    /// shift close time, asks for the close-side transaction id with false, and puts the
    /// CashierClose subtype name in the PLU code. Every other field is set exactly as in the open
    /// header.
    /// </summary>
    public static Sales GetCashierCloseTransactionHeaderRecord(RadiantDocumentOperStatsByEmployeeShift opShift)
    {
      // The close timestamp replaces the open timestamp as the source of the poll date.
      DateTime time = Convert.ToDateTime(opShift.ShiftCloseTime);
      SubTypeDescription = opShift.ShiftStatus;
      // false selects the close-shift transaction id for this operator and shift.
      TransactionID = RadiantServices.GetTransactionIDForShift(false, Convert.ToInt32(opShift.OperatorId), Convert.ToInt32(opShift.ShiftId));
      POSTransactionID = TransactionID;
      RegisterID = Convert.ToInt32(opShift.ShiftId);
      BusinessDate = Convert.ToDateTime(opShift.BusinessDate);
      ClerkID = Convert.ToInt32(opShift.OperatorId);
      ClerkName = $"{opShift.OperatorLastName}, {opShift.OperatorFirstName}";
      if (opShift.IsFaultTolerantShift())
      {
        ClerkName = ClerkName + "-FT";
      }
      PollDate = RadiantSOD.GetAdjustedTransactionTimeForBusinessDay(BusinessDate, time).ToString("yyyy-MM-dd HH:mm:ss");
      DateAdded = DateTime.Now;
      PriceLevel = "";
      Synced = 0;
      SyncToken = null;
      TransactionVersion = 0;
      SequenceNo = 0;
      ParentId = 0;
      Flag = 0;
      ApplyTax = 0;
      ItemTax = decimal.Zero;
      CustomerID = "";
      string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Header);
      string recordSubType = EnumUtils<HeaderRecordSubType>.GetClassName(HeaderRecordSubType.Cashier);
      long pluCodeId = Convert.ToInt32(opShift.ShiftId);
      // Apart from the time source and the transaction id flag, this PLU code is the only
      // difference from the open header.
      string pluCode = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierClose);
      Sales newRecord = new Sales(0,//long id
                                  recordType,//string recordTypeIn
                                  TransactionID,//long transactionIDIn
                                  recordSubType,//string recordSubType
                                  EntityId,//int entityIDIn
                                  RegisterID,//int registerIDIn
                                  PollDate,//string pollDateIn
                                  0d,//double pollCountIn
                                  decimal.Zero,//decimal pollAmountIn
                                  ClerkID,//int clerkIDIn
                                  ClerkName,//string clerkNameIn
                                  CustomerID,// string customerIDIn
                                  Synced,//int syncedIn
                                  pluCodeId,//long pluCodeIDIn
                                  pluCode,//string pluCodeIn
                                  SequenceNo,//int sequenceNoIn
                                  Flag,//int flagIn
                                  ApplyTax,//int applyTaxIn
                                  ItemTax,//decimal itemTaxIn
                                  PriceLevel,//string priceLevelIn
                                  DateAdded,//DateTime dateAddedIn
                                  SubTypeDescription,//string subTypeDescriptionIn
                                  POSTransactionID,//long posTransactionIDIn
                                  TransactionVersion,//int transactionVersionIn
                                  SyncToken,//string syncTokenIn
                                  ParentId,//ong parentIDIn
                                  BusinessDate,//SystemDateTime businessDayIn
                                  0L,
                                  0L
                                  );

      return newRecord;
    }
    #endregion

    #region update LiteSum summary records
    /// <summary>
    /// Adds one item-sales row to the shift's premiums record and creates that record on first use.
    /// The caller keeps the record in a variable that starts as null and passes it by ref on every
    /// call. The first call builds it from the header, and later calls add to the same object.
    /// </summary>
    public static void UpdatePremiumsRecords(RadiantDocumentSalesByItemTran salesByItem, Sales headerRecord, ref Sales premiumsRecord)
    {
      // The net quantity and amount are gross sold minus refunded. For example, 5 sold and 1
      // refunded, with amounts 12.50 and 2.50, add 4 to the count and 10.00 to the amount. Amounts
      // are parsed with the invariant culture, so a period is always the decimal separator.
      double salesByItemQty = Convert.ToDouble(salesByItem.ItemGrossSoldQty) - Convert.ToDouble(salesByItem.RefundItemQty);
      decimal salesByItemAmt = Convert.ToDecimal(salesByItem.ItemGrossSoldAmt, CultureInfo.InvariantCulture) - Convert.ToDecimal(salesByItem.RefundItemAmt, CultureInfo.InvariantCulture);
      // The record is set up only while the ref variable is null. It gets PLU code id 0, and its
      // subtype and PLU code share one fixed name.
      if (premiumsRecord == null)
      {
        premiumsRecord = new Sales(headerRecord);
        premiumsRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
        premiumsRecord.RecordSubType = "OPShift_Premiums";
        premiumsRecord.PLUCodeID = 0;
        premiumsRecord.PLUCode = "OPShift_Premiums";
        premiumsRecord.PollCount = 0;
        premiumsRecord.PollAmount = decimal.Zero;
      }
      // The record and the static premium totals grow by the same net values. So after a Reset,
      // the totals equal this record's count and amount as long as one record is used for the
      // shift.
      premiumsRecord.PollCount = premiumsRecord.PollCount + salesByItemQty;
      premiumsRecord.PollAmount = premiumsRecord.PollAmount + salesByItemAmt;
      totalQtyPremiums = totalQtyPremiums + salesByItemQty;
      totalAmtPremiums = totalAmtPremiums + salesByItemAmt;
    }
    /// <summary>
    /// Same create-on-first-use and accumulate pattern as the premiums method, applied to gift card
    /// reloads, with its own record name and totals.
    /// </summary>
    public static void UpdateGiftCardReloadsRecords(RadiantDocumentSalesByItemTran salesByItem, Sales headerRecord, ref Sales giftCardReloadsRecord)
    {
      // Net values are computed as in the premiums method: gross sold minus refunded, with amounts
      // in the invariant culture.
      double salesByItemQty = Convert.ToDouble(salesByItem.ItemGrossSoldQty) - Convert.ToDouble(salesByItem.RefundItemQty);
      decimal salesByItemAmt = Convert.ToDecimal(salesByItem.ItemGrossSoldAmt, CultureInfo.InvariantCulture) - Convert.ToDecimal(salesByItem.RefundItemAmt, CultureInfo.InvariantCulture);
      // Only a null ref variable triggers creation. Passing a fresh null variable on each call
      // would produce a separate record every time.
      if (giftCardReloadsRecord == null)
      {
        giftCardReloadsRecord = new Sales(headerRecord);
        giftCardReloadsRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
        giftCardReloadsRecord.RecordSubType = "OPShift_GiftCardReloads";
        giftCardReloadsRecord.PLUCodeID = 0;
        giftCardReloadsRecord.PLUCode = "OPShift_GiftCardReloads";
        giftCardReloadsRecord.PollCount = 0;
        giftCardReloadsRecord.PollAmount = decimal.Zero;
      }
      giftCardReloadsRecord.PollCount = giftCardReloadsRecord.PollCount + salesByItemQty;
      giftCardReloadsRecord.PollAmount = giftCardReloadsRecord.PollAmount + salesByItemAmt;
      // The reload totals move in step with the record.
      totalQtyGiftCardReloads = totalQtyGiftCardReloads + salesByItemQty;
      totalAmtGiftCardReloads = totalAmtGiftCardReloads + salesByItemAmt;
    }

    /// <summary>
    /// Same pattern again for gift card activities. The ref parameter holds the caller's activities
    /// record between calls.
    /// </summary>
    public static void UpdateGiftCardActivitiesRecords(RadiantDocumentSalesByItemTran salesByItem, Sales headerRecord, ref Sales giftCardActivitiesActivities)
    {
      double salesByItemQty = Convert.ToDouble(salesByItem.ItemGrossSoldQty) - Convert.ToDouble(salesByItem.RefundItemQty);
      decimal salesByItemAmt = Convert.ToDecimal(salesByItem.ItemGrossSoldAmt, CultureInfo.InvariantCulture) - Convert.ToDecimal(salesByItem.RefundItemAmt, CultureInfo.InvariantCulture);
      if (giftCardActivitiesActivities == null)
      {
        giftCardActivitiesActivities = new Sales(headerRecord);
        giftCardActivitiesActivities.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
        giftCardActivitiesActivities.RecordSubType = "OPShift_GiftCardActivities";
        giftCardActivitiesActivities.PLUCodeID = 0;
        giftCardActivitiesActivities.PLUCode = "OPShift_GiftCardActivities";
        giftCardActivitiesActivities.PollCount = 0;
        giftCardActivitiesActivities.PollAmount = decimal.Zero;
      }
      // The record's count and amount, then the static activity totals, each gain the row's net
      // values.
      giftCardActivitiesActivities.PollCount = giftCardActivitiesActivities.PollCount + salesByItemQty;
      giftCardActivitiesActivities.PollAmount = giftCardActivitiesActivities.PollAmount + salesByItemAmt;
      totalQtyGiftCardActivities = totalQtyGiftCardActivities + salesByItemQty;
      totalAmtGiftCardActivities = totalAmtGiftCardActivities + salesByItemAmt;
    }
    /// <summary>
    /// Accumulates one cash tender row into a single cash record and into the caller's tip total,
    /// both passed by ref. Unlike the item methods, nothing is subtracted and no static total
    /// changes. The tip sum is left for the caller to report.
    /// </summary>
    public static void UpdateMoniesByMopEmployeeShiftCashRecords(RadiantDocumentMoniesByMopEmployeeShift moniesByMop, Sales headerRecord, ref Sales cashRecord, ref decimal cashTips)
    {
      // The record is created from the header on first use, with PLU code id 0 and the fixed cash
      // PLU code, whatever the tender row's own id is.
      if (cashRecord == null)
      {
        cashRecord = new Sales(headerRecord);
        cashRecord.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
        cashRecord.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Cash);
        cashRecord.PLUCodeID = 0;
        cashRecord.PLUCode = "OPShift_Cash";
        cashRecord.PollCount = 0;
        cashRecord.PollAmount = decimal.Zero;
      }
      // Collected count and amount are added as given, with the amount parsed in the invariant
      // culture.
      cashRecord.PollCount += Convert.ToDouble(moniesByMop.CollectedQty);
      cashRecord.PollAmount += Convert.ToDecimal(moniesByMop.CollectedAmt, CultureInfo.InvariantCulture);
      // Tips are summed into the separate ref total, not into the record's amount.
      cashTips += Convert.ToDecimal(moniesByMop.TipsCollectedAmt, CultureInfo.InvariantCulture);
    }

    /// <summary>
    /// Builds the records for one tender line: a collected record, plus a tips record when tips are
    /// nonzero. Unlike the cash accumulator, each call creates new records, keyed by the tender id,
    /// so nothing carries over between calls.
    /// </summary>
    public static SalesList GetMoniesByMopEmployeeShiftRecords(RadiantDocumentMoniesByMopEmployeeShift moniesByMop, Sales headerRecord)
    {
      var recordsList = new SalesList();
      // build the sales record
      Sales record = new Sales(headerRecord);
      // Every tender record gets the cash financial subtype, whatever the tender type. Only the
      // PLU code and PLU code id tell tenders apart.
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Cash);
      // The tender id becomes the PLU code id. The chain below maps tender type and description to
      // a fixed PLU code and is tried in order, so receivables with On Demand are caught before
      // the branch that takes every other receivable description. Any other pair falls through to
      // "OPShift_" + type + "_" + description; for example, type X with description Y gives
      // OPShift_X_Y.
      record.PLUCodeID = Convert.ToInt32(moniesByMop.MopId);
      // COMP-410: This may need to be switched if we need to display multiple account names, or possibly deprecated as its not really for anything.
      if (moniesByMop.MopType == "Cash")
        record.PLUCode = "OPShift_Cash";
      else if (moniesByMop.MopType == "Check")
        record.PLUCode = "OPShift_Check";
      else if (moniesByMop.MopType == "Gift Certificate")
        record.PLUCode = "OPShift_GiftCertificate";
      else if (moniesByMop.MopType == "Offline Credit")
        record.PLUCode = "OPShift_OfflineCredit";
      else if (moniesByMop.MopType == "Credit" && moniesByMop.MopDescription == "Credit")
        record.PLUCode = "OPShift_CreditCard";
      else if (moniesByMop.MopType == "Credit" && moniesByMop.MopDescription == "CFA Card")
        record.PLUCode = "OPShift_GiftCard";
      else if (moniesByMop.MopType == "Credit" && moniesByMop.MopDescription == "CFA Card")
        record.PLUCode = "OPShift_GiftCard";
      else if (moniesByMop.MopType == "Accounts Receivable" && moniesByMop.MopDescription == "On Demand")
        record.PLUCode = "OPShift_OnDemand";
      else if (moniesByMop.MopType == "Accounts Receivable" && moniesByMop.MopDescription != "On Demand")
        record.PLUCode = "OPShift_ToBeCollected";
      else
        record.PLUCode = "OPShift_" + moniesByMop.MopType + "_" + moniesByMop.MopDescription;
      // Count and amount are the collected values as given. No refunds are subtracted for tenders.
      record.PollCount = Convert.ToDouble(moniesByMop.CollectedQty);
      record.PollAmount = Convert.ToDecimal(moniesByMop.CollectedAmt, CultureInfo.InvariantCulture);
      // The collected record goes through AddNoneZero. The tip record below instead gets its own
      // explicit nonzero test and is then added with Add.
      recordsList.AddNoneZero(record);

      // The tips amount is parsed here for the test and again below for the record, both with the
      // invariant culture.
      if (Convert.ToDecimal(moniesByMop.TipsCollectedAmt, CultureInfo.InvariantCulture) != 0m)
      {
        // The tip record is copied from the collected record, not from the header, so it keeps the
        // tender id. Its PLU code is formed by appending Tips, so OPShift_Cash becomes
        // OPShift_CashTips.
        Sales anTipRecord = new Sales(record);
        anTipRecord.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Tips);
        anTipRecord.PLUCode = anTipRecord.PLUCode + "Tips";
        // The tips record always counts as 1, however many tipped transactions lie behind the
        // amount.
        anTipRecord.PollCount = 1;
        anTipRecord.PollAmount = Convert.ToDecimal(moniesByMop.TipsCollectedAmt, CultureInfo.InvariantCulture);
        recordsList.Add(anTipRecord);
      }

      return recordsList;
    }

    /// <summary>
    /// Builds the records for one drawer event: one record for the event itself, plus extra records
    /// with the account name, description and invoice number for a collected sale that has a
    /// matching account row. A final cash pickup also adds to the cash count reported on the close
    /// record, so drawer events must be processed before GetCashierCloseRecord.
    /// </summary>
    public static SalesList GetDrawerEventByMopEmployeeShiftRecords(RadiantDocumentDrawerEventByMopEmployeeShift drawerEvent, RadiantDocumentInformAccount[] informAccounts, Sales headerRecord)
    {
      SalesList recordList = new SalesList();
      // build the drawer event record
      var record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      // This PLU code id of 0 is overwritten below by the parsed transaction number.
      record.PLUCodeID = 0;
      string drawerEventType;
      // The switch turns the event type into a name fragment for the PLU code. An unlisted type,
      // such as Collected Sale, is used as it stands, so a cash collected sale gets the code
      // OPShift_Collected SaleCash.
      switch (drawerEvent.DrawerEventType)
      {
        case "Loan":
          drawerEventType = "DrawerLoan";
          break;
        case "Pick Up":
          drawerEventType = "DrawerPickup";
          break;
        case "Paid In":
          drawerEventType = "DrawerPaidIn";
          break;
        case "Paid Out":
          drawerEventType = "DrawerPainOut";
          break;
        case "Final Pick Up":
          drawerEventType = "DrawerCount";
          break;
        default:
          drawerEventType = drawerEvent.DrawerEventType;
          break;
      }
      // COMP-410: This may need to be switched if we need to display multiple account names, or possibly deprecated as its not really for anything.
      if (drawerEvent.MopType == "Cash")
        record.PLUCode = "OPShift_" + drawerEventType + "Cash";
      else if (drawerEvent.MopType == "Check")
        record.PLUCode = "OPShift_" + drawerEventType + "Check";
      else if (drawerEvent.MopType == "Gift Certificate")
        record.PLUCode = "OPShift_" + drawerEventType + "GiftCertificate";
      else if (drawerEvent.MopType == "Offline Credit")
        record.PLUCode = "OPShift_" + drawerEventType + "OfflineCredit";
      else if (drawerEvent.MopType == "Credit" && drawerEvent.MopDescription == "Credit")
        record.PLUCode = "OPShift_" + drawerEventType + "CreditCard";
      else if (drawerEvent.MopType == "Credit" && drawerEvent.MopDescription == "CFA Card")
        record.PLUCode = "OPShift_" + drawerEventType + "GiftCard";
      else if (drawerEvent.MopType == "Accounts Receivable" && drawerEvent.MopDescription == "To Be Collected")
        record.PLUCode = "OPShift_" + drawerEventType + "ToBeCollected";
      else if (drawerEvent.MopType == "Accounts Receivable" && drawerEvent.MopDescription == "On Demand")
        record.PLUCode = "OPShift_" + drawerEventType + "OnDemand";
      else
        record.PLUCode = "OPShift_" + drawerEventType + drawerEvent.MopType + "_" + drawerEvent.MopDescription;
      // The PLU code is the event fragment plus the tender name; a Loan in Cash, for example,
      // gives OPShift_DrawerLoanCash. The same string is reused as the subtype. Receivable tenders
      // map only for the To Be Collected and On Demand descriptions. Any other pair appends type,
      // underscore and description to the fragment.
      record.RecordSubType = record.PLUCode;
      // Every event record counts as 1, whatever its amount.
      record.PollCount = 1;
      record.PollAmount = Convert.ToDecimal(drawerEvent.ActualEventAmt);
      long trxNumber = 0;
      // A transaction number that does not parse as a 64-bit integer leaves trxNumber at 0. Such
      // events get PLU code id 0 instead of throwing.
      Int64.TryParse(drawerEvent.TransactionNumber, out trxNumber);
      record.PLUCodeID = trxNumber;
      // The event's reason code becomes the subtype description.
      record.SubTypeDescription = drawerEvent.ReasonCode;
      // if this is paid in or paid out, put its InformAccount value in the CustomerID field.
      if (drawerEvent.DrawerEventType == "Paid In" || drawerEvent.DrawerEventType == "Paid Out")
      {
        // Only paid-in and paid-out events write the category into CustomerID. Other event types
        // do not set it here.
        record.CustomerID = drawerEvent.InformCategory;
      }
      // if this is a final pickup...remember the total for cash so we can send it up with the close record
      if (drawerEvent.DrawerEventType == "Final Pick Up" && drawerEvent.MopType == "Cash")
      {
        // This runs before the record is listed, so the cash count grows whatever AddNoneZero then
        // does with the record. Several final cash pickups in one shift add together.
        totalAmtCashCount += Convert.ToDecimal(drawerEvent.ActualEventAmt);
      }
      // The event record uses AddNoneZero. The extra collected-sale records below are added with
      // Add and have no amount test.
      recordList.AddNoneZero(record);
      // if there is an InformAccount record for this event, create additional records to send the information
      RadiantDocumentInformAccount informAccount = GetInformAccountRecordForDrawerEvent(drawerEvent, informAccounts);
      // The account lookup runs for every event, but its result is used only when the event type
      // is exactly Collected Sale and a matching row exists.
      if (drawerEvent.DrawerEventType == "Collected Sale" && informAccount != null)
      {
        // Each extra record is copied from the record before it. So all of them keep the event's
        // amount, transaction number id and customer field, and only the PLU code, subtype,
        // description and, for description records, the count change.
        record = new Sales(record);
        record.PLUCode = "OPShift_Collected SaleAccountName";
        record.RecordSubType = record.PLUCode;
        record.SubTypeDescription = informAccount.InformAccountName; 
        recordList.Add(record);
        // BUG 26634: We expanded the description length...if the original description is longer than 50 characters, we will set the first 50 characters in the first description record
        // and the remaining characters in the second description record
        if(informAccount.InformDescription.Length > 50)
        {
          // A description longer than 50 characters is split into two records marked by count 1
          // and count 2. A 70-character text, for example, gives its first 50 characters and then
          // its last 20. Exactly 50 characters takes the single-record branch. A null description
          // throws at the length check.
          record = new Sales(record);
          record.PLUCode = "OPShift_Collected SaleDescription";
          record.RecordSubType = record.PLUCode;
          record.PollCount = 1;           // tag the first record as the first description record
          record.SubTypeDescription = informAccount.InformDescription.Substring(0, 50);
          recordList.Add((record));

          record = new Sales(record);
          record.PLUCode = "OPShift_Collected SaleDescription";
          record.RecordSubType = record.PLUCode;
          record.PollCount = 2;           // tag the second record as the second description record
          record.SubTypeDescription = informAccount.InformDescription.Substring(50);
          recordList.Add((record));
        } 
        else
        {
          // if the description is less than 50 characters in length, just make an extra record with the description
          record = new Sales(record);
          // Count 1 marks this record the same way as the first half of a split description, so a
          // reader can treat both cases alike.
          record.PLUCode = "OPShift_Collected SaleDescription";
          record.RecordSubType = record.PLUCode;
          record.PollCount = 1;
          record.SubTypeDescription = informAccount.InformDescription;
          recordList.Add((record));
        }
        
        // The invoice record is copied from the last description record, so its count is 2 after a
        // split and 1 otherwise.
        record = new Sales(record);
        record.PLUCode = "OPShift_Collected SaleInvoice";
        record.RecordSubType = record.PLUCode;
        record.SubTypeDescription = informAccount.InformInvoiceNumber;
        recordList.Add((record));
      }
      return recordList;
    }

    /// <summary>
    /// Linear search that returns the first account row matching the event's operator, shift,
    /// business date and transaction number, or null when the array is null or nothing matches.
    /// Shift and transaction numbers are compared as Int32. Convert.ToInt32 throws on a transaction
    /// number that is not a valid 32-bit integer, unlike the event builder's Int64 parse.
    /// </summary>
    private static RadiantDocumentInformAccount GetInformAccountRecordForDrawerEvent(RadiantDocumentDrawerEventByMopEmployeeShift drawerEvent, RadiantDocumentInformAccount[] informAccounts)
    {
      if (informAccounts != null)
      {
        for (int i = 0; i < informAccounts.Length; i++)
        {
          RadiantDocumentInformAccount informAccount = informAccounts[i];
          // Operator ids and business dates are compared directly with ==, while the shift and
          // transaction ids are converted first, so formatting differences count only for the
          // first two.
          if (informAccount.OperatorId == drawerEvent.OperatorId && Convert.ToInt32(informAccount.ShiftId) == Convert.ToInt32(drawerEvent.ShiftId)
              && informAccount.BusinessDate == drawerEvent.BusinessDate && Convert.ToInt32(informAccount.TransactionId) == Convert.ToInt32(drawerEvent.TransactionNumber))
          {
            return informAccount;
          }
        }
      }
      return null;
    }

    /// <summary>
    /// Builds one record for a discount line, net of refunds, and feeds the shift totals that
    /// GetOperStatsByEmployeeShiftRecords reads later. Every call adds to the all-discount totals.
    /// A description that matches exactly, case included, also adds to the promo-free total or to
    /// the special-offer total.
    /// </summary>
    public static Sales GetDiscountByEmployeeShiftRecords(RadiantDocumentDiscountByEmployeeShift discountByEmployeeShift, Sales headerRecord)
    {
      Sales record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount);
      // The discount id becomes the PLU code id, and the PLU code is the description with the
      // OPShift_ prefix.
      record.PLUCodeID = Convert.ToInt32(discountByEmployeeShift.DiscountId);
      record.PLUCode = "OPShift_" + discountByEmployeeShift.DiscountDescription;
      // Net count and amount are gross minus refunded. For example, 3 discounts worth 6.00 with 1
      // refunded worth 2.00 give a count of 2 and an amount of 4.00.
      record.PollCount = Convert.ToDouble(discountByEmployeeShift.GrossDiscountQty) - Convert.ToDouble(discountByEmployeeShift.RefundDiscountQty);
      record.PollAmount = Convert.ToDecimal(discountByEmployeeShift.GrossDiscountAmt) - Convert.ToDecimal(discountByEmployeeShift.RefundDiscountAmt);
      // The all-discount totals take every line, including promo-free and special-offer lines.
      totalQtyDiscounts += record.PollCount;
      totalAmtDiscounts += record.PollAmount;
      // Promo Free has its own total. The three special-offer descriptions share one total. The
      // two tests are separate, but no description can pass both.
      if (discountByEmployeeShift.DiscountDescription == "Promo Free")
      {
        totalQtyPromoFree += record.PollCount;
        totalAmtPromoFree += record.PollAmount;
      }
      if (discountByEmployeeShift.DiscountDescription == "Special Offer Card" || discountByEmployeeShift.DiscountDescription == "Digital Offer Card" || discountByEmployeeShift.DiscountDescription == "DOC")
      {
        totalQtySpecialOffer += record.PollCount;
        totalAmtSpecialOffer += record.PollAmount;
      }
      // The record is returned without any nonzero test, so the caller decides whether to keep it.
      return record;
    }

    /// <summary>
    /// Builds a net record and a gross record for one service charge. Both carry the charge id and
    /// description as PLU code id and code, and are told apart only by subtype. The method also
    /// adds to the net, gross and refund service charge totals, which the shift refund, tax and
    /// sales records use later.
    /// </summary>
    public static SalesList GetServiceChargeByEmployeeShiftRecords(RadiantDocumentServiceChargeByEmployeeShift serviceCharge, Sales headerRecord)
    {
      var recordsList = new SalesList();
      // build the net service charge record
      Sales record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_NetServiceCharge";
      record.PLUCodeID = Convert.ToInt32(serviceCharge.ServiceChargeId);
      record.PLUCode = serviceCharge.ServiceChargeDescription;
      // Net values are gross minus refunded. For example, 4 charges worth 8.00 with 1 refunded
      // worth 2.00 give a count of 3 and an amount of 6.00.
      record.PollCount = Convert.ToDouble(serviceCharge.GrossServiceChargeQty) - Convert.ToDouble(serviceCharge.RefundServiceChargeQty);
      record.PollAmount = Convert.ToDecimal(serviceCharge.GrossServiceChargeAmt) - Convert.ToDecimal(serviceCharge.RefundServiceChargeAmt);
      // Only the net record's amount goes into the net total, so a net record that AddNoneZero
      // might leave out still counts.
      totalAmtNetServiceCharge += record.PollAmount;
      recordsList.AddNoneZero(record);
      // build the gross service charge record
      record = new Sales(headerRecord);
      // The gross record is built from the header again, not copied from the net record, so every
      // field is set afresh.
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_GrossServiceCharge";
      record.PLUCodeID = Convert.ToInt32(serviceCharge.ServiceChargeId);
      record.PLUCode = serviceCharge.ServiceChargeDescription;
      // The gross record keeps the unreduced gross count and amount.
      record.PollCount = Convert.ToDouble(serviceCharge.GrossServiceChargeQty);
      record.PollAmount = Convert.ToDecimal(serviceCharge.GrossServiceChargeAmt);
      // The refund total is fed here even though this method builds no refund record.
      // GetOperStatsByEmployeeShiftRecords adds its refund tax fee to the same total and uses it
      // in the refunds amount.
      totalAmtGrossServiceCharge += Convert.ToDecimal(serviceCharge.GrossServiceChargeAmt);
      totalAmtRefundServiceCharge += Convert.ToDecimal(serviceCharge.RefundServiceChargeAmt);
      recordsList.AddNoneZero(record);
      return recordsList;
    }

    /// <summary>
    /// Builds most of a shift's financial records from one operator shift document, in an order
    /// that matters. The refund, sales tax, net-sales-with-tax and gross-sales-with-service-charge
    /// amounts read running totals, and this method adds to some of them just before reading. It
    /// must run after the shift's discount and service charge records, and only once per Reset,
    /// because a second run adds the tax fee amounts again.
    /// </summary>
    public static SalesList GetOperStatsByEmployeeShiftRecords(RadiantDocumentOperStatsByEmployeeShift opShift, Sales headerRecord)
    {
      var recordsList = new SalesList();
      Sales record;
      // add local account payment info
      record = new Sales(headerRecord);
      // Local account payments and cash back are filed under the cash financial subtype with PLU
      // code id 0. Their PLU codes are the only thing that separates them.
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Cash);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_LocalAcctPayment";
      record.PollCount = Convert.ToDouble(opShift.LocalAcctPaymentQty);
      record.PollAmount = Convert.ToDecimal(opShift.LocalAcctPaymentAmt);
      recordsList.AddNoneZero(record);

      // add cash back info
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Cash);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_CashBack";
      record.PollCount = Convert.ToDouble(opShift.CashBackQty);
      record.PollAmount = Convert.ToDecimal(opShift.CashBackAmt);
      recordsList.AddNoneZero(record);

      // add mop over short info
      record = new Sales(headerRecord);
      // The tender over/short record always counts as 1. It is listed only when its amount is
      // nonzero, through an explicit test and Add instead of AddNoneZero.
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Cash);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_MOPOverShort";
      record.PollCount = 1;
      record.PollAmount = Convert.ToDecimal(opShift.MOPOverShortAmt);
      if (record.PollAmount != decimal.Zero)
      {
        recordsList.Add(record);
      }
      
      // build the global discount record
      record = new Sales(headerRecord);
      // The overall shift discount is gross minus refunded, taken straight from the document and
      // not from the per-discount totals.
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_Discount";
      record.PollCount = Convert.ToDouble(opShift.GrossDiscountQty) - Convert.ToDouble(opShift.RefundDiscountQty);
      record.PollAmount = Convert.ToDecimal(opShift.GrossDiscountAmt) - Convert.ToDecimal(opShift.RefundDiscountAmt);
      recordsList.AddNoneZero(record);
      // build the promofree and specialoffer records
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_PromoFreeAndSpecialOffer";
      // Sums the promo-free and special-offer totals gathered by
      // GetDiscountByEmployeeShiftRecords. If those records were not built first, this record and
      // the one below see zero.
      record.PollCount = totalQtyPromoFree + totalQtySpecialOffer;
      record.PollAmount = totalAmtPromoFree + totalAmtSpecialOffer;
      recordsList.AddNoneZero(record);
      // build the discount less promofree and specialoffer records
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_DiscountWithoutPromoFreeAndSpecialOffer";
      // The shift discount minus promo-free and special-offer. For example, 100.00 gross less
      // 10.00 refunded, with 20.00 promo-free and 15.00 special offer, leaves 55.00.
      record.PollCount = Convert.ToDouble(opShift.GrossDiscountQty) - Convert.ToDouble(opShift.RefundDiscountQty) - totalQtyPromoFree - totalQtySpecialOffer;
      record.PollAmount = Convert.ToDecimal(opShift.GrossDiscountAmt) - Convert.ToDecimal(opShift.RefundDiscountAmt) - totalAmtPromoFree - totalAmtSpecialOffer;
      recordsList.AddNoneZero(record);

      //build AutodetectDiscount Records
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Discount);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_AutodetectDiscount";
      // Auto-detected discounts are netted the same way but kept apart from the discount totals
      // above.
      record.PollCount = Convert.ToDouble(opShift.GrossAutodetectDiscountQty) - Convert.ToDouble(opShift.RefundAutodetectQty);
      record.PollAmount = Convert.ToDecimal(opShift.GrossAutodetectDiscountAmt) - Convert.ToDecimal(opShift.RefundAutodetectAmt);
      recordsList.AddNoneZero(record);

      // build the coupon discount record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Coupon);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_Coupon";
      // Coupons subtract both refund kinds from the gross. For example, 10 coupons, 1 refunded and
      // 1 refunded from a previous transaction give a count of 8.
      record.PollCount = Convert.ToDouble(opShift.GrossCouponQty) - Convert.ToDouble(opShift.RefundCouponQty) - Convert.ToDouble(opShift.RefundPreviousCouponQty);
      record.PollAmount = Convert.ToDecimal(opShift.GrossCouponAmt) - Convert.ToDecimal(opShift.RefundCouponAmt) - Convert.ToDecimal(opShift.RefundPreviousCouponAmt);
      recordsList.AddNoneZero(record);
      // build the refund include previous trans record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_RefundIncludePrevious";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_RefundIncludePrevious";
      // This record uses the whole refund count and item amount, including refunds of previous
      // transactions, which the next record reports on their own.
      record.PollCount = Convert.ToDouble(opShift.RefundTransQty);
      record.PollAmount = Convert.ToDecimal(opShift.RefundItemAmt);
      recordsList.AddNoneZero(record);
      // build the refund previous trans record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_RefundPrevious";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_RefundPrevious";
      // After this record, the shift's refund tax fee is added to the refund service charge total,
      // so the refunds record below includes it.
      record.PollCount = Convert.ToDouble(opShift.RefundPreviousTransQty);
      record.PollAmount = Convert.ToDecimal(opShift.RefundPreviousItemAmt);
      recordsList.AddNoneZero(record);
      // add to the net service charge
      totalAmtRefundServiceCharge += Convert.ToDecimal(opShift.RefundTaxFeeAmt);
      // build the refund record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_Refunds";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_Refunds";
      // Refunds exclude previous-transaction refunds, which go to the overrings record. For
      // example, 5 refund transactions with 2 previous give a count of 3.
      record.PollCount = Convert.ToDouble(opShift.RefundTransQty) - Convert.ToDouble(opShift.RefundPreviousTransQty);
      // The amount adds item, tax and service charge refunds, each minus its previous-transaction
      // part. Example: item 30 less previous 10, tax 3 less previous 1, service charge total 2.50
      // less previous 0.50, and previous tax fee 0.20 give 23.80.
      record.PollAmount = Convert.ToDecimal(opShift.RefundItemAmt) - Convert.ToDecimal(opShift.RefundPreviousItemAmt)
          + Convert.ToDecimal(opShift.RefundTaxAmt) - Convert.ToDecimal(opShift.RefundPreviousTaxAmt)
          + totalAmtRefundServiceCharge - Convert.ToDecimal(opShift.RefundPreviousServiceChargeAmt) - Convert.ToDecimal(opShift.RefundPreviousTaxFeeAmt);
      recordsList.AddNoneZero(record);
      // build the overrings record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_Overrings";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_Overrings";
      record.PollCount = Convert.ToDouble(opShift.RefundPreviousTransQty);
      // Overrings collect the previous-transaction refunds: the item, tax, service charge and tax
      // fee amounts added together, counted by previous refund transactions.
      record.PollAmount = Convert.ToDecimal(opShift.RefundPreviousItemAmt) + Convert.ToDecimal(opShift.RefundPreviousTaxAmt) + Convert.ToDecimal(opShift.RefundPreviousServiceChargeAmt) + Convert.ToDecimal(opShift.RefundPreviousTaxFeeAmt);
      recordsList.AddNoneZero(record);
      // These count-only records have amount zero and are listed only when their count is nonzero.
      // Their PLU codes carry no OPShift_ prefix, unlike their subtypes.
      if (Convert.ToDouble(opShift.GrossSVCOnlyTranQty) != 0)
      {
        record = new Sales(headerRecord);
        record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
        record.RecordSubType = "OPShift_GrossSVCOnlyTran";
        record.PLUCodeID = 0;
        record.PLUCode = "GrossSVCOnlyTran";
        record.PollCount = Convert.ToDouble(opShift.GrossSVCOnlyTranQty);
        record.PollAmount = decimal.Zero;
        recordsList.Add(record);
      }
      if (Convert.ToDouble(opShift.RefundSVCOnlyTranQty) != 0)
      {
        record = new Sales(headerRecord);
        record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
        record.RecordSubType = "OPShift_RefundSVCOnlyTran";
        record.PLUCodeID = 0;
        record.PLUCode = "RefundSVCOnlyTran";
        record.PollCount = Convert.ToDouble(opShift.RefundSVCOnlyTranQty);
        record.PollAmount = decimal.Zero;
        recordsList.Add(record);
      }
      // The previous gift card refund record is listed when either its count or its amount is
      // nonzero, so a zero count with a nonzero amount still appears.
      if (Convert.ToDouble(opShift.RefundPreviousGiftCardQty) != 0 || Convert.ToDecimal(opShift.RefundPreviousGiftCardAmt) != decimal.Zero)
      {
        record = new Sales(headerRecord);
        record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
        record.RecordSubType = "OPShift_RefundPreviousGiftCard";
        record.PLUCodeID = 0;
        record.PLUCode = "RefundPreviousGiftCard";
        record.PollCount = Convert.ToDouble(opShift.RefundPreviousGiftCardQty);
        record.PollAmount = Convert.ToDecimal(opShift.RefundPreviousGiftCardAmt);
        recordsList.Add(record);
      }
      // build the gross tax record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_GrossTax";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_GrossTax";
      // Gross tax is counted by taxable transactions.
      record.PollCount = Convert.ToDouble(opShift.TaxableTransQty);
      record.PollAmount = Convert.ToDecimal(opShift.GrossTaxAmt);
      recordsList.AddNoneZero(record);
      // build the net tax record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_NetTax";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_NetTax";
      // Net tax subtracts refund transactions from the count and refund tax from the amount; it
      // does not include any service charge.
      record.PollCount = Convert.ToDouble(opShift.TaxableTransQty) - Convert.ToDouble(opShift.RefundTransQty);
      record.PollAmount = Convert.ToDecimal(opShift.GrossTaxAmt) - Convert.ToDecimal(opShift.RefundTaxAmt);
      recordsList.AddNoneZero(record);
      // build the net service charge record
      record = new Sales(headerRecord);
      // The shift's tax fee is reported as a service charge with PLU code PIF and count 0. It sits
      // under the same net and gross subtypes as the per-charge records.
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_NetServiceCharge";
      record.PLUCodeID = 0;
      record.PLUCode = "PIF";
      record.PollCount = 0;
      // The net fee is added to the net service charge total before the sales tax and
      // net-sales-with-tax records read it. Moving those records above this point would leave the
      // fee out.
      record.PollAmount = Convert.ToDecimal(opShift.GrossTaxFeeAmt) - Convert.ToDecimal(opShift.RefundTaxFeeAmt);
      totalAmtNetServiceCharge += record.PollAmount;
      recordsList.AddNoneZero(record);
      // build the gross service charge record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_GrossServiceCharge";
      record.PLUCodeID = 0;
      record.PLUCode = "PIF";
      record.PollCount = 0;
      record.PollAmount = Convert.ToDecimal(opShift.GrossTaxFeeAmt);
      // The gross fee is likewise added to the gross total before the
      // gross-sales-with-service-charge record reads it.
      totalAmtGrossServiceCharge += Convert.ToDecimal(opShift.GrossTaxFeeAmt);
      recordsList.AddNoneZero(record);
      // build the sales tax record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_SalesTax";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_SalesTax";
      record.PollCount = Convert.ToDouble(opShift.TaxableTransQty) - Convert.ToDouble(opShift.RefundTransQty);
      // Sales tax adds the net service charge total to net tax. For example, 80.00 gross tax less
      // 5.00 refunded, plus 20.00 of net service charges, gives 95.00.
      record.PollAmount = Convert.ToDecimal(opShift.GrossTaxAmt) - Convert.ToDecimal(opShift.RefundTaxAmt) + totalAmtNetServiceCharge;
      recordsList.AddNoneZero(record);
      // build the net sale tax exempt record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_NetTaxExempt";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_NetTaxExempt";
      record.PollCount = Convert.ToDouble(opShift.NetTaxExemptTransQty);
      record.PollAmount = Convert.ToDecimal(opShift.NetTaxExemptSoldAmt);
      recordsList.AddNoneZero(record);
      // build the refund tax record
      record = new Sales(headerRecord);
      // Refund tax is counted by all refund transactions, including previous ones.
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_RefundTax";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_RefundTax";
      record.PollCount = Convert.ToDouble(opShift.RefundTransQty);
      record.PollAmount = Convert.ToDecimal(opShift.RefundTaxAmt);
      recordsList.AddNoneZero(record);
      // build the refund prev sales tax record
      record = new Sales(headerRecord);
      // Previous-transaction tax refunds are counted by previous refund transactions only.
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_RefundPreviousTax";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_RefundPreviousTax";
      record.PollCount = Convert.ToDouble(opShift.RefundPreviousTransQty);
      record.PollAmount = Convert.ToDecimal(opShift.RefundPreviousTaxAmt);
      recordsList.AddNoneZero(record);
      // build the nontaxable sales record
      record = new Sales(headerRecord);
      // Non-taxable sales, the tax amount and the third-party tax amount are amount-only records
      // with count 0.
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_NonTaxableSales";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_NonTaxableSales";
      record.PollCount = 0;
      record.PollAmount = Convert.ToDecimal(opShift.NonTaxableSalesAmt);
      recordsList.AddNoneZero(record);
      // build the tax amount record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_CFATaxAmt";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_CFATaxAmt";
      record.PollCount = 0;
      record.PollAmount = Convert.ToDecimal(opShift.CFATaxAmt);
      recordsList.AddNoneZero(record);


      // build the third party sales tax amount record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_ThirdPartyTaxAmt";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_ThirdPartyTaxAmt";
      record.PollCount = 0;
      record.PollAmount = Convert.ToDecimal(opShift.ThirdPartyTaxAmt);
      recordsList.AddNoneZero(record);


      // Remember that the net tax exempt is included in the net system sold amt only, NOT the net header sold amt
      double checkCount = Convert.ToDouble(opShift.TaxableTransQty) + Convert.ToDouble(opShift.NetTaxExemptTransQty) - Convert.ToDouble(opShift.RefundTransQty);
      // build the gross sales record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_GrossSales";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_GrossSales";
      // Gross sales are counted by all gross transactions and use the gross item amount without
      // tax.
      record.PollCount = Convert.ToDouble(opShift.GrossTransQty);
      record.PollAmount = Convert.ToDecimal(opShift.ItemGrossSoldAmt);
      recordsList.AddNoneZero(record);
      // build the gross sales include tax record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_GrossSalesIncludeTax";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_GrossSalesIncludeTax";
      record.PollCount = Convert.ToDouble(opShift.GrossTransQty);
      // Adds gross tax to gross item sales; for example, 1000.00 plus 80.00 gives 1080.00.
      record.PollAmount = Convert.ToDecimal(opShift.ItemGrossSoldAmt) + Convert.ToDecimal(opShift.GrossTaxAmt);
      recordsList.AddNoneZero(record);
      // build the gross sales include tax and service charge record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_GrossSalesTaxServiceCharge";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_GrossSalesTaxServiceCharge";
      record.PollCount = Convert.ToDouble(opShift.GrossTransQty);
      // Adds the gross service charge total, which by now includes the gross tax fee. For example,
      // 1000.00 + 80.00 + 25.00 gives 1105.00.
      record.PollAmount = (Convert.ToDecimal(opShift.ItemGrossSoldAmt) + Convert.ToDecimal(opShift.GrossTaxAmt) + totalAmtGrossServiceCharge);
      recordsList.AddNoneZero(record);
      // build the net sales record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_NetSales";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_NetSales";
      // checkCount counts taxable plus tax-exempt transactions minus refunds; for example, 38 + 4
      // − 2 gives 40. The same count is used for net sales, net sales with tax, check average and
      // transaction count.
      record.PollCount = checkCount;
      record.PollAmount = Convert.ToDecimal(opShift.SystemNetSoldAmt);
      recordsList.AddNoneZero(record);
      // build the net sales includes tax record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_NetSalesWithTax";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_NetSalesWithTax";
      record.PollCount = checkCount;
      // The system net sold amount plus net tax plus the net service charge total. For example,
      // 900.00 + 80.00 − 5.00 + 20.00 gives 995.00.
      record.PollAmount = Convert.ToDecimal(opShift.SystemNetSoldAmt) + Convert.ToDecimal(opShift.GrossTaxAmt) - Convert.ToDecimal(opShift.RefundTaxAmt) + totalAmtNetServiceCharge;
      recordsList.AddNoneZero(record);

      // build the check average record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_CheckAverage";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_CheckAverage";
      record.PollCount = checkCount;
      // The average is net sold divided by checkCount, so 900.00 over 40 gives 22.50. A zero count
      // gives zero instead of dividing, and a negative count is divided as is.
      record.PollAmount = record.PollCount == 0 ? decimal.Zero : (Convert.ToDecimal(opShift.SystemNetSoldAmt) / Convert.ToDecimal(record.PollCount));
      recordsList.AddNoneZero(record);
      // build the transaction count record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_TransactionCount";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_TransactionCount";
      // The transaction count carries checkCount with amount zero.
      record.PollCount = checkCount;
      record.PollAmount = decimal.Zero;
      recordsList.AddNoneZero(record);
      // NO SALES
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_NoSales";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_NoSales";
      // No-sale events carry a count only.
      record.PollCount = Convert.ToDouble(opShift.NoSalesQty);
      record.PollAmount = decimal.Zero;
      recordsList.AddNoneZero(record);
      // build the open balance record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_OpenBalance";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_OpenBalance";
      // Open and close balances always count as 1 and are listed only when their amount is
      // nonzero, through explicit tests.
      record.PollCount =1;
      record.PollAmount = Convert.ToDecimal(opShift.OpenBalanceAmt);
      if (record.PollAmount != decimal.Zero)
        recordsList.Add(record);
      // build the close balance 
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_CloseBalance";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_CloseBalance";
      record.PollCount = 1;
      record.PollAmount = Convert.ToDecimal(opShift.CloseBalanceAmt);
      if(record.PollAmount != decimal.Zero)
        recordsList.Add(record);
      // build the payout record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_Payout";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_Payout";
      // Payouts, pay-ins, drawer loans and pickups take count and amount straight from the
      // document.
      record.PollCount = Convert.ToDouble(opShift.PayoutQty);
      record.PollAmount = Convert.ToDecimal(opShift.PayoutAmt);
      recordsList.AddNoneZero(record);
      // build the payin record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_Payin";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_Payin";
      record.PollCount = Convert.ToDouble(opShift.PayinQty);
      record.PollAmount = Convert.ToDecimal(opShift.PayinAmt);
      recordsList.AddNoneZero(record);
      // build the drawerloan record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_DrawerLoan";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_DrawerLoan";
      record.PollCount = Convert.ToDouble(opShift.DrawerLoanQty);
      record.PollAmount = Convert.ToDecimal(opShift.DrawerLoanAmt);
      recordsList.AddNoneZero(record);
      // build the drawerpickup record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_DrawerPickup";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_DrawerPickup";
      record.PollCount = Convert.ToDouble(opShift.DrawerPickupQty);
      record.PollAmount = Convert.ToDecimal(opShift.DrawerPickupAmt);
      recordsList.AddNoneZero(record);
      // build the drawerfinalpickup record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_DrawerFinalPickup";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_DrawerFinalPickup";
      // The final pickup record always counts as 1, whatever the number of final pickups, and goes
      // through AddNoneZero.
      record.PollCount = 1;
      record.PollAmount = Convert.ToDecimal(opShift.DrawerFinalPickupAmt);
      recordsList.AddNoneZero(record);
      // build the pickupdiscount record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_PickupDiscount";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_PickupDiscount";
      record.PollCount = Convert.ToDouble(opShift.PickupDiscountQty);
      record.PollAmount = Convert.ToDecimal(opShift.PickupDiscountAmt);
      recordsList.AddNoneZero(record);
      // build the itemcancel record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_ItemCancel";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_ItemCancel";
      // The cancel records, from item cancels to whole-transaction cancels, copy the document's
      // count and amount with no netting.
      record.PollCount = Convert.ToDouble(opShift.ItemCancelQty);
      record.PollAmount = Convert.ToDecimal(opShift.ItemCancelAmt);
      recordsList.AddNoneZero(record);
      // build the itemcancelaftertender record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_ItemCancelAfterTender";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_ItemCancelAfterTender";
      record.PollCount = Convert.ToDouble(opShift.ItemCancelAfterTenderQty);
      record.PollAmount = Convert.ToDecimal(opShift.ItemCancelAfterTenderAmt);
      recordsList.AddNoneZero(record);
      // build the itemcancelaftertotal record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_ItemCancelAfterTotal";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_ItemCancelAfterTotal";
      record.PollCount = Convert.ToDouble(opShift.ItemCancelAfterTotalQty);
      record.PollAmount = Convert.ToDecimal(opShift.ItemCancelAfterTotalAmt);
      recordsList.AddNoneZero(record);
      // build the itemcancelbeforetotal record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_ItemCancelBeforeTotal";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_ItemCancelBeforeTotal";
      record.PollCount = Convert.ToDouble(opShift.ItemCancelBeforeTotalQty);
      record.PollAmount = Convert.ToDecimal(opShift.ItemCancelBeforeTotalAmt);
      recordsList.AddNoneZero(record);
      // build the transcancel record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_TransCancel";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_TransCancel";
      record.PollCount = Convert.ToDouble(opShift.TransCancelQty);
      record.PollAmount = Convert.ToDecimal(opShift.TransCancelAmt);
      recordsList.AddNoneZero(record);
      // build the cash rounded total record
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_CashRoundedTotal";
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_CashRoundedTotal";
      // The cash rounded total counts as 1, like the other single-amount records.
      record.PollCount = 1;
      record.PollAmount = Convert.ToDecimal(opShift.CashRoundedTotal);
      recordsList.AddNoneZero(record);
      return recordsList;
    }

    /// <summary>
    /// Builds the control record that marks the cashier opening. It takes its fields from the given
    /// header and has zero count and amount.
    /// </summary>
    public static Sales GetCashierOpenRecord(RadiantDocumentOperStatsByEmployeeShift opShift, Sales headerRecord)
    {
      var record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
      record.RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierOpen);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_CashierOpened";
      record.PollCount = 0;
      record.PollAmount = decimal.Zero;
      return record;
    }

    /// <summary>
    /// Builds the control record that marks the cashier settlement. Its amount is the cash counted
    /// at final pickups, so drawer events must be processed, and Reset must have run for this
    /// shift, before calling it.
    /// </summary>
    public static Sales GetCashierCloseRecord(RadiantDocumentOperStatsByEmployeeShift opShift, Sales headerRecord)
    {
      var record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
      record.RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.CashierClose);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_CashierSettled";
      record.PollCount = 0;
      record.PollAmount = totalAmtCashCount;
      return record;
    }

    /// <summary>
    /// Builds the shift validation control record. The shift id fills both the PLU code id and the
    /// count, and the PLU code is fixed.
    /// </summary>
    public static Sales GetShiftValidationRecord(RadiantDocumentOperStatsByEmployeeShift opShift, Sales headerRecord)
    {
      var record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
      record.RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.ShiftValidation);
      // The shift id is parsed once as Int32 for the id and once as double for the count. The two
      // values agree for any whole number in the Int32 range.
      record.PLUCodeID = Convert.ToInt32(opShift.ShiftId);
      record.PLUCode = "LiteSum";
      record.PollCount = Convert.ToDouble(opShift.ShiftId);
      record.PollAmount = decimal.Zero;
      return record;
    }
    /// <summary>
    /// Builds the operator shift control record from a bare shift id. The id fills the PLU code id,
    /// count and amount alike, and the int converts exactly to double and decimal.
    /// </summary>
    public static Sales GetOperatorShiftRecord(int shiftId, Sales headerRecord)
    {
      var record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Control);
      record.RecordSubType = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.OperatorShift);
      record.PLUCodeID = shiftId;
      record.PLUCode = EnumUtils<ControlRecordSubType>.GetClassName(ControlRecordSubType.OperatorShift);
      record.PollCount = shiftId;
      record.PollAmount = shiftId;
      return record;
    }

    /// <summary>
    /// Builds five offline credit records under the cash subtype: pending, approved, declined,
    /// partially approved and partially declined. Each copies the document's count and amount and
    /// goes through AddNoneZero.
    /// </summary>
    public static SalesList GetOfflineCreditRecords(RadiantDocumentOperStatsByEmployeeShift opShift, Sales headerRecord)
    {
      var recordsList = new SalesList();
      Sales record;
      // build the OPShift_OfflineCreditPending
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Cash);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_OfflineCreditPending";
      record.PollCount = Convert.ToDouble(opShift.OfflineCreditPendingQty);
      record.PollAmount = Convert.ToDecimal(opShift.OfflineCreditPendingAmt);
      recordsList.AddNoneZero(record);

      // build the OPShift_OfflineCreditApproved
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Cash);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_OfflineCreditApproved";
      record.PollCount = Convert.ToDouble(opShift.OfflineCreditApprovedQty);
      record.PollAmount = Convert.ToDecimal(opShift.OfflineCreditApprovedAmt);
      recordsList.AddNoneZero(record);

      // build the OPShift_OfflineCreditDeclined
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Cash);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_OfflineCreditDeclined";
      record.PollCount = Convert.ToDouble(opShift.OfflineCreditDeclinedQty);
      record.PollAmount = Convert.ToDecimal(opShift.OfflineCreditDeclinedAmt);
      recordsList.AddNoneZero(record);

      // build the OPShift_OfflineCreditApprovedPartial
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Cash);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_OfflineCreditApprovedPartial";
      record.PollCount = Convert.ToDouble(opShift.OfflineCreditApprovedPartialQty);
      record.PollAmount = Convert.ToDecimal(opShift.OfflineCreditApprovedPartialAmt);
      recordsList.AddNoneZero(record);

      // build the OPShift_OfflineCreditDeclinedPartial
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = "OPShift_" + EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.Cash);
      record.PLUCodeID = 0;
      record.PLUCode = "OPShift_OfflineCreditDeclinedPartial";
      record.PollCount = Convert.ToDouble(opShift.OfflineCreditDeclinedPartialQty);
      record.PollAmount = Convert.ToDecimal(opShift.OfflineCreditDeclinedPartialAmt);
      recordsList.AddNoneZero(record);
      return recordsList;
    }

    /// <summary>
    /// Builds one record for all declined offline credit. The subtype is the enum name without the
    /// OPShift_ prefix, and the PLU code comes from configuration. The result is returned without
    /// any nonzero test.
    /// </summary>
    public static Sales GetOfflineCreditDeclinedRecord(RadiantDocumentOperStatsByEmployeeShift opShift, Sales headerRecord)
    {
      Sales record = new Sales(headerRecord);
      record = new Sales(headerRecord);
      record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
      record.RecordSubType = EnumUtils<FinancialRecordSubType>.GetClassName(FinancialRecordSubType.OfflineCreditDeclined);
      // The shift id is used as the PLU code id, unlike the separate offline credit records, which
      // use 0.
      record.PLUCodeID = Convert.ToInt32(opShift.ShiftId);
      record.PLUCode = Radiant.RadiantConfiguration.RadiantOfflineCreditDeclinedName;
      // Partial and full declines are added together; for example, counts 1 and 2 with amounts
      // 15.00 and 40.00 give 3 and 55.00.
      record.PollCount = Convert.ToDouble(opShift.OfflineCreditDeclinedPartialQty) + Convert.ToDouble(opShift.OfflineCreditDeclinedQty);
      record.PollAmount = Convert.ToDecimal(opShift.OfflineCreditDeclinedPartialAmt) + Convert.ToDecimal(opShift.OfflineCreditDeclinedAmt);
      return record;
    }
    
    #endregion
    #region update tax report category records

    /// <summary>
    /// Builds tax report category records in two passes. The first gives one record for every
    /// listed destination and category pair, 10 × 2 = 20 records, even when nothing matches. The
    /// second adds a separate record for each document row whose destination or category is outside
    /// those lists. A null array gives an empty list.
    /// </summary>
    public static SalesList GetTaxReportCategoryRecords(RadiantDocumentTaxReportCategory[] taxReportCategoryList, Sales headerRecord)
    {
      //Check for each destination will be created
      List<string> destinations = new List<string>()
      {
        "DRIVE THRU 2",
        "DRIVE THRU 3",
        "Alt Tax Jurisdiction",
        "FULL SERVE",
        "EAT IN",
        "DRIVE THRU",
        "CARRY OUT",
        "CATERING",
        "DELIVERY",
        "PICKUP"
      };

      //Item categories
      List<string> categories = new List<string>()
      {
        "FOOD",
        "NON-FOOD"
      };

      var recordsList = new SalesList();

      // With a null array both passes are skipped, so no zero-value placeholders are produced
      // either.
      if (taxReportCategoryList != null) //--> Continue
      {
        foreach (var destination in destinations)
        {
          foreach (var category in categories)
          {
            //Create one record with 0 value for each destination / category
            var record = new Sales(headerRecord);
            record = new Sales(headerRecord);
            record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            record.RecordSubType = "TaxReportCategory";
            // The category goes into the subtype description and the destination into the PLU
            // code, both written as listed, in upper case.
            record.SubTypeDescription = category;
            record.PLUCodeID = 0;
            record.PLUCode = destination;
            record.PollCount = 0;
            record.PollAmount = decimal.Zero;

            // Every document row is checked against every pair, so several rows for the same pair
            // are summed together.
            foreach (RadiantDocumentTaxReportCategory docRecordSales in taxReportCategoryList)
            {
              // Amounts loaded from the PFM result set (calculation)
              if (String.Compare(docRecordSales.ReportCategory, category, true) == 0 && String.Compare(docRecordSales.Destination, destination, true) == 0)
              {
                // Net tax is accumulated into the count and net sales into the amount, ignoring
                // case on both keys. Rows eat in/Food and EAT IN/FOOD land in the same record.
                record.PollCount = record.PollCount + Convert.ToDouble(docRecordSales.NetTax);
                record.PollAmount = record.PollAmount + Convert.ToDecimal(docRecordSales.NetSales);
              }
            }

            // Store the created record on the list
            // If once this is called we see that some destination / category left with no records assigned, it will be included with the 0 value
            recordsList.Add(record);
          }
        }
      }

      //Check for records where there is no Destination coming on the result: call them undefined
      if (taxReportCategoryList != null)
      {
        // A row is picked up here only when its destination or upper-cased category is unknown. A
        // Kiosk/FOOD row, for example, gets its own KIOSK/FOOD record. Unlike the first pass, rows
        // with the same unknown pair are not merged.
        foreach (RadiantDocumentTaxReportCategory docRecordSales in taxReportCategoryList)
        {
          // Destination is matched ignoring case, as in the loop above; the category is upper-cased
          // because the category list is upper case. A null Destination or ReportCategory throws.
          if (!destinations.Exists(d => String.Compare(d, docRecordSales.Destination, true) == 0) || !categories.Contains(docRecordSales.ReportCategory.ToUpper()))
          {
            // Amounts loaded from the PFM result set (calculation)
            Sales record = new Sales(headerRecord);
            record = new Sales(headerRecord);
            record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            record.RecordSubType = "TaxReportCategory";
            // Category and destination are upper-cased, matching the style of the listed pairs.
            record.SubTypeDescription = docRecordSales.ReportCategory.ToUpper();
            record.PLUCodeID = 0;
            record.PLUCode = docRecordSales.Destination.ToUpper();
            // As in the first pass, net tax fills the count and net sales fill the amount.
            record.PollCount = Convert.ToDouble(docRecordSales.NetTax);
            record.PollAmount = Convert.ToDecimal(docRecordSales.NetSales);
            recordsList.Add(record);
          }
        }
      }

      return recordsList;
    }

    /// <summary>
    /// Builds exactly four tax-exempt records, ITEM and CUSTOMER for each of FOOD and NON-FOOD,
    /// when the array is not null, and none when it is null. Rows with any other category are not
    /// reported.
    /// </summary>
    public static SalesList GetTaxExemptSalesRecords(RadiantDocumentTaxExemptSales[] taxExemptSalesList, Sales headerRecord)
    {
      //Item categories
      string[] categories = {"FOOD", "NON-FOOD"};

      //Type of setting
      string[] settingTypes = {"ITEM", "CUSTOMER"};

      var recordsList = new SalesList();

      if (taxExemptSalesList != null)
      {
        foreach (var taxSetting in settingTypes)
        {
          foreach (var category in categories)
          {
            //Create one record with 0 value for each setting / category
            var record = new Sales(headerRecord);
            record = new Sales(headerRecord);
            record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
            record.RecordSubType = "TaxExemptSales";
            // The category goes into the subtype description and the setting type into the PLU
            // code.
            record.SubTypeDescription = category;
            record.PLUCodeID = 0;
            record.PLUCode = taxSetting;
            // The count stays 0; only the amount is accumulated.
            record.PollCount = 0;
            record.PollAmount = decimal.Zero;
            foreach (RadiantDocumentTaxExemptSales taxExemptSales in taxExemptSalesList)
            {
              // Categories match ignoring case, and each matching row adds its item or its
              // customer exemption, depending on the setting type of the record being built.
              if (String.Compare(taxExemptSales.ReportCategory, category, true) == 0)
              {
                if (taxSetting == "ITEM")
                {
                  record.PollAmount = record.PollAmount + Convert.ToDecimal(taxExemptSales.ItemTaxExempt);
                }
                else if (taxSetting == "CUSTOMER")
                {
                  record.PollAmount = record.PollAmount + Convert.ToDecimal(taxExemptSales.CustomerTaxExempt);
                }
              }
            }

            recordsList.Add(record);
          }
        }
      }

      return recordsList;
    }

    /// <summary>
    /// Builds one PIF record per service charge row. When the array is null or empty, it builds a
    /// single zero record with the PLU code PIF instead, so the result always has at least one
    /// entry.
    /// </summary>
    public static SalesList GetPIFRecords(RadiantDocumentServiceChargeByEmployeeShift[] serviceChargeSalesList, Sales headerRecord)
    {
      var recordsList = new SalesList();
      if (serviceChargeSalesList != null)
      {
        foreach (var serviceCharge in serviceChargeSalesList)
        {
          var record = new Sales(headerRecord);
          record = new Sales(headerRecord);
          record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
          record.RecordSubType = "TaxPIF";
          record.SubTypeDescription = "PIF";
          record.PLUCodeID = 0;
          // The service charge description becomes the PLU code, so records for different charges
          // stay apart.
          record.PLUCode = serviceCharge.ServiceChargeDescription;
          // The net charge amount, gross minus refunded, is stored in the count field, and the
          // amount field stays zero. For example, 8.00 gross and 2.00 refunded give a count of 6.
          record.PollCount = Convert.ToDouble(serviceCharge.GrossServiceChargeAmt) - Convert.ToDouble(serviceCharge.RefundServiceChargeAmt);
          record.PollAmount = decimal.Zero;
          recordsList.Add(record);
        }
      }

      if (recordsList.Count == 0) //--> Include one record with 0 values if there are no PIF at operstats, so XML can make reference to it 
      {
        var record = new Sales(headerRecord);
        record = new Sales(headerRecord);
        record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
        record.RecordSubType = "TaxPIF";
        record.SubTypeDescription = "PIF";
        record.PLUCodeID = 0;
        record.PLUCode = "PIF";
        record.PollCount = 0;
        record.PollAmount = decimal.Zero;
        recordsList.Add(record);
      }

      return recordsList;
    }

    /// <summary>
    /// Same as the service charge PIF builder, but one record per operator shift, using the tax fee
    /// amounts. The placeholder record is produced when the array is null or empty.
    /// </summary>
    public static SalesList GetPIFRecordsForOperStats(RadiantDocumentOperStatsByEmployeeShift[] operStatsSalesList, Sales headerRecord)
    {
      var recordsList = new SalesList();
      if (operStatsSalesList != null)
      {
        foreach (var operStat in operStatsSalesList)
        {
          var record = new Sales(headerRecord);
          record = new Sales(headerRecord);
          record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
          record.RecordSubType = "TaxPIF";
          record.SubTypeDescription = "PIF";
          record.PLUCodeID = 0;
          record.PLUCode = "PIF";
          // As above, the net fee is kept in the count field, gross tax fee minus refund tax fee,
          // with the amount left at zero.
          record.PollCount = Convert.ToDouble(operStat.GrossTaxFeeAmt) - Convert.ToDouble(operStat.RefundTaxFeeAmt);
          record.PollAmount = decimal.Zero;
          recordsList.Add(record);
        }
      }

      if (recordsList.Count == 0) //--> Include one record with 0 values if there are no PIF , so XML can make reference to it 
      {
        var record = new Sales(headerRecord);
        record = new Sales(headerRecord);
        record.RecordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Financial);
        record.RecordSubType = "TaxPIF";
        record.SubTypeDescription = "PIF";
        record.PLUCodeID = 0;
        record.PLUCode = "PIF";
        record.PollCount = 0;
        record.PollAmount = decimal.Zero;
        recordsList.Add(record);
      }

      return recordsList;
    }

    /// <summary>
    /// Builds the header for a business day summary. It fills the same static header fields as the
    /// shift builders, but with register and clerk 0, a fixed label for names, subtype and PLU
    /// code, and a poll date taken from the document's creation time.
    /// </summary>
    public static Sales GetSummaryTransactionHeaderRecord(RadiantDocument liteSumDocument, DateTime businessDay)
    {
      // The document creation timestamp plays the part that the shift open or close time plays in
      // the shift headers.
      DateTime time = Convert.ToDateTime(liteSumDocument.CreationTimestamp);
      SubTypeDescription = "Day Summary";
      // The transaction id is requested for the day-summary type and the given business day, not
      // for an operator shift.
      TransactionID = RadiantServices.GetTransactionIDForBusinessDate(RadiantServices.LiteSumTranType.DaySummary, businessDay);
      POSTransactionID = TransactionID;
      RegisterID = 0;
      // The business day comes from the caller, not from the document, and is also the day onto
      // which the creation time is adjusted below.
      BusinessDate = businessDay;
      ClerkID = 0;
      ClerkName = "Day Summary";
      // The creation time is moved onto the business day and formatted with the same pattern as
      // the shift headers.
      PollDate = RadiantSOD.GetAdjustedTransactionTimeForBusinessDay(BusinessDate, time).ToString("yyyy-MM-dd HH:mm:ss");
      DateAdded = DateTime.Now;
      PriceLevel = "";
      Synced = 0;
      SyncToken = null;
      TransactionVersion = 0;
      SequenceNo = 0;
      ParentId = 0;
      Flag = 0;
      ApplyTax = 0;
      ItemTax = decimal.Zero;
      CustomerID = "";
      string recordType = EnumUtils<SalesRecordType>.GetClassName(SalesRecordType.Header);
      string recordSubType = "Day Summary";
      long pluCodeId = 0;
      string pluCode = "Day Summary";
      // The same positional constructor call as the shift headers, with id 0 and zero count and
      // amount.
      Sales newRecord = new Sales(0,//long id
                                  recordType,//string recordTypeIn
                                  TransactionID,//long transactionIDIn
                                  recordSubType,//string recordSubType
                                  EntityId,//int entityIDIn
                                  RegisterID,//int registerIDIn
                                  PollDate,//string pollDateIn
                                  0d,//double pollCountIn
                                  decimal.Zero,//decimal pollAmountIn
                                  ClerkID,//int clerkIDIn
                                  ClerkName,//string clerkNameIn
                                  CustomerID,// string customerIDIn
                                  Synced,//int syncedIn
                                  pluCodeId,//long pluCodeIDIn
                                  pluCode,//string pluCodeIn
                                  SequenceNo,//int sequenceNoIn
                                  Flag,//int flagIn
                                  ApplyTax,//int applyTaxIn
                                  ItemTax,//decimal itemTaxIn
                                  PriceLevel,//string priceLevelIn
                                  DateAdded, //DateTime dateAdded
                                  SubTypeDescription,//string subTypeDescriptionIn
                                  POSTransactionID,//long posTransactionIDIn
                                  TransactionVersion,//int transactionVersionIn
                                  SyncToken,//string syncTokenIn
                                  ParentId,//ong parentIDIn
                                  BusinessDate,//SystemDateTime businessDayIn
                                  0L,
                                  0L
                                  );
      return newRecord;
    }
    #endregion
  }
}
