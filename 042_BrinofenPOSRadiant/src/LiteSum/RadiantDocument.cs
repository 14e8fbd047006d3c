/*
 * Maps the LiteSum summary export onto classes for XmlSerializer. The root holds one array per
 * section, and each row class turns the child elements of a section entry into string properties.
 * The classes hold no logic, so element and attribute names must match the export exactly. The
 * values shown here stay in the export's own text until a reader converts them.
 */
using System;
using System.Xml.Serialization;

namespace Brinofen.POS.Radiant.LiteSum
{
    /// <summary>
    /// The LiteSum summary export root (RadiantDocument), read by LiteSumXML, RadiantSOD and
    /// LiteSumRecords. Each repeated section is an array of its row class.
    /// </summary>
    [Serializable()]
    [XmlType(AnonymousType = true)]
    [XmlRoot(Namespace = "", IsNullable = false)]
    public class RadiantDocument
    {
        /// <summary>
        /// XmlElement on an array makes each BusinessDate element a direct child of the root, with
        /// no wrapping element; when the export has none, the array stays null rather than empty.
        /// </summary>
        [XmlElement("BusinessDate")]
        public RadiantDocumentBusinessDate[] BusinessDate { get; set; }

        [XmlElement("InformAccount")]
        public RadiantDocumentInformAccount[] InformAccount { get; set; }

        [XmlElement("DiscountByEmployeeShift")]
        public RadiantDocumentDiscountByEmployeeShift[] DiscountByEmployeeShift { get; set; }

        [XmlElement("DrawerEventByMopEmployeeShift")]
        public RadiantDocumentDrawerEventByMopEmployeeShift[] DrawerEventByMopEmployeeShift { get; set; }

        [XmlElement("MoniesByMopEmployeeShift")]
        public RadiantDocumentMoniesByMopEmployeeShift[] MoniesByMopEmployeeShift { get; set; }

        [XmlElement("ServiceChargeByEmployeeShift")]
        public RadiantDocumentServiceChargeByEmployeeShift[] ServiceChargeByEmployeeShift { get; set; }

        [XmlElement("SalesByItemTran")]
        public RadiantDocumentSalesByItemTran[] SalesByItemTran { get; set; }

        [XmlElement("OperStatsByEmployeeShift")]
        public RadiantDocumentOperStatsByEmployeeShift[] OperStatsByEmployeeShift { get; set; }

        [XmlElement("TaxReportCategory")]
        public RadiantDocumentTaxReportCategory[] TaxReportCategory { get; set; }

        [XmlElement("TaxExemptSales")]
        public RadiantDocumentTaxExemptSales[] TaxExemptSales { get; set; }

        /// <summary>
        /// Read from an attribute of the root element itself and kept as raw text, so no timestamp
        /// format is checked while deserializing.
        /// </summary>
        [XmlAttribute()]
        public string CreationTimestamp { get; set; }
    }

    /// <summary>
    /// With no XmlElement attributes on its properties, each property reads the child element of
    /// the same name, e.g. &lt;Date&gt; fills Date; a child the entry lacks leaves its property
    /// null.
    /// </summary>
    [Serializable()]
    [XmlType(AnonymousType = true)]
    public class RadiantDocumentBusinessDate
    {
        public string Date { get; set; }
        public string Opened { get; set; }
        public string Closed { get; set; }
        public string Status { get; set; }
    }

    [Serializable()]
    [XmlType(AnonymousType = true)]
    public class RadiantDocumentInformAccount
    {
        public string BusinessDate { get; set; }
        public string OperatorId { get; set; }
        public string ShiftId { get; set; }
        public string TransactionId { get; set; }
        public string InformAccountName { get; set; }
        public string InformDescription { get; set; }
        public string InformInvoiceNumber { get; set; }
    }

    [Serializable()]
    [XmlType(AnonymousType = true)]
    public class RadiantDocumentDrawerEventByMopEmployeeShift
    {
        public string BusinessDate { get; set; }
        public string OperatorId { get; set; }
        public string ShiftId { get; set; }
        public string TransactionNumber { get; set; }
        public string DrawerEventType { get; set; }
        public string MopType { get; set; }
        public string MopDescription { get; set; }
        /// <summary>
        /// Amounts are strings, so a value like "12.50" is kept as written; converting it to a
        /// number, including culture and empty-text handling, falls to the code that reads the row.
        /// </summary>
        public string ActualEventAmt { get; set; }
        public string ReasonCode { get; set; }
        public string InformCategory { get; set; }
    }

    [Serializable()]
    [XmlType(AnonymousType = true)]
    public class RadiantDocumentMoniesByMopEmployeeShift
    {
        /// <summary>
        /// Neither this class nor RadiantDocumentSalesByItemTran has a BusinessDate property;
        /// XmlSerializer skips elements a class does not map, so such an element in these entries
        /// is dropped.
        /// </summary>
        public string OperatorId { get; set; }
        public string ShiftId { get; set; }
        public string MopId { get; set; }
        public string MopType { get; set; }
        public string MopDescription { get; set; }
        public string CollectedQty { get; set; }
        public string CollectedAmt { get; set; }
        public string TipsCollectedAmt { get; set; }
    }

    [Serializable()]
    [XmlType(AnonymousType = true)]
    public class RadiantDocumentSalesByItemTran
    {
        public string OperatorId { get; set; }
        public string ShiftId { get; set; }
        public string TransactionType { get; set; }
        public string ExternalId { get; set; }
        public string SalesItemType { get; set; }
        public string ItemGrossSoldQty { get; set; }
        public string ItemGrossSoldAmt { get; set; }
        public string RefundItemQty { get; set; }
        public string RefundItemAmt { get; set; }
    }
}
