/*
 * Gives XmlSerializer the types that TLD XML is read into: an Event's Type attribute goes into
 * EventType, the element holding its payload into ItemChoiceType1, and the payload into one of the
 * EventTRX_* or EventEv_* classes that NewPOSTLD tests Event.Item against. Order contents come
 * through the promotion, offer, timing, sale-event and discount classes, which NewPOSTLD fills
 * with empty lists where the file has none. Enum members bind to attribute text by their names
 * unless XmlEnum gives other text. TldEvent and OrderType are chosen in NewPOSTLD when rows are
 * built.
 */
using System.Xml.Serialization;

// The TLD elements that the xsd-generated classes beside this file name but do not hold: what the
// readers (XmlSerializer over TLD, XPathTldReader) and the Tld* converters touch, no more. Events
// that nothing reads are empty, so the serializer skips their content.

namespace Brinofen.POS.NewPOSTLD.BusinessObjects
{
    /// <summary>
    /// The Type attribute of an Event: one member per event element the log can hold.
    /// </summary>
    public enum EventType
    {
        /// <summary>
        /// Member names must match the Type attribute text exactly, case included, since no XmlEnum
        /// renames them; a value not listed here makes deserialisation throw.
        /// </summary>
        Ev_CancelSpecialTrx, Ev_Custom, Ev_DrawerClose, Ev_POSShutDown, Ev_SetCOD, Ev_TLOGErased, Ev_TLOGRecoveredFromWay,
        Ev_TSECommand, Ev_TSEEvent, Ev_TSEResponse,
        TRX_AdjustGTotal, TRX_AdjustVoidAmount, TRX_Authorized_Cash_Drawer_Open, TRX_BaseConfig, TRX_CancelTab, TRX_Cashout,
        TRX_ClearExchangeRate, TRX_ClearOrderInProgress, TRX_CloseTab, TRX_CreateTab, TRX_DayClose, TRX_DayOpen, TRX_DayParts,
        TRX_DisableDevice, TRX_EnableDevice, TRX_FPChangePosDateTime, TRX_FPReadFiscalValues, TRX_GetAuthorization,
        TRX_HoldTabNumber, TRX_InitGTotal, TRX_LogToggleRunnerBox, TRX_ModifyExchangeRate, TRX_OperLogin, TRX_OperLogout,
        TRX_OrderNotRecalled, TRX_Overring, TRX_PostponeTab, TRX_Price_Changed, TRX_Refund, TRX_RefundByAmount, TRX_RegTransfer,
        TRX_ReleaseTabNumber, TRX_Sale, TRX_SaleAddWave, TRX_SetPOD, TRX_SetSMState, TRX_SetWorkingMode, TRX_Show_Prices,
        TRX_Signature_Version, TRX_SkipCar, TRX_SvdItem, TRX_TabAddAdjustment, TRX_TabCancelAdjustment, TRX_TabSaleRemWave,
        TRX_TabSaleStart, TRX_TaxTable, TRX_TenderTable, TRX_TotalTab, TRX_TransferWave, TRX_UnaDrawerOpening,
        TRX_UpdateCustomCounter, TRX_Waste,
    }

