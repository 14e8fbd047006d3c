namespace Brinofen.POS.RPOS.SumToEI
{
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class RadiantDocumentOperStatsByEmployeeShift {
        private string businessDateField;

        private string employeeIDField;

        private string shiftIDField;

        private string drawerIDField;

        private string netTransQtyField;

        private string systemNetSoldAmtField;

        private string itemGrossSoldAmtField;

        private string noSalesQtyField;

        private string taxableTransQtyField;

        private string netTaxAmtField;

        private string netTaxExemptTransQtyField;

        private string netTaxExemptSoldAmtField;

        private string shiftOpenTimeField;

        private string shiftCloseTimeField;

        private string refundTransQtyField;

        private string refundAmtField;

        private string itemCancelQtyField;

        private string itemCancelAmtField;

        private string transCancelQtyField;

        private string transCancelAmtField;

        private string netCompQtyField;

        private string netCompAmtField;

        private string netCouponQtyField;

        private string netCouponAmtField;

        private string netDiscountQtyField;

        private string netDiscountAmtField;

        private string netAutodetectDiscountQtyField;

        private string netAutodetectDiscountAmtField;

        private string tipsDeclaredAmtField;

        private string cashBackQtyField;

        private string cashBackAmtField;

        private string mOPOverShortAmtField;

        private string refundItemGrossAmtField;

        private string refundDiscountQtyField;

        private string refundDiscountAmtField;

        private string refundTaxAmtField;

        private string refundAutodetectQtyField;

        private string refundAutodetectAmtField;

        private string refundCouponQtyField;

        private string refundCouponAmtField;

        private string itemCancelBeforeTotalQtyField;

        private string itemCancelBeforeTotalAmtField;

        private string itemCancelAfterTotalQtyField;

        private string itemCancelAfterTotalAmtField;

        private string itemCancelAfterTenderQtyField;

        private string itemCancelAfterTenderAmtField;

        private string netGratuityQtyField;

        private string netGratuityAmtField;

        private string netServiceChargeQtyField;

        private string netServiceChargeAmtField;

        private string refundGratuityQtyField;

        private string refundGratuityAmtField;

        private string refundServiceChargeQtyField;

        private string refundServiceChargeAmtField;

        private string nonTaxableSalesAmtField;

        private string netDonationQtyField;

        private string netDonationAmtField;

        private string refundDonationQtyField;

        private string refundDonationAmtField;

        private string shiftStatusCodeField;

        private string drawerLoanQtyField;

        private string drawerLoanAmtField;

        private string drawerPickupQtyField;

        private string drawerPickupAmtField;

        private string payinQtyField;

        private string payinAmtField;

        private string payoutQtyField;

        private string payoutAmtField;

        private string closeBalanceAmtField;

        private string openBalanceAmtField;

        private string localAcctPaymentQtyField;

        private string localAcctPaymentAmtField;

        private string drawerFinalPickupAmtField;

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
        public string EmployeeID {
            get {
                return this.employeeIDField;
            }
            set {
                this.employeeIDField = value;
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
        public string DrawerID {
            get {
                return this.drawerIDField;
            }
            set {
                this.drawerIDField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetTransQty {
            get {
                return this.netTransQtyField;
            }
            set {
                this.netTransQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SystemNetSoldAmt {
            get {
                return this.systemNetSoldAmtField;
            }
            set {
                this.systemNetSoldAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemGrossSoldAmt {
            get {
                return this.itemGrossSoldAmtField;
            }
            set {
                this.itemGrossSoldAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NoSalesQty {
            get {
                return this.noSalesQtyField;
            }
            set {
                this.noSalesQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TaxableTransQty {
            get {
                return this.taxableTransQtyField;
            }
            set {
                this.taxableTransQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetTaxAmt {
            get {
                return this.netTaxAmtField;
            }
            set {
                this.netTaxAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetTaxExemptTransQty {
            get {
                return this.netTaxExemptTransQtyField;
            }
            set {
                this.netTaxExemptTransQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetTaxExemptSoldAmt {
            get {
                return this.netTaxExemptSoldAmtField;
            }
            set {
                this.netTaxExemptSoldAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftOpenTime {
            get {
                return this.shiftOpenTimeField;
            }
            set {
                this.shiftOpenTimeField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftCloseTime {
            get {
                return this.shiftCloseTimeField;
            }
            set {
                this.shiftCloseTimeField = value;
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
        public string RefundAmt {
            get {
                return this.refundAmtField;
            }
            set {
                this.refundAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelQty {
            get {
                return this.itemCancelQtyField;
            }
            set {
                this.itemCancelQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelAmt {
            get {
                return this.itemCancelAmtField;
            }
            set {
                this.itemCancelAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransCancelQty {
            get {
                return this.transCancelQtyField;
            }
            set {
                this.transCancelQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransCancelAmt {
            get {
                return this.transCancelAmtField;
            }
            set {
                this.transCancelAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetCompQty {
            get {
                return this.netCompQtyField;
            }
            set {
                this.netCompQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetCompAmt {
            get {
                return this.netCompAmtField;
            }
            set {
                this.netCompAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetCouponQty {
            get {
                return this.netCouponQtyField;
            }
            set {
                this.netCouponQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetCouponAmt {
            get {
                return this.netCouponAmtField;
            }
            set {
                this.netCouponAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetDiscountQty {
            get {
                return this.netDiscountQtyField;
            }
            set {
                this.netDiscountQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetDiscountAmt {
            get {
                return this.netDiscountAmtField;
            }
            set {
                this.netDiscountAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetAutodetectDiscountQty {
            get {
                return this.netAutodetectDiscountQtyField;
            }
            set {
                this.netAutodetectDiscountQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetAutodetectDiscountAmt {
            get {
                return this.netAutodetectDiscountAmtField;
            }
            set {
                this.netAutodetectDiscountAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TipsDeclaredAmt {
            get {
                return this.tipsDeclaredAmtField;
            }
            set {
                this.tipsDeclaredAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CashBackQty {
            get {
                return this.cashBackQtyField;
            }
            set {
                this.cashBackQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CashBackAmt {
            get {
                return this.cashBackAmtField;
            }
            set {
                this.cashBackAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string MOPOverShortAmt {
            get {
                return this.mOPOverShortAmtField;
            }
            set {
                this.mOPOverShortAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundItemGrossAmt {
            get {
                return this.refundItemGrossAmtField;
            }
            set {
                this.refundItemGrossAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundDiscountQty {
            get {
                return this.refundDiscountQtyField;
            }
            set {
                this.refundDiscountQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundDiscountAmt {
            get {
                return this.refundDiscountAmtField;
            }
            set {
                this.refundDiscountAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundTaxAmt {
            get {
                return this.refundTaxAmtField;
            }
            set {
                this.refundTaxAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundAutodetectQty {
            get {
                return this.refundAutodetectQtyField;
            }
            set {
                this.refundAutodetectQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundAutodetectAmt {
            get {
                return this.refundAutodetectAmtField;
            }
            set {
                this.refundAutodetectAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundCouponQty {
            get {
                return this.refundCouponQtyField;
            }
            set {
                this.refundCouponQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundCouponAmt {
            get {
                return this.refundCouponAmtField;
            }
            set {
                this.refundCouponAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelBeforeTotalQty {
            get {
                return this.itemCancelBeforeTotalQtyField;
            }
            set {
                this.itemCancelBeforeTotalQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelBeforeTotalAmt {
            get {
                return this.itemCancelBeforeTotalAmtField;
            }
            set {
                this.itemCancelBeforeTotalAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelAfterTotalQty {
            get {
                return this.itemCancelAfterTotalQtyField;
            }
            set {
                this.itemCancelAfterTotalQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelAfterTotalAmt {
            get {
                return this.itemCancelAfterTotalAmtField;
            }
            set {
                this.itemCancelAfterTotalAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelAfterTenderQty {
            get {
                return this.itemCancelAfterTenderQtyField;
            }
            set {
                this.itemCancelAfterTenderQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelAfterTenderAmt {
            get {
                return this.itemCancelAfterTenderAmtField;
            }
            set {
                this.itemCancelAfterTenderAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetGratuityQty {
            get {
                return this.netGratuityQtyField;
            }
            set {
                this.netGratuityQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetGratuityAmt {
            get {
                return this.netGratuityAmtField;
            }
            set {
                this.netGratuityAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetServiceChargeQty {
            get {
                return this.netServiceChargeQtyField;
            }
            set {
                this.netServiceChargeQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetServiceChargeAmt {
            get {
                return this.netServiceChargeAmtField;
            }
            set {
                this.netServiceChargeAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundGratuityQty {
            get {
                return this.refundGratuityQtyField;
            }
            set {
                this.refundGratuityQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundGratuityAmt {
            get {
                return this.refundGratuityAmtField;
            }
            set {
                this.refundGratuityAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundServiceChargeQty {
            get {
                return this.refundServiceChargeQtyField;
            }
            set {
                this.refundServiceChargeQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundServiceChargeAmt {
            get {
                return this.refundServiceChargeAmtField;
            }
            set {
                this.refundServiceChargeAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NonTaxableSalesAmt {
            get {
                return this.nonTaxableSalesAmtField;
            }
            set {
                this.nonTaxableSalesAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetDonationQty {
            get {
                return this.netDonationQtyField;
            }
            set {
                this.netDonationQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetDonationAmt {
            get {
                return this.netDonationAmtField;
            }
            set {
                this.netDonationAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundDonationQty {
            get {
                return this.refundDonationQtyField;
            }
            set {
                this.refundDonationQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundDonationAmt {
            get {
                return this.refundDonationAmtField;
            }
            set {
                this.refundDonationAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftStatusCode {
            get {
                return this.shiftStatusCodeField;
            }
            set {
                this.shiftStatusCodeField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerLoanQty {
            get {
                return this.drawerLoanQtyField;
            }
            set {
                this.drawerLoanQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerLoanAmt {
            get {
                return this.drawerLoanAmtField;
            }
            set {
                this.drawerLoanAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerPickupQty {
            get {
                return this.drawerPickupQtyField;
            }
            set {
                this.drawerPickupQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerPickupAmt {
            get {
                return this.drawerPickupAmtField;
            }
            set {
                this.drawerPickupAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PayinQty {
            get {
                return this.payinQtyField;
            }
            set {
                this.payinQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PayinAmt {
            get {
                return this.payinAmtField;
            }
            set {
                this.payinAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PayoutQty {
            get {
                return this.payoutQtyField;
            }
            set {
                this.payoutQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PayoutAmt {
            get {
                return this.payoutAmtField;
            }
            set {
                this.payoutAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CloseBalanceAmt {
            get {
                return this.closeBalanceAmtField;
            }
            set {
                this.closeBalanceAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OpenBalanceAmt {
            get {
                return this.openBalanceAmtField;
            }
            set {
                this.openBalanceAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string LocalAcctPaymentQty {
            get {
                return this.localAcctPaymentQtyField;
            }
            set {
                this.localAcctPaymentQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string LocalAcctPaymentAmt {
            get {
                return this.localAcctPaymentAmtField;
            }
            set {
                this.localAcctPaymentAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerFinalPickupAmt {
            get {
                return this.drawerFinalPickupAmtField;
            }
            set {
                this.drawerFinalPickupAmtField = value;
            }
        }
    }
}
