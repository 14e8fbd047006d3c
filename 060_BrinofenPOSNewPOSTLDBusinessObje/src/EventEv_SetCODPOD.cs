namespace Brinofen.POS.NewPOSTLD.BusinessObjects {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public enum EventEv_SetCODPOD {
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Front Counter")]
        FrontCounter,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Drive Thru")]
        DriveThru,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Walk Thru")]
        WalkThru,
        
        /// <remarks/>
        Delivery,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Cold Kiosk")]
        ColdKiosk,
        
        /// <remarks/>
        McCafe,
        
        /// <remarks/>
        McExpress,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("Cold Kiosk - Drinks")]
        ColdKioskDrinks,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("CSO (Customer Self Ordering)")]
        CSOCustomerSelfOrdering,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("HOT (Handheld Order Taker)")]
        HOTHandheldOrderTaker,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("local (no network)")]
        localnonetwork,
        
        /// <remarks/>
        Undefined,
    }
}