    /// <summary>
    /// Which element Event.Item was read from (the XmlChoiceIdentifier of Event.Item).
    /// </summary>
    [XmlType(IncludeInSchema = false)]
    public enum ItemChoiceType1
    {
        /// <summary>
        /// Besides the event elements it lists Data and Signature; the member chosen records which
        /// element name held Event.Item, so each name must equal its element name.
        /// </summary>
        Data, Ev_CancelSpecialTrx, Ev_Custom, Ev_DrawerClose, Ev_POSShutDown, Ev_SetCOD, Ev_TLOGErased, Ev_TLOGRecoveredFromWay,
        Ev_TSECommand, Ev_TSEEvent, Ev_TSEResponse, Signature,
        TRX_AdjustGTotal, TRX_AdjustVoidAmount, TRX_Authorized_Cash_Drawer_Open, TRX_BaseConfig, TRX_CancelTab, TRX_Cashout,
        TRX_ClearExchangeRate, TRX_ClearOrderInProgress, TRX_CloseTab, TRX_CreateTab, TRX_DayClose, TRX_DayOpen, TRX_DayParts,
        TRX_DisableDevice, TRX_EnableDevice, TRX_FPChangePosDateTime, TRX_FPReadFiscalValues, TRX_GetAuthorization,
        TRX_HoldTabNumber, TRX_InitGTotal, TRX_LogToggleRunnerBox, TRX_ModifyExchangeRate, TRX_OperLogin, TRX_OperLogout,
        TRX_OrderNotRecalled, TRX_Overring, TRX_PostponeTab, TRX_Price_Changed, TRX_Refund, TRX_RefundByAmount, TRX_RegTransfer,
        TRX_ReleaseTabNumber, TRX_Sale, TRX_SaleAddWave, TRX_SetPOD, TRX_SetSMState, TRX_SetWorkingMode, TRX_Show_Prices,
        TRX_Signature_Version, TRX_SkipCar, TRX_SvdItem, TRX_TabAddAdjustment, TRX_TabCancelAdjustment, TRX_TabSaleRemWave,
        TRX_TabSaleStart, TRX_TaxTable, TRX_TenderTable, TRX_TotalTab, TRX_TransferWave, TRX_UnaDrawerOpening,
        TRX_UpdateCustomCounter, TRX_Waste,
    }

    /// <summary>
    /// The id-generation types of the register and cashier events (NewPOSTLD.GenerateTransactionId); the drawer
    /// (6-8, 13, 14), cashier-state (15-17) and custom (18) events use the numbers left free here.
    /// </summary>
    public enum TldEvent
    {
        /// <summary>
        /// Each value becomes the leading digits of a generated id: CashierOpen 1 is written as 01,
        /// so for register 2 the id starts 1002 once the zero drops, and UpdateCustomCounter 19 as
        /// 19. Changing a value changes every id made for that event kind from then on.
        /// </summary>
        CashierOpen = 1,
        CashierClose = 2,
        DayOpen = 3,
        DayClose = 4,
        RegisterDayClose = 5,
        RegisterClose = 9,
        CodeRegister = 10,
        OpeningForeverRead = 11,
        RegisterDetached = 12,
        UpdateCustomCounter = 19,
    }

    /// <summary>How an order is written: a sale, or reversed as an overring, refund or voided order.</summary>
    public enum OrderType
    {
        /// <summary>
        /// NewPOSTLD picks Sale for a paid sale, VoidedOrder for any other sale status, and
        /// Overring and Refund from their own events.
        /// </summary>
        Sale,
        Refund,
        Overring,
        VoidedOrder,
    }

    public enum EventTRX_SaleStatus
    {
        Paid,
        Voided,
    }

    /// <summary>The point of distribution of a sale (the same set as EventEv_SetCODPOD).</summary>
    public enum EventTRX_SalePOD
    {
        /// <summary>
        /// XmlEnum binds the spaced text in the file to each member; code sees only the member
        /// name, so NewPOSTLD passes e.g. DriveThru, not Drive Thru, to the converters. Text not
        /// listed here fails the read.
        /// </summary>
        [XmlEnum("Front Counter")] FrontCounter,
        [XmlEnum("Drive Thru")] DriveThru,
        [XmlEnum("Walk Thru")] WalkThru,
        Delivery,
        [XmlEnum("Cold Kiosk")] ColdKiosk,
        [XmlEnum("CSO (Customer Self Ordering)")] CSOCustomerSelfOrdering,
        [XmlEnum("HOT (Handheld Order Taker)")] HOTHandheldOrderTaker,
        Undefined,
    }

    /// <summary>
    /// Waste lists fewer points of distribution than a sale: Cold Kiosk, CSO and HOT text would
    /// fail to read in a waste event, and likewise in refund and overring events, whose enums hold
    /// the same set.
    /// </summary>
    public enum EventTRX_WastePOD
    {
        [XmlEnum("Front Counter")] FrontCounter,
        [XmlEnum("Drive Thru")] DriveThru,
        [XmlEnum("Walk Thru")] WalkThru,
        Delivery,
        Undefined,
    }

