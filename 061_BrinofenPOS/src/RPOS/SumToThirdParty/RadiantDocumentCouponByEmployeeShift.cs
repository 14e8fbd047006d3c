namespace Brinofen.POS.RPOS.SumToThirdParty {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class RadiantDocumentCouponByEmployeeShift {
        
        private string businessDateField;
        
        private string operatorIdField;
        
        private string operatorLastNameField;
        
        private string operatorFirstNameField;
        
        private string shiftIdField;
        
        private string couponIdField;
        
        private string couponDescriptionField;
        
        private string grossCouponQtyField;
        
        private string grossCouponAmtField;
        
        private string refundCouponQtyField;
        
        private string refundCouponAmtField;
        
        public Brinofen.BusinessObjects.LiveLink.Sales GetCouponByEmployeeShiftRecords(Brinofen.BusinessObjects.LiveLink.Sales headerRecord)
        {
                return new Brinofen.BusinessObjects.LiveLink.Sales(headerRecord) {
                        RecordType = RENVATEC.Utilities.EnumUtils<Brinofen.BusinessObjects.LiveLink.SalesRecordType>
                            .GetClassName(Brinofen.BusinessObjects.LiveLink.SalesRecordType.Operational),
                        RecordSubType = "OPShift_" + RENVATEC.Utilities.EnumUtils<Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType>
                            .GetClassName(Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType.Coupon),
                        PLUCodeID = System.Convert.ToInt32(CouponId),
                        PLUCode = "OPShift_" + CouponDescription,
                        PollCount = System.Convert.ToDouble(GrossCouponQty) - System.Convert.ToDouble(RefundCouponQty),
                        PollAmount = System.Convert.ToDecimal(GrossCouponAmt) - System.Convert.ToDecimal(RefundCouponAmt)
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
        public string CouponId {
            get {
                return this.couponIdField;
            }
            set {
                this.couponIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CouponDescription {
            get {
                return this.couponDescriptionField;
            }
            set {
                this.couponDescriptionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossCouponQty {
            get {
                return this.grossCouponQtyField;
            }
            set {
                this.grossCouponQtyField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossCouponAmt {
            get {
                return this.grossCouponAmtField;
            }
            set {
                this.grossCouponAmtField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundCouponQty {
            get {
                return this.refundCouponQtyField;
            }
            set {
                this.refundCouponQtyField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundCouponAmt {
            get {
                return this.refundCouponAmtField;
            }
            set {
                this.refundCouponAmtField = value;
            }
        }
    }
}
