namespace Brinofen.POS.RPOS.SumToThirdParty {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class RadiantDocumentDrawerEventByMopEmployeeShift {
        
        private string businessDateField;
        
        private string operatorIdField;
        
        private string operatorLastNameField;
        
        private string operatorFirstNameField;
        
        private string shiftIdField;
        
        private string mopIdField;
        
        private string mopDescriptionField;
        
        private string drawerEventTimestampField;
        
        private string drawerEventTypeField;
        
        private string actualEventAmtField;
        
        private string reasonCodeField;
        
        private string transactionLinkField;
        
        private string performingOperatorIdField;
        
        private string performingOperatorField;
        
        private string adjustedEventAmtField;
        
        private string transactionNumberField;

        public Brinofen.BusinessObjects.LiveLink.Sales GetDrawerEventByMopEmployeeShiftRecords(Brinofen.BusinessObjects.LiveLink.Sales headerRecord, ref decimal totalAmtCashCount)
        {

            string drawerEventType;

            var salesRecord = new Brinofen.BusinessObjects.LiveLink.Sales(headerRecord){
                RecordType = RENVATEC.Utilities.EnumUtils<Brinofen.BusinessObjects.LiveLink.SalesRecordType>.GetClassName(Brinofen.BusinessObjects.LiveLink.SalesRecordType.Operational),
                PLUCodeID = 0
            };

            switch (this.DrawerEventType) {
                case "Loan": drawerEventType = "DrawerLoan"; break;
                case "Pick Up": drawerEventType = "DrawerPickup"; break;
                case "Paid In": drawerEventType = "DrawerPaidIn"; break;
                case "Paid Out": drawerEventType = "DrawerPainOut"; break;
                case "Final Pick Up":
                case "Drawer Event": drawerEventType = "DrawerCount"; break;
                default: drawerEventType = this.DrawerEventType; break;
            }

            var mappingMop = Brinofen.Services.LiveLink.LiveLinkMappingService.GetMapping(Brinofen.BusinessObjects.LiveLink.MappingType.Tender.ToString(), this.MopId);
            var mopType = mappingMop != null
                ? mappingMop.Category
                : this.MopDescription;

            if(mopType == "Cash") salesRecord.PLUCode = "OPShift_" + drawerEventType + "Cash";
            else if (mopType == "Check") salesRecord.PLUCode = "OPShift_" + drawerEventType + "Check";
            else if (mopType == "Gift Certificate") salesRecord.PLUCode = "OPShift_" + drawerEventType + "GiftCertificate";
            else if (mopType == "Offline Credit") salesRecord.PLUCode = "OPShift_" + drawerEventType + "OfflineCredit";
            else if (mopType == "Credit" && this.MopDescription == "Credit") salesRecord.PLUCode = "OPShift_" + drawerEventType + "CreditCard";
            else if (mopType == "Credit" && this.MopDescription == "Gift Card") salesRecord.PLUCode = "OPShift_" + drawerEventType + "GiftCard";
            else if (mopType == "Accounts Receivable" && this.MopDescription == "To Be Collected") salesRecord.PLUCode = "OPShift_" + drawerEventType + "ToBeCollected";
            else salesRecord.PLUCode = "OPShift_" + drawerEventType + mopType + "_" + this.MopDescription;
            salesRecord.RecordSubType = salesRecord.PLUCode;
            salesRecord.PollCount = 1;
            salesRecord.PollAmount = System.Convert.ToDecimal(this.ActualEventAmt);

            long tn;
            long.TryParse(this.TransactionNumber, out tn);
            salesRecord.PLUCodeID = tn;
            salesRecord.SubTypeDescription = this.ReasonCode;

            if ((this.DrawerEventType == "Drawer Event" || this.DrawerEventType == "Final Pick Up") && mopType == "Cash") {
                totalAmtCashCount += System.Convert.ToDecimal(this.ActualEventAmt);
            }

            return salesRecord;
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
        public string MopId {
            get {
                return this.mopIdField;
            }
            set {
                this.mopIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string MopDescription {
            get {
                return this.mopDescriptionField;
            }
            set {
                this.mopDescriptionField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerEventTimestamp {
            get {
                return this.drawerEventTimestampField;
            }
            set {
                this.drawerEventTimestampField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerEventType {
            get {
                return this.drawerEventTypeField;
            }
            set {
                this.drawerEventTypeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ActualEventAmt {
            get {
                return this.actualEventAmtField;
            }
            set {
                this.actualEventAmtField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ReasonCode {
            get {
                return this.reasonCodeField;
            }
            set {
                this.reasonCodeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransactionLink {
            get {
                return this.transactionLinkField;
            }
            set {
                this.transactionLinkField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PerformingOperatorId {
            get {
                return this.performingOperatorIdField;
            }
            set {
                this.performingOperatorIdField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PerformingOperator {
            get {
                return this.performingOperatorField;
            }
            set {
                this.performingOperatorField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string AdjustedEventAmt {
            get {
                return this.adjustedEventAmtField;
            }
            set {
                this.adjustedEventAmtField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransactionNumber {
            get {
                return this.transactionNumberField;
            }
            set {
                this.transactionNumberField = value;
            }
        }
    }
}
