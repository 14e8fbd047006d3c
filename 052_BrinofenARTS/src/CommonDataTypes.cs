namespace Brinofen.ARTS
{
    using System;
    using System.Xml.Serialization;

    // ARTS POSLog common data types: only the content and attributes that the readers use.

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class AmountCommonData
    {
        /// <remarks/>
        [XmlText]
        public decimal Value { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class ExtendedAmountType
    {
        /// <remarks/>
        [XmlText]
        public decimal Value { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class QuantityCommonData
    {
        /// <remarks/>
        [XmlText]
        public decimal Value { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class UnitPriceCommonData
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class ActualSalesUnitPriceType
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class DateTimeCommonData
    {
        /// <remarks/>
        [XmlText]
        public DateTime Value { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class OperatorCommonData
    {
        /// <remarks/>
        [XmlAttribute]
        public string OperatorName { get; set; }

        /// <remarks/>
        [XmlAttribute]
        public string WorkerID { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class ReasonCodeCommonData
    {
        /// <remarks/>
        [XmlAttribute]
        public string Name { get; set; }

        /// <remarks/>
        [XmlAttribute]
        public string Description { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class NameCommonData
    {
        /// <remarks/>
        [XmlElement("Name")]
        public NameCommonDataName[] Name { get; set; }

        /// <remarks/>
        public string FullName { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class NameCommonDataName
    {
        /// <remarks/>
        [XmlText]
        public string Value { get; set; }
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class ItemIDCommonData
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class LoyaltyAccountCommonData
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class MerchandiseHierarchyCommonData
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class OrganizationHierarchyCommonData
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class StoreStructure : StoreStructureHierarchyCommonData
    {
    }

    /// <remarks/>
    [Serializable]
    [XmlType(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
    public class DivisionType
    {
    }
}
