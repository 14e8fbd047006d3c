namespace Brinofen.POS.RPOS.SumToEI {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class RadiantDocumentCreditBatchDetail {
        
        private string businessDateField;
        
        private string batchNumberField;
        
        private string batchBusinessDateField;
        
        private string batchLevelCodeField;
        
        private string batchSourceCodeField;
        
        private string grossTransQtyField;
        
        private string netSalesAmtField;
        
        private string grossSalesTransQtyField;
        
        private string grossSalesAmtField;
        
        private string grossTaxableTransQtyField;
        
        private string netTaxableSalesAmtField;
        
        private string grossFuelTransQtyField;
        
        private string netFuelSalesAmtField;
        
        private string grossOilTransQtyField;
        
        private string netOilSalesAmtField;
        
        private string grossGenMerchTransQtyField;
        
        private string netGenMerchSalesAmtField;
        
        private string refundTransQtyField;
        
        private string refundSalesAmtField;
        
        private string retrieveRefundTransQtyField;
        
        private string retrieveRefundSalesAmtField;
        
        private string grossDebitCardTransQtyField;
        
        private string netDebitCardSalesAmtField;
        
        private string grossCreditTransQtyField;
        
        private string netCreditSalesAmtField;
        
        private string grossCashBackTransQtyField;
        
        private string netCashBackAmtField;
        
        private string networkField;
        
        private string ePSTerminalField;
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BusinessDate {
            get {
                return this.businessDateField;
            }
            set {
                this.businessDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BatchNumber {
            get {
                return this.batchNumberField;
            }
            set {
                this.batchNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BatchBusinessDate {
            get {
                return this.batchBusinessDateField;
            }
            set {
                this.batchBusinessDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BatchLevelCode {
            get {
                return this.batchLevelCodeField;
            }
            set {
                this.batchLevelCodeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BatchSourceCode {
            get {
                return this.batchSourceCodeField;
            }
            set {
                this.batchSourceCodeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossTransQty {
            get {
                return this.grossTransQtyField;
            }
            set {
                this.grossTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetSalesAmt {
            get {
                return this.netSalesAmtField;
            }
            set {
                this.netSalesAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossSalesTransQty {
            get {
                return this.grossSalesTransQtyField;
            }
            set {
                this.grossSalesTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossSalesAmt {
            get {
                return this.grossSalesAmtField;
            }
            set {
                this.grossSalesAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossTaxableTransQty {
            get {
                return this.grossTaxableTransQtyField;
            }
            set {
                this.grossTaxableTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetTaxableSalesAmt {
            get {
                return this.netTaxableSalesAmtField;
            }
            set {
                this.netTaxableSalesAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossFuelTransQty {
            get {
                return this.grossFuelTransQtyField;
            }
            set {
                this.grossFuelTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetFuelSalesAmt {
            get {
                return this.netFuelSalesAmtField;
            }
            set {
                this.netFuelSalesAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossOilTransQty {
            get {
                return this.grossOilTransQtyField;
            }
            set {
                this.grossOilTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetOilSalesAmt {
            get {
                return this.netOilSalesAmtField;
            }
            set {
                this.netOilSalesAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossGenMerchTransQty {
            get {
                return this.grossGenMerchTransQtyField;
            }
            set {
                this.grossGenMerchTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetGenMerchSalesAmt {
            get {
                return this.netGenMerchSalesAmtField;
            }
            set {
                this.netGenMerchSalesAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundTransQty {
            get {
                return this.refundTransQtyField;
            }
            set {
                this.refundTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundSalesAmt {
            get {
                return this.refundSalesAmtField;
            }
            set {
                this.refundSalesAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RetrieveRefundTransQty {
            get {
                return this.retrieveRefundTransQtyField;
            }
            set {
                this.retrieveRefundTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RetrieveRefundSalesAmt {
            get {
                return this.retrieveRefundSalesAmtField;
            }
            set {
                this.retrieveRefundSalesAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossDebitCardTransQty {
            get {
                return this.grossDebitCardTransQtyField;
            }
            set {
                this.grossDebitCardTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetDebitCardSalesAmt {
            get {
                return this.netDebitCardSalesAmtField;
            }
            set {
                this.netDebitCardSalesAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossCreditTransQty {
            get {
                return this.grossCreditTransQtyField;
            }
            set {
                this.grossCreditTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetCreditSalesAmt {
            get {
                return this.netCreditSalesAmtField;
            }
            set {
                this.netCreditSalesAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossCashBackTransQty {
            get {
                return this.grossCashBackTransQtyField;
            }
            set {
                this.grossCashBackTransQtyField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetCashBackAmt {
            get {
                return this.netCashBackAmtField;
            }
            set {
                this.netCashBackAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Network {
            get {
                return this.networkField;
            }
            set {
                this.networkField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EPSTerminal {
            get {
                return this.ePSTerminalField;
            }
            set {
                this.ePSTerminalField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class RadiantDocumentCreditTransPayment {
        
        private string businessDateField;
        
        private string transactionIDField;
        
        private string transactionLineNumberField;
        
        private string employeeIDField;
        
        private string mopIDField;
        
        private string shiftIDField;
        
        private string transNetAmtField;
        
        private string taxAmtField;
        
        private string cardPaymentAmtField;
        
        private string tipNetAmtField;
        
        private string cardCategoryCodeField;
        
        private string cardTypeField;
        
        private string expDateMonthField;
        
        private string expDateYearField;
        
        private string approvalCodeField;
        
        private string captureStatusFlagField;
        
        private string creditEntryMethodCodeField;
        
        private string referenceNumberField;
        
        private string transTimestampField;
        
        private string batchNumberField;
        
        private string batchSequenceNumberField;
        
        private string checkNumberField;
        
        private string customerNameField;
        
        private string drawerIDField;
        
        private string epsilonTranNumberField;
        
        private string terminalIDField;
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BusinessDate {
            get {
                return this.businessDateField;
            }
            set {
                this.businessDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransactionID {
            get {
                return this.transactionIDField;
            }
            set {
                this.transactionIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransactionLineNumber {
            get {
                return this.transactionLineNumberField;
            }
            set {
                this.transactionLineNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EmployeeID {
            get {
                return this.employeeIDField;
            }
            set {
                this.employeeIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string MopID {
            get {
                return this.mopIDField;
            }
            set {
                this.mopIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftID {
            get {
                return this.shiftIDField;
            }
            set {
                this.shiftIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransNetAmt {
            get {
                return this.transNetAmtField;
            }
            set {
                this.transNetAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TaxAmt {
            get {
                return this.taxAmtField;
            }
            set {
                this.taxAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CardPaymentAmt {
            get {
                return this.cardPaymentAmtField;
            }
            set {
                this.cardPaymentAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TipNetAmt {
            get {
                return this.tipNetAmtField;
            }
            set {
                this.tipNetAmtField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CardCategoryCode {
            get {
                return this.cardCategoryCodeField;
            }
            set {
                this.cardCategoryCodeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CardType {
            get {
                return this.cardTypeField;
            }
            set {
                this.cardTypeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ExpDateMonth {
            get {
                return this.expDateMonthField;
            }
            set {
                this.expDateMonthField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ExpDateYear {
            get {
                return this.expDateYearField;
            }
            set {
                this.expDateYearField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ApprovalCode {
            get {
                return this.approvalCodeField;
            }
            set {
                this.approvalCodeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CaptureStatusFlag {
            get {
                return this.captureStatusFlagField;
            }
            set {
                this.captureStatusFlagField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CreditEntryMethodCode {
            get {
                return this.creditEntryMethodCodeField;
            }
            set {
                this.creditEntryMethodCodeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ReferenceNumber {
            get {
                return this.referenceNumberField;
            }
            set {
                this.referenceNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransTimestamp {
            get {
                return this.transTimestampField;
            }
            set {
                this.transTimestampField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BatchNumber {
            get {
                return this.batchNumberField;
            }
            set {
                this.batchNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BatchSequenceNumber {
            get {
                return this.batchSequenceNumberField;
            }
            set {
                this.batchSequenceNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CheckNumber {
            get {
                return this.checkNumberField;
            }
            set {
                this.checkNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CustomerName {
            get {
                return this.customerNameField;
            }
            set {
                this.customerNameField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerID {
            get {
                return this.drawerIDField;
            }
            set {
                this.drawerIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EpsilonTranNumber {
            get {
                return this.epsilonTranNumberField;
            }
            set {
                this.epsilonTranNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TerminalID {
            get {
                return this.terminalIDField;
            }
            set {
                this.terminalIDField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public partial class NewDataSet {
        
        private RadiantDocument[] itemsField;
        
        [System.Xml.Serialization.XmlElementAttribute("RadiantDocument")]
        public RadiantDocument[] Items {
            get {
                return this.itemsField;
            }
            set {
                this.itemsField = value;
            }
        }
    }
}
