/*
 * Defines a handler callback shape and two enums that classify Retalix records and tickets.
 * RetalixRecordType maps each record kind to a fixed integer from -1 to 121. TicketTypeStatus
 * spreads ticket statuses over three separate numeric bands. Every member has an explicit value,
 * so reordering members changes nothing. Editing a value, though, changes which name an existing
 * integer resolves to.
 */
using System;
using System.Data.SqlClient;
using System.Xml.Serialization;
using RENVATEC.Utilities;
using Brinofen.Common.Collections;
using Brinofen.Common.Exceptions;
using Brinofen.Common.Logging;
using Brinofen.POS.Retalix.BusinessObjects.Interfaces;

namespace Brinofen.POS.Retalix.BusinessObjects
{
  /// <summary>
  /// Any method taking a RetalixData and a RetalixRecordInfo and returning bool fits this shape;
  /// the delegate itself does not fix what the bool means.
  /// </summary>
  public delegate bool RetalixRecordHandler(RetalixData data, RetalixRecordInfo record);

  #region Helper Enum
  /// <summary>
  /// Values are explicit integer codes, so casting any int succeeds; gaps such as 74, 109, 111 and
  /// 113 cast to values with no name, and Enum.IsDefined reports false for them.
  /// </summary>
  public enum RetalixRecordType
  {
    /// <summary>
    /// default(RetalixRecordType) and any unset field are 0, which is FileHeader rather than
    /// NotDefined, so NotDefined must be assigned explicitly to mean no type.
    /// </summary>
    NotDefined = -1,
    FileHeader = 0,
    TenderTransaction = 1,
    TicketTypeTransaction = 2,
    CouponItemsTransaction = 3,
    POSTransaction = 4,
    ShiftTransaction = 5,
    ClockInOut = 6,
    PaymentTransaction = 7,
    CreditTransaction = 8,
    RetailAdjustmentTransaction = 9,
    PaymentLineTransaction = 10,
    FuelShiftTransaction = 11,
    PumpReadingTransaction = 12,
    TankReadingTransaction = 13,
    TankDeliveryTransaction = 14,
    FuelPrice = 15,
    TicketHeaderTransaction = 16,
    TicketItemLineTransaction = 17,
    TicketControlLineTransaction = 18,
    TicketReceiptLineTransaction = 19,
    TicketTenderLineTransaction = 20,
    TicketCreditCardLineTransaction = 21,
    TicketCheckLineTransaction = 22,
    SystemLogMessages = 23,
    ItemSalesTransactions = 24,
    DepartmentSales = 25,
    ControlTransaction = 26,
    TicketCouponLineTransaction = 27,
    StoreCreatedItems = 28,
    CombineTenderTransaction = 29,
    InventoryDocumentHeaders = 30,
    InventoryDocumentLines = 31,
    LaborCostTransaction = 32,
    StoreCreatedEmployees = 33,
    StoreCreatedEmployeesLabor = 34,
    PositiveVersions = 35,
    CashierBatchTransaction = 36,
    DestinationTransaction = 37,
    DiscountTransaction = 38,
    TicketDiscountLineTransaction = 39,
    FileCreateTime = 40,
    CategorySalesTransaction = 41,
    TenderByPosTransaction = 42,
    GradeSalesByPrice = 43,
    CloseInventoryQtyByCategory = 44,
    DailyTotalsData = 45,
    HoursByJobClass = 46,
    OpenInventoryQtyByCategory = 47,
    FuelDeliveriesbyGrade = 48,
    IncompleteCreditTransactions = 49,
    StoreCreatedEmployeesChildren = 50,
    DailyRetail = 51,
    PromotionStatus = 52,
    PromotionSales = 53,
    ClubCardSales = 54,
    ClubCardSalesByTendertype = 55,
    DailyCashManagement = 56,
    PromotionAnalysis = 57,
    TankDeliveryHeaderTransaction = 58,
    InventoryDocumentsTempItems = 59,
    AverageCostForItemsWithStoreCreatedTCR = 60,
    Hostmissingdaysstatus = 61,
    Pendingpriceseverbatchesforpriordays = 62,
    TrendarReconcileOverride = 63,
    OverShortReason = 64,
    ItemStockOnHand = 65,
    LoyaltyCardTransaction = 66,
    RetailAccountingVariance = 67,
    TenderByFuelDepartment = 68,
    LinkBetweenOrdersandShipment = 69,
    CashiersExceptions = 70,
    CashiersOverShortamounts = 71,
    CompetitorFuelPrices = 72,
    FuelDeliveryControl = 73,
    //74  Not in our Current Documentation
    CouponGiftItemSales = 75,
    CouponGiftNoteSales = 76,
    GeneralCoupon = 77,
    MoneyOrderHostTransaction = 78,
    TicketLoyaltyTransaction = 79,
    TheoreticaltoActualVariance = 80,
    ItemCategoryMovement = 81,
    SalesSummaryTCRetailDepartments = 82,
    SalesSummaryTCCostDepartments = 83,
    SalesSummaryQSRDepartments = 84,
    StockValueTransaction = 85,
    FileCompleteTime = 86,
    CashAdvanceFeeDetail = 87,
    TransactionPrompts = 88,
    ItemTransactionDiscounts = 89,
    LotterySalesVariance = 90,
    DiscountClubTransactions = 91,
    DailyPromoandCombo = 92,
    CalendarDailyinformation = 93,
    CashierDrawerBalance = 94,
    CashierDrawerDeposit = 95,
    ItemStockUptodate = 96,
    PosGroupSales = 97,
    OutSourceTicketItemLineTransaction = 98,
    PayInOutbyReasonCode = 99,
    EPSBatchtotals = 100,
    TransmitDailySVAInformation = 101,
    TransmitDailySVAheaderInformation = 102,
    TransmitDailySVAlinesInformation = 103,
    TheDayBatchInformation = 104,
    DiscountSetupSection = 105,
    ItemCouponQuantity = 106,
    ItemCoupon = 107,
    LinkedInventoryDocuments = 108,
    //109  Not in our Current Documentation
    InventoryDocumentHeader = 110,
    //111  Not in our Curren Documentation
    StockonHand = 112,
    //113  Not in our Current Documentation
    InventoryDocumentsNumberingRange = 114,
    /// <summary>
    /// LoyaltyCardTransactionse (115) is a separate member from LoyaltyCardTransaction (66); the
    /// names differ by one letter, so check the number when picking one.
    /// </summary>
    LoyaltyCardTransactionse = 115,
    TicketItemLinePromotion = 116,
    SVSValues = 117,
    SpecialTicketItemLineTrans = 118,
    TaxDetails = 119,
    GradePriceChanges = 120,
    PromotionBasedTCRAnalysis = 121
  }

