namespace Brinofen.POS.RPOS.SumToThirdParty {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class RadiantDocumentMoniesByMopEmployeeShift {
        
        private string businessDateField;
        
        private string operatorIdField;
        
        private string operatorLastNameField;
        
        private string operatorFirstNameField;
        
        private string shiftIdField;
        
        private string mopIdField;
        
        private string mopDescriptionField;
        
        private string mopTypeField;
        
        private string collectedAmtField;
        
        private string collectedQtyField;
        
        private string tipsCollectedAmtField;

        public Brinofen.BusinessObjects.LiveLink.SalesList GetMoniesByMopEmployeeShiftRecords(Brinofen.BusinessObjects.LiveLink.Sales headerRecord)
        {
            var salesList = new Brinofen.BusinessObjects.LiveLink.SalesList();

            var salesRecord = new Brinofen.BusinessObjects.LiveLink.Sales(headerRecord) {
                RecordType = RENVATEC.Utilities.EnumUtils<Brinofen.BusinessObjects.LiveLink.SalesRecordType>
                    .GetClassName(Brinofen.BusinessObjects.LiveLink.SalesRecordType.Operational),
                RecordSubType = "OPShift_" + RENVATEC.Utilities.EnumUtils<Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType>
                    .GetClassName(Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType.OperationalTenderMedia),
                PLUCodeID = System.Convert.ToInt32(MopId)
            };
            switch (MopType) {
                    case "Cash" : salesRecord.PLUCode = "OPShift_Cash"; break;
                    case "Check" : salesRecord.PLUCode = "OPShift_Check"; break;
                    case "Gift Certificate" : salesRecord.PLUCode = "OPShift_GiftCertificate"; break;
                    case "Offline Credit" : salesRecord.PLUCode = "OPShift_OfflineCredit"; break;
                    default :
                        if (MopType == "Credit" && MopDescription == "Credit") salesRecord.PLUCode = "OPShift_CreditCard";
                        else if(MopType == "Credit" && MopDescription == "QUAREBEX Card") salesRecord.PLUCode = "OPShift_GiftCard";
                        else if(MopType == "Credit" && MopDescription == "QUAREBEX Card") salesRecord.PLUCode = "OPShift_GiftCard";
                        else if(MopType == "Accounts Receivable") salesRecord.PLUCode = "OPShift_ToBeCollected";
                        else salesRecord.PLUCode = "OPShift_" + MopType + "_" + MopDescription;
                        break;
                }
            salesRecord.PollCount = System.Convert.ToDouble(CollectedQty);
            salesRecord.PollAmount = System.Convert.ToDecimal(CollectedAmt);
            salesList.AddNoneZero(salesRecord);

            if (System.Convert.ToDecimal(TipsCollectedAmt) != decimal.Zero) {
                var tipRecord = new Brinofen.BusinessObjects.LiveLink.Sales(salesRecord) { 
                    RecordSubType = "OPShift_" + RENVATEC.Utilities.EnumUtils<Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType>
                        .GetClassName(Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType.MediaTips),
                    PollCount = 1, 
                    PollAmount = System.Convert.ToDecimal(TipsCollectedAmt), 
                    PLUCode = salesRecord.PLUCode + "Tips"
                };
                salesList.Add(tipRecord);
            }
            return salesList;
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
        public string MopType {
            get {
                return this.mopTypeField;
            }
            set {
                this.mopTypeField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CollectedAmt {
            get {
                return this.collectedAmtField;
            }
            set {
                this.collectedAmtField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CollectedQty {
            get {
                return this.collectedQtyField;
            }
            set {
                this.collectedQtyField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TipsCollectedAmt {
            get {
                return this.tipsCollectedAmtField;
            }
            set {
                this.tipsCollectedAmtField = value;
            }
        }
    }
}
