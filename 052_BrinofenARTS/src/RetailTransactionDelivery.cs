using System.Xml.Serialization;
using System;

namespace Brinofen.ARTS {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    public class RetailTransactionDelivery : RetailTransactionCustomer {
        
        private System.DateTime preferredDateTimeField;
        
        private bool preferredDateTimeFieldSpecified;
        
        private System.DateTime actualDateTimeField;
        
        private bool actualDateTimeFieldSpecified;
        
        private System.DateTime dueDateField;
        
        private bool dueDateFieldSpecified;
        
        private string methodField;
        
        private string paymentMethodField;
        
        private decimal amountToCollectField;
        
        private bool amountToCollectFieldSpecified;
        
        private string notesField;
        
        private string trackingNumberField;
        
        private RetailTransactionCourier courierField;
        
        private RetailTransactionDeliveryShippingFee shippingFeeField;
        
        private QuantityCommonData quantityField;
        
        private RetailTransactionDeliveryReceivingBusinessUnit receivingBusinessUnitField;

        /// <remarks/>
        public System.DateTime PreferredDateTime {
            get {
                return this.preferredDateTimeField;
            }
            set {
                this.preferredDateTimeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PreferredDateTimeSpecified {
            get {
                return this.preferredDateTimeFieldSpecified;
            }
            set {
                this.preferredDateTimeFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public System.DateTime ActualDateTime {
            get {
                return this.actualDateTimeField;
            }
            set {
                this.actualDateTimeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ActualDateTimeSpecified {
            get {
                return this.actualDateTimeFieldSpecified;
            }
            set {
                this.actualDateTimeFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime DueDate {
            get {
                return this.dueDateField;
            }
            set {
                this.dueDateField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DueDateSpecified {
            get {
                return this.dueDateFieldSpecified;
            }
            set {
                this.dueDateFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public string Method {
            get {
                return this.methodField;
            }
            set {
                this.methodField = value;
            }
        }
        
        /// <remarks/>
        public string PaymentMethod {
            get {
                return this.paymentMethodField;
            }
            set {
                this.paymentMethodField = value;
            }
        }
        
        /// <remarks/>
        public decimal AmountToCollect {
            get {
                return this.amountToCollectField;
            }
            set {
                this.amountToCollectField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AmountToCollectSpecified {
            get {
                return this.amountToCollectFieldSpecified;
            }
            set {
                this.amountToCollectFieldSpecified = value;
            }
        }
        
        /// <remarks/>
        public string Notes {
            get {
                return this.notesField;
            }
            set {
                this.notesField = value;
            }
        }
        
        /// <remarks/>
        public string TrackingNumber {
            get {
                return this.trackingNumberField;
            }
            set {
                this.trackingNumberField = value;
            }
        }
        
        /// <remarks/>
        public RetailTransactionCourier Courier {
            get {
                return this.courierField;
            }
            set {
                this.courierField = value;
            }
        }
        
        /// <remarks/>
        public RetailTransactionDeliveryShippingFee ShippingFee {
            get {
                return this.shippingFeeField;
            }
            set {
                this.shippingFeeField = value;
            }
        }
        
        /// <remarks/>
        public QuantityCommonData Quantity {
            get {
                return this.quantityField;
            }
            set {
                this.quantityField = value;
            }
        }
        
        /// <remarks/>
        public RetailTransactionDeliveryReceivingBusinessUnit ReceivingBusinessUnit {
            get {
                return this.receivingBusinessUnitField;
            }
            set {
                this.receivingBusinessUnitField = value;
            }
        }
    }
}
