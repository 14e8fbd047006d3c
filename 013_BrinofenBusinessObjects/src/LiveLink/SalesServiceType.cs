using RENVATEC.Utilities;

namespace Brinofen.BusinessObjects.LiveLink
{
    /// <summary>
    /// The service type a sale is made under (the Flag of its records). The numbers and texts follow
    /// Brinofen.Common.POSixml.SalesServiceType; the imports parse their settings by member name.
    /// </summary>
    public enum SalesServiceType : short
    {
        /// <summary>
        /// No service type was mapped; Undefined and Unknown are the names some imports use for it.
        /// </summary>
        Unspecified = -1,
        Undefined = Unspecified,
        Unknown = Unspecified,
        [EnumClassName("Carry Out")]
        CarryOut = 0,
        TypeTakeOut = CarryOut,
        [EnumClassName("Pick Up")]
        PickUp = 1,
        [EnumClassName("Delivery")]
        Delivery = 2,
        [EnumClassName("Eat In")]
        EatIn = 3,
        [EnumClassName("Drive Thru")]
        DriveThru = 4,
        [EnumClassName("Catering")]
        Catering = 5,
        [EnumClassName("Online Pickup")]
        OnlinePickup = 6,
        [EnumClassName("Online Delivery")]
        OnlineDelivery = 7,
        [EnumClassName("All")]
        AllNotUsed = 9,
        [EnumClassName("Kiosk Dine In")]
        KioskDineIn = 10,
        [EnumClassName("Kiosk Take Out")]
        KioskTakeOut = 11,
        [EnumClassName("Full Service")]
        FullService = 12,
        [EnumClassName("Alt Tax Jurisdiction")]
        AltTaxJurisdiction = 13,
        [EnumClassName("Mobile Outside")]
        MobileOutside = 14,
        [EnumClassName("Mobile Dine In")]
        MobileDineIn = 15,
        [EnumClassName("Mobile Carry Out")]
        MobileCarryOut = 16,
        [EnumClassName("Mobile")]
        Mobile = 17,
        None = 18,
        Retrieve = 19,
        Custom1 = 20,
        Custom2 = 21,
        Custom3 = 22,
    }

    /// <summary>
    /// The channel an order came in through; a channel the settings do not name stays 0.
    /// </summary>
    public enum SalesOrderChannel : short
    {
        None = 0,
    }
}
