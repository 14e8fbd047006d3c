/*
 * Defines enumerations for record types and subtypes, sales service types, pay types and
 * validation totals, most of which tag each member with a string through EnumClassName from the
 * imported utilities library. Members without explicit values are numbered from zero in
 * declaration order, so inserting or moving a member shifts the numbers of those after it. Every
 * enum except PayType uses short as its underlying type. The attribute text is not always the
 * member name: some are one-letter codes, some contain spaces, and a few use different wording.
 */
using RENVATEC.Utilities;

namespace Brinofen.Common.POSixml
{
	/// <summary>
	/// Each header subtype carries its own member name as attribute text; Sales is 0 and DayEvent
	/// is 6.
	/// </summary>
	public enum HeaderRecordSubType : short
    {
        [EnumClassName("Sales")]
        Sales, //iX_SalesHeader
        [EnumClassName("FinancialEvent")]
        FinancialEvent, //iX_FinancialEvent
        [EnumClassName("OtherEvent")]
        OtherEvent, //iX_OtherEvent
        [EnumClassName("FuelEvent")]
        FuelEvent, //iX_FuelEvent
        [EnumClassName("ProductEvent")]
        ProductEvent, //iX_ProductEvent
        [EnumClassName("OperatorEvent")]
        OperatorEvent, //iX_OperatorEvent
        [EnumClassName("DayEvent")]
        DayEvent, //iX_DayEvent
    }

    /// <summary>
    /// Item subtypes run from Combo = 0 to Component = 9, and each attribute string matches the
    /// member name rather than the short code in its trailing comment.
    /// </summary>
    public enum ItemRecordSubType : short
    {
        [EnumClassName("Combo")]
        Combo, //CBO
        [EnumClassName("Item")]
        Item, //IT
        [EnumClassName("Condiment")]
        Condiment, //CO
        [EnumClassName("Modifier")]
        Modifier, //MO
        [EnumClassName("Text")]
        Text, //TX
        [EnumClassName("ContainerDeposit")]
        ContainerDeposit, //CD
        [EnumClassName("NonSalesItem")]
        NonSalesItem, //NS
        [EnumClassName("MoneyOrder")]
        MoneyOrder, //MO
        [EnumClassName("Fuel")]
        Fuel, //FL
        [EnumClassName("Component")]
        Component, //CP
    }

    /// <summary>
    /// Each loyalty member field has a matching name string; FullName is 0 and LoyaltyCardNumber is
    /// 14.
    /// </summary>
    public enum LoyaltyMemberRecordSubType : short
    {
        [EnumClassName("FullName")]
        FullName,
        [EnumClassName("FirstName")]
        FirstName,
        [EnumClassName("LastName")]
        LastName,
        [EnumClassName("Address1")]
        Address1,
        [EnumClassName("Address2")]
        Address2,
        [EnumClassName("Address3")]
        Address3,
        [EnumClassName("City")]
        City,
        [EnumClassName("State")]
        State,
        [EnumClassName("Zip")]
        Zip,
        [EnumClassName("Country")]
        Country,
        [EnumClassName("Phone")]
        Phone,
        [EnumClassName("Fax")]
        Fax,
        [EnumClassName("Email")]
        Email,
        [EnumClassName("TaxID")]
        TaxID,
        [EnumClassName("LoyaltyCardNumber")]
        LoyaltyCardNumber,
    }

    /// <summary>
    /// Unlike the other enums, PayType has no attribute strings, keeps the default int type and
    /// sets explicit values, so only 1 and 28 have names; any other number cast to PayType is still
    /// a legal value but has no member name.
    /// </summary>
    public enum PayType
    {
        Cash = 1,
        TrainingCheck = 28
    }

    public enum ProductRecordSubType : short
    {
        [EnumClassName("Production")]
        Production, //PD
        [EnumClassName("Waste")]
        Waste, //WA
        [EnumClassName("Stock")]
        Stock, //DS
        [EnumClassName("Sampling")]
        Sampling,  // DP
    }

    /// <summary>
    /// Speed-of-service subtypes are numbered from OrderStart = 0 to OrderCancel = 11.
    /// </summary>
    public enum SOSRecordSubType : short
    {
        [EnumClassName("OrderStart")]
        OrderStart, // AL
        [EnumClassName("FirstItem")]
        FirstItem, // IT (first occurrence)
        [EnumClassName("OrderTotal")]
        OrderTotal, // FT
        /// <summary>
        /// The attribute text here is Tendered rather than the member name, as it is for
        /// KitOrderBump (BumpTime) and KitOrderArrive (KitchenArrive), so a lookup by string must
        /// use these texts.
        /// </summary>
        [EnumClassName("Tendered")]
        OrderTender, // FT
        [EnumClassName("BumpTime")]
        KitOrderBump, // BT
        [EnumClassName("DriverDispatched")]
        DriverDispatched, // AT
        [EnumClassName("DriverReturned")]
        DriverReturned, // BR
        [EnumClassName("OrderStore")]
        OrderStore, // OS
        [EnumClassName("OrderRecall")]
        OrderRecall, // OR
        [EnumClassName("DrawerClose")]
        DrawerClose, // DT
        [EnumClassName("KitchenArrive")]
        KitOrderArrive, // ET
        [EnumClassName("OrderCancel")]
        OrderCancel,
    }
    /// <summary>
    /// Record type codes range from one letter to whole words; Header is 0 and ItemVoid is 15.
    /// </summary>
    public enum SalesRecordType : short
    {
        [EnumClassName("H")]
        Header, // record_type: "H"
        [EnumClassName("I")]
        Item, // record_type: "I" 
        [EnumClassName("IM")]
        ItemModifier,
        [EnumClassName("F")]
        Financial,
        [EnumClassName("C")]
        Control,
        [EnumClassName("S")]
        SpeedOfService,
        [EnumClassName("M")]
        LoyaltyMember,
        [EnumClassName("T")]
        TimeAndAttendance,  // POSIx T
        [EnumClassName("P")]
        Product,  // POSIx P
        [EnumClassName("V")]
        Inventory,  // POSIx V
        [EnumClassName("SI")]
        Storeinformation,
        /// <summary>
        /// The member is named CompressedXML, while its attribute code is TLD.
        /// </summary>
        [EnumClassName("TLD")]
        CompressedXML,
        
