/*
 * Maps the per-POS part of an HOURLYSALES XML response for XmlSerializer. A POS with its business
 * day, opening time and status holds segment sales. Each segment holds products, each product
 * holds one entry per operation type, and each entry holds a PMix of quantities and amounts. The
 * dates stay as strings in the formats their comments give, so parsing them is left to the reader.
 */
namespace Brinofen.POS.NewPOSSummary.BusinessObjects.HourlySales
{
    using System.Xml.Serialization;

    /// <summary>
    /// The per-POS part of an HOURLYSALES response (Response.POS) with its segment totals; only
    /// the values HourlySalesReport reads are mapped.
    /// </summary>
    public class ResponsePOS
    {
        [XmlAttribute]
        public string id { get; set; }

        /// <summary>yyyyMMdd</summary>
        [XmlAttribute]
        public string businessDay { get; set; }

        /// <summary>yyyyMMdd HH:mm:ss</summary>
        [XmlAttribute]
        public string openedDate { get; set; }

        /// <summary>
        /// XmlSerializer matches the status text to an enum member name exactly, so a value other
        /// than OPEN or CLOSED makes deserialization fail.
        /// </summary>
        [XmlAttribute]
        public StoreTotalSalesStatus status { get; set; }

        /// <summary>
        /// The segments arrive as Sales children of a StoreTotal element; when there is no
        /// StoreTotal element, the array stays null.
        /// </summary>
        [XmlArrayItem("Sales", IsNullable = false)]
        public StoreTotalSales[] StoreTotal { get; set; }
    }

    public class ResponsePOD
    {
    }

    public class ResponsePOS1
    {
    }

    public enum StoreTotalSalesStatus
    {
        OPEN,
        CLOSED
    }

    /// <summary>
    /// The sales of one day segment (ResponseSegment id).
    /// </summary>
    public class StoreTotalSales
    {
        [XmlAttribute]
        public string id { get; set; }

        [XmlAttribute]
        public decimal netAmount { get; set; }

        [XmlAttribute]
        public decimal productTaxAmount { get; set; }

        [XmlElement("Product")]
        public StoreTotalSalesProduct[] Product { get; set; }
    }

    public class StoreTotalSalesProduct
    {
        [XmlAttribute]
        public string id { get; set; }

        [XmlElement("OperationType")]
        public StoreTotalSalesProductOperationType[] OperationType { get; set; }
    }

    public class StoreTotalSalesProductOperationType
    {
        /// <summary>
        /// The operationType text must equal one of the enum's names exactly, case included, or
        /// deserialization fails.
        /// </summary>
        [XmlAttribute]
        public StoreTotalSalesProductOperationTypeOperationType operationType { get; set; }

        public StoreTotalSalesProductOperationTypePMix PMix { get; set; }
    }

    public enum StoreTotalSalesProductOperationTypeOperationType
    {
        SALE,
        REFUND,
        DISCOUNT,
        PROMO,
        WASTE,
        MANAGER,
        CREW
    }

    public class StoreTotalSalesProductOperationTypePMix
    {
        /// <summary>
        /// An absent quantity or amount attribute leaves the value at 0 rather than failing.
        /// </summary>
        [XmlAttribute]
        public int qtyEatIn { get; set; }

        [XmlAttribute]
        public int qtyTakeOut { get; set; }

        [XmlAttribute]
        public decimal netAmount { get; set; }

        [XmlAttribute]
        public decimal taxAmount { get; set; }

        [XmlAttribute]
        public decimal netBeforeDiscount { get; set; }

        [XmlAttribute]
        public decimal taxBeforeDiscount { get; set; }
    }
}
