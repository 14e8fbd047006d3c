/*
 * Holds one line of a sale, linked back to its header, and classifies it through derived flags.
 */
namespace Brinofen.POS.Gaap.Models
{
    public class GaapSalesLine
    {
        public GaapSalesHeader Header { get; set; }
        public short LineNum { get; set; }
        public SalesLineType LineType { get; set; }
        public short LinkedToLine { get; set; }
        public bool LineIsCooking { get; set; }
        public ItemStatus ItemStatus { get; set; }
        public string ItemCode { get; set; }
        public string ItemDescription { get; set; }
        public double QuantitySold { get; set; }
        public decimal LineCost { get; set; }
        public decimal LineTotal { get; set; }
        public decimal LineExcl { get; set; }
        public decimal LineTax { get; set; }
        public string TaxDescription { get; set; }
        public decimal TaxRate { get; set; }
        public short AuthType1 { get; set; }
        public short AuthType2 { get; set; }
        public short AuthType3 { get; set; }
        public short AuthType4 { get; set; }
        public long SequenceNo { get; set; }
        public long ParentSequenceNo { get; set; }
        public string GPItem { get; set; }
        public decimal Discount { get; set; }
        /// <summary>
        /// The four auth slots are checked, and any slot holding 0 makes this true. Slots left at
        /// the short default of 0 count too.
        /// </summary>
        public bool IsDeletionBefore { get { return (AuthType1 == 0) || (AuthType2 == 0) || (AuthType3 == 0) || (AuthType4 == 0); } }
        /// <summary>
        /// Any slot holding 1 makes this true, and the same line can also match the other auth
        /// checks.
        /// </summary>
        public bool IsDeletionAfter { get { return (AuthType1 == 1) || (AuthType2 == 1) || (AuthType3 == 1) || (AuthType4 == 1); } }
        public bool IsRefund { get { return (AuthType1 == 3) || (AuthType2 == 3) || (AuthType3 == 3) || (AuthType4 == 3); } }
        /// <summary>
        /// Both conditions are needed: the cooking flag and PreparationItem status (4).
        /// </summary>
        public bool IsModifier { get { return LineIsCooking && (ItemStatus == ItemStatus.PreparationItem); } }
        /// <summary>
        /// Only an exact "F" marks a non-sale item.
        /// </summary>
        public bool IsNonSale { get { return GPItem == "F"; } }
    }
}
