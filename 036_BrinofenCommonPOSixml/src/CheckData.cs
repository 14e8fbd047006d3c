using System;
using System.IO.Compression;
using System.Xml;
using System.Xml.Serialization;

namespace Brinofen.Common.POSixml
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class SalesStoreDataUsers
    {

        private short uSER_NBRField;

        private bool uSER_NBRFieldSpecified;

        private string nAME_LASTField;

        private string nAME_FIRSTField;

        private short tYPEField;

        private bool tYPEFieldSpecified;

        private double mAGCARD_IDField;

        private bool mAGCARD_IDFieldSpecified;

        private short tBL_ASSGNField;

        private bool tBL_ASSGNFieldSpecified;

        private double cC_TABLE_1Field;

        private bool cC_TABLE_1FieldSpecified;

        private double cC_TABLE_2Field;

        private bool cC_TABLE_2FieldSpecified;

        private double cC_TABLE_3Field;

        private bool cC_TABLE_3FieldSpecified;

        private double cC_TABLE_4Field;

        private bool cC_TABLE_4FieldSpecified;

        public string FullName {
            get {
                return $"{NAME_LAST}, {NAME_FIRST}";
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short USER_NBR {
            get {
                return this.uSER_NBRField;
            }
            set {
                this.uSER_NBRField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool USER_NBRSpecified {
            get {
                return this.uSER_NBRFieldSpecified;
            }
            set {
                this.uSER_NBRFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NAME_LAST {
            get {
                return this.nAME_LASTField;
            }
            set {
                this.nAME_LASTField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string NAME_FIRST {
            get {
                return this.nAME_FIRSTField;
            }
            set {
                this.nAME_FIRSTField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TYPE {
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

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double MAGCARD_ID {
            get {
                return this.mAGCARD_IDField;
            }
            set {
                this.mAGCARD_IDField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool MAGCARD_IDSpecified {
            get {
                return this.mAGCARD_IDFieldSpecified;
            }
            set {
                this.mAGCARD_IDFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TBL_ASSGN {
            get {
                return this.tBL_ASSGNField;
            }
            set {
                this.tBL_ASSGNField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TBL_ASSGNSpecified {
            get {
                return this.tBL_ASSGNFieldSpecified;
            }
            set {
                this.tBL_ASSGNFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double CC_TABLE_1 {
            get {
                return this.cC_TABLE_1Field;
            }
            set {
                this.cC_TABLE_1Field = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CC_TABLE_1Specified {
            get {
                return this.cC_TABLE_1FieldSpecified;
            }
            set {
                this.cC_TABLE_1FieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double CC_TABLE_2 {
            get {
                return this.cC_TABLE_2Field;
            }
            set {
                this.cC_TABLE_2Field = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CC_TABLE_2Specified {
            get {
                return this.cC_TABLE_2FieldSpecified;
            }
            set {
                this.cC_TABLE_2FieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double CC_TABLE_3 {
            get {
                return this.cC_TABLE_3Field;
            }
            set {
                this.cC_TABLE_3Field = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CC_TABLE_3Specified {
            get {
                return this.cC_TABLE_3FieldSpecified;
            }
            set {
                this.cC_TABLE_3FieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double CC_TABLE_4 {
            get {
                return this.cC_TABLE_4Field;
            }
            set {
                this.cC_TABLE_4Field = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CC_TABLE_4Specified {
            get {
                return this.cC_TABLE_4FieldSpecified;
            }
            set {
                this.cC_TABLE_4FieldSpecified = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true)]
    public class SalesStoreDataDateTransactCheck
    {

        private double cHECK_NOField;

        private bool cHECK_NOFieldSpecified;

        private short sTART_TIMEField;

        private bool sTART_TIMEFieldSpecified;

        private string startTimeDateField;

        private short pRINT_TIMEField;

        private bool pRINT_TIMEFieldSpecified;

        private string printTimeDateField;

        private short tABLE_NOField;

        private bool tABLE_NOFieldSpecified;

        private short cOSTCENTERField;

        private bool cOSTCENTERFieldSpecified;

        private short sTATION_NOField;

        private bool sTATION_NOFieldSpecified;

        private short sERVER_NOField;

        private bool sERVER_NOFieldSpecified;

        private short sERVER_CHKField;

        private bool sERVER_CHKFieldSpecified;

        private short nO_IN_PRTYField;

        private bool nO_IN_PRTYFieldSpecified;

        private double aMOUNTField;

        private bool aMOUNTFieldSpecified;

        private double tAX_TOTALField;

        private bool tAX_TOTALFieldSpecified;

        private double dISC_PRINTField;

        private bool dISC_PRINTFieldSpecified;

        private short dISC_TYPEField;

        private bool dISC_TYPEFieldSpecified;

        private double dISC_ODLRField;

        private bool dISC_ODLRFieldSpecified;

        private double dISC_OPCTField;

        private bool dISC_OPCTFieldSpecified;

        private bool dISC_SUBTRField;

        private bool dISC_SUBTRFieldSpecified;

        private bool oVERRINGField;

        private bool oVERRINGFieldSpecified;

        private double dISC_MNGRField;

        private bool dISC_MNGRFieldSpecified;

        private short sHIFTField;

        private bool sHIFTFieldSpecified;

        private bool aDJUSTMENTField;

        private bool aDJUSTMENTFieldSpecified;

        private bool rEFUNDField;

        private bool rEFUNDFieldSpecified;

        private bool dUMMYField;

        private bool dUMMYFieldSpecified;

        private bool aUTO_GRATField;

        private bool aUTO_GRATFieldSpecified;

        private short sUB_CHK_NOField;

        private bool sUB_CHK_NOFieldSpecified;

        private double gRATUITYField;

        private bool gRATUITYFieldSpecified;

        private double dELIV_TIMEField;

        private bool dELIV_TIMEFieldSpecified;

        private double sERV_TIMEField;

        private bool sERV_TIMEFieldSpecified;

        private short gRAT_NOField;

        private bool gRAT_NOFieldSpecified;

        private string sHIFT_CODEField;

        private string sHIFT_NAMEField;

        private string cOSTCENTER_CODEField;

        private string cOSTCENTER_NAMEField;

        private string gRATUITY_CODEField;

        private string gRATUITY_NAMEField;

        private string dISC_CODEField;

        private string dISC_NAMEField;

        private string sERVER_NAME_LASTField;

        private string sERVER_NAME_FIRSTField;

        private SalesStoreDataDateTransactCheckMainitem[] mainitemField;

        private SalesStoreDataDateTransactCheckTaxes[] taxesField;

        private SalesStoreDataDateTransactCheckPayment[] paymentField;

        public short OrderSign {
            get {
                return !REFUND && !OVERRING ? (short)1 : (short)-1;
            }
        }

        // Training Bar: 28
        public bool IsTraining {
            get {
                if (Payment != null) {
                    foreach (var p in Payment) {
                        if (p.Payitem != null) {
                            foreach (var pitem in p.Payitem) {
                                if (pitem.PAY_TYPE == 28) {
                                    return true;
                                }
                            }
                        }
                    }
                }

                return false;
            }
        }

        public short ClerkID {
            get {
                return Payment != null ? Payment[0].CASHIER : SERVER_NO;
            }
        }

        public string ClerkFirstName {
            get {
                return Payment != null ? Payment[0].CASHIER_NAME_FIRST : SERVER_NAME_FIRST;
            }
        }

        public string ClerkLastName {
            get {
                return Payment != null ? Payment[0].CASHIER_NAME_LAST : SERVER_NAME_LAST;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double CHECK_NO {
            get {
                return this.cHECK_NOField;
            }
            set {
                this.cHECK_NOField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool CHECK_NOSpecified {
            get {
                return this.cHECK_NOFieldSpecified;
            }
            set {
                this.cHECK_NOFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short START_TIME {
            get {
                return this.sTART_TIMEField;
            }
            set {
                this.sTART_TIMEField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool START_TIMESpecified {
            get {
                return this.sTART_TIMEFieldSpecified;
            }
            set {
                this.sTART_TIMEFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string StartTimeDate {
            get {
                return this.startTimeDateField;
            }
            set {
                this.startTimeDateField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short PRINT_TIME {
            get {
                return this.pRINT_TIMEField;
            }
            set {
                this.pRINT_TIMEField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PRINT_TIMESpecified {
            get {
                return this.pRINT_TIMEFieldSpecified;
            }
            set {
                this.pRINT_TIMEFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string PrintTimeDate {
            get {
                return this.printTimeDateField;
            }
            set {
                this.printTimeDateField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short TABLE_NO {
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

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short COSTCENTER {
            get {
                return this.cOSTCENTERField;
            }
            set {
                this.cOSTCENTERField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool COSTCENTERSpecified {
            get {
                return this.cOSTCENTERFieldSpecified;
            }
            set {
                this.cOSTCENTERFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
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

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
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

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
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

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short NO_IN_PRTY {
            get {
                return this.nO_IN_PRTYField;
            }
            set {
                this.nO_IN_PRTYField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool NO_IN_PRTYSpecified {
            get {
                return this.nO_IN_PRTYFieldSpecified;
            }
            set {
                this.nO_IN_PRTYFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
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

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double TAX_TOTAL {
            get {
                return this.tAX_TOTALField;
            }
            set {
                this.tAX_TOTALField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool TAX_TOTALSpecified {
            get {
                return this.tAX_TOTALFieldSpecified;
            }
            set {
                this.tAX_TOTALFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double DISC_PRINT {
            get {
                return this.dISC_PRINTField;
            }
            set {
                this.dISC_PRINTField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DISC_PRINTSpecified {
            get {
                return this.dISC_PRINTFieldSpecified;
            }
            set {
                this.dISC_PRINTFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short DISC_TYPE {
            get {
                return this.dISC_TYPEField;
            }
            set {
                this.dISC_TYPEField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DISC_TYPESpecified {
            get {
                return this.dISC_TYPEFieldSpecified;
            }
            set {
                this.dISC_TYPEFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double DISC_ODLR {
            get {
                return this.dISC_ODLRField;
            }
            set {
                this.dISC_ODLRField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DISC_ODLRSpecified {
            get {
                return this.dISC_ODLRFieldSpecified;
            }
            set {
                this.dISC_ODLRFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double DISC_OPCT {
            get {
                return this.dISC_OPCTField;
            }
            set {
                this.dISC_OPCTField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DISC_OPCTSpecified {
            get {
                return this.dISC_OPCTFieldSpecified;
            }
            set {
                this.dISC_OPCTFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool DISC_SUBTR {
            get {
                return this.dISC_SUBTRField;
            }
            set {
                this.dISC_SUBTRField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DISC_SUBTRSpecified {
            get {
                return this.dISC_SUBTRFieldSpecified;
            }
            set {
                this.dISC_SUBTRFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool OVERRING {
            get {
                return this.oVERRINGField;
            }
            set {
                this.oVERRINGField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool OVERRINGSpecified {
            get {
                return this.oVERRINGFieldSpecified;
            }
            set {
                this.oVERRINGFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double DISC_MNGR {
            get {
                return this.dISC_MNGRField;
            }
            set {
                this.dISC_MNGRField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DISC_MNGRSpecified {
            get {
                return this.dISC_MNGRFieldSpecified;
            }
            set {
                this.dISC_MNGRFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short SHIFT {
            get {
                return this.sHIFTField;
            }
            set {
                this.sHIFTField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SHIFTSpecified {
            get {
                return this.sHIFTFieldSpecified;
            }
            set {
                this.sHIFTFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool ADJUSTMENT {
            get {
                return this.aDJUSTMENTField;
            }
            set {
                this.aDJUSTMENTField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ADJUSTMENTSpecified {
            get {
                return this.aDJUSTMENTFieldSpecified;
            }
            set {
                this.aDJUSTMENTFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool REFUND {
            get {
                return this.rEFUNDField;
            }
            set {
                this.rEFUNDField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool REFUNDSpecified {
            get {
                return this.rEFUNDFieldSpecified;
            }
            set {
                this.rEFUNDFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool DUMMY {
            get {
                return this.dUMMYField;
            }
            set {
                this.dUMMYField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DUMMYSpecified {
            get {
                return this.dUMMYFieldSpecified;
            }
            set {
                this.dUMMYFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public bool AUTO_GRAT {
            get {
                return this.aUTO_GRATField;
            }
            set {
                this.aUTO_GRATField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AUTO_GRATSpecified {
            get {
                return this.aUTO_GRATFieldSpecified;
            }
            set {
                this.aUTO_GRATFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short SUB_CHK_NO {
            get {
                return this.sUB_CHK_NOField;
            }
            set {
                this.sUB_CHK_NOField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SUB_CHK_NOSpecified {
            get {
                return this.sUB_CHK_NOFieldSpecified;
            }
            set {
                this.sUB_CHK_NOFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double GRATUITY {
            get {
                return this.gRATUITYField;
            }
            set {
                this.gRATUITYField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool GRATUITYSpecified {
            get {
                return this.gRATUITYFieldSpecified;
            }
            set {
                this.gRATUITYFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double DELIV_TIME {
            get {
                return this.dELIV_TIMEField;
            }
            set {
                this.dELIV_TIMEField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DELIV_TIMESpecified {
            get {
                return this.dELIV_TIMEFieldSpecified;
            }
            set {
                this.dELIV_TIMEFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public double SERV_TIME {
            get {
                return this.sERV_TIMEField;
            }
            set {
                this.sERV_TIMEField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool SERV_TIMESpecified {
            get {
                return this.sERV_TIMEFieldSpecified;
            }
            set {
                this.sERV_TIMEFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public short GRAT_NO {
            get {
                return this.gRAT_NOField;
            }
            set {
                this.gRAT_NOField = value;
            }
        }

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool GRAT_NOSpecified {
            get {
                return this.gRAT_NOFieldSpecified;
            }
            set {
                this.gRAT_NOFieldSpecified = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SHIFT_CODE {
            get {
                return this.sHIFT_CODEField;
            }
            set {
                this.sHIFT_CODEField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SHIFT_NAME {
            get {
                return this.sHIFT_NAMEField;
            }
            set {
                this.sHIFT_NAMEField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string COSTCENTER_CODE {
            get {
                return this.cOSTCENTER_CODEField;
            }
            set {
                this.cOSTCENTER_CODEField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string COSTCENTER_NAME {
            get {
                return this.cOSTCENTER_NAMEField;
            }
            set {
                this.cOSTCENTER_NAMEField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GRATUITY_CODE {
            get {
                return this.gRATUITY_CODEField;
            }
            set {
                this.gRATUITY_CODEField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string GRATUITY_NAME {
            get {
                return this.gRATUITY_NAMEField;
            }
            set {
                this.gRATUITY_NAMEField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DISC_CODE {
            get {
                return this.dISC_CODEField;
            }
            set {
                this.dISC_CODEField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string DISC_NAME {
            get {
                return this.dISC_NAMEField;
            }
            set {
                this.dISC_NAMEField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SERVER_NAME_LAST {
            get {
                return this.sERVER_NAME_LASTField;
            }
            set {
                this.sERVER_NAME_LASTField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string SERVER_NAME_FIRST {
            get {
                return this.sERVER_NAME_FIRSTField;
            }
            set {
                this.sERVER_NAME_FIRSTField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("Mainitem", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransactCheckMainitem[] Mainitem {
            get {
                return this.mainitemField;
            }
            set {
                this.mainitemField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("Taxes", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransactCheckTaxes[] Taxes {
            get {
                return this.taxesField;
            }
            set {
                this.taxesField = value;
            }
        }

        [System.Xml.Serialization.XmlElementAttribute("Payment", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public SalesStoreDataDateTransactCheckPayment[] Payment {
            get {
                return this.paymentField;
            }
            set {
                this.paymentField = value;
            }
        }
    }
}
