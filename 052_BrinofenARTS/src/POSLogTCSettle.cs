namespace Brinofen.ARTS {
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.nrf-arts.org/IXRetail/namespace/")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class POSLogTCSettle {
        
        private string transactionCountField;
        
        private AmountCommonData totalNetSalesAmountField;
        
        private AmountCommonData totalNetReturnAmountField;
        
        private AmountCommonData totalTaxAmountField;
        
        private AmountCommonData totalGrossSalesExemptTaxAmountField;
        
        private AmountCommonData grossPositiveAmountField;
        
        private AmountCommonData grossNegativeAmountField;
        
        private POSLogTCTenderLedger[] tenderSummaryField;
        
        private POSLogTCSettleTotalMeasures totalMeasuresField;
        
        private POSLogTotals taxExemptField;
        
        private POSLogTCLoans loansField;
        
        private POSLogTCSettlePaidIn paidInField;
        
        private POSLogTCSettlePaidOut paidOutField;
        
        private POSLogTotals lineItemVoidsField;
        
        private POSLogTotals postTransactionVoidsField;
        
        private POSLogTotals transactionVoidsField;
        
        private POSLogTCTenderPickup tenderPickupField;
        
        private POSLogTCReturns returnsField;
        
        private POSLogTotals refundsField;
        
        private POSLogTotals employeeDiscountsField;
        
        private POSLogTotals miscellaneousDiscountsField;
        
        private POSLogTCStoreCoupon storeCouponsField;
        
        private POSLogTotals redeemedContainerDepositsField;
        
        private POSLogTotals containerDepositsField;
        
        private POSLogTotals markdownsField;
        
        private POSLogTCMiscellaneousFees miscellaneousFeesField;
        
        private POSLogTCPaymentsCollected paymentsCollectedField;
        
        private POSLogTCLayawayPayments layawayPaymentsField;
        
        private POSLogTCPettyCashDisbursements pettyCashDisbursementsField;
        
        private System.Xml.XmlElement[] anyField;
        
        [System.Xml.Serialization.XmlElementAttribute(DataType="integer")]
        public string TransactionCount {
            get {
                return this.transactionCountField;
            }
            set {
                this.transactionCountField = value;
            }
        }
        
        public AmountCommonData TotalNetSalesAmount {
            get {
                return this.totalNetSalesAmountField;
            }
            set {
                this.totalNetSalesAmountField = value;
            }
        }
        
        public AmountCommonData TotalNetReturnAmount {
            get {
                return this.totalNetReturnAmountField;
            }
            set {
                this.totalNetReturnAmountField = value;
            }
        }
        
        public AmountCommonData TotalTaxAmount {
            get {
                return this.totalTaxAmountField;
            }
            set {
                this.totalTaxAmountField = value;
            }
        }
        
        public AmountCommonData TotalGrossSalesExemptTaxAmount {
            get {
                return this.totalGrossSalesExemptTaxAmountField;
            }
            set {
                this.totalGrossSalesExemptTaxAmountField = value;
            }
        }
        
        public AmountCommonData GrossPositiveAmount {
            get {
                return this.grossPositiveAmountField;
            }
            set {
                this.grossPositiveAmountField = value;
            }
        }
        
        public AmountCommonData GrossNegativeAmount {
            get {
                return this.grossNegativeAmountField;
            }
            set {
                this.grossNegativeAmountField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("TenderSummary")]
        public POSLogTCTenderLedger[] TenderSummary {
            get {
                return this.tenderSummaryField;
            }
            set {
                this.tenderSummaryField = value;
            }
        }
        
        public POSLogTCSettleTotalMeasures TotalMeasures {
            get {
                return this.totalMeasuresField;
            }
            set {
                this.totalMeasuresField = value;
            }
        }
        
        public POSLogTotals TaxExempt {
            get {
                return this.taxExemptField;
            }
            set {
                this.taxExemptField = value;
            }
        }
        
        public POSLogTCLoans Loans {
            get {
                return this.loansField;
            }
            set {
                this.loansField = value;
            }
        }
        
        public POSLogTCSettlePaidIn PaidIn {
            get {
                return this.paidInField;
            }
            set {
                this.paidInField = value;
            }
        }
        
        public POSLogTCSettlePaidOut PaidOut {
            get {
                return this.paidOutField;
            }
            set {
                this.paidOutField = value;
            }
        }
        
        public POSLogTotals LineItemVoids {
            get {
                return this.lineItemVoidsField;
            }
            set {
                this.lineItemVoidsField = value;
            }
        }
        
        public POSLogTotals PostTransactionVoids {
            get {
                return this.postTransactionVoidsField;
            }
            set {
                this.postTransactionVoidsField = value;
            }
        }
        
        public POSLogTotals TransactionVoids {
            get {
                return this.transactionVoidsField;
            }
            set {
                this.transactionVoidsField = value;
            }
        }
        
        public POSLogTCTenderPickup TenderPickup {
            get {
                return this.tenderPickupField;
            }
            set {
                this.tenderPickupField = value;
            }
        }
        
        public POSLogTCReturns Returns {
            get {
                return this.returnsField;
            }
            set {
                this.returnsField = value;
            }
        }
        
        public POSLogTotals Refunds {
            get {
                return this.refundsField;
            }
            set {
                this.refundsField = value;
            }
        }
        
        public POSLogTotals EmployeeDiscounts {
            get {
                return this.employeeDiscountsField;
            }
            set {
                this.employeeDiscountsField = value;
            }
        }
        
        public POSLogTotals MiscellaneousDiscounts {
            get {
                return this.miscellaneousDiscountsField;
            }
            set {
                this.miscellaneousDiscountsField = value;
            }
        }
        
        public POSLogTCStoreCoupon StoreCoupons {
            get {
                return this.storeCouponsField;
            }
            set {
                this.storeCouponsField = value;
            }
        }
        
        public POSLogTotals RedeemedContainerDeposits {
            get {
                return this.redeemedContainerDepositsField;
            }
            set {
                this.redeemedContainerDepositsField = value;
            }
        }
        
        public POSLogTotals ContainerDeposits {
            get {
                return this.containerDepositsField;
            }
            set {
                this.containerDepositsField = value;
            }
        }
        
        public POSLogTotals Markdowns {
            get {
                return this.markdownsField;
            }
            set {
                this.markdownsField = value;
            }
        }
        
        public POSLogTCMiscellaneousFees MiscellaneousFees {
            get {
                return this.miscellaneousFeesField;
            }
            set {
                this.miscellaneousFeesField = value;
            }
        }
        
        public POSLogTCPaymentsCollected PaymentsCollected {
            get {
                return this.paymentsCollectedField;
            }
            set {
                this.paymentsCollectedField = value;
            }
        }
        
        public POSLogTCLayawayPayments LayawayPayments {
            get {
                return this.layawayPaymentsField;
            }
            set {
                this.layawayPaymentsField = value;
            }
        }
        
        public POSLogTCPettyCashDisbursements PettyCashDisbursements {
            get {
                return this.pettyCashDisbursementsField;
            }
            set {
                this.pettyCashDisbursementsField = value;
            }
        }
        
        [System.Xml.Serialization.XmlAnyElementAttribute()]
        public System.Xml.XmlElement[] Any {
            get {
                return this.anyField;
            }
            set {
                this.anyField = value;
            }
        }
    }
}