    public enum EventTRX_RefundPOD
    {
        [XmlEnum("Front Counter")] FrontCounter,
        [XmlEnum("Drive Thru")] DriveThru,
        [XmlEnum("Walk Thru")] WalkThru,
        Delivery,
        Undefined,
    }

    public enum EventTRX_OverringPOD
    {
        [XmlEnum("Front Counter")] FrontCounter,
        [XmlEnum("Drive Thru")] DriveThru,
        [XmlEnum("Walk Thru")] WalkThru,
        Delivery,
        Undefined,
    }

    public enum EventTRX_SetSMStatePOSState
    {
        /// <summary>
        /// The cashier-state value of a SetSMState event, handed to TldSmState together with the
        /// event.
        /// </summary>
        OperatorLogging,
        OperatorLogged,
        TransactionProcessing,
    }

    public enum EventTRX_RegTransferOperType
    {
        Unknown,
        SKIM,
        TRANSFER_IN,
        TRANSFER_OUT,
        OTHER_RECEIPTS,
        OTHER_PAYMENTS,
    }

    public enum EventTRX_RegTransferTransferType
    {
        Amount,
        NONE,
    }

    public class EventEv_Custom
    {
        [XmlElement("Info")]
        public Info[] Info { get; set; }
    }

    public class EventTRX_OperLogin
    {
        /// <summary>
        /// Kept as text; NewPOSTLD parses it as an integer and falls back to clerk 0.
        /// </summary>
        public string CrewID { get; set; }
        public string CrewName { get; set; }
    }

    public class EventTRX_OperLogout
    {
        public string CrewID { get; set; }
        public string CrewName { get; set; }
    }

    public class EventTRX_Overring
    {
        /// <summary>
        /// The reversed order, converted like a sale's order but with OrderType.Overring.
        /// </summary>
        public Order Order { get; set; }
        [XmlAttribute]
        public EventTRX_OverringPOD POD { get; set; }
    }

    public class EventTRX_Refund
    {
        public Order Order { get; set; }
        [XmlAttribute]
        public EventTRX_RefundPOD POD { get; set; }
    }

    public class EventTRX_InitGTotal
    {
        /// <summary>
        /// Read from the amount attribute as xsd decimal text, e.g. 1234.50, and passed on as the
        /// opening forever reading; an absent attribute leaves 0.
        /// </summary>
        [XmlAttribute]
        public decimal amount { get; set; }
    }

    public class EventEv_DrawerClose { }
    public class EventEv_POSShutDown { }
    public class EventEv_SetCOD { }
    public class EventEv_TLOGRecoveredFromWay { }
    public class EventEv_TSECommand { }
    public class EventEv_TSEEvent { }
    public class EventEv_TSEResponse { }
    public class EventTRX_AdjustGTotal { }
    public class EventTRX_AdjustVoidAmount { }
    public class EventTRX_Authorized_Cash_Drawer_Open { }
    public class EventTRX_BaseConfig { }
    public class EventTRX_CancelTab { }
    public class EventTRX_Cashout { }
    public class EventTRX_ClearExchangeRate { }
    public class EventTRX_ClearOrderInProgress { }
    public class EventTRX_CloseTab { }
    public class EventTRX_CreateTab { }
    /// <summary>
    /// Carries no data: NewPOSTLD acts on the presence of the event alone, turning it into two
    /// day-close rows unless the register is in the ignored range.
    /// </summary>
    public class EventTRX_DayClose { }
    /// <summary>
    /// Likewise empty; a day open becomes one DayOpen row with amount 0.
    /// </summary>
    public class EventTRX_DayOpen { }
    public class EventTRX_DayParts { }
    public class EventTRX_DisableDevice { }
    public class EventTRX_EnableDevice { }
    public class EventTRX_FPChangePosDateTime { }
    public class EventTRX_FPReadFiscalValues { }
    public class EventTRX_GetAuthorization { }
    public class EventTRX_HoldTabNumber { }
    public class EventTRX_LogToggleRunnerBox { }
    public class EventTRX_ModifyExchangeRate { }
    public class EventTRX_OrderNotRecalled { }
    public class EventTRX_PostponeTab { }
    public class EventTRX_Price_Changed { }
    public class EventTRX_ReleaseTabNumber { }
    public class EventTRX_SaleAddWave { }
    public class EventTRX_SetPOD { }
    public class EventTRX_SetWorkingMode { }
    public class EventTRX_Show_Prices { }
    public class EventTRX_Signature_Version { }
    public class EventTRX_SvdItem { }
    public class EventTRX_TabAddAdjustment { }
    public class EventTRX_TabCancelAdjustment { }
    public class EventTRX_TabSaleRemWave { }
    public class EventTRX_TabSaleStart { }
    public class EventTRX_TaxTable { }
    public class EventTRX_TenderTable { }

