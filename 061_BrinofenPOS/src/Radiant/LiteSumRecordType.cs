/*
 * Lite sum record kinds, numbered 1 through 12 in declaration order with no gaps, each labeled by
 * EnumClassName with its own member name. The enum is public and stored in a short.
 */
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant
{
    /// <summary>
    /// Enumeration for the Lite sum record types
    /// </summary>
    public enum LiteSumRecordType : short
    {
        [EnumClassName("SiteInformation")]
        SiteInformation = 1,

        [EnumClassName("SalesByItemTran")]
        SalesByItemTran,

        [EnumClassName("OperStatsByEmployeeShift")]
        OperStatsByEmployeeShift,

        [EnumClassName("MoniesByMopEmployeeShift")]
        MoniesByMopEmployeeShift,

        [EnumClassName("ItemDiscountMapping")]
        ItemDiscountMapping,

        [EnumClassName("ActiveOperator")]
        ActiveOperator,

        /// <summary>
        /// NonResettableTotals is 7; the codes run in steps of one, so inserting a member above
        /// shifts this and every later value.
        /// </summary>
        [EnumClassName("NonResettableTotals")]
        NonResettableTotals,

        [EnumClassName("PromoItemsSold")]
        PromoItemsSold,

        [EnumClassName("DiscountByEmployeeShift")]
        DiscountByEmployeeShift,

        [EnumClassName("TaxReportCategory")]
        TaxReportCategory,

        [EnumClassName("TaxExemptSales")]
        TaxExemptSales,

        [EnumClassName("ServiceChargeByEmployeeShift")]
        ServiceChargeByEmployeeShift,
    }
}
