namespace Brinofen.Common.POSixml {
    using System.Xml.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class SalesStoreDataDateTransactCheckPayment {
        
        private short sERVER_CHKField;
        
        private bool sERVER_CHKFieldSpecified;
        
        private short sTATION_NOField;
        
        private bool sTATION_NOFieldSpecified;
        
        private short sERVER_NOField;
        
        private bool sERVER_NOFieldSpecified;
        
        private short cASHIERField;
        
        private bool cASHIERFieldSpecified;
        
        private short tERM_NOField;
        
        private bool tERM_NOFieldSpecified;
        
        private short dRAWER_NOField;
        
        private bool dRAWER_NOFieldSpecified;
        
        private short tIME_PAIDField;
        
        private bool tIME_PAIDFieldSpecified;
        
        private string timePaidDateField;
        
        private string sERVER_NAME_LASTField;
        
        private string sERVER_NAME_FIRSTField;
        
        private string cASHIER_NAME_LASTField;
        
        private string cASHIER_NAME_FIRSTField;
        
        private SalesStoreDataDateTransactCheckPaymentPayitem[] payitemField;
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short SERVER_CHK {
            get {
                return this.sERVER_CHKField;
            }
            set {
                this.sERVER_CHKField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SERVER_CHKSpecified {
            get {
                return this.sERVER_CHKFieldSpecified;
            }
            set {
                this.sERVER_CHKFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short STATION_NO {
            get {
                return this.sTATION_NOField;
            }
            set {
                this.sTATION_NOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool STATION_NOSpecified {
            get {
                return this.sTATION_NOFieldSpecified;
            }
            set {
                this.sTATION_NOFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short SERVER_NO {
            get {
                return this.sERVER_NOField;
            }
            set {
                this.sERVER_NOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SERVER_NOSpecified {
            get {
                return this.sERVER_NOFieldSpecified;
            }
            set {
                this.sERVER_NOFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short CASHIER {
            get {
                return this.cASHIERField;
            }
            set {
                this.cASHIERField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CASHIERSpecified {
            get {
                return this.cASHIERFieldSpecified;
            }
            set {
                this.cASHIERFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TERM_NO {
            get {
                return this.tERM_NOField;
            }
            set {
                this.tERM_NOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TERM_NOSpecified {
            get {
                return this.tERM_NOFieldSpecified;
            }
            set {
                this.tERM_NOFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short DRAWER_NO {
            get {
                return this.dRAWER_NOField;
            }
            set {
                this.dRAWER_NOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DRAWER_NOSpecified {
            get {
                return this.dRAWER_NOFieldSpecified;
            }
            set {
                this.dRAWER_NOFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TIME_PAID {
            get {
                return this.tIME_PAIDField;
            }
            set {
                this.tIME_PAIDField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TIME_PAIDSpecified {
            get {
                return this.tIME_PAIDFieldSpecified;
            }
            set {
                this.tIME_PAIDFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TimePaidDate {
            get {
                return this.timePaidDateField;
            }
            set {
                this.timePaidDateField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SERVER_NAME_LAST {
            get {
                return this.sERVER_NAME_LASTField;
            }
            set {
                this.sERVER_NAME_LASTField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SERVER_NAME_FIRST {
            get {
                return this.sERVER_NAME_FIRSTField;
            }
            set {
                this.sERVER_NAME_FIRSTField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CASHIER_NAME_LAST {
            get {
                return this.cASHIER_NAME_LASTField;
            }
            set {
                this.cASHIER_NAME_LASTField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CASHIER_NAME_FIRST {
            get {
                return this.cASHIER_NAME_FIRSTField;
            }
            set {
                this.cASHIER_NAME_FIRSTField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Payitem", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransactCheckPaymentPayitem[] Payitem {
            get {
                return this.payitemField;
            }
            set {
                this.payitemField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class SalesStoreDataDateTransactCheckPaymentPayitem {
        
        private short pAY_ITM_NOField;
        
        private bool pAY_ITM_NOFieldSpecified;
        
        private short pAY_TYPEField;
        
        private bool pAY_TYPEFieldSpecified;
        
        private double mGR_TRN_NOField;
        
        private bool mGR_TRN_NOFieldSpecified;
        
        private double aMOUNTField;
        
        private bool aMOUNTFieldSpecified;
        
        private double tIPField;
        
        private bool tIPFieldSpecified;
        
        private double cASH_PDOUTField;
        
        private bool cASH_PDOUTFieldSpecified;
        
        private double iSSUEField;
        
        private bool iSSUEFieldSpecified;
        
        private string pAY_TYPE_CODEField;
        
        private string pAY_TYPE_NAMEField;
        
        private SalesStoreDataDateTransactCheckPaymentPayitemPaymemo[] paymemoField;
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short PAY_ITM_NO {
            get {
                return this.pAY_ITM_NOField;
            }
            set {
                this.pAY_ITM_NOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PAY_ITM_NOSpecified {
            get {
                return this.pAY_ITM_NOFieldSpecified;
            }
            set {
                this.pAY_ITM_NOFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short PAY_TYPE {
            get {
                return this.pAY_TYPEField;
            }
            set {
                this.pAY_TYPEField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PAY_TYPESpecified {
            get {
                return this.pAY_TYPEFieldSpecified;
            }
            set {
                this.pAY_TYPEFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double MGR_TRN_NO {
            get {
                return this.mGR_TRN_NOField;
            }
            set {
                this.mGR_TRN_NOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MGR_TRN_NOSpecified {
            get {
                return this.mGR_TRN_NOFieldSpecified;
            }
            set {
                this.mGR_TRN_NOFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double AMOUNT {
            get {
                return this.aMOUNTField;
            }
            set {
                this.aMOUNTField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AMOUNTSpecified {
            get {
                return this.aMOUNTFieldSpecified;
            }
            set {
                this.aMOUNTFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TIP {
            get {
                return this.tIPField;
            }
            set {
                this.tIPField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TIPSpecified {
            get {
                return this.tIPFieldSpecified;
            }
            set {
                this.tIPFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double CASH_PDOUT {
            get {
                return this.cASH_PDOUTField;
            }
            set {
                this.cASH_PDOUTField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CASH_PDOUTSpecified {
            get {
                return this.cASH_PDOUTFieldSpecified;
            }
            set {
                this.cASH_PDOUTFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double ISSUE {
            get {
                return this.iSSUEField;
            }
            set {
                this.iSSUEField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ISSUESpecified {
            get {
                return this.iSSUEFieldSpecified;
            }
            set {
                this.iSSUEFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PAY_TYPE_CODE {
            get {
                return this.pAY_TYPE_CODEField;
            }
            set {
                this.pAY_TYPE_CODEField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PAY_TYPE_NAME {
            get {
                return this.pAY_TYPE_NAMEField;
            }
            set {
                this.pAY_TYPE_NAMEField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("Paymemo", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransactCheckPaymentPayitemPaymemo[] Paymemo {
            get {
                return this.paymemoField;
            }
            set {
                this.paymemoField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class SalesStoreDataDateTransactCheckPaymentPayitemPaymemo {
        
        private string mEMO_TYPEField;
        
        private string mEMOField;
        
        private string cARDHOLDERField;
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string MEMO_TYPE {
            get {
                return this.mEMO_TYPEField;
            }
            set {
                this.mEMO_TYPEField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string MEMO {
            get {
                return this.mEMOField;
            }
            set {
                this.mEMOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CARDHOLDER {
            get {
                return this.cARDHOLDERField;
            }
            set {
                this.cARDHOLDERField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class SalesStoreDataDateTransactCheckTaxes {
        
        private short tAXCODEField;
        
        private bool tAXCODEFieldSpecified;
        
        private short tAX_NOField;
        
        private bool tAX_NOFieldSpecified;
        
        private double tOTAL_TAXField;
        
        private bool tOTAL_TAXFieldSpecified;
        
        private double pRINT_TAXField;
        
        private bool pRINT_TAXFieldSpecified;
        
        private double sUBT_TAXField;
        
        private bool sUBT_TAXFieldSpecified;
        
        private string tAX_CODEField;
        
        private string tAX_NAMEField;
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TAXCODE {
            get {
                return this.tAXCODEField;
            }
            set {
                this.tAXCODEField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAXCODESpecified {
            get {
                return this.tAXCODEFieldSpecified;
            }
            set {
                this.tAXCODEFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TAX_NO {
            get {
                return this.tAX_NOField;
            }
            set {
                this.tAX_NOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX_NOSpecified {
            get {
                return this.tAX_NOFieldSpecified;
            }
            set {
                this.tAX_NOFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TOTAL_TAX {
            get {
                return this.tOTAL_TAXField;
            }
            set {
                this.tOTAL_TAXField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TOTAL_TAXSpecified {
            get {
                return this.tOTAL_TAXFieldSpecified;
            }
            set {
                this.tOTAL_TAXFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double PRINT_TAX {
            get {
                return this.pRINT_TAXField;
            }
            set {
                this.pRINT_TAXField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PRINT_TAXSpecified {
            get {
                return this.pRINT_TAXFieldSpecified;
            }
            set {
                this.pRINT_TAXFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double SUBT_TAX {
            get {
                return this.sUBT_TAXField;
            }
            set {
                this.sUBT_TAXField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SUBT_TAXSpecified {
            get {
                return this.sUBT_TAXFieldSpecified;
            }
            set {
                this.sUBT_TAXFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TAX_CODE {
            get {
                return this.tAX_CODEField;
            }
            set {
                this.tAX_CODEField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string TAX_NAME {
            get {
                return this.tAX_NAMEField;
            }
            set {
                this.tAX_NAMEField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class SalesStoreDataDateTransactMgr_tran {
        
        private double tYPEField;
        
        private bool tYPEFieldSpecified;
        
        private double mGR_TRN_NOField;
        
        private bool mGR_TRN_NOFieldSpecified;
        
        private short uSERField;
        
        private bool uSERFieldSpecified;
        
        private double tABLE_NOField;
        
        private bool tABLE_NOFieldSpecified;
        
        private double cHECKField;
        
        private bool cHECKFieldSpecified;
        
        private double aMOUNT_1Field;
        
        private bool aMOUNT_1FieldSpecified;
        
        private double aMOUNT_2Field;
        
        private bool aMOUNT_2FieldSpecified;
        
        private double mISC_1Field;
        
        private bool mISC_1FieldSpecified;
        
        private double mISC_2Field;
        
        private bool mISC_2FieldSpecified;
        
        private double cODE_1Field;
        
        private bool cODE_1FieldSpecified;
        
        private double cODE_2Field;
        
        private bool cODE_2FieldSpecified;
        
        private short tIMEField;
        
        private bool tIMEFieldSpecified;
        
        private string uSER_NAME_LASTField;
        
        private string uSER_NAME_FIRSTField;
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TYPE {
            get {
                return this.tYPEField;
            }
            set {
                this.tYPEField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TYPESpecified {
            get {
                return this.tYPEFieldSpecified;
            }
            set {
                this.tYPEFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double MGR_TRN_NO {
            get {
                return this.mGR_TRN_NOField;
            }
            set {
                this.mGR_TRN_NOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MGR_TRN_NOSpecified {
            get {
                return this.mGR_TRN_NOFieldSpecified;
            }
            set {
                this.mGR_TRN_NOFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short USER {
            get {
                return this.uSERField;
            }
            set {
                this.uSERField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool USERSpecified {
            get {
                return this.uSERFieldSpecified;
            }
            set {
                this.uSERFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TABLE_NO {
            get {
                return this.tABLE_NOField;
            }
            set {
                this.tABLE_NOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TABLE_NOSpecified {
            get {
                return this.tABLE_NOFieldSpecified;
            }
            set {
                this.tABLE_NOFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double CHECK {
            get {
                return this.cHECKField;
            }
            set {
                this.cHECKField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CHECKSpecified {
            get {
                return this.cHECKFieldSpecified;
            }
            set {
                this.cHECKFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double AMOUNT_1 {
            get {
                return this.aMOUNT_1Field;
            }
            set {
                this.aMOUNT_1Field = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AMOUNT_1Specified {
            get {
                return this.aMOUNT_1FieldSpecified;
            }
            set {
                this.aMOUNT_1FieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double AMOUNT_2 {
            get {
                return this.aMOUNT_2Field;
            }
            set {
                this.aMOUNT_2Field = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AMOUNT_2Specified {
            get {
                return this.aMOUNT_2FieldSpecified;
            }
            set {
                this.aMOUNT_2FieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double MISC_1 {
            get {
                return this.mISC_1Field;
            }
            set {
                this.mISC_1Field = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MISC_1Specified {
            get {
                return this.mISC_1FieldSpecified;
            }
            set {
                this.mISC_1FieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double MISC_2 {
            get {
                return this.mISC_2Field;
            }
            set {
                this.mISC_2Field = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MISC_2Specified {
            get {
                return this.mISC_2FieldSpecified;
            }
            set {
                this.mISC_2FieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double CODE_1 {
            get {
                return this.cODE_1Field;
            }
            set {
                this.cODE_1Field = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CODE_1Specified {
            get {
                return this.cODE_1FieldSpecified;
            }
            set {
                this.cODE_1FieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double CODE_2 {
            get {
                return this.cODE_2Field;
            }
            set {
                this.cODE_2Field = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CODE_2Specified {
            get {
                return this.cODE_2FieldSpecified;
            }
            set {
                this.cODE_2FieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TIME {
            get {
                return this.tIMEField;
            }
            set {
                this.tIMEField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TIMESpecified {
            get {
                return this.tIMEFieldSpecified;
            }
            set {
                this.tIMEFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string USER_NAME_LAST {
            get {
                return this.uSER_NAME_LASTField;
            }
            set {
                this.uSER_NAME_LASTField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string USER_NAME_FIRST {
            get {
                return this.uSER_NAME_FIRSTField;
            }
            set {
                this.uSER_NAME_FIRSTField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class SalesStoreDataDateTransactPaidouts {
        
        private short pAY_ITM_NOField;
        
        private bool pAY_ITM_NOFieldSpecified;
        
        private short pAY_TYPEField;
        
        private bool pAY_TYPEFieldSpecified;
        
        private double mGR_TRN_NOField;
        
        private bool mGR_TRN_NOFieldSpecified;
        
        private double aMOUNTField;
        
        private bool aMOUNTFieldSpecified;
        
        private double tIPField;
        
        private bool tIPFieldSpecified;
        
        private double cASH_PDOUTField;
        
        private bool cASH_PDOUTFieldSpecified;
        
        private double iSSUEField;
        
        private bool iSSUEFieldSpecified;
        
        private SalesStoreDataDateTransactPaidoutsPaidoutMemos[] paidoutMemosField;
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short PAY_ITM_NO {
            get {
                return this.pAY_ITM_NOField;
            }
            set {
                this.pAY_ITM_NOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PAY_ITM_NOSpecified {
            get {
                return this.pAY_ITM_NOFieldSpecified;
            }
            set {
                this.pAY_ITM_NOFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short PAY_TYPE {
            get {
                return this.pAY_TYPEField;
            }
            set {
                this.pAY_TYPEField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PAY_TYPESpecified {
            get {
                return this.pAY_TYPEFieldSpecified;
            }
            set {
                this.pAY_TYPEFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double MGR_TRN_NO {
            get {
                return this.mGR_TRN_NOField;
            }
            set {
                this.mGR_TRN_NOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MGR_TRN_NOSpecified {
            get {
                return this.mGR_TRN_NOFieldSpecified;
            }
            set {
                this.mGR_TRN_NOFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double AMOUNT {
            get {
                return this.aMOUNTField;
            }
            set {
                this.aMOUNTField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AMOUNTSpecified {
            get {
                return this.aMOUNTFieldSpecified;
            }
            set {
                this.aMOUNTFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TIP {
            get {
                return this.tIPField;
            }
            set {
                this.tIPField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TIPSpecified {
            get {
                return this.tIPFieldSpecified;
            }
            set {
                this.tIPFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double CASH_PDOUT {
            get {
                return this.cASH_PDOUTField;
            }
            set {
                this.cASH_PDOUTField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CASH_PDOUTSpecified {
            get {
                return this.cASH_PDOUTFieldSpecified;
            }
            set {
                this.cASH_PDOUTFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double ISSUE {
            get {
                return this.iSSUEField;
            }
            set {
                this.iSSUEField = value;
            }
        }
        
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ISSUESpecified {
            get {
                return this.iSSUEFieldSpecified;
            }
            set {
                this.iSSUEFieldSpecified = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("PaidoutMemos", Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransactPaidoutsPaidoutMemos[] PaidoutMemos {
            get {
                return this.paidoutMemosField;
            }
            set {
                this.paidoutMemosField = value;
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class SalesStoreDataDateTransactPaidoutsPaidoutMemos {
        
        private string mEMO_TYPEField;
        
        private string mEMOField;
        
        private string cARDHOLDERField;
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string MEMO_TYPE {
            get {
                return this.mEMO_TYPEField;
            }
            set {
                this.mEMO_TYPEField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string MEMO {
            get {
                return this.mEMOField;
            }
            set {
                this.mEMOField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Form=System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string CARDHOLDER {
            get {
                return this.cARDHOLDERField;
            }
            set {
                this.cARDHOLDERField = value;
            }
        }
    }
}
