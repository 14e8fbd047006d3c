/*
 * Names the report types by explicit numeric identifiers. The values are not in order, so they
 * can't be treated as a sequence.
 */
using Brinofen.NewPOS.Utilities;

namespace Brinofen.NewPOS.ReportClasses
{
    enum NewPOSReport
    {
        WWS_InternationalProductMix = 47,
        WWS_InternationalCash = 39,
        WWS_QuarterHourSummary = 38,
        WWS_QuarterHourUnitsSummary = 44,
        WWS_HourlySales = 32,
        WWS_ProductMix = 45,
        WWS_InternationalCashout = 145,
        WWS_AddOnSales = 46,
        WWS_NewHourlySales = 83,
    }
}
