using RENVATEC.Utilities;

namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// tbSalesMain.RecordType codes (RecordTypeConst). Several names stand for one code: the imports name the same record kind differently. The text written is the member name unless EnumClassName gives another.
    /// </summary>
    public enum SalesRecordType : short
    {
        [EnumClassName("ALERT")]
        Alert,
        BusinessEvent,
        CashCheck,
        [EnumClassName("C")]
        Cashier,
        Characteristics,
        Comment,
        [EnumClassName("C")]
        Control,
        [EnumClassName("C")]
        ControlBreakdown,
        [EnumClassName("C")]
        ControlInfo,
        [EnumClassName("C")]
        ControlRecord,
        Data,
        [EnumClassName("I")]
        DetailItem,
        [EnumClassName("F")]
        Discount,
        [EnumClassName("F")]
        DiscountRecord,
        [EnumClassName("F")]
        Financial,
        [EnumClassName("F")]
        FinancialRecord,
        [EnumClassName("FUEL")]
        FuelEvent,
        [EnumClassName("FUEL")]
        FuelEventRecord,
        [EnumClassName("H")]
        Header,
        [EnumClassName("H")]
        HeaderRecord,
        [EnumClassName("I")]
        Item,
        [EnumClassName("I")]
        ItemRecord,
        [EnumClassName("I")]
        ItemSales,
        Item_Characteristics,
        [EnumClassName("M")]
        LoyaltyMember,
        Main,
        [EnumClassName("I")]
        MenuItem,
        [EnumClassName("IM")]
        ModTransaction,
        [EnumClassName("IM")]
        Modifier,
        NON_FINANCIAL,
        NonAdd,
        OPShift,
        Operational,
        Operations,
        OperatorCount,
        OperatorEvents,
        OperatorShift,
        Other,
        [EnumClassName("T")]
        POSClockin,
        [EnumClassName("TLD")]
        POSTransactionXML,
        [EnumClassName("F")]
        Payment,
        [EnumClassName("F")]
        PaymentMethod,
        [EnumClassName("P")]
        Product,
        RecordedSale,
        [EnumClassName("I")]
        Sale,
        SaleDelivery,
        [EnumClassName("H")]
        Sales,
        [EnumClassName("I")]
        SalesDetail,
        [EnumClassName("H")]
        SalesHeader,
        SalesSummary,
        [EnumClassName("S")]
        Service,
        [EnumClassName("S")]
        SpeedOfService,
        [EnumClassName("F")]
        Tender,
        [EnumClassName("T")]
        Time,
        [EnumClassName("T")]
        TimeAndAttendance,
        [EnumClassName("T")]
        TimeAttendance,
        Tips,
        [EnumClassName("H")]
        Totals,
        Transaction,
        [EnumClassName("H")]
        TransactionHeader,
        TypeSales,
        [EnumClassName("C")]
        UpdateTime,
        UserDefined1,
        [EnumClassName("VALIDATION")]
        Validation,
        [EnumClassName("VALIDATION")]
        ValidationRecord,
        [EnumClassName("IV")]
        Void,
        WasteMenuItem,
    }

    /// <summary>
    /// RecordSubType texts of header ("H") records. The text written is the member name unless EnumClassName gives another.
    /// </summary>
    public enum HeaderRecordSubType : short
    {
        Cashier,
        CheckHeader,
        DayClose,
        DayEnd,
        FinancialEvent,
        FuelEvent,
        Guest,
        Header,
        Inventory,
        Open,
        Order,
        POSIdentity,
        SpeedOfService,
        StartOfDay,
        TestTransactionHeaderRecord,
        TransactionHeader,
        TransactionHeaderRecord,
        TypeTradingDay,
        WasteHeader,
    }

    /// <summary>
    /// RecordSubType texts of item ("I") records. The text written is the member name unless EnumClassName gives another.
    /// </summary>
    public enum ItemRecordSubType : short
    {
        ComponentItem,
        ComponentItemRecord,
        Condiment,
        CondimentItem,
        Container,
        FixedPriceItem,
        FuelRecord,
        GiftCard,
        MenuItem,
        MerchandiseRecord,
        ModGroup,
        ModifierItem,
        MoneyOrderRecord,
        NonSalesItem,
        OpenPriceItem,
        PluLookupItem,
        SimpleItem,
        TextItem,
        UNV,
    }

    /// <summary>
    /// RecordSubType texts of control ("C") records (ControlRecordSubTypeConst). The text written is the member name unless EnumClassName gives another.
    /// </summary>
    public enum ControlRecordSubType : short
    {
        AUTO_SIGN_OFF,
        AmountTender,
        CashierClose,
        CashierClosed,
        CashierClosing,
        CashierIn,
        CashierOpen,
        CashierOpened,
        CashierOut,
        CashierShiftNumber,
        CompletedSplitTender,
        CustomControl,
        DayBegin,
        DayClose,
        DayClosingRecord,
        DayEnd,
        DayOpeningRecord,
        DescriptionDetail,
        DrawerOpen,
        EOD,
        End,
        EndOfDay,
        ForcedSignOut,
        InformAccount,
        ManagerMode,
        NoSale,
        OPShift,
        OpeningForeverRead,
        OperatorShift,
        Other,
        ProductMastersRetrievedCount,
        RegisterClose,
        RegisterClosingRecord,
        RegisterDayClosingRecord,
        RegisterOpen,
        SIGN_OFF,
        SIGN_ON,
        SOD,
        SecurityOverride,
        ShiftBegin,
        ShiftEnd,
        ShiftIndex,
        ShiftStarted,
        ShiftValidation,
        SignIn,
        SignOut,
        Start,
        TLDLLMatchingStatus,
    }

    /// <summary>
    /// RecordSubType texts of financial ("F") records. The text written is the member name unless EnumClassName gives another.
    /// </summary>
    public enum FinancialRecordSubType : short
    {
        AmountOff,
        AuditDropTotal,
        BalanceCancelledDetail,
        BatchEvent,
        CanceledDetail,
        CanceledSalesTotal,
        Cash,
        CashInDrawers,
        CashOver,
        CashRefundsToGuests,
        CashRoundedTotal,
        CashShort,
        CashTender,
        CashTotal,
        CcAuthTotal,
        Comp,
        CountTotal,
        Coupon,
        Covers,
        CustomerDeposit,
        DIRECT_DISCOUNT,
        DeclaredTipsCash,
        DeletionsBeforePrint,
        Deposits,
        Discount,
        DiscountItem,
        DiscountsItemsAfterTotal,
        DiscountsItemsBeforeTotal,
        DiscountsRedemptionsAfterTotal,
        DonationSale,
        DrawerLoan,
        DrawerSkim,
        DriveOffEvent,
        FloatDecreaseCashIn,
        FloatIncreaseCashOut,
        FloatingTransactionHeader,
        FuelPrepay,
        GSTInvoiceNumber,
        GSTInvoiceNumberRefund,
        GenericTender,
        GiftCardSale,
        GiftCouponSale,
        ItemPriceDiscount,
        ItemVoid,
        ItemVoidRemoveAF,
        ItemVoidRemoveBF,
        LoanReceived,
        LossCategoryIn,
        LossCategoryOut,
        MediaTips,
        ModeTotal,
        MoniesByMOPPayIn,
        NetSalesOpen,
        NetSalesTotal,
        NoSaleTotal,
        NonProductSales,
        OfflineCreditDeclined,
        OnHandCount,
        OpenDrawerTotal,
        OperationalTenderMedia,
        OrderCancel,
        OrderRecallAfter,
        OrderRecallBefore,
        Overage,
        POSVoid,
        PaidIn,
        PaidInTotal,
        PaidOut,
        PaidOutTotal,
        PayInAmount,
        PayOutAmount,
        Payment,
        PettyCash,
        PriceOverrideEvent,
        ProductTax,
        Promotion,
        PromotionDiscount,
        QuarebexTaxTotal,
        RadiantChecksumTotalAmount,
        RadiantChecksumTotalCount,
        RadiantChecksumValidation,
        Refund,
        RefundCR,
        RefundForEvent,
        RefundIfc,
        Round,
        SafeDropEvent,
        SafeLoanEvent,
        Sales,
        SalesTax,
        ServiceCharge,
        ServiceType,
        SkimRemovalReceipts,
        SmartComboSurcharge,
        StoreLevelSaleTax,
        StoreLevelUTLTax,
        StorePayout,
        StoredValueCardSold,
        Surcharge,
        Tax,
        TaxCollected,
        TaxOnSales,
        TaxOut,
        Tend,
        Tender,
        TenderDeclared,
        TenderExempt,
        Tips,
        Tips_Outlets,
        TrainingModeSale,
        TransactionNoSale,
        TransactionReturn,
        TransactionRounding,
        TransactionVoid,
        TransactionVoidAfterTotal,
        TransferIn,
        TransferOut,
        TransferredCashOver,
        TypeDeposits,
        TypeServiceType,
        UndefinedTransactionType,
        UndoneSalesTotal,
        Waste,
    }

    /// <summary>
    /// RecordSubType codes of time and attendance ("T") records (TimePunchRecordSubTypeConst). The text written is the member name unless EnumClassName gives another.
    /// </summary>
    public enum TAARecordSubType : short
    {
        [EnumClassName("B")]
        BreakIn,
        [EnumClassName("K")]
        BreakOut,
        [EnumClassName("S")]
        ClockIn,
        [EnumClassName("E")]
        ClockOut,
        Closed,
        [EnumClassName("K")]
        EndBreak,
        JobEnd,
        JobStart,
        LunchIn,
        LunchOut,
        [EnumClassName("ME")]
        MealIn,
        [EnumClassName("MS")]
        MealOut,
        Opened,
        [EnumClassName("B")]
        StartBreak,
        [EnumClassName("P")]
        TypeTips,
    }

    /// <summary>
    /// RecordSubType texts of fuel records. The text written is the member name unless EnumClassName gives another.
    /// </summary>
    public enum FuelEventRecordSubType : short
    {
        FuelGradeMovement,
        FuelGradePriceMovement,
        FuelPumpTestRecord,
        PumpTestEvent,
        TankDip,
    }

    /// <summary>
    /// RecordSubType texts of product ("P") records. The text written is the member name unless EnumClassName gives another.
    /// </summary>
    public enum ProductRecordSubType : short
    {
        Sample,
        Waste,
    }

    /// <summary>
    /// RecordSubType texts of loyalty member ("M") records. The text written is the member name unless EnumClassName gives another.
    /// </summary>
    public enum LoyaltyMemberRecordSubType : short
    {
        AccountId,
        AccountName,
    }

    /// <summary>
    /// RecordSubType texts of validation records. The text written is the member name unless EnumClassName gives another.
    /// </summary>
    public enum ValidationRecordSubType : short
    {
        ControlBalance,
        EmployeeShift,
    }

    /// <summary>
    /// RecordSubType texts of alert records. The text written is the member name unless EnumClassName gives another.
    /// </summary>
    public enum AlertRecordSubType : short
    {
        Exception,
        Warning,
    }
}
