/*
 * Defines XmlSerializer mappings for two NAXML roots and a fuel price export. NAXMLPOSJournal
 * holds JournalReports whose Items array gets one object per event element, with the runtime type
 * chosen by element name. NAXMLMovementReport does the same for movement elements. Wrappers such
 * as amount12 and quantity12 map an element's text to a decimal, and flagDefNo reads a value
 * attribute. Callers branch on the runtime type of each Items entry, as POSJournal does.
 */
using System;
using System.ComponentModel;
using System.Xml;
using System.Xml.Serialization;

// The NAXML POS journal and movement report elements the import reads, for XmlSerializer. The
// shipped TransactionLine.cs and TenderSummaryMovement.cs hold the transaction line and tender
// summary elements; these are the rest, with only the members the import reads.
namespace Brinofen.POS.NAXML
{
    /// <summary>
    /// Member names are the exact attribute text, matched case-sensitively; any other value makes
    /// deserialization throw.
    /// </summary>
    public enum yesNo { yes, no }

    /// <summary>
    /// The @ prefix lets the keywords void and return be member names; the serialized text is plain
    /// void and return.
    /// </summary>
    public enum transactionLineStatus
    {
        normal,
        cancel,
        @void,
        @return
    }

    public enum FinancialEventDetailStatus { normal, cancel }

    /// <summary>
    /// close and closed are separate values, so both spellings are accepted as written.
    /// </summary>
    public enum auditStatus { open, close, closed }

    /// <summary>A flag element such as &lt;TrainingModeFlag value="no"/&gt;; "no" when the attribute is left out.</summary>
    public class flagDefNo
    {
        /// <summary>
        /// DefaultValue makes XmlSerializer leave the attribute out when writing no; on reading,
        /// the initializer supplies the same value.
        /// </summary>
        [XmlAttribute]
        [DefaultValue(yesNo.no)]
        public yesNo value { get; set; } = yesNo.no;
    }

    /// <summary>
    /// XmlText maps the element's text to Value, which must parse as an xs:decimal or
    /// deserialization throws. A missing element leaves the owning property null, so readers must
    /// check for null.
    /// </summary>
    public class amount12
    {
        [XmlText]
        public decimal Value { get; set; }
    }


    /// <summary>
    /// Same text-to-decimal shape as amount12, used for volumes such as FuelGradeSalesVolume and
    /// PumpTestVolume.
    /// </summary>
    public class quantity12
    {
        [XmlText]
        public decimal Value { get; set; }
    }

    /// <summary>
    /// Kept as a string, so codes with leading zeros are not altered.
    /// </summary>
    public class TaxLevelID
    {
        [XmlText]
        public string Value { get; set; }
    }

    public class PromotionID
    {
        [XmlText]
        public string Value { get; set; }
    }

    /// <summary>
    /// XmlAnyElement keeps every child element as a raw XmlElement without mapping it. The array is
    /// null when there are none.
    /// </summary>
    public class ComboItemListExtension
    {
        [XmlAnyElement]
        public XmlElement[] Any { get; set; }
    }

    public class ItemCode
    {
        public string POSCode { get; set; }
    }

    public class Promotion
    {
        public PromotionID PromotionID { get; set; }
        public string PromotionReason { get; set; }
        public amount12 PromotionAmount { get; set; }
    }

    public class PriceOverride
    {
        public amount12 PriceOverridePrice { get; set; }
    }

    public class Tender
    {
        public string TenderCode { get; set; }
        public string TenderSubCode { get; set; }
    }

    public class AccountInfo
    {
        public string AccountID { get; set; }
        public string AccountName { get; set; }
    }

    /// <summary>
    /// ChangeFlag is null when the element is absent; only when present does its value attribute
    /// default to no.
    /// </summary>
    public class TenderInfo
    {
        public Tender Tender { get; set; }
        public amount12 TenderAmount { get; set; }
        public flagDefNo ChangeFlag { get; set; }
        public AccountInfo AccountInfo { get; set; }
    }

    public class MoneyOrderLine
    {
        public string MoneyOrderNumber { get; set; }
        public string MoneyOrderCheckDigit { get; set; }
        public amount12 MoneyOrderFaceAmount { get; set; }
        public string MoneyOrderTypeIndicator { get; set; }
        public amount12 MoneyOrderFeeCollected { get; set; }
    }

    // Elements the import names but whose content it does not read.
    public class amount16 { }
    public class EntryMethod { }
    public class sellUnit { }
    public class SalesRestriction { }
    public class LinkCode { }
    public class RestrictedSalesDetail { }
    public class ComponentItemID { }
    public class CondimentID { }
    public class CustomerID { }
    public class WashCodeLine { }
    public class PromotionReward { }
    public class PromotionTrigger { }