  /// <summary>
  /// default(TicketTypeStatus) is 0, Unknown. Values fall into three bands, 0 to 30, 1000 to 1006
  /// and 4001 to 4011, so a band can be tested by range, e.g. 1004 is at least 1000 and below 4000.
  /// </summary>
  public enum TicketTypeStatus
  {
    // My homebrewed values in the 0 - 1000 range
    Unknown                 =   0,
    Normal                  =   1,
    OTH                     =   2,
    Waste                   =   3,
    Refund                  =   4,
    LineVoid                =   5,
    AllVoid                 =   6,
    NoSale                  =   7,
    OpenBank                =   8,
    CloseBank               =   9,
    Float                   =  10,
    Drop                    =  11,
    PayIn                   =  12,
    PayOut                  =  13,
    TenderExchange          =  14,
    PostVoid                =  15,
    Lock                    =  16,
    Unlock                  =  17,
    MoneyOrder              =  18,
    Shipment                =  19,
    RepayFloat              =  20,
    ShiftLoan               =  21,
    ShiftDrop               =  22,
    /// <summary>
    /// 23 to 29 have no member, so the numbering jumps to 30 here, and casting 25 yields an unnamed
    /// value.
    /// </summary>
    NonFinancial            =  30,

    // Satndard Ops values
    Stockcount              = 1000,
    Invoice                 = 1001,
    Movement                = 1002,
    Order                   = 1003,
    TransferIn              = 1004,
    TransferOut             = 1005,
    Prepare                 = 1006,

    // Reason Code tables
    PriceOverride           = 4001,
    /// <summary>
    /// Same name as RetalixRecordType.OverShortReason but a different enum with a different value,
    /// 4002 here against 64 there; neither converts to the other without a cast.
    /// </summary>
    OverShortReason         = 4002,
    /// <summary>
    /// 4003 to 4009 are unassigned, so the reject reasons start at 4010.
    /// </summary>
    ManualRejectReason      = 4010,
    AutoRejectReason        = 4011
  }
  #endregion
}
