/*
 * Line item type codes, stored in a short, from -1 through 49, where every label string given to
 * EnumClassName repeats its member name exactly. Values after an explicit one are implicit and
 * rise by one, so the declaration order fixes most numbers.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Enumeration that describes the type of an itme
    /// </summary>
    internal enum ItemType : short
    {
        /// <summary>
        /// Undefined is -1, not 0. default(ItemType) is 0, which no member names, so an unset field
        /// does not read as ITEM_TYPE_UNDEFINED.
        /// </summary>
        [EnumClassName("ITEM_TYPE_UNDEFINED")]
        ITEM_TYPE_UNDEFINED = -1,

        /// <summary>
        /// The explicit 1 starts an implicit run: CONDIMENT is 2, TIP 16, CC_PAYMENT 18, ROUNDING
        /// 30 and ORDER_SEPARATOR 36. Adding or removing a member anywhere in this run renumbers
        /// everything after it up to EBT_FEE.
        /// </summary>
        [EnumClassName("ITEM_TYPE_REGULAR_SALES_ITEM")]
        ITEM_TYPE_REGULAR_SALES_ITEM = 1, 

        [EnumClassName("ITEM_TYPE_CONDIMENT")]
        ITEM_TYPE_CONDIMENT, 

        [EnumClassName("ITEM_TYPE_COMBO")]
        ITEM_TYPE_COMBO, 

        [EnumClassName("ITEM_TYPE_DISCOUNT")]
        ITEM_TYPE_DISCOUNT, 

        [EnumClassName("ITEM_TYPE_COUPON")]
        ITEM_TYPE_COUPON, 

        /// <summary>
        /// TENDER is 6 and TENDER_TYPE is 8, with FUEL at 7 between them.
        /// </summary>
        [EnumClassName("ITEM_TYPE_TENDER")]
        ITEM_TYPE_TENDER, 

        [EnumClassName("ITEM_TYPE_FUEL")]
        ITEM_TYPE_FUEL, 

        [EnumClassName("ITEM_TYPE_TENDER_TYPE")]
        ITEM_TYPE_TENDER_TYPE, 

        [EnumClassName("ITEM_TYPE_MOVIE_TICKET")]
        ITEM_TYPE_MOVIE_TICKET, 

        [EnumClassName("ITEM_TYPE_CARWASH")]
        ITEM_TYPE_CARWASH, 

        [EnumClassName("ITEM_TYPE_DEPARTMENT_SALE")]
        ITEM_TYPE_DEPARTMENT_SALE, 

        [EnumClassName("ITEM_TYPE_LOTTERY")]
        ITEM_TYPE_LOTTERY, 

        [EnumClassName("ITEM_TYPE_MONEYORDER")]
        ITEM_TYPE_MONEYORDER, 

        [EnumClassName("ITEM_TYPE_SERVICE_CHARGE")]
        ITEM_TYPE_SERVICE_CHARGE, 

        [EnumClassName("ITEM_TYPE_CONTAINER_DEPOSIT")]
        ITEM_TYPE_CONTAINER_DEPOSIT,  

        [EnumClassName("ITEM_TYPE_TIP")]
        ITEM_TYPE_TIP, 

        [EnumClassName("ITEM_TYPE_CHECK")]
        ITEM_TYPE_CHECK, 

        [EnumClassName("ITEM_TYPE_CC_PAYMENT")]
        ITEM_TYPE_CC_PAYMENT, 

        [EnumClassName("ITEM_TYPE_MEAL")]
        ITEM_TYPE_MEAL, 

        /// <summary>
        /// STORED_VALUE_CARD is 20, while STORED_VALUE_CARD_RELOAD further down is 28, so the two
        /// are not adjacent.
        /// </summary>
        [EnumClassName("ITEM_TYPE_STORED_VALUE_CARD")]
        ITEM_TYPE_STORED_VALUE_CARD, 

        [EnumClassName("ITEM_TYPE_SMART_CARD_ADD_VALUE")]
        ITEM_TYPE_SMART_CARD_ADD_VALUE, 

        [EnumClassName("ITEM_TYPE_HOUSE_ACCOUNTS")]
        ITEM_TYPE_HOUSE_ACCOUNTS, 

        [EnumClassName("ITEM_TYPE_SMART_CARD_RVALUE")]
        ITEM_TYPE_SMART_CARD_RVALUE, 

        [EnumClassName("ITEM_TYPE_LOYALTY_POINTS")]
        ITEM_TYPE_LOYALTY_POINTS, 

        [EnumClassName("ITEM_TYPE_LOCAL_ACCOUNTS")]
        ITEM_TYPE_LOCAL_ACCOUNTS, 

        [EnumClassName("ITEM_TYPE_LOYALTY")]
        ITEM_TYPE_LOYALTY,  

        [EnumClassName("ITEM_TYPE_INFORMATION")]
        ITEM_TYPE_INFORMATION,  

        [EnumClassName("ITEM_TYPE_STORED_VALUE_CARD_RELOAD")]
        ITEM_TYPE_STORED_VALUE_CARD_RELOAD, 

        [EnumClassName("ITEM_TYPE_LOYALTY_DISCOUNT")]
        ITEM_TYPE_LOYALTY_DISCOUNT, 

        [EnumClassName("ITEM_TYPE_ROUNDING")]
        ITEM_TYPE_ROUNDING, 

        [EnumClassName("ITEM_TYPE_CASH_BACK")]
        ITEM_TYPE_CASH_BACK,

        [EnumClassName("ITEM_TYPE_DEBIT_FEE")]
        ITEM_TYPE_DEBIT_FEE, 

        [EnumClassName("ITEM_TYPE_COMBO_MEMBER")]
        ITEM_TYPE_COMBO_MEMBER, 

        [EnumClassName("ITEM_TYPE_GIFT_CERTIFICATE")]
        ITEM_TYPE_GIFT_CERTIFICATE, 

        [EnumClassName("ITEM_TYPE_AUDIT")]
        ITEM_TYPE_AUDIT, 

        [EnumClassName("ITEM_TYPE_ORDER_SEPARATOR")]
        ITEM_TYPE_ORDER_SEPARATOR, 

        /// <summary>
        /// The explicit 38 leaves 37 unnamed, since ORDER_SEPARATOR is 36.
        /// </summary>
        [EnumClassName("ITEM_TYPE_EBT_FEE")]
        ITEM_TYPE_EBT_FEE = 38,

        /// <summary>
        /// The explicit 39 equals what the implicit step would give, so it only pins this value;
        /// the members below continue from it, with AGE_VERIFICATION_REJECTION at 40.
        /// </summary>
        [EnumClassName("ITEM_TYPE_KEYED_SALE")]
        ITEM_TYPE_KEYED_SALE = 39,

        [EnumClassName("ITEM_TYPE_AGE_VERIFICATION_REJECTION")]
        ITEM_TYPE_AGE_VERIFICATION_REJECTION,

        [EnumClassName("ITEM_TYPE_AGE_VERIFICATION_VALIDATION")]
        ITEM_TYPE_AGE_VERIFICATION_VALIDATION,

        [EnumClassName("ITEM_TYPE_POSTPAY_AUTH_CARD")]
        ITEM_TYPE_POSTPAY_AUTH_CARD,

        [EnumClassName("ITEM_TYPE_PRESS_PROMOTION")]
        ITEM_TYPE_PRESS_PROMOTION,

        /// <summary>
        /// QUALIFIED_TENDER is 44 and TENDER_SURCHARGE_FEE is 45, counted from KEYED_SALE at 39.
        /// </summary>
        [EnumClassName("ITEM_TYPE_QUALIFIED_TENDER")]
        ITEM_TYPE_QUALIFIED_TENDER, 

        [EnumClassName("ITEM_TYPE_TENDER_SURCHARGE_FEE")]
        ITEM_TYPE_TENDER_SURCHARGE_FEE, 

        [EnumClassName("ITEM_TYPE_DISCOUNT_TRIGGER")]
        ITEM_TYPE_DISCOUNT_TRIGGER,

        [EnumClassName("ITEM_TYPE_DISCOUNT_DISTRIBUTION_ORIGIN")]
        ITEM_TYPE_DISCOUNT_DISTRIBUTION_ORIGIN,

        [EnumClassName("ITEM_TYPE_COMBO_MEMBER_DEFAULT")]
        ITEM_TYPE_COMBO_MEMBER_DEFAULT,

        /// <summary>
        /// COMBO_MEMBER_SUBSTITUTION is 49, the highest value; its neighbour COMBO_MEMBER_DEFAULT
        /// is 48, far from COMBO_MEMBER at 33.
        /// </summary>
        [EnumClassName("ITEM_TYPE_COMBO_MEMBER_SUBSTITUTION")]
        ITEM_TYPE_COMBO_MEMBER_SUBSTITUTION,
    }
}
