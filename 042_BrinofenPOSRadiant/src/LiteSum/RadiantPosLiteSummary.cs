using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using RENVATEC.Utilities;

namespace Brinofen.POS.Radiant.LiteSum
{
	#region RadiantDocument...
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    public class NewDataSet {
        
        private RadiantDocument[] itemsField;
        
        /// <remarks/>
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
	#endregion

	#region Prop. Data
	/// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class RadiantDocumentItemDiscountMapping {

        private string businessDateField;

        private string operatorIdField;

        private string operatorLastNameField;

        private string operatorFirstNameField;

        private string shiftIdField;

        private string salesItemIdField;

        private string externalIdField;

        private string salesItemDescriptionField;

        private string discountIdField;

        private string discountDescriptionField;

        private string discountTypeField;

        private string itemUnitPriceAmtField;

        private string discountGrossQtyField;

        private string discountGrossAmtField;

        private string discountRefundQtyField;

        private string discountRefundAmtField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BusinessDate {
            get {
                return this.businessDateField;
            }
            set {
                this.businessDateField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorId {
            get {
                return this.operatorIdField;
            }
            set {
                this.operatorIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorLastName {
            get {
                return this.operatorLastNameField;
            }
            set {
                this.operatorLastNameField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorFirstName {
            get {
                return this.operatorFirstNameField;
            }
            set {
                this.operatorFirstNameField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftId {
            get {
                return this.shiftIdField;
            }
            set {
                this.shiftIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SalesItemId {
            get {
                return this.salesItemIdField;
            }
            set {
                this.salesItemIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ExternalId {
            get {
                return this.externalIdField;
            }
            set {
                this.externalIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SalesItemDescription {
            get {
                return this.salesItemDescriptionField;
            }
            set {
                this.salesItemDescriptionField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountId {
            get {
                return this.discountIdField;
            }
            set {
                this.discountIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountDescription {
            get {
                return this.discountDescriptionField;
            }
            set {
                this.discountDescriptionField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountType {
            get {
                return this.discountTypeField;
            }
            set {
                this.discountTypeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemUnitPriceAmt {
            get {
                return this.itemUnitPriceAmtField;
            }
            set {
                this.itemUnitPriceAmtField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountGrossQty {
            get {
                return this.discountGrossQtyField;
            }
            set {
                this.discountGrossQtyField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountGrossAmt {
            get {
                return this.discountGrossAmtField;
            }
            set {
                this.discountGrossAmtField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountRefundQty {
            get {
                return this.discountRefundQtyField;
            }
            set {
                this.discountRefundQtyField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountRefundAmt {
            get {
                return this.discountRefundAmtField;
            }
            set {
                this.discountRefundAmtField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class RadiantDocumentActiveOperator {

        private string operatorIdField;

        private string operatorLastNameField;

        private string operatorFirstNameField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorId {
            get {
                return this.operatorIdField;
            }
            set {
                this.operatorIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorLastName {
            get {
                return this.operatorLastNameField;
            }
            set {
                this.operatorLastNameField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorFirstName {
            get {
                return this.operatorFirstNameField;
            }
            set {
                this.operatorFirstNameField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class RadiantDocumentNonResettableTotals {

        private string businessDateField;

        private string terminalIdField;

        private string startNRTField;

        private string endNRTField;

        private string grossSaleAmtField;

        private string nonSalesItemAmtField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string BusinessDate {
            get {
                return this.businessDateField;
            }
            set {
                this.businessDateField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TerminalId {
            get {
                return this.terminalIdField;
            }
            set {
                this.terminalIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string StartNRT {
            get {
                return this.startNRTField;
            }
            set {
                this.startNRTField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string EndNRT {
            get {
                return this.endNRTField;
            }
            set {
                this.endNRTField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossSaleAmt {
            get {
                return this.grossSaleAmtField;
            }
            set {
                this.grossSaleAmtField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NonSalesItemAmt {
            get {
                return this.nonSalesItemAmtField;
            }
            set {
                this.nonSalesItemAmtField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class RadiantDocumentPromoItemsSold
    {
        private string businessDateField;

        private string operatorIdField;

        private string operatorLastNameField;

        private string operatorFirstNameField;

        private string shiftIdField;

        private string salesItemIdField;

        private string externalIdField;

        private string salesItemDescriptionField;

        private string salesItemTypeField;

        private string unitPriceAmtField;

        private string discountGrossQtyField;

        private string discountGrossAmtField;

        private string discountRefundQtyField;

        private string discountRefundAmtField;

        /// <remarks/>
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

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorId
        {
            get
            {
                return this.operatorIdField;
            }
            set
            {
                this.operatorIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorLastName
        {
            get
            {
                return this.operatorLastNameField;
            }
            set
            {
                this.operatorLastNameField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorFirstName
        {
            get
            {
                return this.operatorFirstNameField;
            }
            set
            {
                this.operatorFirstNameField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftId
        {
            get
            {
                return this.shiftIdField;
            }
            set
            {
                this.shiftIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SalesItemId
        {
            get
            {
                return this.salesItemIdField;
            }
            set
            {
                this.salesItemIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ExternalId
        {
            get
            {
                return this.externalIdField;
            }
            set
            {
                this.externalIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SalesItemDescription
        {
            get
            {
                return this.salesItemDescriptionField;
            }
            set
            {
                this.salesItemDescriptionField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SalesItemType
        {
            get
            {
                return this.salesItemTypeField;
            }
            set
            {
                this.salesItemTypeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string UnitPriceAmt
        {
            get
            {
                return this.unitPriceAmtField;
            }
            set
            {
                this.unitPriceAmtField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountGrossQty
        {
            get
            {
                return this.discountGrossQtyField;
            }
            set
            {
                this.discountGrossQtyField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountGrossAmt
        {
            get
            {
                return this.discountGrossAmtField;
            }
            set
            {
                this.discountGrossAmtField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountRefundQty
        {
            get
            {
                return this.discountRefundQtyField;
            }
            set
            {
                this.discountRefundQtyField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountRefundAmt
        {
            get
            {
                return this.discountRefundAmtField;
            }
            set
            {
                this.discountRefundAmtField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class RadiantDocumentDiscountByEmployeeShift
    {

        private string businessDateField;

        private string operatorIdField;

        private string operatorLastNameField;

        private string operatorFirstNameField;

        private string shiftIdField;

        private string discountIdField;

        private string discountDescriptionField;

        private string discountModeField;

        private string grossDiscountQtyField;

        private string grossDiscountAmtField;

        private string refundDiscountQtyField;

        private string refundDiscountAmtField;

        /// <remarks/>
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

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorId
        {
            get
            {
                return this.operatorIdField;
            }
            set
            {
                this.operatorIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorLastName
        {
            get
            {
                return this.operatorLastNameField;
            }
            set
            {
                this.operatorLastNameField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorFirstName
        {
            get
            {
                return this.operatorFirstNameField;
            }
            set
            {
                this.operatorFirstNameField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftId
        {
            get
            {
                return this.shiftIdField;
            }
            set
            {
                this.shiftIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountId
        {
            get
            {
                return this.discountIdField;
            }
            set
            {
                this.discountIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountDescription
        {
            get
            {
                return this.discountDescriptionField;
            }
            set
            {
                this.discountDescriptionField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DiscountMode
        {
            get
            {
                return this.discountModeField;
            }
            set
            {
                this.discountModeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossDiscountQty
        {
            get
            {
                return this.grossDiscountQtyField;
            }
            set
            {
                this.grossDiscountQtyField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossDiscountAmt
        {
            get
            {
                return this.grossDiscountAmtField;
            }
            set
            {
                this.grossDiscountAmtField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundDiscountQty
        {
            get
            {
                return this.refundDiscountQtyField;
            }
            set
            {
                this.refundDiscountQtyField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundDiscountAmt
        {
            get
            {
                return this.refundDiscountAmtField;
            }
            set
            {
                this.refundDiscountAmtField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class RadiantDocumentServiceChargeByEmployeeShift
    {

        private string businessDateField;

        private string operatorIdField;

        private string operatorLastNameField;

        private string operatorFirstNameField;

        private string shiftIdField;

        private string serviceChargeIdField;

        private string serviceChargeDescriptionField;

        private string serviceChargeModeField;

        private string grossServiceChargeQtyField;

        private string grossServiceChargeAmtField;

        private string refundServiceChargeQtyField;

        private string refundServiceChargeAmtField;

        /// <remarks/>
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

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorId
        {
            get
            {
                return this.operatorIdField;
            }
            set
            {
                this.operatorIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorLastName
        {
            get
            {
                return this.operatorLastNameField;
            }
            set
            {
                this.operatorLastNameField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string OperatorFirstName
        {
            get
            {
                return this.operatorFirstNameField;
            }
            set
            {
                this.operatorFirstNameField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ShiftId
        {
            get
            {
                return this.shiftIdField;
            }
            set
            {
                this.shiftIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ServiceChargeId
        {
            get
            {
                return this.serviceChargeIdField;
            }
            set
            {
                this.serviceChargeIdField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ServiceChargeDescription
        {
            get
            {
                return this.serviceChargeDescriptionField;
            }
            set
            {
                this.serviceChargeDescriptionField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ServiceChargeMode
        {
            get
            {
                return this.serviceChargeModeField;
            }
            set
            {
                this.serviceChargeModeField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossServiceChargeQty
        {
            get
            {
                return this.grossServiceChargeQtyField;
            }
            set
            {
                this.grossServiceChargeQtyField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GrossServiceChargeAmt
        {
            get
            {
                return this.grossServiceChargeAmtField;
            }
            set
            {
                this.grossServiceChargeAmtField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundServiceChargeQty
        {
            get
            {
                return this.refundServiceChargeQtyField;
            }
            set
            {
                this.refundServiceChargeQtyField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string RefundServiceChargeAmt
        {
            get
            {
                return this.refundServiceChargeAmtField;
            }
            set
            {
                this.refundServiceChargeAmtField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class RadiantDocumentTaxReportCategory
    {

        private string businessDateField;

        private string reportCategoryField;

        private string destinationField;

        private string netSalesField;

        private string netTaxField;

        /// <remarks/>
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

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ReportCategory
        {
            get
            {
                return this.reportCategoryField;
            }
            set
            {
                this.reportCategoryField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string Destination
        {
            get
            {
                return this.destinationField;
            }
            set
            {
                this.destinationField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetSales
        {
            get
            {
                return this.netSalesField;
            }
            set
            {
                this.netSalesField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NetTax
        {
            get
            {
                return this.netTaxField;
            }
            set
            {
                this.netTaxField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.33440")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class RadiantDocumentTaxExemptSales
    {

        private string businessDateField;

        private string reportCategoryField;

        private string customerTaxExemptField;

        private string itemTaxExemptField;

        private string taxableSalesField;

        /// <remarks/>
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

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ReportCategory
        {
            get
            {
                return this.reportCategoryField;
            }
            set
            {
                this.reportCategoryField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CustomerTaxExempt
        {
            get
            {
                return this.customerTaxExemptField;
            }
            set
            {
                this.customerTaxExemptField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string ItemTaxExempt
        {
            get
            {
                return this.itemTaxExemptField;
            }
            set
            {
                this.itemTaxExemptField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TaxableSales
        {
            get
            {
                return this.taxableSalesField;
            }
            set
            {
                this.taxableSalesField = value;
            }
        }
    }
	#endregion
}
