namespace Brinofen.POS.Radiant.LiteSum
{
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    public class RadiantDocumentOperStatsByEmployeeShift
    {

        private string businessDateField;

        private string operatorIdField;

        private string operatorLastNameField;

        private string operatorFirstNameField;

        private string socialSecurityNumberField;

        private string shiftIdField;

        private string drawerIdField;

        private string shiftOpenTimeField;

        private string shiftCloseTimeField;

        private string shiftSettledTimeField;

        private string shiftStatusField;

        private string grossTransQtyField;

        private string refundTransQtyField;

        private string refundPreviousTransQtyField;

        private string grossSVCOnlyTranQtyField;

        private string refundSVCOnlyTranQtyField;

        private string noSalesQtyField;

        private string itemGrossSoldAmtField;

        private string refundItemAmtField;

        private string refundPreviousItemAmtField;

        private string systemNetSoldAmtField;

        private string taxableTransQtyField;

        private string grossTaxAmtField;

        private string refundTaxAmtField;

        private string refundPreviousTaxAmtField;

        private string netTaxExemptTransQtyField;

        private string netTaxExemptSoldAmtField;

        private string nonTaxableSalesAmtField;

        private string grossCouponQtyField;

        private string grossCouponAmtField;

        private string refundPreviousCouponQtyField;

        private string refundPreviousCouponAmtField;

        private string refundCouponQtyField;

        private string refundCouponAmtField;

        private string grossDiscountQtyField;

        private string grossDiscountAmtField;

        private string refundDiscountQtyField;

        private string refundDiscountAmtField;

        private string refundPreviousDiscountQtyField;

        private string refundPreviousDiscountAmtField;

        private string grossAutodetectDiscountQtyField;

        private string grossAutodetectDiscountAmtField;

        private string refundAutodetectQtyField;

        private string refundAutodetectAmtField;

        private string refundPreviousAutodetectQtyField;

        private string refundPreviousAutodetectAmtField;

        private string refundPreviousGiftCardQtyField;

        private string refundPreviousGiftCardAmtField;

        private string pickupDiscountAmtField;

        private string pickupDiscountQtyField;

        private string cashBackQtyField;

        private string cashBackAmtField;

        private string grossServiceChargeAmtField;

        private string refundServiceChargeAmtField;

        private string refundPreviousServiceChargeAmtField;

        private string grossTaxFeeAmtField;

        private string refundTaxFeeAmtField;

        private string refundPreviousTaxFeeAmtField;

        private string mOPOverShortAmtField;

        private string itemCancelQtyField;

        private string itemCancelAmtField;

        private string transCancelQtyField;

        private string transCancelAmtField;

        private string itemCancelBeforeTotalQtyField;

        private string itemCancelBeforeTotalAmtField;

        private string itemCancelAfterTotalQtyField;

        private string itemCancelAfterTotalAmtField;

        private string itemCancelAfterTenderQtyField;

        private string itemCancelAfterTenderAmtField;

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

        private string offlineCreditPendingQtyField;

        private string offlineCreditPendingAmtField;

        private string offlineCreditApprovedQtyField;

        private string offlineCreditApprovedAmtField;

        private string offlineCreditDeclinedQtyField;

        private string offlineCreditDeclinedAmtField;

        private string offlineCreditApprovedPartialQtyField;

        private string offlineCreditApprovedPartialAmtField;

        private string offlineCreditDeclinedPartialQtyField;

        private string offlineCreditDeclinedPartialAmtField;

        private string cashRoundedTotal;

        private string cFATaxAmt;

        private string thirdPartyTaxAmt;

        public bool IsFaultTolerantShift() {
            return ((RadiantConfiguration.RadiantProcessFaultTolerantShifts) && (System.Convert.ToInt32(this.ShiftId) > 100));
        }
        public bool IsSettled() {
            return (this.ShiftStatus == RENVATEC.Utilities.EnumUtils<CashierStatusType>.GetClassName(CashierStatusType.Settled));
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BusinessDate {
            get {
                return this.businessDateField;
            }
            set {
                this.businessDateField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorId {
            get {
                return this.operatorIdField;
            }
            set {
                this.operatorIdField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorLastName {
            get {
                return this.operatorLastNameField;
            }
            set {
                this.operatorLastNameField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorFirstName {
            get {
                return this.operatorFirstNameField;
            }
            set {
                this.operatorFirstNameField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SocialSecurityNumber {
            get {
                return this.socialSecurityNumberField;
            }
            set {
                this.socialSecurityNumberField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftId {
            get {
                return this.shiftIdField;
            }
            set {
                this.shiftIdField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerId {
            get {
                return this.drawerIdField;
            }
            set {
                this.drawerIdField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftOpenTime {
            get {
                return this.shiftOpenTimeField;
            }
            set {
                this.shiftOpenTimeField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftCloseTime {
            get {
                return this.shiftCloseTimeField;
            }
            set {
                this.shiftCloseTimeField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftSettledTime {
            get {
                return this.shiftSettledTimeField;
            }
            set {
                this.shiftSettledTimeField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftStatus {
            get {
                return this.shiftStatusField;
            }
            set {
                this.shiftStatusField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossTransQty {
            get {
                return this.grossTransQtyField;
            }
            set {
                this.grossTransQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundTransQty {
            get {
                return this.refundTransQtyField;
            }
            set {
                this.refundTransQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousTransQty {
            get {
                return this.refundPreviousTransQtyField;
            }
            set {
                this.refundPreviousTransQtyField = value;
            }
        }
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossSVCOnlyTranQty {
            get {
                return this.grossSVCOnlyTranQtyField;
            }
            set {
                this.grossSVCOnlyTranQtyField = value;
            }
        }
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundSVCOnlyTranQty {
            get {
                return this.refundSVCOnlyTranQtyField;
            }
            set {
                this.refundSVCOnlyTranQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NoSalesQty {
            get {
                return this.noSalesQtyField;
            }
            set {
                this.noSalesQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemGrossSoldAmt {
            get {
                return this.itemGrossSoldAmtField;
            }
            set {
                this.itemGrossSoldAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundItemAmt {
            get {
                return this.refundItemAmtField;
            }
            set {
                this.refundItemAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousItemAmt {
            get {
                return this.refundPreviousItemAmtField;
            }
            set {
                this.refundPreviousItemAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SystemNetSoldAmt {
            get {
                return this.systemNetSoldAmtField;
            }
            set {
                this.systemNetSoldAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TaxableTransQty {
            get {
                return this.taxableTransQtyField;
            }
            set {
                this.taxableTransQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossTaxAmt {
            get {
                return this.grossTaxAmtField;
            }
            set {
                this.grossTaxAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundTaxAmt {
            get {
                return this.refundTaxAmtField;
            }
            set {
                this.refundTaxAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousTaxAmt {
            get {
                return this.refundPreviousTaxAmtField;
            }
            set {
                this.refundPreviousTaxAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetTaxExemptTransQty {
            get {
                return this.netTaxExemptTransQtyField;
            }
            set {
                this.netTaxExemptTransQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetTaxExemptSoldAmt {
            get {
                return this.netTaxExemptSoldAmtField;
            }
            set {
                this.netTaxExemptSoldAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NonTaxableSalesAmt {
            get {
                return this.nonTaxableSalesAmtField;
            }
            set {
                this.nonTaxableSalesAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossCouponQty {
            get {
                return this.grossCouponQtyField;
            }
            set {
                this.grossCouponQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossCouponAmt {
            get {
                return this.grossCouponAmtField;
            }
            set {
                this.grossCouponAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousCouponQty {
            get {
                return this.refundPreviousCouponQtyField;
            }
            set {
                this.refundPreviousCouponQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousCouponAmt {
            get {
                return this.refundPreviousCouponAmtField;
            }
            set {
                this.refundPreviousCouponAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundCouponQty {
            get {
                return this.refundCouponQtyField;
            }
            set {
                this.refundCouponQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundCouponAmt {
            get {
                return this.refundCouponAmtField;
            }
            set {
                this.refundCouponAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossDiscountQty {
            get {
                return this.grossDiscountQtyField;
            }
            set {
                this.grossDiscountQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossDiscountAmt {
            get {
                return this.grossDiscountAmtField;
            }
            set {
                this.grossDiscountAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundDiscountQty {
            get {
                return this.refundDiscountQtyField;
            }
            set {
                this.refundDiscountQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundDiscountAmt {
            get {
                return this.refundDiscountAmtField;
            }
            set {
                this.refundDiscountAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousDiscountQty {
            get {
                return this.refundPreviousDiscountQtyField;
            }
            set {
                this.refundPreviousDiscountQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousDiscountAmt {
            get {
                return this.refundPreviousDiscountAmtField;
            }
            set {
                this.refundPreviousDiscountAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossAutodetectDiscountQty {
            get {
                return this.grossAutodetectDiscountQtyField;
            }
            set {
                this.grossAutodetectDiscountQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossAutodetectDiscountAmt {
            get {
                return this.grossAutodetectDiscountAmtField;
            }
            set {
                this.grossAutodetectDiscountAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundAutodetectQty {
            get {
                return this.refundAutodetectQtyField;
            }
            set {
                this.refundAutodetectQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundAutodetectAmt {
            get {
                return this.refundAutodetectAmtField;
            }
            set {
                this.refundAutodetectAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousAutodetectQty {
            get {
                return this.refundPreviousAutodetectQtyField;
            }
            set {
                this.refundPreviousAutodetectQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousAutodetectAmt {
            get {
                return this.refundPreviousAutodetectAmtField;
            }
            set {
                this.refundPreviousAutodetectAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousGiftCardQty {
            get {
                return this.refundPreviousGiftCardQtyField;
            }
            set {
                this.refundPreviousGiftCardQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousGiftCardAmt {
            get {
                return this.refundPreviousGiftCardAmtField;
            }
            set {
                this.refundPreviousGiftCardAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PickupDiscountAmt {
            get {
                return this.pickupDiscountAmtField;
            }
            set {
                this.pickupDiscountAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PickupDiscountQty {
            get {
                return this.pickupDiscountQtyField;
            }
            set {
                this.pickupDiscountQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CashBackQty {
            get {
                return this.cashBackQtyField;
            }
            set {
                this.cashBackQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CashBackAmt {
            get {
                return this.cashBackAmtField;
            }
            set {
                this.cashBackAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossServiceChargeAmt {
            get {
                return this.grossServiceChargeAmtField;
            }
            set {
                this.grossServiceChargeAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundServiceChargeAmt {
            get {
                return this.refundServiceChargeAmtField;
            }
            set {
                this.refundServiceChargeAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousServiceChargeAmt {
            get {
                return this.refundPreviousServiceChargeAmtField;
            }
            set {
                this.refundPreviousServiceChargeAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossTaxFeeAmt {
            get {
                return this.grossTaxFeeAmtField;
            }
            set {
                this.grossTaxFeeAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundTaxFeeAmt {
            get {
                return this.refundTaxFeeAmtField;
            }
            set {
                this.refundTaxFeeAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundPreviousTaxFeeAmt {
            get {
                return this.refundPreviousTaxFeeAmtField;
            }
            set {
                this.refundPreviousTaxFeeAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string MOPOverShortAmt {
            get {
                return this.mOPOverShortAmtField;
            }
            set {
                this.mOPOverShortAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelQty {
            get {
                return this.itemCancelQtyField;
            }
            set {
                this.itemCancelQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelAmt {
            get {
                return this.itemCancelAmtField;
            }
            set {
                this.itemCancelAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransCancelQty {
            get {
                return this.transCancelQtyField;
            }
            set {
                this.transCancelQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TransCancelAmt {
            get {
                return this.transCancelAmtField;
            }
            set {
                this.transCancelAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelBeforeTotalQty {
            get {
                return this.itemCancelBeforeTotalQtyField;
            }
            set {
                this.itemCancelBeforeTotalQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelBeforeTotalAmt {
            get {
                return this.itemCancelBeforeTotalAmtField;
            }
            set {
                this.itemCancelBeforeTotalAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelAfterTotalQty {
            get {
                return this.itemCancelAfterTotalQtyField;
            }
            set {
                this.itemCancelAfterTotalQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelAfterTotalAmt {
            get {
                return this.itemCancelAfterTotalAmtField;
            }
            set {
                this.itemCancelAfterTotalAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelAfterTenderQty {
            get {
                return this.itemCancelAfterTenderQtyField;
            }
            set {
                this.itemCancelAfterTenderQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemCancelAfterTenderAmt {
            get {
                return this.itemCancelAfterTenderAmtField;
            }
            set {
                this.itemCancelAfterTenderAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerLoanQty {
            get {
                return this.drawerLoanQtyField;
            }
            set {
                this.drawerLoanQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerLoanAmt {
            get {
                return this.drawerLoanAmtField;
            }
            set {
                this.drawerLoanAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerPickupQty {
            get {
                return this.drawerPickupQtyField;
            }
            set {
                this.drawerPickupQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerPickupAmt {
            get {
                return this.drawerPickupAmtField;
            }
            set {
                this.drawerPickupAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PayinQty {
            get {
                return this.payinQtyField;
            }
            set {
                this.payinQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PayinAmt {
            get {
                return this.payinAmtField;
            }
            set {
                this.payinAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PayoutQty {
            get {
                return this.payoutQtyField;
            }
            set {
                this.payoutQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PayoutAmt {
            get {
                return this.payoutAmtField;
            }
            set {
                this.payoutAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CloseBalanceAmt {
            get {
                return this.closeBalanceAmtField;
            }
            set {
                this.closeBalanceAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OpenBalanceAmt {
            get {
                return this.openBalanceAmtField;
            }
            set {
                this.openBalanceAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string LocalAcctPaymentQty {
            get {
                return this.localAcctPaymentQtyField;
            }
            set {
                this.localAcctPaymentQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string LocalAcctPaymentAmt {
            get {
                return this.localAcctPaymentAmtField;
            }
            set {
                this.localAcctPaymentAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DrawerFinalPickupAmt {
            get {
                return this.drawerFinalPickupAmtField;
            }
            set {
                this.drawerFinalPickupAmtField = value;
            }
        }



        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OfflineCreditPendingQty {
            get {
                return this.offlineCreditPendingQtyField;
            }
            set {
                this.offlineCreditPendingQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OfflineCreditPendingAmt {
            get {
                return this.offlineCreditPendingAmtField;
            }
            set {
                this.offlineCreditPendingAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OfflineCreditApprovedQty {
            get {
                return this.offlineCreditApprovedQtyField;
            }
            set {
                this.offlineCreditApprovedQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OfflineCreditApprovedAmt {
            get {
                return this.offlineCreditApprovedAmtField;
            }
            set {
                this.offlineCreditApprovedAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OfflineCreditDeclinedQty {
            get {
                return this.offlineCreditDeclinedQtyField;
            }
            set {
                this.offlineCreditDeclinedQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OfflineCreditDeclinedAmt {
            get {
                return this.offlineCreditDeclinedAmtField;
            }
            set {
                this.offlineCreditDeclinedAmtField = value;
            }
        }


        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OfflineCreditApprovedPartialQty {
            get {
                return this.offlineCreditApprovedPartialQtyField;
            }
            set {
                this.offlineCreditApprovedPartialQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OfflineCreditApprovedPartialAmt {
            get {
                return this.offlineCreditApprovedPartialAmtField;
            }
            set {
                this.offlineCreditApprovedPartialAmtField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OfflineCreditDeclinedPartialQty {
            get {
                return this.offlineCreditDeclinedPartialQtyField;
            }
            set {
                this.offlineCreditDeclinedPartialQtyField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OfflineCreditDeclinedPartialAmt {
            get {
                return this.offlineCreditDeclinedPartialAmtField;
            }
            set {
                this.offlineCreditDeclinedPartialAmtField = value;
            }
        }


        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CashRoundedTotal {
            get {
                return this.cashRoundedTotal;
            }
            set {
                this.cashRoundedTotal = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CFATaxAmt {
            get {
                return this.cFATaxAmt;
            }
            set {
                this.cFATaxAmt = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ThirdPartyTaxAmt {
            get {
                return this.thirdPartyTaxAmt;
            }
            set {
                this.thirdPartyTaxAmt = value;
            }
        }
    }
}
