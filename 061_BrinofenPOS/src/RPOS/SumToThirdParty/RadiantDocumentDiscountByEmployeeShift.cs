namespace Brinofen.POS.RPOS.SumToThirdParty {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class RadiantDocumentDiscountByEmployeeShift {
        
        private string businessDateField;
        
        private string operatorIdField;
        
        private string operatorLastNameField;
        
        private string operatorFirstNameField;
        
        private string shiftIdField;
        
        private string discountIdField;
        
        private string discountDescriptionField;
        
        private string grossDiscountQtyField;
        
        private string grossDiscountAmtField;
        
        private string refundDiscountQtyField;
        
        private string refundDiscountAmtField;
        
        public Brinofen.BusinessObjects.LiveLink.Sales GetDiscountByEmployeeShiftRecords(Brinofen.BusinessObjects.LiveLink.Sales headerRecord)
        {
                return new Brinofen.BusinessObjects.LiveLink.Sales(headerRecord) {
                        RecordType = RENVATEC.Utilities.EnumUtils<Brinofen.BusinessObjects.LiveLink.SalesRecordType>
                            .GetClassName(Brinofen.BusinessObjects.LiveLink.SalesRecordType.Operational),
                        RecordSubType = "OPShift_" + RENVATEC.Utilities.EnumUtils<Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType>
                            .GetClassName(Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType.DiscountItem),
                        PLUCodeID = System.Convert.ToInt32(DiscountId),
                        PLUCode = "OPShift_" + DiscountDescription,
                        PollCount = System.Convert.ToDouble(GrossDiscountQty) - System.Convert.ToDouble(RefundDiscountQty),
                        PollAmount = System.Convert.ToDecimal(GrossDiscountAmt, System.Globalization.CultureInfo.InvariantCulture) - System.Convert.ToDecimal(RefundDiscountAmt, System.Globalization.CultureInfo.InvariantCulture)
                    }; 
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BusinessDate {
            get {
                return this.businessDateField;
            }
            set {
                this.businessDateField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorId {
            get {
                return this.operatorIdField;
            }
            set {
                this.operatorIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorLastName {
            get {
                return this.operatorLastNameField;
            }
            set {
                this.operatorLastNameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorFirstName {
            get {
                return this.operatorFirstNameField;
            }
            set {
                this.operatorFirstNameField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftId {
            get {
                return this.shiftIdField;
            }
            set {
                this.shiftIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountId {
            get {
                return this.discountIdField;
            }
            set {
                this.discountIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountDescription {
            get {
                return this.discountDescriptionField;
            }
            set {
                this.discountDescriptionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossDiscountQty {
            get {
                return this.grossDiscountQtyField;
            }
            set {
                this.grossDiscountQtyField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossDiscountAmt {
            get {
                return this.grossDiscountAmtField;
            }
            set {
                this.grossDiscountAmtField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundDiscountQty {
            get {
                return this.refundDiscountQtyField;
            }
            set {
                this.refundDiscountQtyField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundDiscountAmt {
            get {
                return this.refundDiscountAmtField;
            }
            set {
                this.refundDiscountAmtField = value;
            }
        }
    }
}