    #region POS journal

    /// <summary>
    /// Namespace "" means the root must carry no XML namespace. A document that declares a default
    /// namespace on NAXML-POSJournal is rejected by the serializer.
    /// </summary>
    [XmlRoot("NAXML-POSJournal", Namespace = "", IsNullable = false)]
    public class NAXMLPOSJournal
    {
        /// <summary>
        /// With no wrapper element, each JournalReport child becomes one entry in document order,
        /// and the array stays null when there are none.
        /// </summary>
        [XmlElement("JournalReport")]
        public JournalReport[] JournalReport { get; set; }
    }

    public class JournalReport
    {
        /// <summary>
        /// Each XmlElement pairs an element name with the type to create, so Items holds mixed
        /// event types in document order. Elements with other names are skipped.
        /// </summary>
        [XmlElement("SaleEvent", typeof(SaleEvent))]
        [XmlElement("RefundEvent", typeof(RefundEvent))]
        [XmlElement("VoidEvent", typeof(VoidEvent))]
        [XmlElement("FinancialEvent", typeof(FinancialEvent))]
        [XmlElement("OtherEvent", typeof(OtherEvent))]
        [XmlElement("MaintenanceAuditEvent", typeof(MaintenanceAuditEvent))]
        public object[] Items { get; set; }
    }

    /// <summary>What every journal event carries: who, where and when.</summary>
    public class JournalEvent
    {
        /// <summary>
        /// TrainingModeFlag is null when the element is absent.
        /// </summary>
        public flagDefNo TrainingModeFlag { get; set; }
        public string CashierID { get; set; }
        public string RegisterID { get; set; }
        public string TransactionID { get; set; }
        /// <summary>
        /// The date data type reads only xs:date, and the time fields read xs:time and carry just a
        /// time of day. EventEndDate and EventEndTime must therefore be combined by the reader. A
        /// missing element leaves the DateTime at its default.
        /// </summary>
        [XmlElement(DataType = "date")]
        public DateTime EventEndDate { get; set; }
        [XmlElement(DataType = "time")]
        public DateTime EventEndTime { get; set; }
        [XmlElement(DataType = "date")]
        public DateTime BusinessDate { get; set; }
    }

    public class TransactionSummary
    {
        public amount12 TransactionTotalGrossAmount { get; set; }
        public amount12 TransactionTotalTaxNetAmount { get; set; }
    }

    /// <summary>What sale, refund and void events carry: their lines and totals.</summary>
    public class TransactionEvent : JournalEvent
    {
        /// <summary>
        /// TransactionDetailGroup is a wrapper element whose TransactionLine children fill the
        /// array.
        /// </summary>
        [XmlArrayItem("TransactionLine")]
        public TransactionLine[] TransactionDetailGroup { get; set; }
        public TransactionSummary TransactionSummary { get; set; }
    }

    public class SaleEvent : TransactionEvent { }

    public class RefundEvent : TransactionEvent { }

    public class VoidEvent : TransactionEvent { }

    public class MaintenanceAuditEvent { }

    public class FinancialEvent : JournalEvent
    {
        [XmlElement("FinancialEventDetail")]
        public FinancialEventDetail[] FinancialEventDetail { get; set; }
    }

    public class FinancialEventDetail
    {
        /// <summary>
        /// Item holds a single object, so the runtime type of the detail tells which kind of
        /// financial event it is.
        /// </summary>
        [XmlElement("BatchDetail", typeof(BatchDetail))]
        [XmlElement("DrawerLoanDetail", typeof(DrawerLoanDetail))]
        [XmlElement("DriveOffDetail", typeof(DriveOffDetail))]
        [XmlElement("PayInDetail", typeof(PayInDetail))]
        [XmlElement("PayOutDetail", typeof(PayOutDetail))]
        [XmlElement("PriceOverrideDetail", typeof(PriceOverrideDetail))]
        [XmlElement("SafeDropDetail", typeof(SafeDropDetail))]
        [XmlElement("SafeLoanDetail", typeof(SafeLoanDetail))]
        [XmlElement("PumpTestDetail", typeof(PumpTestDetail))]
        public object Item { get; set; }

        /// <summary>
        /// Without the attribute, status stays normal, the enum's zero value.
        /// </summary>
        [XmlAttribute]
        [DefaultValue(FinancialEventDetailStatus.normal)]
        public FinancialEventDetailStatus status { get; set; }
    }

    public class BatchDetail
    {
        public string BatchType { get; set; }
        public amount12 BatchAmount { get; set; }
    }

    public class DrawerLoanDetail
    {
        public TenderInfo TenderInfo { get; set; }
        public amount12 DetailAmount { get; set; }
    }