        [EnumClassName("FUEL")]
        FUEL,
        [EnumClassName("ALERT")]
        Alert,
        [EnumClassName("VALIDATION")]
        VALIDATION,
        [EnumClassName("IV")]
        ItemVoid,
    }
    
    /// <summary>
    /// Service types count up from CarryOut = 0 to OnlineDelivery = 7, and their attribute texts
    /// contain spaces that the member names do not.
    /// </summary>
    public enum SalesServiceType : short
    {

        [EnumClassName("Carry Out")]
        CarryOut,
        [EnumClassName("Pick Up")]
        PickUp,
        [EnumClassName("Delivery")]
        Delivery,
        [EnumClassName("Eat In")]
        EatIn,
        [EnumClassName("Drive Thru")]
        DriveThru,
        [EnumClassName("Catering")]
        Catering,
        [EnumClassName("Online Pickup")]
        OnlinePickup,
        [EnumClassName("Online Delivery")]
        OnlineDelivery,
        /// <summary>
        /// The explicit 9 leaves 8 without a member, and counting restarts after it: KioskDineIn is
        /// 10, KioskTakeOut is 11, and so on up to Mobile at 17.
        /// </summary>
        [EnumClassName("All")]
        AllNotUsed = 9,
        [EnumClassName("Kiosk Dine In")]
        KioskDineIn,
        [EnumClassName("Kiosk Take Out")]
        KioskTakeOut,
        [EnumClassName("Full Service")]
        FullService,
        [EnumClassName("Alt Tax Jurisdiction")]
        AltTaxJurisdiction,
        [EnumClassName("Mobile Outside")]
        MobileOutside,
        [EnumClassName("Mobile Dine In")]
        MobileDineIn,
        [EnumClassName("Mobile Carry Out")]
        MobileCarryOut,
        [EnumClassName("Mobile")]
        Mobile,
    }

    /// <summary>
    /// Time and attendance subtypes map to one-letter codes; ClockIn is 0 and Tips is 9.
    /// </summary>
    public enum TAARecordSubType : short
    {
        [EnumClassName("S")]
        ClockIn, //record_subtype "S"
        [EnumClassName("E")]
        ClockOut, //record_subtype "E"
        [EnumClassName("B")]
        BreakIn, //record_subtype "B"
        [EnumClassName("K")]
        BreakOut, //record_subtype "K"
        /// <summary>
        /// MealIn reuses B from BreakIn, and MealOut below reuses K from BreakOut, so mapping a
        /// code back to a member cannot tell a meal from a break.
        /// </summary>
        [EnumClassName("B")]
        MealIn, //record_subtype "B"
        [EnumClassName("K")]
        MealOut, //record_subtype "K"
        [EnumClassName("N")]
        NewEmployee, //record_subtype "N"
        [EnumClassName("U")]
        UpdateEmployeeName, //record_subtype "U"
        [EnumClassName("T")]
        TerminateEmployee, //record_subtype "T"
        [EnumClassName("P")]
        Tips,
    }
    /// <summary>
    /// Validation totals are numbered from NetSalesTotal = 0 to Checksum = 14, each tagged with its
    /// own name.
    /// </summary>
    public enum ValidationDataType : short
    {
        [EnumClassName("NetSalesTotal")]
        NetSalesTotal,
        [EnumClassName("TaxTotal")]
        TaxTotal,
        [EnumClassName("DiscountTotal")]
        DiscountTotal,
        [EnumClassName("RoundingTotal")]
        RoundingTotal,
        [EnumClassName("CreditTotal")]
        CreditTotal,
        [EnumClassName("ServiceTotal")]
        ServiceTotal,
        [EnumClassName("VoidTotal")]
        VoidTotal,
        [EnumClassName("ReturnTotal")]
        ReturnTotal,
        [EnumClassName("ManagerVoidTotal")]
        ManagerVoidTotal,
        [EnumClassName("ErrorCorrectTotal")]
        ErrorCorrectTotal,
        [EnumClassName("CheckBeginTotal")]
        CheckBeginTotal,
        [EnumClassName("CheckPaidTotal")]
        CheckPaidTotal,
        [EnumClassName("GrandTotal")]
        GrandTotal,
        [EnumClassName("GrossSalesTotal")]
        GrossSalesTotal,
        [EnumClassName("Checksum")]
        Checksum,

    }

    /// <summary>
    /// Validation scopes run from DayValidate = 0 to RegisterValidate = 3, each tagged with its own
    /// name.
    /// </summary>
    public enum ValidationRecordSubType : short
    {
        [EnumClassName("DayValidate")]
        DayValidate,
        [EnumClassName("ShiftValidate")]
        ShiftValidate,
        [EnumClassName("CashierValidate")]
        CashierValidate,
        [EnumClassName("RegisterValidate")]
        RegisterValidate,
    }

}