    public enum EventTRX_SetSMStatePODId
    {
        [XmlEnum("Front Counter")] FrontCounter,
        [XmlEnum("Drive Thru")] DriveThru,
        [XmlEnum("Walk Thru")] WalkThru,
        Delivery,
        Undefined,
    }

    public enum EventTRX_RefundByAmountTransferType
    {
        Amount,
        NONE,
    }

    // Parts of the tender and tax tables, which nothing reads (EventTRX_TenderTable and EventTRX_TaxTable are empty).
    public class EventTRX_TenderTableTenderTypeTenderFlags { }
    public class EventTRX_TenderTableTenderTypeTenderCategory { }
    public class EventTRX_TenderTableTenderTypeOtherPayment { }
    public class EventTRX_TenderTableTenderTypeElectronicPayment { }
    public class EventTRX_TenderTableTenderTypeCreditSales { }
    public class EventTRX_TaxTableTaxTypeTaxBreakDown { }
    public class EventTRX_TaxTableTaxTypeRounding { }

    /// <summary>The type attribute of an order item; COUPONS marks coupon and gift-card lines.</summary>
    public enum ItemType
    {
        PRODUCT,
        COUPONS,
    }

    public enum OrderKind
    {
        Sale,
    }

    public class PromotionsPromotion
    {
        [XmlAttribute] public string promotionName { get; set; }
        [XmlAttribute] public string promotionId { get; set; }
        [XmlAttribute] public string promotionCounter { get; set; }
        [XmlAttribute] public string discountType { get; set; }
        /// <summary>
        /// Decimal attributes such as discountAmount need xsd text with a dot and no group
        /// separators; bool attributes take true, false, 1 or 0; an absent attribute leaves 0 or
        /// false.
        /// </summary>
        [XmlAttribute] public decimal discountAmount { get; set; }
        [XmlAttribute] public string offerId { get; set; }
        [XmlAttribute] public bool exclusive { get; set; }
        [XmlAttribute] public bool promotionOnTender { get; set; }
        [XmlAttribute] public bool countTowardsPromotionLimit { get; set; }
        [XmlAttribute] public decimal returnedValue { get; set; }
    }

    public class OrderOffers
    {
        [XmlAttribute] public string offerId { get; set; }
        /// <summary>
        /// Verbatim name because override is a C# keyword; the attribute in the file is plain
        /// override.
        /// </summary>
        [XmlAttribute] public bool @override { get; set; }
        [XmlAttribute] public bool applied { get; set; }
        [XmlAttribute] public string promotionId { get; set; }
        [XmlAttribute] public string offerBarcodeType { get; set; }
    }

    public class OrderCustomer
    {
        [XmlAttribute] public string id { get; set; }
        [XmlAttribute] public string nickname { get; set; }
        [XmlAttribute] public string greeting { get; set; }
        [XmlAttribute] public string loyaltyCardId { get; set; }
        [XmlAttribute] public string loyaltyCardType { get; set; }
    }

    public class OrderDiscounts
    {
        public OrderDiscountsDiscount Discount { get; set; }
    }

    public class OrderCOD { }
    public class OrderSavings { }

