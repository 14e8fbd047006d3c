/*
 * Maps a NewPOS CASH response onto classes for XmlSerializer: the root holds the tender table and
 * the POS list, each POS holds its operator sessions, and each session holds per-service cash
 * statistics and drawer details. The classes only carry data, and their element and attribute
 * names must match the response. Elements and attributes with no property here are skipped rather
 * than reported as errors.
 */
namespace Brinofen.POS.NewPOSSummary.BusinessObjects.Cash
{
    using System.Xml.Serialization;

    /// <summary>
    /// A NewPOS CASH response: the tender table and, per POS, its operator sessions with their
    /// cash statistics and drawer details. Only the values CashReport reads are mapped.
    /// </summary>
    [XmlRoot(Namespace = "", IsNullable = false)]
    public class Response
    {
        [XmlAttribute]
        public string requestDataType { get; set; }

        /// <summary>yyyyMMdd</summary>
        [XmlAttribute]
        public string requestDate { get; set; }

        /// <summary>
        /// With XmlArrayItem and no XmlArray name, the Tender elements sit inside a wrapper named
        /// after the property, as in &lt;TenderTable&gt;&lt;Tender id=".."
        /// name=".."/&gt;&lt;/TenderTable&gt;.
        /// </summary>
        [XmlArrayItem("Tender", IsNullable = false)]
        public ResponseTender[] TenderTable { get; set; }

        /// <summary>
        /// Unlike TenderTable, POS elements are direct children of Response with no wrapper; a
        /// response with none leaves the array null.
        /// </summary>
        [XmlElement("POS")]
        public ResponsePOS[] POS { get; set; }
    }

    public class ResponseTender
    {
        [XmlAttribute]
        public string id { get; set; }

        [XmlAttribute]
        public string name { get; set; }
    }

    public class ResponsePOS
    {
        [XmlAttribute]
        public string id { get; set; }

        [XmlElement("OperatorSession")]
        public ResponsePOSOperatorSession[] OperatorSession { get; set; }
    }

    public class ResponsePOSOperatorSession
    {
        [XmlAttribute]
        public string id { get; set; }

        [XmlAttribute]
        public string name { get; set; }

        /// <summary>yyyyMMdd HH:mm:ss</summary>
        [XmlAttribute]
        public string logout { get; set; }

        /// <summary>
        /// Decimal attributes are parsed in XML schema form, so "1234.50" reads as 1234.50 whatever
        /// the machine's culture. A missing attribute leaves 0, and text such as "1,234.50" makes
        /// deserializing fail.
        /// </summary>
        [XmlAttribute]
        public decimal initialGT { get; set; }

        [XmlAttribute]
        public decimal finalGT { get; set; }

        [XmlElement("CashStatistics")]
        public CashStatistics[] CashStatistics { get; set; }

        /// <summary>
        /// A single child element with no XmlElement attribute; when the session lacks it, the
        /// property is null.
        /// </summary>
        public CashDetails CashDetails { get; set; }
    }

    public class CashStatistics
    {
        /// <summary>The service name, mapped through the service type mappings.</summary>
        [XmlAttribute]
        public string name { get; set; }

        public CashTotals CashTotals { get; set; }
    }

    /// <summary>
    /// Each sales group reuses the Cash class, so Cash, ProductSales.Cash, NonProductSales.Cash and
    /// GiftCouponSales.Cash all read netAmount and Tax the same way; any group may be absent and
    /// therefore null.
    /// </summary>
    public class CashTotals
    {
        public Cash Cash { get; set; }

        public CashTotalsSales ProductSales { get; set; }

        public CashTotalsSales NonProductSales { get; set; }

        public CashTotalsSales GiftCouponSales { get; set; }
    }

    public class CashTotalsSales
    {
        public Cash Cash { get; set; }
    }

    public class Cash
    {
        [XmlAttribute]
        public decimal netAmount { get; set; }

        [XmlElement("Tax")]
        public CashTax[] Tax { get; set; }
    }

    public class CashTax
    {
        [XmlAttribute]
        public decimal taxAmount { get; set; }
    }

    public class CashDetails
    {
        [XmlArrayItem("Tender", IsNullable = false)]
        public CashDetailsTender[] Tenders { get; set; }

        public CashDetailsVoid Void { get; set; }

        public CashDetailsCashOut CashOut { get; set; }

        public CashDetailsReduction Reduction { get; set; }
    }

    public class CashDetailsTender
    {
        [XmlAttribute]
        public string id { get; set; }

        [XmlAttribute]
        public decimal initialFloat { get; set; }

        [XmlAttribute]
        public decimal drawerAmount { get; set; }
    }

    public class CashDetailsVoid
    {
        [XmlAttribute]
        public decimal overringAmount { get; set; }
    }

    public class CashDetailsCashOut
    {
        [XmlAttribute]
        public decimal amount { get; set; }
    }

    public class CashDetailsReduction
    {
        [XmlAttribute]
        public int redsAfterTotal { get; set; }

        [XmlAttribute]
        public decimal redsAmtAfterTotal { get; set; }

        [XmlAttribute]
        public int itemsBeforeTotal { get; set; }

        [XmlAttribute]
        public decimal amountBeforeTotal { get; set; }

        [XmlAttribute]
        public int itemsAfterTotal { get; set; }

        [XmlAttribute]
        public decimal amountAfterTotal { get; set; }
    }
}