    public class DriveOffDetail
    {
        public string FuelGradeID { get; set; }
        public quantity12 FuelGradeSalesVolume { get; set; }
        public amount12 FuelGradeSalesAmount { get; set; }
        public string AuthorizingCashierID { get; set; }
    }

    public class PayInDetail
    {
        public string PayInReason { get; set; }
        public AccountInfo AccountInfo { get; set; }
        /// <summary>
        /// TenderInfo repeats directly under the detail, with no wrapper element.
        /// </summary>
        [XmlElement("TenderInfo")]
        public TenderInfo[] TenderInfo { get; set; }
        public amount12 DetailAmount { get; set; }
    }

    public class PayOutDetail
    {
        public string PayOutReason { get; set; }
        public AccountInfo AccountInfo { get; set; }
        [XmlElement("TenderInfo")]
        public TenderInfo[] TenderInfo { get; set; }
        public amount12 DetailAmount { get; set; }
    }

    public class PriceOverrideDetail
    {
        public string ItemID { get; set; }
        public PriceOverride PriceOverride { get; set; }
        public amount12 RegularSellPrice { get; set; }
    }

    public class SafeDropDetail
    {
        public string DropNumber { get; set; }
        public amount12 DropAmount { get; set; }
    }

    public class SafeLoanDetail
    {
        public string SafeLoanReason { get; set; }
        public amount12 LoanAmount { get; set; }
    }

    public class PumpTestDetail
    {
        public string FuelPositionID { get; set; }
        public string FuelGradeID { get; set; }
        public quantity12 PumpTestVolume { get; set; }
        public amount12 PumpTestAmount { get; set; }
        public string PumpTestReason { get; set; }
        public string ReturnTankID { get; set; }
    }

    public class OtherEvent : JournalEvent
    {
        /// <summary>
        /// Like FinancialEventDetail.Item, one object whose runtime type names the kind of shift,
        /// day, register or cashier event.
        /// </summary>
        [XmlElement("ShiftDetail", typeof(ShiftDetail))]
        [XmlElement("DayDetail", typeof(DayDetail))]
        [XmlElement("RegisterDetail", typeof(RegisterDetail))]
        [XmlElement("CashierDetail", typeof(CashierDetail))]
        public object Item { get; set; }
    }

    public class ControlDetail
    {
        /// <summary>
        /// There is no DefaultValue here, so an absent detailType reads as open, the enum's first
        /// member.
        /// </summary>
        [XmlAttribute]
        public auditStatus detailType { get; set; }
    }

    public class ShiftDetail : ControlDetail { }

    public class DayDetail : ControlDetail { }

    /// <summary>A register or cashier open/close with the tenders counted.</summary>
    public class TenderControlDetail : ControlDetail
    {
        /// <summary>
        /// Repeated TenderInfo children directly under the detail; null when there are none.
        /// </summary>
        [XmlElement("TenderInfo")]
        public TenderInfo[] TenderInfo { get; set; }
    }

    public class RegisterDetail : TenderControlDetail { }

    public class CashierDetail : TenderControlDetail { }

    #endregion

    #region Movement reports

    /// <summary>
    /// The same no-namespace rule as the journal root applies to NAXML-MovementReport.
    /// </summary>
    [XmlRoot("NAXML-MovementReport", Namespace = "", IsNullable = false)]
    public class NAXMLMovementReport
    {
        /// <summary>
        /// One entry per recognised movement element, in document order; callers branch on the
        /// runtime type.
        /// </summary>
        [XmlElement("FuelGradeMovement", typeof(FuelGradeMovement))]
        [XmlElement("FuelProductMovement", typeof(FuelProductMovement))]
        [XmlElement("TankProductMovement", typeof(TankProductMovement))]
        [XmlElement("MerchandiseCodeMovement", typeof(MerchandiseCodeMovement))]
        [XmlElement("MiscellaneousSummaryMovement", typeof(MiscellaneousSummaryMovement))]
        [XmlElement("BatchSummaryMovement", typeof(BatchSummaryMovement))]
        [XmlElement("ComboSalesMovement", typeof(ComboSalesMovement))]
        [XmlElement("ItemSalesMovement", typeof(ItemSalesMovement))]
        [XmlElement("TaxLevelMovement", typeof(TaxLevelMovement))]
        [XmlElement("TenderSummaryMovement", typeof(TenderSummaryMovement))]
        public object[] Items { get; set; }
    }

    public class MovementHeader
    {
        /// <summary>
        /// The sequence number is kept as text, so it is not parsed or reformatted.
        /// </summary>
        public string ReportSequenceNumber { get; set; }
        [XmlElement(DataType = "date")]
        public DateTime BusinessDate { get; set; }
        [XmlElement(DataType = "date")]
        public DateTime EndDate { get; set; }
        /// <summary>
        /// EndTime is an xs:time, read separately from EndDate.
        /// </summary>
        [XmlElement(DataType = "time")]
        public DateTime EndTime { get; set; }
    }

