namespace Brinofen.POS.NewPOSTLD.BusinessObjects {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public enum EventEv_POSShutDownType {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Apply Update")]
        ApplyUpdate,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Binary Rollback")]
        BinaryRollback,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Configuration Rollback")]
        ConfigurationRollback,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("System restart")]
        Systemrestart,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("System close")]
        Systemclose,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("System reboot")]
        Systemreboot,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("System shutoff")]
        Systemshutoff,
        
        /// <remarks/>
        Forced,
    }
}