    /// <summary>
    /// Counts and durations are kept as text exactly as written.
    /// </summary>
    public class POSTimings
    {
        [XmlAttribute] public string itemsCount { get; set; }
        [XmlAttribute] public string untilPay { get; set; }
        [XmlAttribute] public string untilTotal { get; set; }
        [XmlAttribute] public string untilStore { get; set; }
    }

    public enum SaleEventType
    {
        /// <summary>
        /// Names must match the Type attribute of a sale event; any other value fails the read.
        /// </summary>
        Ev_SaleEnd,
        Ev_SaleCustomInfo,
    }

    public class SaleEvent
    {
        /// <summary>
        /// The element name picks the class: Ev_SaleEnd gives SaleEventEv_SaleEnd and
        /// Ev_SaleCustomInfo gives SaleEventEv_SaleCustomInfo; any other child element is not
        /// mapped and is skipped.
        /// </summary>
        [XmlElement("Ev_SaleEnd", typeof(SaleEventEv_SaleEnd))]
        [XmlElement("Ev_SaleCustomInfo", typeof(SaleEventEv_SaleCustomInfo))]
        public object Item { get; set; }
        /// <summary>
        /// Read separately from the Type attribute; nothing here checks that it agrees with the
        /// element chosen for Item.
        /// </summary>
        [XmlAttribute] public SaleEventType Type { get; set; }
    }

    public enum SaleEventEv_SaleEndType
    {
        Sale,
    }

    public class SaleEventEv_SaleEnd
    {
        /// <summary>
        /// An element, not an attribute, since it has no XmlAttribute; only Sale is accepted.
        /// </summary>
        public SaleEventEv_SaleEndType Type { get; set; }
    }

    public class SaleEventEv_SaleCustomInfo
    {
        public Info Info { get; set; }
    }

    public class ItemPromotionApplied
    {
        [XmlAttribute] public string promotionId { get; set; }
        [XmlAttribute] public string promotionCounter { get; set; }
        [XmlAttribute] public bool eligible { get; set; }
        [XmlAttribute] public decimal originalPrice { get; set; }
        [XmlAttribute] public decimal discountAmount { get; set; }
        [XmlAttribute] public string discountType { get; set; }
        [XmlAttribute] public string originalItemPromoQty { get; set; }
        [XmlAttribute] public string originalProductCode { get; set; }
        [XmlAttribute] public string offerId { get; set; }
    }

    public class ItemOffers
    {
        [XmlAttribute] public string offerId { get; set; }
        [XmlAttribute] public decimal beforeOfferPrice { get; set; }
        [XmlAttribute] public decimal discountAmount { get; set; }
        [XmlAttribute] public string discountType { get; set; }
    }

    public enum ItemDiscountsDiscountType
    {
        Amount,
        Percent,
    }

    public class ItemDiscounts
    {
        /// <summary>
        /// NewPOSTLD fills a missing discounts element with an empty ItemDiscounts, so code reading
        /// an item can meet this discount as null even though the container is present.
        /// </summary>
        public ItemDiscountsDiscount discount { get; set; }
    }

    public class ItemDiscountsDiscount
    {
        [XmlAttribute] public string id { get; set; }
        /// <summary>
        /// Amount or Percent; value stays raw text while amount and reduction are parsed as
        /// decimals.
        /// </summary>
        [XmlAttribute] public ItemDiscountsDiscountType type { get; set; }
        [XmlAttribute] public string value { get; set; }
        [XmlAttribute] public decimal amount { get; set; }
        [XmlAttribute] public decimal reduction { get; set; }
        [XmlAttribute] public string description { get; set; }
    }

    public class ItemRewards { }

    public enum TenderTaxOption
    {
        /// <summary>
        /// Only None is declared, so any other option text in the file fails the read.
        /// </summary>
        None,
    }

    public enum TenderSubtotalOption
    {
        None,
    }

    public class TenderReplacedTender { }
    public class TenderCashlessdataDetails { }

    /// <summary>Tender kinds named in record subtypes (Tender.RecordSubType adds ChangeKept to the tender name).</summary>
    public enum TenderType
    {
        ChangeKept,
    }
}
