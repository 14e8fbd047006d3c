#pragma warning disable 1591

namespace mx.businessobjects.livelink {
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="Mx.BusinessObjects.LiveLink")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="Mx.BusinessObjects.LiveLink", IsNullable=false)]
    public partial class MxDelivery {
        
        private string deliveryPhoneField;
        
        private string gridField;
        
        private string deliveryNameField;
        
        private string deliveryAddress1Field;
        
        private string deliveryAddress2Field;
        
        private string deliveryAddress3Field;
        
        private string deliveryCityField;
        
        private string deliveryStateField;
        
        private string deliveryZipField;
        
        private string commentField;
        
        private string notesField;
        
        private string instructionsField;
        
        private string deliveryEmailField;
        
        private string billingNameField;
        
        private string billingPhoneField;
        
        private string billingAddress1Field;
        
        private string billingAddress2Field;
        
        private string billingAddress3Field;
        
        private string billingCityField;
        
        private string billingStateField;
        
        private string billingZipField;
        
        private string billingEmailField;
        
        private string homePathField;
        
        public string DeliveryPhone {
            get {
                return this.deliveryPhoneField;
            }
            set {
                this.deliveryPhoneField = value;
            }
        }
        
        public string Grid {
            get {
                return this.gridField;
            }
            set {
                this.gridField = value;
            }
        }
        
        public string DeliveryName {
            get {
                return this.deliveryNameField;
            }
            set {
                this.deliveryNameField = value;
            }
        }
        
        public string DeliveryAddress1 {
            get {
                return this.deliveryAddress1Field;
            }
            set {
                this.deliveryAddress1Field = value;
            }
        }
        
        public string DeliveryAddress2 {
            get {
                return this.deliveryAddress2Field;
            }
            set {
                this.deliveryAddress2Field = value;
            }
        }
        
        public string DeliveryAddress3 {
            get {
                return this.deliveryAddress3Field;
            }
            set {
                this.deliveryAddress3Field = value;
            }
        }
        
        public string DeliveryCity {
            get {
                return this.deliveryCityField;
            }
            set {
                this.deliveryCityField = value;
            }
        }
        
        public string DeliveryState {
            get {
                return this.deliveryStateField;
            }
            set {
                this.deliveryStateField = value;
            }
        }
        
        public string DeliveryZip {
            get {
                return this.deliveryZipField;
            }
            set {
                this.deliveryZipField = value;
            }
        }
        
        public string Comment {
            get {
                return this.commentField;
            }
            set {
                this.commentField = value;
            }
        }
        
        public string Notes {
            get {
                return this.notesField;
            }
            set {
                this.notesField = value;
            }
        }
        
        public string Instructions {
            get {
                return this.instructionsField;
            }
            set {
                this.instructionsField = value;
            }
        }
        
        public string DeliveryEmail {
            get {
                return this.deliveryEmailField;
            }
            set {
                this.deliveryEmailField = value;
            }
        }
        
        public string BillingName {
            get {
                return this.billingNameField;
            }
            set {
                this.billingNameField = value;
            }
        }
        
        public string BillingPhone {
            get {
                return this.billingPhoneField;
            }
            set {
                this.billingPhoneField = value;
            }
        }
        
        public string BillingAddress1 {
            get {
                return this.billingAddress1Field;
            }
            set {
                this.billingAddress1Field = value;
            }
        }
        
        public string BillingAddress2 {
            get {
                return this.billingAddress2Field;
            }
            set {
                this.billingAddress2Field = value;
            }
        }
        
        public string BillingAddress3 {
            get {
                return this.billingAddress3Field;
            }
            set {
                this.billingAddress3Field = value;
            }
        }
        
        public string BillingCity {
            get {
                return this.billingCityField;
            }
            set {
                this.billingCityField = value;
            }
        }
        
        public string BillingState {
            get {
                return this.billingStateField;
            }
            set {
                this.billingStateField = value;
            }
        }
        
        public string BillingZip {
            get {
                return this.billingZipField;
            }
            set {
                this.billingZipField = value;
            }
        }
        
        public string BillingEmail {
            get {
                return this.billingEmailField;
            }
            set {
                this.billingEmailField = value;
            }
        }
        
        public string HomePath {
            get {
                return this.homePathField;
            }
            set {
                this.homePathField = value;
            }
        }
    }
}
#pragma warning restore 1591
