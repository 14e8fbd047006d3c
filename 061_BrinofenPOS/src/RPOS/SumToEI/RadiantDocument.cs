namespace Brinofen.POS.RPOS.SumToEI
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace = "", IsNullable = false)]
    public class RadiantDocument
    {

        private RadiantDocumentDrawerEventByMopEmployeeShift[] drawerEventByMopEmployeeShiftField;

        private RadiantDocumentMoniesByMopEmployeeShift[] moniesByMopEmployeeShiftField;

        private RadiantDocumentTaxByEmployeeShift[] taxByEmployeeShiftField;

        private RadiantDocumentSalesByDestMin[] salesByDestMinField;

        private RadiantDocumentSalesByItemTran[] salesByItemTranField;

        private RadiantDocumentOperStatsByEmployeeShift[] operStatsByEmployeeShiftField;

        private RadiantDocumentAccountableByEmployeeShift[] accountableByEmployeeShiftField;

        private RadiantDocumentSalesByMopTran[] salesByMopTranField;

        private RadiantDocumentCreditBatch[] creditBatchField;

        private RadiantDocumentCreditBatchDetail[] creditBatchDetailField;

        private RadiantDocumentCreditTransPayment[] creditTransPaymentField;

        private string creationSourceField;

        private string creationTimestampField;

        private string nameField;

        private string versionField;

        [System.Xml.Serialization.XmlElementAttribute("DrawerEventByMopEmployeeShift", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RadiantDocumentDrawerEventByMopEmployeeShift[] DrawerEventByMopEmployeeShift
        {
            get
            {
                return this.drawerEventByMopEmployeeShiftField;
            }
            set
            {
                this.drawerEventByMopEmployeeShiftField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("MoniesByMopEmployeeShift", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RadiantDocumentMoniesByMopEmployeeShift[] MoniesByMopEmployeeShift
        {
            get
            {
                return this.moniesByMopEmployeeShiftField;
            }
            set
            {
                this.moniesByMopEmployeeShiftField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("TaxByEmployeeShift", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RadiantDocumentTaxByEmployeeShift[] TaxByEmployeeShift
        {
            get
            {
                return this.taxByEmployeeShiftField;
            }
            set
            {
                this.taxByEmployeeShiftField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("SalesByDestMin", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RadiantDocumentSalesByDestMin[] SalesByDestMin
        {
            get
            {
                return this.salesByDestMinField;
            }
            set
            {
                this.salesByDestMinField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("SalesByItemTran", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RadiantDocumentSalesByItemTran[] SalesByItemTran
        {
            get
            {
                return this.salesByItemTranField;
            }
            set
            {
                this.salesByItemTranField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("OperStatsByEmployeeShift", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RadiantDocumentOperStatsByEmployeeShift[] OperStatsByEmployeeShift
        {
            get
            {
                return this.operStatsByEmployeeShiftField;
            }
            set
            {
                this.operStatsByEmployeeShiftField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("AccountableByEmployeeShift", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RadiantDocumentAccountableByEmployeeShift[] AccountableByEmployeeShift
        {
            get
            {
                return this.accountableByEmployeeShiftField;
            }
            set
            {
                this.accountableByEmployeeShiftField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("SalesByMopTran", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RadiantDocumentSalesByMopTran[] SalesByMopTran
        {
            get
            {
                return this.salesByMopTranField;
            }
            set
            {
                this.salesByMopTranField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("CreditBatch", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RadiantDocumentCreditBatch[] CreditBatch
        {
            get
            {
                return this.creditBatchField;
            }
            set
            {
                this.creditBatchField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("CreditBatchDetail", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RadiantDocumentCreditBatchDetail[] CreditBatchDetail
        {
            get
            {
                return this.creditBatchDetailField;
            }
            set
            {
                this.creditBatchDetailField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("CreditTransPayment", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public RadiantDocumentCreditTransPayment[] CreditTransPayment
        {
            get
            {
                return this.creditTransPaymentField;
            }
            set
            {
                this.creditTransPaymentField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CreationSource
        {
            get
            {
                return this.creationSourceField;
            }
            set
            {
                this.creationSourceField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CreationTimestamp
        {
            get
            {
                return this.creationTimestampField;
            }
            set
            {
                this.creationTimestampField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Name
        {
            get
            {
                return this.nameField;
            }
            set
            {
                this.nameField = value;
            }
        }

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Version
        {
            get
            {
                return this.versionField;
            }
            set
            {
                this.versionField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class RadiantDocumentDrawerEventByMopEmployeeShift
    {

        private string businessDateField;

        private string employeeIDField;

        private string shiftIDField;

        private string mopIDField;

        private string drawerEventTimestampField;

        private string drawerEventTypeIDField;

        private string actualEventAmtField;

        private string foreignEventAmtField;

        private string reasonCodeIDField;

        private string transactionLinkField;

        private string performingEmployeeIDField;

        private string adjustedEventAmtField;

        private string transactionNumberField;

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BusinessDate
        {
            get
            {
                return this.businessDateField;
            }
            set
            {
                this.businessDateField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EmployeeID
        {
            get
            {
                return this.employeeIDField;
            }
            set
            {
                this.employeeIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftID
        {
            get
            {
                return this.shiftIDField;
            }
            set
            {
                this.shiftIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string MopID
        {
            get
            {
                return this.mopIDField;
            }
            set
            {
                this.mopIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerEventTimestamp
        {
            get
            {
                return this.drawerEventTimestampField;
            }
            set
            {
                this.drawerEventTimestampField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerEventTypeID
        {
            get
            {
                return this.drawerEventTypeIDField;
            }
            set
            {
                this.drawerEventTypeIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ActualEventAmt
        {
            get
            {
                return this.actualEventAmtField;
            }
            set
            {
                this.actualEventAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ForeignEventAmt
        {
            get
            {
                return this.foreignEventAmtField;
            }
            set
            {
                this.foreignEventAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ReasonCodeID
        {
            get
            {
                return this.reasonCodeIDField;
            }
            set
            {
                this.reasonCodeIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransactionLink
        {
            get
            {
                return this.transactionLinkField;
            }
            set
            {
                this.transactionLinkField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PerformingEmployeeID
        {
            get
            {
                return this.performingEmployeeIDField;
            }
            set
            {
                this.performingEmployeeIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string AdjustedEventAmt
        {
            get
            {
                return this.adjustedEventAmtField;
            }
            set
            {
                this.adjustedEventAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransactionNumber
        {
            get
            {
                return this.transactionNumberField;
            }
            set
            {
                this.transactionNumberField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class RadiantDocumentMoniesByMopEmployeeShift
    {

        private string businessDateField;

        private string employeeIDField;

        private string shiftIDField;

        private string mopIDField;

        private string collectedAmtField;

        private string collectedQtyField;

        private string tipsCollectedAmtField;

        private string foreignCollectedAmtField;

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BusinessDate
        {
            get
            {
                return this.businessDateField;
            }
            set
            {
                this.businessDateField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EmployeeID
        {
            get
            {
                return this.employeeIDField;
            }
            set
            {
                this.employeeIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftID
        {
            get
            {
                return this.shiftIDField;
            }
            set
            {
                this.shiftIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string MopID
        {
            get
            {
                return this.mopIDField;
            }
            set
            {
                this.mopIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CollectedAmt
        {
            get
            {
                return this.collectedAmtField;
            }
            set
            {
                this.collectedAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CollectedQty
        {
            get
            {
                return this.collectedQtyField;
            }
            set
            {
                this.collectedQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TipsCollectedAmt
        {
            get
            {
                return this.tipsCollectedAmtField;
            }
            set
            {
                this.tipsCollectedAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ForeignCollectedAmt
        {
            get
            {
                return this.foreignCollectedAmtField;
            }
            set
            {
                this.foreignCollectedAmtField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class RadiantDocumentTaxByEmployeeShift
    {

        private string businessDateField;

        private string employeeIDField;

        private string shiftIDField;

        private string taxIDField;

        private string netTaxAmtField;

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BusinessDate
        {
            get
            {
                return this.businessDateField;
            }
            set
            {
                this.businessDateField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EmployeeID
        {
            get
            {
                return this.employeeIDField;
            }
            set
            {
                this.employeeIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftID
        {
            get
            {
                return this.shiftIDField;
            }
            set
            {
                this.shiftIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TaxID
        {
            get
            {
                return this.taxIDField;
            }
            set
            {
                this.taxIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetTaxAmt
        {
            get
            {
                return this.netTaxAmtField;
            }
            set
            {
                this.netTaxAmtField = value;
            }
        }
    }
}
