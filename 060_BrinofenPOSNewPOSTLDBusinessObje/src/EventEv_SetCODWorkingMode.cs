namespace Brinofen.POS.NewPOSTLD.BusinessObjects {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public enum EventEv_SetCODWorkingMode {
        
        /// <remarks/>
        orderTaker,
        
        /// <remarks/>
        cashier,
        
        /// <remarks/>
        both,
        
        /// <remarks/>
        Undefined,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("")]
        Item,
    }
}
