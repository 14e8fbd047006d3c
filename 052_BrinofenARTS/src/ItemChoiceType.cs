/// <remarks/>
[System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
[System.SerializableAttribute()]
[System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/", IncludeInSchema=false)]
public enum ItemChoiceType {
    
    /// <remarks/>
    TimeClockID,
    
    /// <remarks/>
    WorkstationID,
    
    /// <remarks/>
    Over,
    
    /// <remarks/>
    Short,
}
