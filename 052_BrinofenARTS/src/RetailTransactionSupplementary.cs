using System;
using System.Xml.Serialization;

namespace Brinofen.ARTS
{
/// <remarks/>
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.nrf-arts.org/IXRetail/namespace/")]
public class RetailTransactionSupplementary
{
    /// <remarks/>
    [System.Xml.Serialization.XmlAttributeAttribute("SupplementaryRecordType")]
    public string SupplementaryRecordType { get; set; }

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("Amount")]
    public System.Nullable<decimal> Amount { get; set; }

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("Quantity")]
    public System.Nullable<decimal> Quantity { get; set; }

    /// <remarks/>
    [System.Xml.Serialization.XmlElementAttribute("Description")]
    public string Description { get; set; }
}
}
