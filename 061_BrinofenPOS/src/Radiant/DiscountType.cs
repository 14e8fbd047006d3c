/*
 * Discount kinds coded from 1000001 upward, with no members at 1000002, 1000006 and 1000017, each
 * tagged by an EnumClassName label.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Enumeration for discount types
    /// </summary>
    public enum DiscountType
    {
        [EnumClassName("Employee")]
        Employee = 1000001,

        [EnumClassName("Open Dollar")]
        OpenDollar = 1000003,

        [EnumClassName("Open Percent")]
        OpenPercent,

        [EnumClassName("Police")]
        Police,

        [EnumClassName("Promo Free")]
        PromoFree = 1000007,

        /// <summary>
        /// Values here follow declaration order, not key number: Key1 is 1000008, Key6 is 1000009,
        /// Key2 is 1000010 and Key9 ends the run at 1000016, so moving a line to sort by name
        /// changes the codes.
        /// </summary>
        [EnumClassName("Local Promotional Key #1")]
        LocalPromotionalKey1,

        [EnumClassName("Local Promotional Key #6")]
        LocalPromotionalKey6,

        [EnumClassName("Local Promotional Key #2")]
        LocalPromotionalKey2,

        [EnumClassName("Local Promotional Key #3")]
        LocalPromotionalKey3,

        [EnumClassName("Local Promotional Key #4")]
        LocalPromotionalKey4,

        [EnumClassName("Local Promotional Key #5")]
        LocalPromotionalKey5,

        [EnumClassName("Local Promotional Key #7")]
        LocalPromotionalKey7,

        [EnumClassName("Local Promotional Key #8")]
        LocalPromotionalKey8,

        [EnumClassName("Local Promotional Key #9")]
        LocalPromotionalKey9,

        [EnumClassName("Special Offer Card")]
        SpecialOfferCard = 1000018,
    }
}