    public class SalesMovementHeader
    {
        public string RegisterID { get; set; }
        public string CashierID { get; set; }
    }

    /// <summary>
    /// Listed among the root's choices, so these movement elements deserialize as empty objects
    /// with no data.
    /// </summary>
    public class MerchandiseCodeMovement { }
    public class MiscellaneousSummaryMovement { }
    public class BatchSummaryMovement { }
    public class ComboSalesMovement { }
    public class ItemSalesMovement { }
    public class TaxLevelMovement { }

    public class TankProductMovement
    {
        public MovementHeader MovementHeader { get; set; }
        public TankProdMovementHeader TankProdMovementHeader { get; set; }
        [XmlElement("TPMDetail")]
        public TPMDetail[] TPMDetail { get; set; }
    }

    public class TankProdMovementHeader
    {
        /// <summary>
        /// ReadingDate and ReadingTime are separate xs:date and xs:time elements, read like the
        /// journal's event date and time.
        /// </summary>
        [XmlElement(DataType = "date")]
        public DateTime ReadingDate { get; set; }
        [XmlElement(DataType = "time")]
        public DateTime ReadingTime { get; set; }
    }

    public class TPMDetail
    {
        public string TankID { get; set; }
        public string FuelProductID { get; set; }
        /// <summary>
        /// Each quantity12 is null when its element is missing.
        /// </summary>
        public quantity12 ClosingTemperatureCorrectedVolume { get; set; }
        public quantity12 Ullage { get; set; }
    }

    public class FuelGradeMovement
    {
        public MovementHeader MovementHeader { get; set; }
        public SalesMovementHeader SalesMovementHeader { get; set; }
        [XmlElement("FGMDetail")]
        public FGMDetail[] FGMDetail { get; set; }
    }

    public class FGMDetail
    {
        public string FuelGradeID { get; set; }
        /// <summary>
        /// Only FGMPositionSummary children fill Items, one entry per element.
        /// </summary>
        [XmlElement("FGMPositionSummary", typeof(FGMPositionSummary))]
        public object[] Items { get; set; }
    }

    public class FGMPositionSummary
    {
        public string FuelPositionID { get; set; }
        public FGMNonResettableTotal FGMNonResettableTotal { get; set; }
    }

    public class FGMNonResettableTotal
    {
        public quantity12 FuelGradeNonResettableTotalVolume { get; set; }
        public amount12 FuelGradeNonResettableTotalAmount { get; set; }
    }

    public class FuelProductMovement
    {
        public MovementHeader MovementHeader { get; set; }
        [XmlElement("FPMDetail")]
        public FPMDetail[] FPMDetail { get; set; }
    }

    public class FPMDetail
    {
        public string FuelProductID { get; set; }
        /// <summary>
        /// Repeated directly under FPMDetail; null when a product has no totals.
        /// </summary>
        [XmlElement("FPMNonResettableTotals")]
        public FPMNonResettableTotals[] FPMNonResettableTotals { get; set; }
    }

    public class FPMNonResettableTotals
    {
        public string FuelPositionID { get; set; }
        public quantity12 FuelProductNonResettableVolumeNumber { get; set; }
        public amount12 FuelProductNonResettableAmountNumber { get; set; }
    }

    /// <summary>
    /// XmlRoot without a name uses the class name, so the document element must be
    /// FuelPriceMovementExport.
    /// </summary>
    [XmlRoot(Namespace = "", IsNullable = false)]
    public class FuelPriceMovementExport
    {
        /// <summary>
        /// FuelPriceMovement is the wrapper element, and each FGPMDetail child becomes one array
        /// entry.
        /// </summary>
        [XmlArrayItem("FGPMDetail")]
        public FuelPriceMovementExportFGPMDetail[] FuelPriceMovement { get; set; }
    }

    public class FuelPriceMovementExportFGPMDetail
    {
        [XmlElement(DataType = "date")]
        public DateTime ScheduledDate { get; set; }
        [XmlElement(DataType = "time")]
        public DateTime ScheduledTime { get; set; }
        public FGPMData FGPMData { get; set; }
    }

    public class FGPMData
    {
        public string FuelGradeID { get; set; }
        public string Description { get; set; }
        /// <summary>
        /// Prices are kept as strings, so any text is accepted here and no decimal parsing happens
        /// during deserialization.
        /// </summary>
        public string RegularSellPrice { get; set; }
        public string OldSellPrice { get; set; }
    }

    #endregion
}
