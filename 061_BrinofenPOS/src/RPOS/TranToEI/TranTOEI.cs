namespace Brinofen.POS.RPOS.TranToEI {
    using System.Xml.Serialization;
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatchActiveStore_SalesTransactionTransactionDetail {
        private string eventIdField;
        private string sequenceNumberField;
        private string transactionDetailDateTimeField;
        private string detailCancelFlagField;
        private string saleTypeField;
        private string modeField;
        private LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroup[] transactionDetailGroupField;
        string CancelType {
            get {
                string _retVal = "Cancel Item";
                switch (short.Parse(DetailCancelFlag)) {
                    case 1:
                        _retVal = RENVATEC.Utilities.EnumUtils<Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType>.GetClassName(Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType.ItemVoid);
                        break;
                    case 2:
                        _retVal = RENVATEC.Utilities.EnumUtils<Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType>.GetClassName(Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType.OrderCancel);
                        break;
                    case 4:
                        _retVal = RENVATEC.Utilities.EnumUtils<Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType>.GetClassName(Brinofen.BusinessObjects.LiveLink.FinancialRecordSubType.POSVoid);
                        break;
                }
                return _retVal;
            }
        }
        public Brinofen.BusinessObjects.LiveLink.SalesList GetTransactionDetail(Brinofen.BusinessObjects.LiveLink.Sales header, int orderSign) {
            var retVal = new Brinofen.BusinessObjects.LiveLink.SalesList();
            
            if (TransactionDetailGroup != null) {
                foreach (LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroup detail in TransactionDetailGroup) {
                    if (detail.Item != null) {
                        //this is a sale
                        if (int.Parse(DetailCancelFlag) == 0) {
                            foreach (LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItem item in detail.Item) {
                                retVal.Add(item.GetDetail(header, int.Parse(SequenceNumber), orderSign));
                            }
                        }
                        else {
                            //it is a cancel
                            foreach (LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItem item in detail.Item) {
                                retVal.Add(item.GetCancelDetail(header, int.Parse(SequenceNumber), orderSign, CancelType));
                            }
                        }
                    }
                    if (detail.PromotionReward != null && int.Parse(DetailCancelFlag) == 0) {
                        foreach (LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupPromotionReward promotion in detail.PromotionReward) {
                            retVal.AddNoneZero(promotion.GetDetail(header, int.Parse(SequenceNumber), orderSign));
                        }
                    }
                    if (detail.Tax != null && int.Parse(DetailCancelFlag) == 0) {
                        foreach (LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTax tax in detail.Tax) {
                            retVal.AddNoneZero(tax.GetDetail(header, orderSign));
                        }
                    }
                    if (detail.Tender != null && int.Parse(DetailCancelFlag) == 0) {
                        foreach (LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTender tender in detail.Tender) {
                            retVal.AddNoneZero(tender.GetDetail(header, orderSign));
                        }
                    }
                }
            }
            return retVal;
        }
        public Brinofen.BusinessObjects.LiveLink.SalesList GetDrawerEventDetail(Brinofen.BusinessObjects.LiveLink.Sales header,
                                                                          string transactionType) {
            var retVal = new Brinofen.BusinessObjects.LiveLink.SalesList();
            
            if (TransactionDetailGroup != null) {
                foreach (LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroup detail in TransactionDetailGroup) {
                    if (detail.Tender != null && int.Parse(DetailCancelFlag) == 0) {
                        foreach (LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTender tender in detail.Tender) {
                            retVal.AddNoneZero(tender.GetDrawerEventDetail(header, transactionType));
                        }
                    }
                }
            }
            return retVal;
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EventId {
            get {
                return this.eventIdField;
            }
            set {
                this.eventIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SequenceNumber {
            get {
                return this.sequenceNumberField;
            }
            set {
                this.sequenceNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransactionDetailDateTime {
            get {
                return this.transactionDetailDateTimeField;
            }
            set {
                this.transactionDetailDateTimeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DetailCancelFlag {
            get {
                return this.detailCancelFlagField;
            }
            set {
                this.detailCancelFlagField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SaleType {
            get {
                return this.saleTypeField;
            }
            set {
                this.saleTypeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Mode {
            get {
                return this.modeField;
            }
            set {
                this.modeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("TransactionDetailGroup", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroup[] TransactionDetailGroup {
            get {
                return this.transactionDetailGroupField;
            }
            set {
                this.transactionDetailGroupField = value;
            }
        }
    }

    [System.Xml.Serialization.XmlRootAttribute(IsNullable=false)]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatch {
        private LHTranBatchActiveStore_SalesTransaction[] activeStore_SalesTransactionField;
        private string creationSourceField;
        private string creationTimestampField;
        private string nameField;

        [System.Xml.Serialization.XmlElementAttribute("ActiveStore_SalesTransaction_1.70.rad.06", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransaction[] ActiveStore_SalesTransaction {
            get {
                return this.activeStore_SalesTransactionField;
            }
            set {
                this.activeStore_SalesTransactionField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CreationSource {
            get {
                return this.creationSourceField;
            }
            set {
                this.creationSourceField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string CreationTimestamp {
            get {
                return this.creationTimestampField;
            }
            set {
                this.creationTimestampField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatchActiveStore_SalesTransactionTotal {
        private string totalTypeField;
        private string totalAmountField;

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TotalType {
            get {
                return this.totalTypeField;
            }
            set {
                this.totalTypeField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TotalAmount {
            get {
                return this.totalAmountField;
            }
            set {
                this.totalAmountField = value;
            }
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatchActiveStore_SalesTransactionCustomerInfo {
        private string customerLastNameField;
        private string customerAccountNumberField;

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CustomerLastName {
            get {
                return this.customerLastNameField;
            }
            set {
                this.customerLastNameField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CustomerAccountNumber {
            get {
                return this.customerAccountNumberField;
            }
            set {
                this.customerAccountNumberField = value;
            }
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroup {
        private string eventIdField;
        private LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupPromotionReward[] promotionRewardField;
        private LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTax[] taxField;
        private LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTender[] tenderField;
        private LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItem[] itemField;

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EventId {
            get {
                return this.eventIdField;
            }
            set {
                this.eventIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("PromotionReward", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupPromotionReward[] PromotionReward {
            get {
                return this.promotionRewardField;
            }
            set {
                this.promotionRewardField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Tax", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTax[] Tax {
            get {
                return this.taxField;
            }
            set {
                this.taxField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Tender", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTender[] Tender {
            get {
                return this.tenderField;
            }
            set {
                this.tenderField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Item", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItem[] Item {
            get {
                return this.itemField;
            }
            set {
                this.itemField = value;
            }
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupPromotionRewardPromotionRewardGroupDiscount {
        private string discountAmountField;

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountAmount {
            get {
                return this.discountAmountField;
            }
            set {
                this.discountAmountField = value;
            }
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTaxTaxDetailGroupSalesTaxSalesTaxRelieved {
        private string relievedTaxAmountField;
        private string relievedTaxableAmountField;

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RelievedTaxAmount {
            get {
                return this.relievedTaxAmountField;
            }
            set {
                this.relievedTaxAmountField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RelievedTaxableAmount {
            get {
                return this.relievedTaxableAmountField;
            }
            set {
                this.relievedTaxableAmountField = value;
            }
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTenderTenderDetailGroup {
        private string eventIdField;
        private LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTenderTenderDetailGroupCreditDebit[] creditDebitField;

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EventId {
            get {
                return this.eventIdField;
            }
            set {
                this.eventIdField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("CreditDebit", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTenderTenderDetailGroupCreditDebit[] CreditDebit {
            get {
                return this.creditDebitField;
            }
            set {
                this.creditDebitField = value;
            }
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupTenderTenderDetailGroupCreditDebit {
        private string cardTypeField;
        private string cardNumberField;
        private string expirationMonthField;
        private string expirationYearField;
        private string customerNameField;
        private string epsilonTranNumberField;
        private string batchNumberField;
        private string batchSequenceNumberField;
        private string referenceNumberField;
        private string approvalCodeField;
        private string odometerField;
        private string driverNumberField;
        private string vehicleNumberField;
        private string purchaseOrderNumberField;
        private string captureStatusFlagField;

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
        public string CardNumber {
            get {
                return this.cardNumberField;
            }
            set {
                this.cardNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ExpirationMonth {
            get {
                return this.expirationMonthField;
            }
            set {
                this.expirationMonthField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ExpirationYear {
            get {
                return this.expirationYearField;
            }
            set {
                this.expirationYearField = value;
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
        public string EpsilonTranNumber {
            get {
                return this.epsilonTranNumberField;
            }
            set {
                this.epsilonTranNumberField = value;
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
        public string ReferenceNumber {
            get {
                return this.referenceNumberField;
            }
            set {
                this.referenceNumberField = value;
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
        public string Odometer {
            get {
                return this.odometerField;
            }
            set {
                this.odometerField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DriverNumber {
            get {
                return this.driverNumberField;
            }
            set {
                this.driverNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string VehicleNumber {
            get {
                return this.vehicleNumberField;
            }
            set {
                this.vehicleNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PurchaseOrderNumber {
            get {
                return this.purchaseOrderNumberField;
            }
            set {
                this.purchaseOrderNumberField = value;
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
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItemPack {
        private string packSizeIdField;

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PackSizeId {
            get {
                return this.packSizeIdField;
            }
            set {
                this.packSizeIdField = value;
            }
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItemItemActionPrice {
        private string normalSalesPriceField;

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NormalSalesPrice {
            get {
                return this.normalSalesPriceField;
            }
            set {
                this.normalSalesPriceField = value;
            }
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatchActiveStore_SalesTransactionTransactionDetailTransactionDetailGroupItemItemLink {
        private string transactionDetailLineNumberField;

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransactionDetailLineNumber {
            get {
                return this.transactionDetailLineNumberField;
            }
            set {
                this.transactionDetailLineNumberField = value;
            }
        }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LHTranBatchActiveStore_SalesTransactionPreviousTransactionInfo {
        private string originalStoreIDField;
        private string originalWorkstationIDField;
        private string originalTransactionNumberField;
        private string originalBusinessDateField;
        private string originalTransactionIDField;
        private string reasonCodeField;

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OriginalStoreID {
            get {
                return this.originalStoreIDField;
            }
            set {
                this.originalStoreIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OriginalWorkstationID {
            get {
                return this.originalWorkstationIDField;
            }
            set {
                this.originalWorkstationIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OriginalTransactionNumber {
            get {
                return this.originalTransactionNumberField;
            }
            set {
                this.originalTransactionNumberField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OriginalBusinessDate {
            get {
                return this.originalBusinessDateField;
            }
            set {
                this.originalBusinessDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OriginalTransactionID {
            get {
                return this.originalTransactionIDField;
            }
            set {
                this.originalTransactionIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ReasonCode {
            get {
                return this.reasonCodeField;
            }
            set {
                this.reasonCodeField = value;
            }
        }
    }

    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class NewDataSet {
        private LHTranBatch[] itemsField;

        [System.Xml.Serialization.XmlElementAttribute("LHTranBatch")]
        public LHTranBatch[] Items {
            get {
                return this.itemsField;
            }
            set {
                this.itemsField = value;
            }
        }
    }
}
